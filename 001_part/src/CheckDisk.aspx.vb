' Serves a web page for editing the settings of a disk-checking plugin, either for one client
' (picked by group and client in the query string) or for a named configuration. On first load,
' Page_Load fetches a DataSet through clsPlugins.GetData, ReadValues copies each setting into the
' page's fields with a default for any that cannot be read, and SetValues pushes those fields into
' the controls. On save, ValidateControl checks the threshold, RetrieveValues copies the controls
' back into the fields, and WriteValues deletes and then rewrites every setting. A new page
' instance serves each request, so the fields must be refilled from the controls before writing,
' while hidden fields carry the config type and name across postbacks.
Imports Telerik.WebControls

Partial Class Plugins_CheckDisk
    Inherits System.Web.UI.Page
#Region "Variables"
    ''' <summary>
    ''' Plugin key passed to DeleteValue, WriteValue and InsertIntoClientUpdate, so it must match
    ''' the name the stored settings are kept under.
    ''' </summary>
    Public _Name As String = "CheckDisk"
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' These initial values match the fallbacks ReadValues applies when a setting is missing.
    ''' </summary>
    Public CheckType As String = "Percentage"
    Public CheckThreshold As Double = 10
    Friend dSet As Data.DataSet
    Private PercentageUsed As Integer
    Private Partition As String
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Fields and controls are filled only on the first request; on a postback the fields hold
        ' only what RetrieveValues assigns.
        If Not Page.IsPostBack Then
            Dim lConfigType As String = Request.QueryString("ConfigType")
            Dim lPluginName As String = Request.QueryString("Pluginname")
            ' The client branch loads per-client data and shows the host name box, while the other
            ' branch keeps the config name in hdnConfigName for the later save and redirect.
            If lConfigType = "Clients" Then
                Dim lGroup As String = Request.QueryString("Group")
                Dim lClient As String = Request.QueryString("Client")
                lPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(lConfigType, lPluginName, lGroup, lClient, "")
                DivHostName.Visible = True
            Else
                Dim lConfigName As String = Request.QueryString("ConfigName")
                lPluginName = Request.QueryString("Pluginname")
                hdnConfigName.Value = lConfigName
                dSet = clsPlugins.GetData(lConfigType, lPluginName, "", "", lConfigName)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = lConfigType
            ' Encoded for display; btnAssignTo_Click decodes it again before putting it into the
            ' redirect URL.
            PluginName.Text = Server.HtmlEncode(lPluginName)
            ' ReadValues must run before SetValues, because SetValues only copies the fields it
            ' fills into the controls.
            ReadValues()
            SetValues()
        End If
    End Sub


    Protected Function ValidateControl() As Boolean
        ValidateControl = True
        If Me.Page.IsValid Then
            ' Only percentage mode is range-checked, so 150 fails as a percentage but passes in
            ' value mode. Non-numeric text makes Convert.ToInt32 throw, and btnSave_Click's Try
            ' block catches it and shows the message.
            If RadioButton1.Checked = True AndAlso (System.Convert.ToInt32(CheckDiskValue.Text) > 100 Or System.Convert.ToInt32(CheckDiskValue.Text) < 0) Then
                statusLabel.Text = "Disk Percentage value is incorrct !!"
                ValidateControl = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Validation, retrieval and write must run in this order, since WriteValues stores whatever
    ''' the fields hold at that moment.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Not Me.ValidateControl Then
                Exit Sub
            End If
            'need to retrieve values from webpage
            RetrieveValues()
            'need to save values to config
            WriteValues(hdnConfigType.Value)
            ' Only client configurations queue an update, addressed to the host typed in
            ' txtHostName.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = System.Drawing.Color.Green
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try
    End Sub
    Protected Sub btnAssignTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' A client assignment passes the host name from the text box, and a named
            ' configuration passes the hidden config name instead.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub
#Region "ReadValues"
    Public Sub ReadValues()
        ' Catch exception
        Try
            Dim loadedSettings As Boolean = True
            '-----------

            ' CheckSeconds (int)
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                ' When ReadValue reports failure, the field falls back to a default so SetValues
                ' always has something to show.
                CheckSeconds = 60
                loadedSettings = False
            End If
            ' CheckEnabled (bool)
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                loadedSettings = False
            End If
            ' LoggingEnabled (bool)
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                loadedSettings = False
            End If
            ' Hostname (String)
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' With no stored host name, the Client query value is used; named configurations
                ' have no such value, so Hostname stays Nothing.
                Hostname = Request.QueryString("Client")
                loadedSettings = False
            End If
            ' NotifyEnabled (bool)
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                loadedSettings = False
            End If
            ' SMSNotifyEnabled (bool)
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                loadedSettings = False
            End If
            'Check type 
            If Not clsPlugins.ReadValue("CheckType", CheckType, dSet) Then
                CheckType = "Percentage"
                loadedSettings = False
            End If
            'CheckThreshold 
            If Not clsPlugins.ReadValue("CheckThreshold", CheckThreshold, dSet) Then
                CheckThreshold = 10
                loadedSettings = False
            End If

            '-----------

            LoadedParameters = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "WriteValues"
    ''' <summary>
    ''' All stored values for the plugin are deleted first and then written back one by one, so keys
    ''' no longer written do not linger. The last argument is the config name only for non-client
    ''' configurations and empty for clients.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        ' Catch exception
        Try
            ' Delete all values
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            ' Re-write all values
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckType", CheckType, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckThreshold", CheckThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Retrieve values"
    ''' <summary>
    ''' Returns False when the check is enabled in percentage mode with a value over 100, leaving
    ''' CheckType and CheckThreshold unchanged. It also returns False when CInt or CDbl throws on
    ''' text that is not a number.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            If CInt(CheckDiskValue.Text) > 100 Then
                If RadioButton1.Checked = True Then
                    If CheckBox1.Checked = True Then
                        CheckDiskValue.Focus()
                        Return False
                    End If
                End If
            End If

            If RadioButton1.Checked = True Then
                CheckType = "Percentage"
            Else
                CheckType = "Value"
            End If
            ' The threshold is stored as a Double, so "2048.5" keeps its fraction here, while the
            ' CInt check above rounds it to 2048.
            CheckThreshold = CDbl(CheckDiskValue.Text)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "SetValues"
    ''' <summary>
    ''' Copies the fields into the controls, and is the reverse of RetrieveValues.
    ''' </summary>
    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            ' Any CheckType other than "Percentage" puts the page in megabyte mode.
            If CheckType = "Percentage" Then
                RadioButton1.Checked = True
                Label4.Text = "%"
            Else
                RadioButton2.Checked = True
                Label4.Text = "Mb"
            End If
            ' The Double is converted implicitly to text, so 10 is shown as "10".
            CheckDiskValue.Text = CheckThreshold

            ' The client-side OnChange handler receives the same mode strings that CheckType
            ' stores.
            RadioButton1.Attributes.Add("onClick", "OnChange('Percentage')")
            RadioButton2.Attributes.Add("onClick", "OnChange('Value')")

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
