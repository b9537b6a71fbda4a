' Edits the stored settings of one POP3 check, either for a single client or for a named
' configuration, depending on the query string. On first load, GetData fetches the stored rows
' into dSet. ReadValues then copies each setting into a field, using a default when a key is
' missing, and SetValues pushes those fields into the controls. Saving runs the other way:
' RetrieveValues copies controls into fields, then WriteValues writes the fields to storage, and
' client configurations also queue a client update. The hidden inputs carry the config type and
' name across postbacks, because the fields are rebuilt on every request.
Imports clsPlugins
Imports System.Globalization
Imports System.Drawing

Public Class Plugins_CheckPOP3
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents TxtServerName As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValServerName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TxtUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValUsername As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TxtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValPassword As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents UcFrequency1 As UserControls_ucFrequency
    Protected WithEvents CheckBox1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox4 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSMSNotify As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AjaxPanelSave As Telerik.WebControls.RadAjaxPanel
    Protected WithEvents hdnConfigType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Plugin key passed to DeleteValue, WriteValue and InsertIntoClientUpdate, so every stored
    ''' value of this page is grouped under it.
    ''' </summary>
    Public _Name As String = "CheckPOP3"

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Int32
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    ''' <summary>
    ''' These starting values are replaced by ReadValues on first load and by RetrieveValues on
    ''' save.
    ''' </summary>
    Public POP3ServerNameStr As String = "mail.domain.com"
    Public POP3UserNameStr As String = "user1"
    Public POP3PasswordStr As String = "password"
    Friend dSet As DataSet

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Page_Load runs before the button handlers, so reloading here on a postback would
        ' overwrite the user's edits before btnSave_Click reads them; on postback the controls
        ' keep their values through view state instead.
        If Not IsPostBack Then

            Dim ClientName As String
            Dim strGroup As String

            Dim configType As String = Request.QueryString("ConfigType")
            Dim configName As String
            Dim strPluginName As String = Request.QueryString("Pluginname")

            ' The comparison is exact and case-sensitive, so any other value, including a missing
            ' ConfigType, takes the named-configuration path and hides the host name box.
            If configType = "Clients" Then
                strGroup = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                strPluginName = Request.QueryString("Pluginname")


                dSet = clsPlugins.GetData(configType, strPluginName, strGroup, ClientName, "")

                DivHostName.Visible = True
            Else
                ' The config name is kept in a hidden field because WriteValues and btnAssignTo
                ' need it on later postbacks, when the query string is no longer read.
                configName = Request.QueryString("ConfigName")
                strPluginName = Request.QueryString("Pluginname")
                hdnConfigName.Value = configName
                dSet = clsPlugins.GetData(configType, strPluginName, "", "", configName)

                DivHostName.Visible = False
            End If

            hdnConfigType.Value = configType

            ' The name is encoded for display and decoded again in btnAssignTo, so a name like A&B
            ' shows safely and is passed on as A&B.
            PluginName.Text = Server.HtmlEncode(strPluginName)
            ReadValues()
            SetValues()
        End If

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            ' RetrieveValues must run first so that WriteValues stores the edited values rather
            ' than the field initializers. Both calls catch their own exceptions, so the Catch
            ' below reports failures from InsertIntoClientUpdate.
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            If hdnConfigType.Value = "Clients" Then
                ' Hostname now holds the text box value just read, so the update is queued under
                ' the host name as edited.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If


            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Color.Green

        Catch ex As Exception

            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try


    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        ' Client configurations pass the host name text box as ClientName; named configurations
        ' pass the hidden config name.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" _
                                & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" _
                                & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))

        End If

    End Sub

    ''' <summary>
    ''' Reads each key from dSet by reference into its field, and assigns a default when ReadValue
    ''' reports the key as missing. For example, a missing CheckSeconds becomes 60. An exception
    ''' ends the reads silently, leaving LoadedParameters False and the remaining fields at their
    ''' initial values.
    ''' </summary>
    Sub ReadValues()
        Dim res As Boolean
        Try

            res = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                res = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                res = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                res = False
            End If

            ' Without a stored host name, the Client query value is used; on the
            ' named-configuration path that parameter is normally absent, so Hostname becomes
            ' Nothing.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then

                Hostname = Request.QueryString("Client")
                res = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                res = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                res = False
            End If

            If Not clsPlugins.ReadValue("POP3ServerNameStr", POP3ServerNameStr, dSet) Then
                POP3ServerNameStr = "mail.domain.com"
                res = False
            End If

            If Not clsPlugins.ReadValue("POP3UserNameStr", POP3UserNameStr, dSet) Then
                POP3UserNameStr = "POP3UserName"
                res = False
            End If

            If Not clsPlugins.ReadValue("POP3PasswordStr", POP3PasswordStr, dSet) Then
                POP3PasswordStr = "POP3Password"
                res = False
            End If

            LoadedParameters = True

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes all nine settings for this host, plugin and configuration. Client configurations pass
    ''' an empty config name, and named ones pass the hidden field value. An exception stops the
    ''' remaining writes and is not passed to the caller.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try

            ' The delete runs first so that the writes below replace the whole stored set instead
            ' of adding to it.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "POP3ServerNameStr", POP3ServerNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "POP3UserNameStr", POP3UserNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "POP3PasswordStr", POP3PasswordStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current control values into the fields, the reverse of SetValues, so that
    ''' WriteValues can store them.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try

            Hostname = txtHostName.Text
            ' The frequency user control supplies the interval already as a number of seconds.
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked

            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            POP3ServerNameStr = TxtServerName.Text
            POP3UserNameStr = TxtUsername.Text
            POP3PasswordStr = TxtPassword.Text

            Return True

        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Pushes the loaded fields into the controls, using the same control-to-field pairing as
    ''' RetrieveValues so that a save writes back what was shown.
    ''' </summary>
    Private Sub SetValues()
        Try

            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled

            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TxtServerName.Text = POP3ServerNameStr
            TxtUsername.Text = POP3UserNameStr

            ' The password is set as a Value attribute rather than through Text, because an
            ' ASP.NET TextBox in password mode does not render its Text; this way the stored
            ' password still appears in the box.
            TxtPassword.Attributes.Add("Value", POP3PasswordStr)


        Catch ex As Exception

        End Try

    End Sub

End Class
