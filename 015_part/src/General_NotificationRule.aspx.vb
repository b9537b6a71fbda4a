' Edits one notification rule setting (a rule choice of "1", "2" or "3", a timeout and a logging
' file) for either a single client or a named configuration. On the first request, Page_Load reads
' the query string, loads stored data into the process engine and copies the configuration type,
' name and client into hidden fields. SET_NotificationRulesValues then fills the controls. On
' Save, GET_NotificationRulesValues copies the controls back into the engine before SaveParameters
' runs, using the context kept in the hidden fields. Assign redirects to the assignment page with
' that same context.
Imports Telerik.WebControls
Imports Created.Plugins
Imports System.Drawing
Imports System.Security.Cryptography
Imports Created


Public Class General_NotificationRule
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Plugin name passed as the same key to LoadData, SaveParameters, InsertIntoClientUpdate and
    ''' the assignment redirect.
    ''' </summary>
    Friend _Name As String = "NotificationRules"
    ''' <summary>
    ''' Created anew for every request, so only the hidden fields and controls carry the context
    ''' from the first load to a postback.
    ''' </summary>
    Friend NotifProcEngObj As New NotifClasses.ProcessEngine


#Region " Web Form Designer Generated Code "

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents RadioButton43 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton44 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton45 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents ComboBox1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LogFileNotification As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AjaxPanelSave As Telerik.WebControls.RadAjaxPanel
    Protected WithEvents hdnConfigType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtHostName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Telerik.WebControls.AjaxLoadingPanel

#End Region

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not IsPostBack Then

            Dim _configType As String = Request.QueryString("ConfigType")
            Dim _groupName As String = ""
            Dim _configName As String = ""
            Dim _clientName As String = ""

            ' Client settings are keyed by group and client, and any other type by configuration
            ' name; the argument that does not apply is passed as an empty string.
            If _configType = "Clients" Then

                _groupName = Request.QueryString("Group")
                _clientName = Request.QueryString("Client")

                NotifProcEngObj.LoadData(_configType, _Name, _groupName, _clientName, "")

            Else

                _configName = Request.QueryString("ConfigName")

                hdnConfigName.Value = _configName

                NotifProcEngObj.LoadData(_configType, _Name, "", "", _configName)

            End If

            hdnConfigType.Value = _configType
            ' Left empty for non-client types, because _clientName is only assigned in the Clients
            ' branch.
            txtHostName.Value = _clientName

            SET_NotificationRulesValues()

        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            GET_NotificationRulesValues()

            ' LoadData is not run again on postback, so the context comes from the hidden fields.
            ' For "Clients" an empty configuration name is sent, mirroring the first load;
            ' otherwise the stored name is sent.
            If NotifProcEngObj.SaveParameters(txtHostName.Value, _Name, hdnConfigType.Value, IIf(hdnConfigType.Value = "Clients", "", hdnConfigName.Value)) Then

                'Alerting CONFIGURATION UPDATE
                If hdnConfigType.Value = "Clients" Then
                    ' Queues a client update only after a successful save, and only for
                    ' client-level configurations.
                    clsPlugins.InsertIntoClientUpdate(txtHostName.Value, _Name)
                End If

                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Color.Green
            Else
                statusLabel.Text = "Error while saving parameters !"
                statusLabel.ForeColor = Color.Red
            End If
        Catch ex As Exception
            ' Any failure while reading or saving is shown to the user as the exception message,
            ' not rethrown.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        ' Clients are identified to the assignment page by ClientName, and other types by
        ' ConfigName.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & _
                          "&ClientName=" & txtHostName.Value.ToString & _
                          "&Pluginname=" & _Name.ToString())
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & _
                              "&ConfigName=" & hdnConfigName.Value.ToString & _
                              "&Pluginname=" & _Name.ToString())
        End If

    End Sub

    Private Sub SET_NotificationRulesValues()

        ' A false result from ReadParameters means nothing usable was read, so engine defaults are
        ' used instead.
        If NotifProcEngObj.ReadParameters() = False Then
            NotifProcEngObj.LoadDefaultParameters()
        End If

        ' An unrecognised rule value checks the third button, as "3" does, but only "3" also
        ' enables the timeout list.
        Select Case NotifProcEngObj.Rule
            Case "1"
                RadioButton43.Checked = True
            Case "2"
                RadioButton44.Checked = True
            Case "3"
                RadioButton45.Checked = True
                ComboBox1.Enabled = True
            Case Else
                RadioButton45.Checked = True
        End Select

        ComboBox1.Text = NotifProcEngObj.TimeOut
        LogFileNotification.Text = NotifProcEngObj.LoggingFile

        'RadioButton43
        RadioButton43.Attributes.Add("onClick", "OnChange('Disable')")
        'RadioButton44
        RadioButton44.Attributes.Add("onClick", "OnChange('Disable')")
        'RadioButton45
        RadioButton45.Attributes.Add("onClick", "OnChange('Enable')")

    End Sub

    Private Sub GET_NotificationRulesValues()
        ' The checks run in order, so if more than one button were checked the last one wins; if
        ' none is checked, Rule is not set here.
        If RadioButton43.Checked Then
            NotifProcEngObj.Rule = "1"
        End If
        If RadioButton44.Checked Then
            NotifProcEngObj.Rule = "2"
        End If
        If RadioButton45.Checked Then
            NotifProcEngObj.Rule = "3"
        End If

        ' The timeout is stored exactly as the list's text, with no conversion or range check.
        NotifProcEngObj.TimeOut = ComboBox1.Text
        NotifProcEngObj.LoggingFile = LogFileNotification.Text
    End Sub

End Class
