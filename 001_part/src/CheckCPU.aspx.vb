' Loads, shows and saves the settings of a CPU-check plugin, either for one client host or for a
' named configuration, as chosen by the ConfigType query string. On first load, Page_Load fetches
' a DataSet through clsPlugins.GetData. ReadValues then copies each setting into the page fields,
' using a default where a value is missing, and SetValues puts the fields into the controls. On
' save, RetrieveValues copies the controls back into the fields, and WriteValues deletes the
' stored settings and writes each one again. The fields carry values between these steps within a
' single request only.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Plugins_CheckCPU
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As System.Data.DataSet
    ''' <summary>
    ''' Plugin key passed to every DeleteValue and WriteValue call and to InsertIntoClientUpdate.
    ''' </summary>
    Public _Name As String = "CheckCPU"
    Dim CPUValue As Decimal
    ''' <summary>
    ''' Matches the fallback in ReadValues (0.9 * 100 = 90).
    ''' </summary>
    Public CheckThreshold As Double = 90
    Public CheckType As String = "Medium"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Page_Load runs before click handlers, so reloading on postback would overwrite the
        ' user's edits before btnSave_Click reads them.
        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Client, Group, Config, Pluginname As String

            ' Any other ConfigType, including a missing one, is treated as a named configuration
            ' keyed by ConfigName, and the host name box is hidden.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                Client = Request.QueryString("Client")
                Pluginname = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, Pluginname, Group, Client, "")
                DivHostName.Visible = True
            Else
                Config = Request.QueryString("ConfigName")
                Pluginname = Request.QueryString("Pluginname")
                ' Instance fields are lost between requests, so the config name and type travel in
                ' hidden fields for the save and assign handlers.
                hdnConfigName.Value = Config
                dSet = clsPlugins.GetData(ConfigType, Pluginname, "", "", Config)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = ConfigType
            ' Encoded for display; btnAssignTo_Click decodes it back before putting it in the
            ' redirect URL.
            Me.PluginName.Text = Server.HtmlEncode(Pluginname)

            ReadValues()
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Fields are filled from the controls first, because this postback instance never ran
            ' ReadValues.
            RetrieveValues()

            WriteValues(hdnConfigType.Value)

            If hdnConfigType.Value = "Clients" Then
                ' Only client configurations queue an update, keyed by the host name typed in
                ' txtHostName.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)

            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green
        Catch ex As Exception
            'Display Message Text
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' For clients the target is identified by the host name; otherwise it is identified by
            ' the saved config name.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub

    ''' <summary>
    ''' Each key is read on its own, so a key for which ReadValue returns False falls back to its
    ''' own default without affecting the others.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim AllOK As Boolean = True

            'Check in Database for each of the values
            If clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) = False Then
                CheckSeconds = 60
                AllOK = False
            End If

            If clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) = False Then
                CheckEnabled = False
                AllOK = False
            End If

            If clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) = False Then
                LoggingEnabled = False
                AllOK = False
            End If

            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                ' With no stored host name, the Client query string value is used, which is only
                ' supplied for client configurations.
                Hostname = Request.QueryString("Client")
                AllOK = False
            End If

            If clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) = False Then
                NotifyEnabled = False
                AllOK = False
            End If

            If clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) = False Then
                SMSNotifyEnable = False
                AllOK = False
            End If

            If clsPlugins.ReadValue("CheckType", CheckType, dSet) = False Then
                CheckType = "Medium"
                AllOK = False
            End If

            If clsPlugins.ReadValue("CheckThreshold", CheckThreshold, dSet) = False Then
                CheckThreshold = 0.9 * 100
                AllOK = False
            End If

            ' Set whenever the block finishes without an exception, even if some values are
            ' defaults.
            LoadedParameters = True

        Catch ex As Exception
        End Try

    End Sub

    Public Sub WriteValues(ByVal ConfigType As String)
        Try
            ' Deleting first means the full set below replaces the old rows. The last argument is
            ' empty for clients, where Hostname identifies the record, and is the config name
            ' otherwise.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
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

    ''' <summary>
    ''' Reverse of SetValues: maps each control back to its field and returns False if any
    ''' conversion throws.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' When neither of the first two buttons is checked, the result is "Accurate",
            ' including when no button is checked.
            If RadioButton31.Checked = True Then
                CheckType = "Simple"
            ElseIf RadioButton32.Checked = True Then
                CheckType = "Medium"
            Else
                CheckType = "Accurate"
            End If

            ' CDbl parses using the current culture, so "85" becomes 85.0.
            CheckThreshold = CDbl(CheckCPUValue.Text)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            ' The Double is implicitly converted to text, so 90 displays as "90".
            CheckCPUValue.Text = CheckThreshold

            ' A stored CheckType other than these three leaves the radio buttons as they are.
            Select Case CheckType
                Case "Simple"
                    RadioButton31.Checked = True
                Case "Medium"
                    RadioButton32.Checked = True
                Case "Accurate"
                    RadioButton33.Checked = True
            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
