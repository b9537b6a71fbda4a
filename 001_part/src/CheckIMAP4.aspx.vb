' Edits one plugin's IMAP4 check settings, either for a single client host or for a named
' configuration, chosen by the ConfigType query value. On the first request, Page_Load loads the
' stored rows into dSet. ReadValues then copies each setting into a page field, using a default
' where one is missing, and SetValues puts the fields into the controls. On save, RetrieveValues
' copies the controls back into the fields and WriteValues replaces the stored rows; for clients,
' an update entry is also queued. The page instance is rebuilt on every request, so the config
' type and name travel between requests in hidden fields.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing

''' <summary>
''' Holds a URL with a status flag that starts as True; ToString returns only the URL, so formatting
''' the object as text shows just the address.
''' </summary>
Public Class Url2check
    Private p_url As String = ""
    Private p_StatusUrl As Boolean = True
    Public Property Url() As String
        Get
            Return p_url
        End Get
        Set(ByVal Value As String)
            p_url = Value
        End Set
    End Property
    Public Property StatusUrl() As Boolean
        Get
            Return p_StatusUrl
        End Get
        Set(ByVal Value As Boolean)
            p_StatusUrl = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Url
    End Function

End Class

Public Class Plugins_CheckIMAP4
    Inherits System.Web.UI.Page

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
    ''' These fields carry the settings from ReadValues to SetValues on first load, and from
    ''' RetrieveValues to WriteValues on save; they start empty on every request.
    ''' </summary>
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    Friend dSet As DataSet
    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call, so it
    ''' selects which stored rows this page owns.
    ''' </summary>
    Public _Name As String = "CheckIMAP4"
    '/* default values for properties */
    Public Imap4ServerNameStr As String = "mail.domain.com"
    Public Imap4UserNameStr As String = "user1"
    ''' <summary>
    ''' ReadValues assigns these same defaults again when a setting is missing, so a change here
    ''' must be made there too.
    ''' </summary>
    Public Imap4PasswordStr As String = "password"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading only on the first request keeps postbacks from overwriting what the user typed,
        ' since the controls keep their own state across postbacks.
        If Not IsPostBack Then
            Dim clientHost As String, CheckSTR As String, GroupSTR As String
            Dim configType As String = Request.QueryString("ConfigType"), configname As String
            Dim strPlugin_name As String = Request.QueryString("Pluginname")

            ' The comparison is exact and case-sensitive; any other value, including a missing
            ' one, takes the named-configuration branch.
            If configType = "Clients" Then
                GroupSTR = Request.QueryString("Group")
                clientHost = Request.QueryString("Client")
                strPlugin_name = Request.QueryString("Pluginname")

                ' A client lookup is keyed by group and host, with an empty configuration name.
                dSet = clsPlugins.GetData(configType, strPlugin_name, GroupSTR, clientHost, "")

                DivHostName.Visible = True ' Enable textbox host name
            Else
                configname = Request.QueryString("ConfigName")
                strPlugin_name = Request.QueryString("Pluginname")

                ' The name is kept in a hidden field because btnSave and btnAssignTo run on
                ' postbacks, where this branch does not execute.
                hdnConfigName.Value = configname

                dSet = clsPlugins.GetData(configType, strPlugin_name, "", "", configname)
                DivHostName.Visible = False ' Disable textbox host name

            End If

            hdnConfigType.Value = configType

            ' Put the plugin name on screen
            PluginName.Text = Server.HtmlEncode(strPlugin_name)

            ' Read the default values or if already configured, read the correct values
            ReadValues()

            ' Set values in the form
            SetValues()

        End If
    End Sub

    ''' <summary>
    ''' Order matters: the controls must be copied into the fields before WriteValues stores them.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim ex As Exception = Nothing

        Try
            ' Retreive values from the form
            RetrieveValues()

            ' Write values (overwrite if previous configuration exists)
            WriteValues(hdnConfigType.Value)

            ' Only client settings queue an update, keyed by the host name taken from the text
            ' box.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Color.Green
        Catch ex
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try

    End Sub
    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then ' Assign by Client
            ' PluginName holds HTML-encoded text, so it is decoded back to the raw name before
            ' going into the query string.
            Response.Redirect("~/Config/AssignConfiguration.aspx" & "?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else ' Assign by config name
            Response.Redirect("~/Config/AssignConfiguration.aspx" & "?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If

    End Sub
    ''' <summary>
    ''' Each ReadValue call returns False when the key is absent from dSet, and that setting then
    ''' gets its default. For example, a configuration without CheckSeconds gets 60.
    ''' </summary>
    Public Sub ReadValues()

        Try
            Dim ret As Boolean = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                ret = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                ret = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                ret = False
            End If

            ' Falls back to the Client query value, which is empty for named configurations.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                ret = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                ret = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                ret = False
            End If

            If Not clsPlugins.ReadValue("Imap4ServerNameStr", Imap4ServerNameStr, dSet) Then
                Imap4ServerNameStr = "mail.domain.com"
                ret = False
            End If

            If Not clsPlugins.ReadValue("Imap4UserNameStr", Imap4UserNameStr, dSet) Then
                Imap4UserNameStr = "user1"
                ret = False
            End If

            If Not clsPlugins.ReadValue("Imap4PasswordStr", Imap4PasswordStr, dSet) Then
                Imap4PasswordStr = "password"
                ret = False
            End If

            ' Reached only if no read above threw.
            LoadedParameters = True
        Catch eR As Exception
        End Try

    End Sub
    ''' <summary>
    ''' All prior rows for this host, plugin and type are deleted first, so a setting that is no
    ''' longer written does not survive from an older save. Client rows use an empty configuration
    ''' name.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Try
            ' Write values (overwrite if previous configuration exists)
            ' if there is no previous configuration, there is no problem

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            ' Numbers and booleans are stored as text via CStr, so 60 becomes "60" and True
            ' becomes "True".
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CStr(CheckSeconds), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CStr(CheckEnabled), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", CStr(LoggingEnabled), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", CStr(NotifyEnabled), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", CStr(SMSNotifyEnable), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Imap4ServerNameStr", Imap4ServerNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Imap4UserNameStr", Imap4UserNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Imap4PasswordStr", Imap4PasswordStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch eR As Exception
        End Try
    End Sub

    ' Retrieve values from Form
    Private Function RetrieveValues() As Boolean
        Try
            ' Now the retrieve values
            Hostname = txtHostName.Text
            ' The frequency user control supplies the interval already converted to seconds.
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Imap4ServerNameStr = TxtServerName.Text
            Imap4UserNameStr = TxtUsername.Text
            Imap4PasswordStr = TxtPassword.Text

            Return True

        Catch eR As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds

            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            ' CStr turns a Nothing host name into an empty string for the text box.
            txtHostName.Text = CStr(Hostname)
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TxtServerName.Text = Imap4ServerNameStr
            TxtUsername.Text = Imap4UserNameStr
            ' The password is written as a rendered value attribute rather than through Text.
            TxtPassword.Attributes.Add("Value", Imap4PasswordStr)
        Catch eR As Exception
        End Try
    End Sub
End Class
