' Loads one plugin's stored parameter rows, either for a single client or for a named
' configuration, shows them in the form, and writes them back on save. On first load, Page_Load
' picks the source from the query string, ReadValues copies the rows into the page fields with
' defaults, and SetValues pushes those fields into the controls. On save, RetrieveValues pulls the
' controls back into the fields and WriteValues deletes the old rows and rewrites every parameter.
' Services live in ServiceArray by position, with row 1 holding names, row 0 holding a flag, and
' NumOfService holding the count.
Imports Telerik.WebControls
Imports clsPlugins
Imports System.Data

Partial Class Plugins_CheckServices
    Inherits System.Web.UI.Page

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As DataSet

    Public _Name As String = "CheckServices"
    ''' <summary>
    ''' Bounds (1, 150) give indices 0 to 1 by 0 to 150, so each row has 151 slots. An index past
    ''' 150 raises an exception inside the fill loops.
    ''' </summary>
    Public ServiceArray(1, (50 * 3)) As String
    ''' <summary>
    ''' Declared as String but used as a loop bound, so it is converted to a number wherever it is
    ''' used; a failed read stores 0.
    ''' </summary>
    Public NumOfService As String
    Public AutoServiceStopNotify As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim ConfigurationName As String
            Dim Group As String

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Client As String
            Dim PluginName As String = Request.QueryString("Pluginname")
            ' Only the exact value "Clients" selects the per-client path; any other value,
            ' including a missing one, is treated as a named configuration.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                Client = Request.QueryString("Client")
                PluginName = Request.QueryString("Pluginname")

                dSet = clsPlugins.GetData(ConfigType, PluginName, Group, Client, "")
                'to see the hostname in a textbox
                DivHostName.Visible = True
            Else
                ConfigurationName = Request.QueryString("ConfigName")
                PluginName = Request.QueryString("Pluginname")

                ' Page fields are rebuilt on every request, so the config name and type are kept
                ' in hidden fields for btnSave and btnAssignTo to read on postback.
                hdnConfigName.Value = ConfigurationName
                dSet = clsPlugins.GetData(ConfigType, PluginName, "", "", ConfigurationName)
                DivHostName.Visible = False
            End If


            hdnConfigType.Value = ConfigType
            Me.PluginName.Text = PluginName


            ' SetValues reads the fields that ReadValues fills, so this order is required.
            ReadValues()
            SetValues()

        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Me.Page.IsValid Then
                RetrieveValues()

                ' The hidden field supplies the type, because the ConfigType local from the first
                ' load no longer exists on postback.
                WriteValues(hdnConfigType.Value)

                If hdnConfigType.Value = "Clients" Then
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)

                End If
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = System.Drawing.Color.Green
            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = System.Drawing.Color.Red
            End If
           
        Catch ex As Exception
            ' RetrieveValues and WriteValues catch their own exceptions, so this handler only sees
            ' failures from the validity check or the client update call.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try

    End Sub

    Protected Sub AddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If TextBox1.Text <> "" Then
            ListBox1.Items.Add(TextBox1.Text)
            TextBox1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The removed text is moved back into TextBox1 so it can be edited and added again.
    ''' </summary>
    Protected Sub RemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If ListBox1.SelectedIndex <> -1 Then
            Me.TextBox1.Text = ListBox1.Items(ListBox1.SelectedIndex).Text
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub


    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & PluginName.Text)
        End If
    End Sub

    ''' <summary>
    ''' Each clsPlugins.ReadValue that returns False leaves a default instead. For example, a
    ''' missing CheckSeconds row gives 60, and a missing Hostname row falls back to the Client query
    ''' string value.
    ''' </summary>
    Sub ReadValues()
        Try
            'Default to true at the start.
            'If on load all are true, then set Parametersloasd = true
            LoadedParameters = True
            Dim readsuccess As Boolean = True
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then CheckSeconds = 60 : readsuccess = False
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then CheckEnabled = False : readsuccess = False
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then LoggingEnabled = False : readsuccess = False
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then Hostname = Request.QueryString("Client") : readsuccess = False
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then NotifyEnabled = False : readsuccess = False
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then SMSNotifyEnable = False : readsuccess = False
            If Not clsPlugins.ReadValue("AutoServiceStopNotify", AutoServiceStopNotify, dSet) Then AutoServiceStopNotify = False : readsuccess = False
            If Not ReadServiceList() Then readsuccess = False
            If Not clsPlugins.ReadValue("NumOfService", NumOfService, dSet) Then NumOfService = 0 : readsuccess = False
            LoadedParameters = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills ServiceArray from rows whose Parameter starts with ServiceArray_1_ or ServiceArray_0_.
    ''' Each value goes to the slot matching its position in the sorted view, not the numeric
    ''' suffix. The sort is on text, so with suffixes 0 to 10 the order is 0, 1, 10, 2, and so on.
    ''' </summary>
    Function ReadServiceList() As Boolean
        Try
            Dim dView As DataView
            dView = dSet.Tables(0).DefaultView
            Dim i As Integer

            With dView
                .RowFilter = "Parameter like 'ServiceArray_1_%'"
                .Sort = "Parameter"
            End With

            For i = 0 To dView.Count - 1
                ServiceArray(1, i) = dView(i).Item("Value")
            Next

            With dView
                .RowFilter = ""
                .RowFilter = "Parameter like 'ServiceArray_0_%'"
                .Sort = "Parameter"
            End With

            For i = 0 To dView.Count - 1
                ServiceArray(0, i) = dView(i).Item("Value")
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deleting first removes rows for services taken off the list, since the loop below only
    ''' rewrites indices below NumOfService. Client configurations pass an empty config name; named
    ''' ones pass the hidden field value.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "AutoServiceStopNotify", AutoServiceStopNotify, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            Dim i As Integer = 0
            ' When NumOfService is 0 the bound is -1, so no service rows are written.
            For i = 0 To NumOfService - 1
                clsPlugins.WriteValue(Hostname, _Name, "ServiceArray_0_" & i.ToString, ServiceArray(0, i), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                clsPlugins.WriteValue(Hostname, _Name, "ServiceArray_1_" & i.ToString, ServiceArray(1, i), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            Next
            ' The count is written after the services. ReadValues reads it back after
            ' ReadServiceList, and SetValues uses it to decide how many names to show.
            clsPlugins.WriteValue(Hostname, _Name, "NumOfService", NumOfService, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the control states into the fields that WriteValues persists. Services are taken from
    ''' ListBox1 by index. For example, items A and B give ServiceArray(1,0)=A and
    ''' ServiceArray(1,1)=B, with both row 0 flags set to "1" and NumOfService set to 2.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            'Routine for retrieving values.

            Hostname = txtHostName.Text
            CheckSeconds = Me.UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            AutoServiceStopNotify = CheckBox3.Checked


            Dim i As Integer
            For i = ListBox1.Items.Count To 1 Step -1
                ServiceArray(1, i - 1) = ListBox1.Items(i - 1).Text
                ServiceArray(0, i - 1) = "1"
            Next
            NumOfService = ListBox1.Items.Count

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the first NumOfService names in row 1 are added to ListBox1. The row 0 flags are not
    ''' shown, and RetrieveValues sets them again to "1" on save.
    ''' </summary>
    Private Sub SetValues()
        Try
            Me.UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            CheckBox3.Checked = AutoServiceStopNotify
            Dim i As Integer
            For i = 0 To NumOfService - 1
                ListBox1.Items.Add(ServiceArray(1, i))
            Next

        Catch ex As Exception

        End Try
    End Sub

End Class
