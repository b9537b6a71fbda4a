' Lets a user view, edit, test and save e-mail notification settings, either for one client (group
' and client from the query string) or for a named configuration. On first load the query string
' picks what to load into EmailNotifObj, and SET_EMailNotificationValues copies its parameters
' into the form. On postback the button handlers call GET_EMailNotificationValues to copy the form
' back into the object before saving or sending a test. Hidden fields keep the config type, config
' name and host name between requests, because the page and its EMail object are created anew for
' each request.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Drawing

Partial Class Notifications_Email
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Plugin name passed to LoadData, SaveParameters, InsertIntoClientUpdate and the assignment
    ''' redirect.
    ''' </summary>
    Friend _Name As String = "NotificationEMail"
    ''' <summary>
    ''' Built fresh with each request. On postbacks LoadData is not called, so the object only holds
    ''' what GET_EMailNotificationValues copies from the controls.
    ''' </summary>
    Friend EmailNotifObj As New NotifClasses.EMail
    Friend myDTFI As DateTimeFormatInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim configType As String, configName As String
            configType = Request.QueryString("ConfigType")
            Dim grp As String, hst As String
            Dim notificationName As String = Request.QueryString("NotificationName")
            grp = ""
            hst = ""
            configName = ""

            ' "Clients" settings are keyed by group and client. Every other type is keyed by
            ' ConfigName, which is stored in hdnConfigName only in that branch.
            If configType = "Clients" Then
                grp = Request.QueryString("Group")
                hst = Request.QueryString("Client")
                EmailNotifObj.LoadData(configType, _Name, grp, hst, "")
            Else
                configName = Request.QueryString("ConfigName")
                hdnConfigName.Value = configName
                EmailNotifObj.LoadData(configType, _Name, "", "", configName)
            End If

            hdnConfigType.Value = configType
            PluginName.Text = notificationName
            ' Stays empty for non-client types. Save and the assignment redirect read it back on
            ' postback.
            txtHostName.Value = hst
            SET_EMailNotificationValues()

        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            Dim res As Boolean

            GET_EMailNotificationValues()

            ' For "Clients" the config name is sent empty. For other types the host name is
            ' already empty from Page_Load, so exactly one key is filled.
            res = EmailNotifObj.SaveParameters(txtHostName.Value, _Name, hdnConfigType.Value, IIf(hdnConfigType.Value = "Clients", "", hdnConfigName.Value))

            If res Then
                ' Runs only after a successful save and only for client settings.
                If hdnConfigType.Value = "Clients" Then
                    'Special update to InsertData - who's the first can be different
                    clsPlugins.InsertIntoClientUpdate(txtHostName.Value, _Name)
                End If
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Color.Green
            Else
                statusLabel.Text = "Error while saving parameters !"
                statusLabel.ForeColor = Color.Red
            End If
        Catch ex As Exception
            ' Any exception from reading the form, saving or the client update ends up here and
            ' shows its message.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim result As Boolean
        ' Tests with the values currently in the form, so unsaved edits can be tried without
        ' storing them.
        GET_EMailNotificationValues()
        result = EmailNotifObj.Notify("PelveNia Notification", "Test message generated at: " & Now.ToString)
        If result Then
            statusLabel.Text = "E-Mail Notification Test Completed Succesfully !"
        Else
            statusLabel.Text = "E-Mail Notification Test Failed !"
        End If
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click
        ' Sends the same identifying values that were used when loading: the client name for
        ' "Clients", otherwise the config name.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString)
        End If
    End Sub

    Private Sub SET_EMailNotificationValues()
        ' If ReadParameters returns False, default parameters are loaded so the form still gets
        ' values.
        If Not EmailNotifObj.ReadParameters Then
            EmailNotifObj.LoadDefaultParameters()
        End If

        TxtFrom.Text = EmailNotifObj.SenderAddress
        TxtFromName.Text = EmailNotifObj.SenderName
        TxtTo.Text = EmailNotifObj.ReceiverAddress
        TxtSMTPServer.Text = EmailNotifObj.SMTPServer
        SMTPAuthentication.Checked = EmailNotifObj.SMTPAuthenticated
        ' The credential fields are only enabled here. After that, the OnChange script attached
        ' below toggles them on the client when the checkbox is clicked.
        If SMTPAuthentication.Checked Then
            SMTPUsername.Enabled = True
            SMTPPassword.Enabled = True
        End If
        SMTPUsername.Text = EmailNotifObj.AuthUsername

        SMTPPassword.Attributes.Add("Value", EmailNotifObj.AuthPassword)
        EMailNotificationEnabled.Checked = EmailNotifObj.Enabled

        SMTPAuthentication.Attributes.Add("onClick", "OnChange(this)")
    End Sub

    Private Sub GET_EMailNotificationValues()
        EmailNotifObj.Enabled = EMailNotificationEnabled.Checked
        EmailNotifObj.SMTPServer = TxtSMTPServer.Text
        EmailNotifObj.SMTPAuthenticated = SMTPAuthentication.Checked
        ' When authentication is off, the object's username and password are not set from the
        ' form.
        If EmailNotifObj.SMTPAuthenticated Then
            EmailNotifObj.AuthUsername = SMTPUsername.Text
            EmailNotifObj.AuthPassword = SMTPPassword.Text
        End If
        EmailNotifObj.ReceiverAddress = TxtTo.Text
        EmailNotifObj.SenderName = TxtFromName.Text
        EmailNotifObj.SenderAddress = TxtFrom.Text
    End Sub

End Class
