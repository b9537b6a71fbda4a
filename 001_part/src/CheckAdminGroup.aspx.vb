' A web page that edits the settings of the admin-group check for a plugin, either for a single
' client or for a named configuration. On the first request, Page_Load picks the data source from
' the ConfigType query value and fetches a DataSet through clsPlugins.GetData. ReadValues then
' copies the stored parameters into the page's fields, and SetValues copies those fields into the
' controls. On save, RetrieveValues copies the controls back into the same fields, and WriteValues
' deletes the stored set and rewrites every parameter, with the group members stored as numbered
' MemberArray_ entries. The fields are the only link between these steps, so each pair must run in
' that order within one request.
Imports Microsoft.VisualBasic
Imports System


Public Class Plugins_CheckAdminGroup
    Inherits System.Web.UI.Page

#Region " Web controls "

    Protected WithEvents PluginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ListBox1 As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AjaxPanelAddAdmin As Global.Telerik.WebControls.RadAjaxPanel
    Protected WithEvents UcFrequency1 As Global.UserControls_ucFrequency
    Protected WithEvents CheckBox3 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox1 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox2 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox4 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSMSNotify As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RadAjaxPanel1 As Global.Telerik.WebControls.RadAjaxPanel
    Protected WithEvents hdnConfigType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

#End Region

#Region " Variables "

    ''' <summary>
    ''' Filled from the stored "Hostname" parameter, or from the Client query value if that is
    ''' absent; on save it comes from txtHostName and is the key passed to every delete and write.
    ''' </summary>
    Friend Hostname As String

    ''' <summary>
    ''' Set True at the start of ReadValues and cleared whenever any parameter was missing and a
    ''' default was used instead.
    ''' </summary>
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Filled only in Page_Load on the first request; a page instance does not keep fields across
    ''' postbacks, so the read methods only work during that initial load.
    ''' </summary>
    Friend dSet As System.Data.DataSet
    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call.
    ''' </summary>
    Public _Name As String = ("CheckAdminGroup")
    ''' <summary>
    ''' Stays Nothing until ReadAdminGroupList or RetrieveValues sizes it.
    ''' </summary>
    Public MemberArray() As String
    Public NumOfMembers As Integer
    Public AutoFix As Boolean = (False)

#End Region

#Region " Web methods "


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ConfigType As String
        Dim ItemGroup As String
        Dim ItemName As String
        ' Postbacks keep control state through view state, and reloading here would overwrite the
        ' posted edits and add the list items a second time.
        If Not IsPostBack Then

            ConfigType = Request.QueryString("ConfigType")
            Dim strPluginName As String = Request.QueryString("Pluginname")
            ' "Clients" loads by group and client and shows the host name box; any other type,
            ' including a missing one, loads by ConfigName, which is kept in hdnConfigName.
            If ConfigType = "Clients" Then

                ItemGroup = Request.QueryString("Group")
                ItemName = Request.QueryString("Client")
                strPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, strPluginName, ItemGroup, ItemName, "")
                'Added code to show the hostname
                Me.DivHostName.Visible = True

            Else
                ItemName = Request.QueryString("ConfigName")
                strPluginName = Request.QueryString("Pluginname")
                hdnConfigName.Value = ItemName
                dSet = clsPlugins.GetData(ConfigType, strPluginName, "", "", ItemName)
                Me.DivHostName.Visible = False
            End If
            ' Hidden fields carry the type and name across postbacks, because the page's own
            ' fields start empty on each request.
            hdnConfigType.Value = ConfigType

            ' Encoded for display; btnAssignTo decodes it back before putting it in the query
            ' string.
            PluginName.Text = Server.HtmlEncode(strPluginName)


            ' ReadValues must run first, since SetValues only copies the fields it fills.
            ReadValues()
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Page.IsValid Then
                Call RetrieveValues()
                Call WriteValues(hdnConfigType.Value)
                ' Only saves for a single client also queue a client update for that host.
                If hdnConfigType.Value = "Clients" Then
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
                End If
                statusLabel.Text = ("Configuration saved successfully !!")
                statusLabel.ForeColor = System.Drawing.Color.Green
            Else
                statusLabel.Text = ("Error in saving Configuration !!")
                statusLabel.ForeColor = System.Drawing.Color.Red
            End If
        Catch objException As Exception
            ' RetrieveValues and WriteValues catch their own exceptions, so this handler only sees
            ' errors raised outside them, such as from the client update call.
            statusLabel.Text = objException.Message

            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try
    End Sub

    Protected Sub AddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Empty input is ignored; duplicate names are not checked and can be added twice.
        If TextBox1.Text <> "" Then
            ListBox1.Items.Add(TextBox1.Text)
            TextBox1.Text = ""
        End If
    End Sub

    Protected Sub RemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The removed entry goes back into the text box, so the user can edit it and add it again.
        If ListBox1.SelectedIndex <> -1 Then
            TextBox1.Text = ListBox1.Items(ListBox1.SelectedIndex).Text
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub
#End Region

#Region " Custom Methods "
    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' Client configurations are assigned by the host name currently in the text box; the
            ' other types are assigned by the configuration name held in the hidden field.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If


    End Sub

    ''' <summary>
    ''' Each ReadValue call returns False when the parameter is absent, and the field then gets a
    ''' default. The outer Try swallows any error, so a failure partway through leaves the remaining
    ''' fields at their initial values.
    ''' </summary>
    Public Sub ReadValues()
        Try

            LoadedParameters = True
            ' Read the value for CheckSeconds
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                ' Example: with no stored CheckSeconds the frequency control shows 60 seconds.
                CheckSeconds = 60
                LoadedParameters = False
            End If

            ' Read the value for CheckEnabled
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                LoadedParameters = False
            End If

            ' Read the value for LoggingEnabled
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                LoadedParameters = False
            End If

            ' Read the value for Hostname
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then

                ' Only meaningful for client configurations; for other types this is the absent
                ' Client query value.
                Hostname = Request.QueryString("Client")
                LoadedParameters = False
            End If

            ' Read the value for Notify enable
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                LoadedParameters = False
            End If

            ' Read the value for SMS Notify enable
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                LoadedParameters = False
            End If

            ' Read the service paramters
            ' Read the value for MemberArray_
            If Not ReadAdminGroupList() Then
                ' With no stored members, the list starts with the single entry "Administrator".
                ReDim MemberArray(0)
                MemberArray(0) = "Administrator"

                LoadedParameters = False
            End If

            ' Read the value for Auto fix param
            If Not clsPlugins.ReadValue("AutoFix", AutoFix, dSet) Then
                AutoFix = False
                LoadedParameters = False
            End If
        Catch objException As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Narrows the table's default view to parameters starting with MemberArray_ and appends each
    ''' Value in sort order. The sort is textual, so MemberArray_10 comes before MemberArray_2.
    ''' Returns True only when at least one row matched; errors give False.
    ''' </summary>
    Public Function ReadAdminGroupList() As Boolean
        Dim dRowView As DataRowView
        Dim dView As DataView

        ReadAdminGroupList = False
        Try
            dView = dSet.Tables(0).DefaultView
            With dView
                .RowFilter = "Parameter like 'MemberArray_%'"

                .Sort = "Parameter"
            End With

            ' Inspect the keys collection
            For Each dRowView In dView
                If MemberArray Is Nothing Then
                    ReDim MemberArray(0)
                Else
                    ' The upper bound of the new array equals the old length, so the array grows
                    ' by exactly one. Example: a length of 2 becomes 3, and the new value goes to
                    ' index 2.
                    ReDim Preserve MemberArray(MemberArray.Length)
                End If
                MemberArray(MemberArray.Length - 1) = dRowView("Value")
            Next

            ' MemberArray is Nothing on a fresh page, so this is True only if the loop ran.
            If Not MemberArray Is Nothing Then
                ReadAdminGroupList = True
            End If

        Catch objException As Exception
        End Try
    End Function


    ''' <summary>
    ''' Deletes the whole stored set for this host, plugin and type before rewriting it. This keeps
    ''' numbered member rows from an earlier, longer list from lingering. The config name argument
    ''' is empty for client configurations and comes from the hidden field otherwise.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Dim strValue As String
        Dim maNext As Integer
        Try

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' Save the value for Notify enable
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' Save the value for SMS Notify enable
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            maNext = 0
            ' Save the value for MemberArray_
            For Each strValue In MemberArray
                clsPlugins.WriteValue(Hostname, _Name, "MemberArray_" & maNext.ToString(), strValue, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                maNext = maNext + 1
            Next

            ' Save the value for Auto fix param
            clsPlugins.WriteValue(Hostname, _Name, "AutoFix", AutoFix, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the control values into the fields WriteValues saves. Returns False if reading a
    ''' control throws, but btnSave ignores the result.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Dim iLastCount As Integer

        Try
            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            With ListBox1
                iLastCount = .Items.Count
                ' An empty member list forces the check off, whatever the checkbox says.
                If iLastCount = 0 Then
                    CheckEnabled = False
                End If

                ' With 0 items this gives an empty array, so WriteValues writes no member rows.
                ' The loop fills from the last item back to the first, keeping the list's order.
                ReDim MemberArray(iLastCount - 1)
                Do While iLastCount > 0
                    MemberArray(iLastCount - 1) = .Items(iLastCount - 1).Text
                    iLastCount = iLastCount - 1
                Loop
            End With

            AutoFix = CheckBox3.Checked
            RetrieveValues = True
        Catch ex As Exception
            RetrieveValues = False
        End Try
    End Function

    ''' <summary>
    ''' Items are appended to ListBox1 without clearing it, so this should run only once per list,
    ''' as Page_Load does on the first request.
    ''' </summary>
    Private Sub SetValues()
        Dim strValue As String

        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            'Setting the value for notify enable
            CheckBox4.Checked = NotifyEnabled
            'Setting the value for SMS notify enable
            chkSMSNotify.Checked = SMSNotifyEnable
            For Each strValue In MemberArray
                ListBox1.Items.Add(strValue)
            Next
            CheckBox3.Checked = AutoFix

        Catch objException As Exception
        End Try
    End Sub


#End Region

End Class
