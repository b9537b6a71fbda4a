' Shows and saves the settings of an Oracle check plugin, either for one client host or for a
' named configuration. On the first GET, Page_Load reads the query string, loads a DataSet through
' clsPlugins.GetData, copies its values into the page fields with ReadValues and then into the
' controls with SetValues. On Save, RetrieveValues copies the controls back into the fields and
' WriteValues stores them. The hidden fields carry the configuration type and name from the first
' request to the postback handlers.
Option Strict Off
Imports System.Data
Imports System.Globalization

Public Class Plugins_CheckOracle
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents PluginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents txtDBServername As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValServerName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtUserName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValDBUsername As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldValDBPassword As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents UcFrequency1 As Global.UserControls_ucFrequency
    Protected WithEvents CheckBox1 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox2 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox4 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSMSNotify As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AjaxPanelSave As Global.Telerik.WebControls.RadAjaxPanel
    Protected WithEvents hdnConfigType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

#Region " Implementation of ASPPlugin "
    ''' <summary>
    ''' These fields hold one configuration for a single request only. ReadValues fills them from
    ''' dSet on first load and RetrieveValues fills them from the controls on save, so they start
    ''' from their initial values on every postback.
    ''' </summary>
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Only filled on the initial GET, so the postback handlers never read it.
    ''' </summary>
    Friend dSet As DataSet

    ''' <summary>
    ''' Plugin key passed to DeleteValue, WriteValue and InsertIntoClientUpdate, so every stored row
    ''' for this page is tagged with it.
    ''' </summary>
    Public _Name As String = "CheckOracle"
    ' Specific Properties 
    Public DatabaseServer As String = "OracleServer"
    Public UserName As String = "User Name"
    Public Password As String = "Password"
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not IsPostBack Then

            ' ConfigType chooses the lookup: "Clients" fetches by group and client, and any other
            ' value, including a missing one, fetches by configuration name.
            Dim strConfigType As String = Request.QueryString("ConfigType")
            Dim strClientName As String
            Dim strGroupName As String
            Dim strConfigName As String
            Dim strPlugin As String = Request.QueryString("Pluginname")

            ' For example, ?ConfigType=Clients&Group=G&Client=H&Pluginname=P calls
            ' GetData("Clients", "P", "G", "H", "") and shows the host name box.
            If strConfigType = "Clients" Then
                strGroupName = Request.QueryString("Group")
                strClientName = Request.QueryString("Client")
                strPlugin = Request.QueryString("Pluginname")

                dSet = clsPlugins.GetData(strConfigType, strPlugin, strGroupName, strClientName, "")
                DivHostName.Visible = True

            Else
                strConfigName = Request.QueryString("ConfigName")
                strPlugin = Request.QueryString("Pluginname")
                ' The name is kept in a hidden field because these locals are gone by the time
                ' Save or Assign posts back.
                hdnConfigName.Value = strConfigName
                dSet = clsPlugins.GetData(strConfigType, strPlugin, "", "", strConfigName)
                DivHostName.Visible = False

            End If

            ' Postback handlers branch on this hidden value rather than on the query string.
            hdnConfigType.Value = strConfigType
            PluginName.Text = strPlugin
            ' ReadValues must run before SetValues, since SetValues only copies the fields into
            ' the controls.
            ReadValues()
            SetValues()


        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Must run before WriteValues: on a postback the fields hold only their initial values
            ' until the controls are copied into them.
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            ' Only client configurations call InsertIntoClientUpdate, using the host name taken
            ' from the text box.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green

        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        ' Client configurations pass the host text box as ClientName, and named ones pass the
        ' stored ConfigName, along with the plugin name shown in the label.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & PluginName.Text)

        End If
    End Sub

#Region " ReadWriteValues and Set/Get Methods "
    ''' <summary>
    ''' Looks up each key in dSet through clsPlugins.ReadValue. When a lookup returns False, the
    ''' field is set to a fallback and isOK is cleared. LoadedParameters becomes True only if no
    ''' exception stops the method part way.
    ''' </summary>
    Sub ReadValues()
        Dim isOK As Boolean
        Try
            isOK = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                isOK = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                isOK = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                isOK = False
            End If

            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' With no stored Hostname, the Client query value is used, which is absent for
                ' named configurations.
                Hostname = Request.QueryString("Client")
                isOK = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                isOK = False
            End If

            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                isOK = False
            End If


            ' The stored key is DBServerName, though the field is DatabaseServer; WriteValues uses
            ' the same key.
            If Not clsPlugins.ReadValue("DBServerName", DatabaseServer, dSet) Then
                DatabaseServer = "Oracle Server"
                isOK = False
            End If

            If Not clsPlugins.ReadValue("UserName", UserName, dSet) Then
                UserName = "User Name"
                isOK = False
            End If

            If Not clsPlugins.ReadValue("Password", Password, dSet) Then
                Password = "Password"
                isOK = False
            End If

            LoadedParameters = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the nine fields as separate keys under Hostname and _Name. The configuration name
    ''' argument is empty for "Clients" and the hidden ConfigName otherwise. For example, a named
    ''' configuration "Prod" writes each key with ConfigType and "Prod". If any call throws, the
    ''' exception is caught and the keys after it are not written.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try
            ' DeleteValue runs before the writes, with the same host, plugin, type and name
            ' arguments the writes use.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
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
    ''' Returns True when every control value is copied and False if any step throws. Control values
    ''' are taken as entered, with no trimming or checks.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text
            ' The frequency user control supplies the interval in seconds, the same unit SetValues
            ' gives back to it.
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            DatabaseServer = txtDBServername.Text
            UserName = txtUserName.Text
            Password = txtPassword.Text
            RetrieveValues = True
        Catch ex As Exception
            RetrieveValues = False
        End Try

    End Function

    ''' <summary>
    ''' Mirror of RetrieveValues: it puts each field into the control that RetrieveValues later
    ''' reads, so a value round-trips through one load and one save.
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
            ' The password goes into the value attribute of the text box instead of its Text
            ' property.
            txtPassword.Attributes.Add("Value", Password)

        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
