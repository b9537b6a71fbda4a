' Lets a user view and edit the stored settings of the CheckMySQL plugin, either for one client
' host or for a named configuration. On the first request, Page_Load reads the query string and
' fetches the stored rows into dSet through clsPlugins.GetData. ReadValues then copies those rows
' into the page fields, filling in defaults, and SetValues pushes the fields into the controls. On
' save, RetrieveValues copies the controls back into the fields, and WriteValues deletes and
' rewrites every key. The hidden fields carry the config type and name across postbacks, because
' page instance fields are rebuilt on each request.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class Plugins_CheckMySQL
    Inherits System.Web.UI.Page

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtDBServername As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValServerName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValDBUsername As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValDBPassword As System.Web.UI.WebControls.RequiredFieldValidator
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
    ''' Plugin key passed to every delete, write and client-update call, so all stored rows for this
    ''' page are grouped under it.
    ''' </summary>
    Public _Name As String = "CheckMySQL"

    ''' <summary>
    ''' These initial values are replaced by ReadValues on first load and by RetrieveValues on save.
    ''' Note that ReadValues falls back to "MySQL Server" with a space, not this value.
    ''' </summary>
    Public DatabaseServer As String = "MySQLServer"
    Public UserName As String = "User Name"
    Public Password As String = "Password"
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Filled only on the first, non-postback request, so it is Nothing during button postbacks and
    ''' ReadValues must not run then.
    ''' </summary>
    Friend dSet As DataSet


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Loading only on the first request keeps postbacks from overwriting what the user typed
        ' into the controls.
        If Not (IsPostBack) Then

            Dim configType As String
            Dim configName As String
            Dim groupname As String
            Dim clientName As String
            Dim selectedPluginName As String

            configType = Request.QueryString("ConfigType")
            selectedPluginName = Request.QueryString("Pluginname")
            ' "Clients" selects per-host settings keyed by Group and Client, and any other or
            ' missing ConfigType uses ConfigName. For example,
            ' ?ConfigType=Clients&Group=G&Client=H leads to GetData("Clients", plugin, "G", "H",
            ' "").
            If configType = "Clients" Then
                groupname = Request.QueryString("Group")
                clientName = Request.QueryString("Client")
                selectedPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(configType, selectedPluginName, groupname, clientName, "")
                DivHostName.Visible = True
            Else
                configName = Request.QueryString("ConfigName")
                selectedPluginName = Request.QueryString("Pluginname")
                ' Kept in a hidden field so that WriteValues and btnAssignTo_Click can rebuild the
                ' named scope on postback.
                hdnConfigName.Value = configName
                dSet = clsPlugins.GetData(configType, selectedPluginName, "", "", configName)
                DivHostName.Visible = False
            End If
            hdnConfigType.Value = configType
            PluginName.Text = selectedPluginName

            ' Order matters: ReadValues fills the fields from dSet before SetValues copies those
            ' fields into the controls.
            ReadValues()
            SetValues()
        End If
    End Sub

#Region "Buttons"
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        Try
            ' Must run before WriteValues, which writes the fields. On a postback those fields
            ' hold only their initializers until they are copied from the controls here.
            Call RetrieveValues()
            WriteValues(hdnConfigType.Value)
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If
            ' Exceptions inside RetrieveValues and WriteValues are caught within them, so this
            ' handler reports failures from InsertIntoClientUpdate or the steps around it.
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' Client scope identifies the target by the host name box, while named scope uses the
            ' configuration name kept in the hidden field.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ClientName=" + txtHostName.Text + "&Pluginname=" + PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ConfigName=" + hdnConfigName.Value + "&Pluginname=" + PluginName.Text)
        End If
    End Sub
#End Region

#Region "Saving and retrieving values"
    ''' <summary>
    ''' Each key is looked up in dSet through clsPlugins.ReadValue. When that call returns False,
    ''' the field gets a default instead; for example, a missing CheckSeconds gives 60.
    ''' LoadedParameters becomes True only if every lookup runs without throwing.
    ''' </summary>
    Sub ReadValues()
        Try
            Dim optionSet As Boolean
            optionSet = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                optionSet = False
            End If
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                optionSet = False
            End If

            ' The fallback is the Client query value, which Page_Load reads only for client scope.
            ' For a named configuration with no stored Hostname, the field takes whatever Client
            ' the URL carries, possibly Nothing.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("DBServerName", DatabaseServer, dSet) Then
                DatabaseServer = "MySQL Server"
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("UserName", UserName, dSet) Then
                UserName = "User Name"
                optionSet = False
            End If

            If Not clsPlugins.ReadValue("Password", Password, dSet) Then
                Password = "Password"
                optionSet = False
            End If

            LoadedParameters = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' First deletes every stored row for this host, plugin and scope, then writes the nine keys.
    ''' This way the stored set matches exactly what is written. The last argument is "" for client
    ''' scope and the hidden config name otherwise. If any call throws, the later writes are skipped
    ''' and the catch hides it, while the delete has already happened.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)

        Try
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            'Write the value
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' Hostname serves both as the scope key of each row and as a stored value, so changing
            ' the host box moves where the settings are saved.
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "DBServerName", DatabaseServer, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "UserName", UserName, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Password", Password, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of SetValues with the same control-to-field pairs: CheckBox1 to CheckEnabled,
    ''' CheckBox2 to LoggingEnabled, CheckBox4 to NotifyEnabled. Any new setting needs a line here,
    ''' in SetValues, ReadValues and WriteValues.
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
            UserName = txtUserName.Text
            ' Reads the posted text, which comes from the value attribute that SetValues rendered
            ' unless the user changed it.
            Password = txtPassword.Text
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs only on first load, after ReadValues, and its errors are swallowed so a partly filled
    ''' form still renders.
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
            txtUserName.Text = UserName
            ' The password goes in through the rendered value attribute instead of the Text
            ' property, so the stored password appears in the page markup.
            txtPassword.Attributes.Add("Value", Password)

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
