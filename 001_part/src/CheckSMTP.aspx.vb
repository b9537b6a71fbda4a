' Edits the stored settings of an SMTP check plugin, either for one client (ConfigType "Clients")
' or for a named configuration. On the first request, Page_Load reads the query string and loads a
' DataSet through clsPlugins.GetData. ReadValues copies each stored key into the page fields,
' falling back to defaults, and SetValues shows those fields in the controls. On save,
' RetrieveValues copies the controls back into the fields and WriteValues deletes the old stored
' keys before writing each one again. The hidden fields hdnConfigType and hdnConfigName carry the
' request's type and name across postbacks, because the page fields start fresh on every request.
Imports System.Data
Imports System.text

Partial Class Plugins_CheckSMTP
    Inherits System.Web.UI.Page

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Filled only during the first load, and read only by ReadValues.
    ''' </summary>
    Friend dSet As DataSet
    ''' <summary>
    ''' Plugin key under which every value is deleted, written and flagged for client update.
    ''' </summary>
    Public _Name As String = "CheckSmtp"
    Dim CSmtpDestination As String
    ''' <summary>
    ''' These initial values match the fallbacks ReadValues assigns when a key is not found.
    ''' </summary>
    Public SmtpServer As String = "mail.domain.com"
    Public EmailFrom As String = "sender@domain.com"
    Public EmailTo As String = "receiver@domain.com"
    Public SMTPAuthenticated As Boolean = False ' no SMTP authentication required
    Public SMTPAuthUsername As String
    Public SMTPAuthPassword As String


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Loading only on the first request keeps postback edits intact: Load runs before
        ' btnSave_Click, so reloading here would overwrite the user's input with stored values.
        If Not IsPostBack Then
            Dim RequestedGroup As String
            Dim RequestedClient As String
            Dim RequestedConfigName As String
            Dim RequestedPluginName As String
            Dim RequestedConfigType As String

            RequestedConfigType = Request.QueryString("ConfigType")
            RequestedPluginName = Request.QueryString("Pluginname")

            ' Only the exact string "Clients" selects the per-client lookup by Group and Client.
            ' Any other value, including a missing one, is treated as a named configuration looked
            ' up by ConfigName.
            If RequestedConfigType = "Clients" Then
                RequestedGroup = Request.QueryString("Group")
                RequestedClient = Request.QueryString("Client")
                RequestedPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(RequestedConfigType, RequestedPluginName, RequestedGroup, RequestedClient, "")
                DivHostName.Visible = True
            Else
                RequestedConfigName = Request.QueryString("ConfigName")
                RequestedPluginName = Request.QueryString("Pluginname")

                ' Kept in a hidden field so that WriteValues and btnAssignTo_Click can still use
                ' the name on postback.
                hdnConfigName.Value = RequestedConfigName
                dSet = clsPlugins.GetData(RequestedConfigType, RequestedPluginName, "", "", RequestedConfigName)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = RequestedConfigType
            ' The label holds the encoded name, and btnAssignTo_Click decodes it before putting it
            ' in the redirect URL.
            PluginName.Text = Server.HtmlEncode(RequestedPluginName)

            ' ReadValues must run before SetValues, because SetValues only copies the fields that
            ' ReadValues has filled.
            ReadValues()
            SetValues()
        End If
    End Sub



    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            RetrieveValues()
            WriteValues(hdnConfigType.Value)
            If hdnConfigType.Value = "Clients" Then
                ' Only client configurations get an update entry, keyed by the saved host name and
                ' the plugin key.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name) ' Force client side to update config
            End If
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green

        Catch ex As Exception
            statusLabel.Text = ex.Message()
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' A client configuration passes the host name from the text box as ClientName. A named
            ' configuration passes the hidden ConfigName instead.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub

    Sub ReadValues()
        Dim RetVal As Boolean

        Try
            RetVal = True
            ' Each ReadValue call that returns False leaves a default in place. For example, a
            ' missing CheckSeconds key gives 600 seconds, a missing flag gives False and missing
            ' credentials give empty strings.
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 600
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' When no Hostname key is stored, the host name comes from the "Client" query
                ' value, which is the client being edited on a per-client request.
                Hostname = Request.QueryString("Client")
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("SmtpServer", SmtpServer, dSet) Then
                SmtpServer = "mail.domain.com"
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("EmailFrom", EmailFrom, dSet) Then
                EmailFrom = "sender@domain.com"
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("EmailTo", EmailTo, dSet) Then
                EmailTo = "receiver@domain.com"
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("SMTPAuthenticated", SMTPAuthenticated, dSet) Then
                SMTPAuthenticated = False ' no SMTP authentication required
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("SMTPAuthUsername", SMTPAuthUsername, dSet) Then
                SMTPAuthUsername = ""
                RetVal = False
            End If
            If Not clsPlugins.ReadValue("SMTPAuthPassword", SMTPAuthPassword, dSet) Then
                SMTPAuthPassword = ""
                RetVal = False
            End If
            ' Set only when every read above completes without an exception.
            LoadedParameters = True

        Catch ex As Exception
            ' Use the value we got. The Read sub should have set it correctly.
        End Try

    End Sub

    Sub WriteValues(ByVal ConfigType As String)
        Try
            ' Deleting first means the keys below replace the whole stored set. The last argument
            ' is an empty string for client configurations and the hidden config name otherwise,
            ' and every WriteValue call repeats that choice.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            'Smtp values
            clsPlugins.WriteValue(Hostname, _Name, "SmtpServer", SmtpServer, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "EmailFrom", EmailFrom, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "EmailTo", EmailTo, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMTPAuthenticated", SMTPAuthenticated, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMTPAuthUsername", SMTPAuthUsername, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMTPAuthPassword", SMTPAuthPassword, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


        Catch ex As Exception
        End Try

    End Sub


    ' This sub returns true if we completed this function with no errors.
    Private Function RetrieveValues() As Boolean
        Try

            Hostname = txtHostName.Text
            ' The check interval is taken from the frequency user control rather than from a text
            ' box.
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            SmtpServer = txtSmtpServer.Text
            EmailFrom = txtEmailFrom.Text
            EmailTo = txtEmailTo.Text
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' CheckBox3 controls whether SMTP authentication is used.
            If CheckBox3.Checked Then
                SMTPAuthenticated = True
            Else
                SMTPAuthenticated = False
            End If

            ' The username and password are saved whatever the state of CheckBox3, so stored
            ' credentials remain even when authentication is turned off.
            SMTPAuthUsername = txtSMTPusername.Text
            SMTPAuthPassword = txtSMTPPassword.Text

            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Mirror of RetrieveValues: it pushes each field into the control that RetrieveValues later
    ''' reads from, so saving without edits writes back the loaded values.
    ''' </summary>
    Private Sub SetValues()

        Try

            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname

            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            txtSmtpServer.Text = SmtpServer
            txtEmailFrom.Text = EmailFrom
            txtEmailTo.Text = EmailTo
            ' The credential boxes are enabled only when authentication is on, matching the state
            ' of CheckBox3.
            If SMTPAuthenticated = True Then
                CheckBox3.Checked = True
                txtSMTPusername.Enabled = True
                txtSMTPPassword.Enabled = True
            Else
                CheckBox3.Checked = False
                txtSMTPusername.Enabled = False
                txtSMTPPassword.Enabled = False
            End If
            txtSMTPusername.Text = SMTPAuthUsername
            ' The password is rendered through the Value attribute instead of being assigned to
            ' Text.
            txtSMTPPassword.Attributes.Add("Value", SMTPAuthPassword)

            ' Attaches the client-side OnChange(this) call to clicks on CheckBox3.
            CheckBox3.Attributes.Add("onClick", "OnChange(this)")

        Catch ex As Exception
        End Try
    End Sub
End Class
