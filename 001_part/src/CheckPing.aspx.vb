' Edits the settings of the CheckPing plugin, either for one client or for a named configuration,
' as chosen by the ConfigType query value. On the first request, Page_Load loads a DataSet through
' clsPlugins, ReadValues copies its parameters into the page's fields with defaults, and SetValues
' pushes those fields into the controls. Saving runs the other way: RetrieveValues reads the
' controls into the same fields and WriteValues replaces the stored rows through clsPlugins.
' Hidden fields carry ConfigType and ConfigName across postbacks, because the page's own fields
' start fresh on every request.
Imports System.Data
Imports System.Globalization

Public Class Plugins_CheckPing
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents PluginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RegExValAddItem As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ListBox1 As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AjaxPanelSave As Global.Telerik.WebControls.RadAjaxPanel
    Protected WithEvents UcFrequency1 As UserControls_ucFrequency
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

    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call, so
    ''' stored rows belong under this name.
    ''' </summary>
    Public _Name As String = "CheckPing"

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    ''' <summary>
    ''' Set only on the first request in Page_Load, where ReadValues and ReadHostList read from it;
    ''' on a postback it stays Nothing.
    ''' </summary>
    Friend dSet As DataSet
    ''' <summary>
    ''' Host list in display order. It is Nothing when no Host_ rows were read, and zero length when
    ''' the list box was empty on save.
    ''' </summary>
    Public HostsArray() As String
    Dim PingDestination As String

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading runs only on the first request; on postbacks the controls keep their own state
        ' and RetrieveValues fills the fields from them instead.
        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Group As String
            Dim Client As String
            Dim ConfigName As String
            Dim pluginname As String

            Dim lDs As DataSet

            pluginname = Request.QueryString("Pluginname")

            ' Client data is keyed by group and client, and the host name box is shown. Otherwise
            ' the data is keyed by configuration name, which is kept in hdnConfigName for
            ' WriteValues and btnAssignTo.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                Client = Request.QueryString("Client")
                pluginname = Request.QueryString("Pluginname")

                lDs = clsPlugins.GetData(ConfigType, pluginname, Group, Client, "")

                DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                pluginname = Request.QueryString("Pluginname")

                hdnConfigName.Value = ConfigName

                lDs = clsPlugins.GetData(ConfigType, pluginname, "", "", ConfigName)

                DivHostName.Visible = False
            End If

            hdnConfigType.Value = ConfigType

            ' Encoded for display; btnAssignTo decodes it again to get the raw plugin name back.
            Me.PluginName.Text = Server.HtmlEncode(pluginname)

            dSet = lDs

            ' ReadValues must run before SetValues, since SetValues only copies the fields that
            ' ReadValues fills.
            ReadValues()
            SetValues()

        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            ' RetrieveValues must come first so that WriteValues saves what is now in the controls
            ' rather than the fields, which are empty on a postback.
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            ' Only client settings also record an update for that host under this plugin's name.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green

        Catch ex As Exception
            ' RetrieveValues and WriteValues catch their own exceptions, so errors shown here come
            ' from InsertIntoClientUpdate or the steps outside those two.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        ' The target page gets either the client name from the host box or the configuration name
        ' from the hidden field, plus the decoded plugin name.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & _
                          Me.txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & _
                          hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub

    Protected Sub AddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click


        ' Empty input is ignored, but the same text can be added more than once because no
        ' duplicate check is made.
        If TextBox1.Text <> "" Then
            ListBox1.Items.Add(TextBox1.Text)

            TextBox1.Text = ""
        End If

    End Sub

    Protected Sub RemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' SelectedIndex is -1 when nothing is selected. The removed host is copied back into
        ' TextBox1 first so it can be edited and added again.
        If ListBox1.SelectedIndex <> -1 Then
            TextBox1.Text = ListBox1.Items(ListBox1.SelectedIndex).Text

            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub

    Sub ReadValues()
        Const ProcName As String = "ReadValues"

        Try
            'Initialize

            Dim success As Boolean = True

            ' Each ReadValue call that fails leaves a default: 60 seconds, flags off, the Client
            ' query value as host name, and a single localhost entry as the host list.
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                success = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                success = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                success = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                success = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                success = False
            End If

            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                success = False
            End If

            ' ReadHostList fails only on an exception, and then any partly filled array is
            ' replaced by one localhost entry. With no Host_ rows it succeeds and HostsArray stays
            ' Nothing.
            If Not ReadHostList() Then
                ReDim HostsArray(0)
                HostsArray(0) = "localhost"
                success = False
            End If

            ' Reached only if no exception escaped the reads above; otherwise LoadedParameters
            ' stays False and the fields are only partly set.
            LoadedParameters = True

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends to HostsArray the Value of each row in dSet's first table whose Parameter starts
    ''' with Host_. It returns False if anything throws, for example when dSet is Nothing or a value
    ''' cannot be converted to a string.
    ''' </summary>
    Function ReadHostList() As Boolean

        Try
            Dim dvSettings As DataView = dSet.Tables(0).DefaultView

            With dvSettings
                .RowFilter = "Parameter like 'Host_%'"
                ' Sorting is by text, so with eleven hosts the order read back is Host_0, Host_1,
                ' Host_10, Host_2 and so on.
                .Sort = "Parameter"
            End With

            Dim drv As DataRowView

            For Each drv In dvSettings

                ' Grows the array by one slot per row: with two entries, ReDim Preserve to index 2
                ' gives three slots, and the new value goes in the last one.
                If HostsArray Is Nothing Then
                    ReDim HostsArray(0)
                Else
                    ReDim Preserve HostsArray(HostsArray.Length)
                End If

                HostsArray(HostsArray.Length - 1) = CStr(drv("Value"))

            Next
            ReadHostList = True
        Catch ex As Exception
            ReadHostList = False
        End Try

    End Function


    ''' <summary>
    ''' Replaces the stored settings by deleting every row for this host and plugin, then writing
    ''' each field again. The last argument is empty for client settings and the configuration name
    ''' otherwise.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try

            'First delete all settings for this client
            clsPlugins.DeleteValue(Hostname, Me._Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, Me._Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            Dim Idx As Integer = 0

            Dim Elem As String

            ' Hosts are renumbered from Host_0 in array order, so removed entries leave no gaps; a
            ' zero-length array writes no host rows.
            For Each Elem In HostsArray
                clsPlugins.WriteValue(Hostname, Me._Name, "Host_" & Idx.ToString, Elem, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                Idx += 1
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the controls into the fields that WriteValues saves, returning False only if that
    ''' throws.
    ''' </summary>
    Private Function RetrieveValues() As Boolean

        Try

            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds

            CheckEnabled = Me.CheckBox1.Checked
            LoggingEnabled = Me.CheckBox2.Checked
            NotifyEnabled = Me.CheckBox4.Checked
            SMSNotifyEnable = Me.chkSMSNotify.Checked

            Dim count As Integer = ListBox1.Items.Count

            ' Checking is switched off when the list has no hosts, whatever CheckBox1 says.
            If count = 0 Then
                CheckEnabled = False
            End If

            ' With count 0 this becomes ReDim HostsArray(-1), a zero-length array. The loop fills
            ' from the end: for items a, b, c it sets index 2 to c, 1 to b and 0 to a, keeping
            ' list order.
            ReDim HostsArray(count - 1)

            While count > 0
                HostsArray(count - 1) = ListBox1.Items(count - 1).Text

                count = count - 1
            End While

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the fields set by ReadValues into the controls; the Nothing check covers the case
    ''' where no Host_ rows were stored.
    ''' </summary>
    Private Sub SetValues()
        Dim Elem As String

        Try
            Me.UcFrequency1.CheckSeconds = CheckSeconds

            Me.CheckBox1.Checked = CheckEnabled
            Me.CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname

            Me.CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            If Not HostsArray Is Nothing Then
                For Each Elem In HostsArray
                    ListBox1.Items.Add(Elem)
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
