' A web page for editing the settings of a page-fault check, stored either for one client host or
' under a named configuration. On the first request it reads the query string to choose the mode
' and fetches the stored rows into dSet through clsPlugins.GetData. ReadValues copies each setting
' into the page fields, using a default for any it cannot read, and SetValues puts them on the
' controls. On save, RetrieveValues copies the controls back into the same fields and WriteValues
' deletes and rewrites the settings. The hidden fields carry the mode and configuration name
' across postbacks, because the page fields are rebuilt on every request.
Imports System.Drawing

Public Class Plugins_CheckPageFaults
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents txtCriticalThreshold As System.Web.UI.WebControls.TextBox
    Protected WithEvents reqValCritical As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegExValNumericCritical As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents txtWarningThreshold As System.Web.UI.WebControls.TextBox
    Protected WithEvents reqValWarning As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegExValNumericWarning As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents compVal As System.Web.UI.WebControls.CompareValidator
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

    Friend Hostname As String     'Host Name
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As DataSet
    Public _Name As String = "CheckPageFaults"
    ''' <summary>
    ''' These starting values match the fallbacks in ReadValues. On a postback they are still in
    ''' place when RetrieveValues keeps a field whose text box is not numeric.
    ''' </summary>
    Public CheckWarningThreshold As Double = 45000
    Public CheckErrorThreshold As Double = 55000
    Public PFValues As Double = 0

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Loading and binding happen only on the first request. Postbacks rely on the controls' own
    ''' state and on the hidden fields set here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim Client As String
            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Pluginname As String = Request.QueryString("Pluginname")
            ' "Clients" selects rows keyed by Group and Client and shows the host name box. Any
            ' other value, including a missing one, loads by ConfigName and stores that name for
            ' later saves.
            If ConfigType = "Clients" Then
                Dim Group As String = Request.QueryString("Group")
                Client = Request.QueryString("Client")
                Pluginname = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, Pluginname, Group, Client, "")
                DivHostName.Visible = True
            Else
                Dim ConfigurationName As String = Request.QueryString("ConfigName")
                Pluginname = Request.QueryString("Pluginname")
                hdnConfigName.Value = ConfigurationName
                dSet = clsPlugins.GetData(ConfigType, Pluginname, "", "", ConfigurationName)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = ConfigType
            ' The name is HTML-encoded for display, and btnAssignTo_Click decodes it again before
            ' putting it in the redirect URL.
            Me.PluginName.Text = Server.HtmlEncode(Pluginname)
            ' ReadValues must run before SetValues, or the controls would show the declared
            ' defaults instead of the stored values.
            ReadValues()
            SetValues()
        End If
    End Sub
    ''' <summary>
    ''' On a postback the fields start from their declared values, so RetrieveValues has to fill
    ''' them from the controls before WriteValues saves them. An exception raised here shows its
    ''' message in red instead of the success text. WriteValues catches its own errors, so those do
    ''' not reach this handler.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            'Retrieve values from text boxes and checkboxes .. and set variables
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            If hdnConfigType.Value = "Clients" Then
                ' Only client configurations are also recorded through InsertIntoClientUpdate,
                ' keyed by host name and check name.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Color.Green
        Catch excp As Exception
            statusLabel.Text = excp.Message
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub
    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' In client mode the current host name box text is passed as ClientName. In the other
            ' mode the saved configuration name is passed instead.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub
    ''' <summary>
    ''' For each setting, a False result from clsPlugins.ReadValue gives that field a default: 60
    ''' seconds, switches off, thresholds 45000 and 55000. An exception ends reading and leaves the
    ''' later fields at their declared values.
    ''' </summary>
    Sub ReadValues()
        Try
            Dim AllValuesAreSet As Boolean = True
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                AllValuesAreSet = False
            End If

            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' With no stored host name, the Client query value is used. In configuration mode
                ' that value is usually absent.
                Hostname = Request.QueryString("Client")
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("CheckWarningThreshold", CheckWarningThreshold, dSet) Then
                CheckWarningThreshold = 45000
                AllValuesAreSet = False
            End If
            If Not clsPlugins.ReadValue("CheckErrorThreshold", CheckErrorThreshold, dSet) Then
                CheckErrorThreshold = 55000
                AllValuesAreSet = False
            End If
            LoadedParameters = True
        Catch excp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The stored settings are deleted before the eight values are written again, so the save
    ''' replaces the old set instead of adding to it. The configuration name is empty for clients
    ''' and taken from the hidden field otherwise. An exception stops the remaining writes and is
    ''' not passed to the caller.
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
            clsPlugins.WriteValue(Hostname, _Name, "CheckWarningThreshold", CheckWarningThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckErrorThreshold", CheckErrorThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
        Catch excp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This copies every control back into the page fields, the reverse of SetValues. It returns
    ''' False only if a copy throws.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            ' IIf evaluates both branches. The numeric text is converted implicitly to Double, so
            ' "50000" gives 50000. Text such as "abc" keeps the current value, which on a postback
            ' is the declared 45000.
            CheckWarningThreshold = IIf(IsNumeric(txtWarningThreshold.Text), (txtWarningThreshold.Text), CheckWarningThreshold)
            CheckErrorThreshold = IIf(IsNumeric(txtCriticalThreshold.Text), (txtCriticalThreshold.Text), CheckErrorThreshold)
            Return True
        Catch excp As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' This pushes the fields onto the controls after ReadValues. Any exception is ignored, so
    ''' controls after the failing one keep their markup values.
    ''' </summary>
    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            ' The Double thresholds are converted implicitly to text, so 45000 shows as "45000"
            ' for the validators to check.
            txtWarningThreshold.Text = CheckWarningThreshold
            txtCriticalThreshold.Text = CheckErrorThreshold
        Catch excp As Exception
        End Try
    End Sub

End Class
