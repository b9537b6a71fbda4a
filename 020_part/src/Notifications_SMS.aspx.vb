' Edits the SMS notification settings for either one client or a named configuration. On first
' load it reads ConfigType and related query values, passes them to the notification object's
' LoadData, stores the scope in hidden fields, and then fills the form from saved or default
' parameters. Postbacks use those hidden fields: Save copies the form into the object before
' calling SaveParameters, Test sends a message with the current textbox values, and Assign
' redirects with either the client or the configuration name.
Imports System.Web.UI.WebControls

Partial Class Notifications_SMS
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The same key is passed to LoadData, SaveParameters, InsertIntoClientUpdate and the Assign
    ''' redirect.
    ''' </summary>
    Friend _Name As String = "NotificationSMS"     ' Define Notif Name
    ''' <summary>
    ''' ASP.NET builds a new page for each request, so this object is new on every postback and
    ''' LoadData has run on it only on the first load.
    ''' </summary>
    Friend SMSNotifObj As New NotifClasses.SMS             ' Define project Object

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If IsPostBack = False Then

            Dim type As String = Request.QueryString("ConfigType")
            Dim Notif_Name As String = Request.QueryString("NotificationName")
            Dim group As String = ""
            Dim client As String = ""
            Dim configname As String = ""

            ' Only the exact value "Clients" selects client scope. Any other value, including a
            ' missing ConfigType (Nothing), takes the named-configuration branch.
            If type = "Clients" Then
                group = Request.QueryString("Group")
                client = Request.QueryString("Client")
                SMSNotifObj.LoadData(type, _Name, group, client, "")
            Else
                configname = Request.QueryString("ConfigName")
                hdnConfigName.Value = configname
                'LOAD DATA FROM DB
                SMSNotifObj.LoadData(type, _Name, "", "", configname)
            End If

            ' The hidden fields carry the scope to later postbacks, because the object is not
            ' reloaded then.
            hdnConfigType.Value = type


            ' The query-string name is HTML-encoded before it is shown in the label.
            PluginName.Text = Server.HtmlEncode(Notif_Name)
            txtHostName.Value = client

            SET_SMSNotificationValues()


        End If

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            GET_SMSNotificationValues()


            ' Client scope passes "" as the configuration name. Named scope passes "" as the host,
            ' because txtHostName was set from the empty client value, e.g. ("",
            ' "NotificationSMS", "Default", "Default").
            Dim rval As Boolean = SMSNotifObj.SaveParameters(txtHostName.Value, _Name, hdnConfigType.Value, IIf(hdnConfigType.Value = "Clients", "", hdnConfigName.Value))
            If rval = True Then
                If hdnConfigType.Value = "Clients" Then
                    ' A client update is recorded only for client-scoped saves that succeed.
                    clsPlugins.InsertIntoClientUpdate(txtHostName.Value, _Name)
                End If
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                statusLabel.Text = "Error while saving parameters !"
                statusLabel.ForeColor = Drawing.Color.Red
            End If

        Catch ex As Exception
            ' An exception from copying or saving is shown as the status text instead of the fixed
            ' error message.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnTestSMS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTestSMS.Click

        ' The textbox values are used directly, so unsaved edits can be tested. Whatever Notify
        ' returns replaces the status label.
        statusLabel.Text = SMSNotifObj.Notify(SMSNotificationUserName.Text, SMSNotificationPassword.Text, SMSNotificationAPIID.Text, SMSNotificationReceiver.Text, "Test Message From PelveNia")

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString)
        End If
    End Sub


#Region "Template Functions"

    Private Sub SET_SMSNotificationValues()

        ' Defaults are loaded when ReadParameters returns False.
        If Not SMSNotifObj.ReadParameters() Then
            SMSNotifObj.LoadDefaultParameters()
        End If

        Me.SMSNotificationEnabled.Checked = SMSNotifObj.SMSEnabled
        Me.SMSNotificationUserName.Text = SMSNotifObj.SMSUsername
        Me.SMSNotificationPassword.Attributes.Add("value", SMSNotifObj.SMSPassword)
        Me.SMSNotificationAPIID.Text = SMSNotifObj.SMSAPIID
        Me.SMSNotificationReceiver.Text = SMSNotifObj.SMSRecieverNumber

    End Sub

    ''' <summary>
    ''' Must run before SaveParameters so that the object holds the posted form values.
    ''' </summary>
    Private Sub GET_SMSNotificationValues()
        SMSNotifObj.SMSEnabled = SMSNotificationEnabled.Checked
        SMSNotifObj.SMSUsername = SMSNotificationUserName.Text
        SMSNotifObj.SMSPassword = SMSNotificationPassword.Text
        SMSNotifObj.SMSAPIID = SMSNotificationAPIID.Text
        SMSNotifObj.SMSRecieverNumber = SMSNotificationReceiver.Text
    End Sub

#End Region 

End Class
