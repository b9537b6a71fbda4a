' Edits the stored settings of a SQL Server check plugin, either for one client (ConfigType
' "Clients", keyed by group and client) or for a named configuration. On the first request,
' Page_Load loads a DataSet through clsPlugins.GetData. ReadValues then copies each setting into
' the page fields, using a default where a value cannot be read, and SetValues pushes those fields
' into the controls. On save, RetrieveValues copies the controls back into the fields, and
' WriteValues deletes the old settings and writes each one again. The query string is read for the
' mode and name only on the first request, so hdnConfigType and hdnConfigName carry them across
' postbacks.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Security.Cryptography

Public Class Plugins_CheckMSSQL
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents txtDBServername As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValServerName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RadioWindowAuthentication As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioSQLAuthentication As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtConnectionTimeout As System.Web.UI.WebControls.TextBox
    Protected WithEvents RegExValNumericConnectionTimeout As System.Web.UI.WebControls.RegularExpressionValidator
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

    ' Settings
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    ''' <summary>
    ''' Holds the settings rows loaded in Page_Load. It is filled only on the first request, so
    ''' ReadValues must run in that same request.
    ''' </summary>
    Friend dSet As DataSet

    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call, so the
    ''' saved rows are grouped under it.
    ''' </summary>
    Public _Name As String = "CheckMSSQL"

    ''' <summary>
    ''' These initial values are the same fallbacks that ReadValues assigns when a setting is
    ''' missing.
    ''' </summary>
    Public DatabaseServer As String = "SQLServer"
    Public UseWindowsAuthentication As Boolean = False
    Public ConnectionTimeout As Integer = 15
    Public UserName As String = "User Name"
    Public Password As String = "Password"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks skip this block, so the controls keep their posted values and the mode is read
        ' back from the hidden fields instead.
        If Not IsPostBack Then

            Dim client As String
            Dim configname As String
            Dim configtype As String = Request.QueryString("ConfigType")
            Dim group As String
            Dim pluginname As String = Request.QueryString("Pluginname")
            ' Client mode selects settings by group and client and shows the host name box. Any
            ' other mode selects settings by configuration name, stores that name in hdnConfigName
            ' for saving and redirecting, and hides the box.
            If configtype = "Clients" Then
                group = Request.QueryString("Group")
                client = Request.QueryString("Client")
                pluginname = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(configtype, pluginname, group, client, "")
                DivHostName.Visible = True
            Else
                configname = Request.QueryString("ConfigName")
                pluginname = Request.QueryString("Pluginname")
                hdnConfigName.Value = configname
                dSet = clsPlugins.GetData(configtype, pluginname, "", "", configname)
                DivHostName.Visible = False
            End If
            hdnConfigType.Value = configtype
            Me.PluginName.Text = pluginname
            ' ReadValues must run before SetValues, because SetValues copies the fields that
            ' ReadValues fills.
            Call Me.ReadValues()
            Call Me.SetValues()
        End If
    End Sub

    ''' <summary>
    ''' RetrieveValues runs first so the fields hold the posted values before WriteValues stores
    ''' them. Any exception that reaches this handler is shown in red in statusLabel instead of
    ''' propagating.
    ''' </summary>
    Protected Sub btnSave_Click(sender As Object, e As System.EventArgs) Handles btnSave.Click

        Try
            RetrieveValues()
            WriteValues(hdnConfigType.Value)
            If hdnConfigType.Value = "Clients" Then
                ' Only in client mode is the host name and plugin key passed to
                ' InsertIntoClientUpdate, after the settings are written.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    ''' <summary>
    ''' Sends the user to the assignment page, passing either the client host name or the
    ''' configuration name, depending on the mode kept in hdnConfigType.
    ''' </summary>
    Protected Sub btnAssignTo_Click(sender As Object, e As System.EventArgs) Handles btnAssignTo.Click

        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & PluginName.Text)
        End If

    End Sub

    ''' <summary>
    ''' Each clsPlugins.ReadValue call fills the field passed to it and returns False when the
    ''' setting cannot be read. On False the field gets a default, for example 60 for CheckSeconds
    ''' and 15 for ConnectionTimeout, and AllWorked becomes False.
    ''' </summary>
    Sub ReadValues()
        Dim AllWorked As Boolean

        Try

            AllWorked = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                AllWorked = False
            End If
            ' A missing Hostname falls back to the Client query-string value, which is Nothing
            ' when that parameter is absent, as in configuration mode.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                AllWorked = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                AllWorked = False
            End If

            If Not clsPlugins.ReadValue("DatabaseServer", DatabaseServer, dSet) Then
                DatabaseServer = "SQLServer"
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("UseWindowsAuthentication", UseWindowsAuthentication, dSet) Then
                UseWindowsAuthentication = False
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("ConnectionTimeout", ConnectionTimeout, dSet) Then
                ConnectionTimeout = 15
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("UserName", UserName, dSet) Then
                UserName = "User Name"
                AllWorked = False
            End If
            If Not clsPlugins.ReadValue("Password", Password, dSet) Then
                Password = "Password"
                AllWorked = False
            End If
            ' Reached only if no read throws. An exception skips the remaining reads, leaves those
            ' fields at their current values and is discarded.
            LoadedParameters = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the stored rows for this host, plugin key and mode, then writes all eleven settings
    ''' again, so the stored set is replaced rather than merged. The last argument is the
    ''' configuration name, or an empty string in client mode.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Try

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "DatabaseServer", DatabaseServer, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "UseWindowsAuthentication", UseWindowsAuthentication, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ConnectionTimeout", ConnectionTimeout, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "UserName", UserName, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Password", Password, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the posted control values into the fields. CheckSeconds comes from the frequency user
    ''' control rather than a text box.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try

            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked

            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            DatabaseServer = txtDBServername.Text
            ' A non-numeric timeout is stored as 0. For example, "30" gives 30, while "abc" or an
            ' empty box gives 0.
            ConnectionTimeout = If(IsNumeric(txtConnectionTimeout.Text), CInt(txtConnectionTimeout.Text), 0)

            ' Windows authentication clears both credentials. With SQL authentication, an empty
            ' password box means keep the saved password, which ReadStoredPassword fetches because
            ' SetValues never puts the password back into the box.
            If RadioWindowAuthentication.Checked Then
                UseWindowsAuthentication = True
                UserName = ""
                Password = ""
            Else
                UseWindowsAuthentication = False
                UserName = txtUserName.Text
                Password = txtPassword.Text
                If String.IsNullOrEmpty(Password) Then
                    Password = ReadStoredPassword()
                End If
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reloads the settings with the same keys Page_Load used, taking group and client from the
    ''' current query string in client mode. Returns the stored Password, or an empty string when it
    ''' cannot be read.
    ''' </summary>
    Private Function ReadStoredPassword() As String
        Dim stored As String = ""
        Dim storedSet As DataSet
        If hdnConfigType.Value = "Clients" Then
            storedSet = clsPlugins.GetData(hdnConfigType.Value, Me.PluginName.Text, Request.QueryString("Group"), Request.QueryString("Client"), "")
        Else
            storedSet = clsPlugins.GetData(hdnConfigType.Value, Me.PluginName.Text, "", "", hdnConfigName.Value)
        End If
        If clsPlugins.ReadValue("Password", stored, storedSet) Then
            Return stored
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Fills the controls from the fields, with ConnectionTimeout converted implicitly to text for
    ''' its box.
    ''' </summary>
    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            txtDBServername.Text = DatabaseServer
            txtConnectionTimeout.Text = ConnectionTimeout
            txtUserName.Text = UserName
            ' Removing the Value attribute renders the password box empty, so the stored password
            ' is not sent back to the browser.
            txtPassword.Attributes.Remove("Value")
            If UseWindowsAuthentication = True Then
                RadioWindowAuthentication.Checked = True
            Else
                RadioSQLAuthentication.Checked = True
            End If
            ' Both radio buttons call a client-side OnChange function with 'Window' or 'SQL' when
            ' clicked, so the page script can react to the chosen mode.
            RadioWindowAuthentication.Attributes.Add("onClick", "OnChange('Window')")
            RadioSQLAuthentication.Attributes.Add("onClick", "OnChange('SQL')")

        Catch ex As Exception
        End Try
    End Sub

End Class
