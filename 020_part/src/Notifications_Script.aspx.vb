' Edits the settings of a script notification, which are a script path, its arguments and an
' enabled flag, for one client or a named configuration. On first load it gets the scope from the
' query string, calls LoadData, keeps the scope in hidden fields, and fills the form from stored
' or default parameters. On Save the form values are copied into the object and written with the
' scope held in the hidden fields. Assign redirects to the assignment page for that same scope.
Imports System.Web.UI.WebControls

Partial Class Notifications_Script
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Used as the plugin name in every load, save, client-update and redirect call.
    ''' </summary>
    Friend _Name As String = "NotificationScript"     ' Define Notif Name
    ''' <summary>
    ''' This object is recreated on every request, so the save path depends on the hidden fields
    ''' rather than on state from LoadData.
    ''' </summary>
    Friend ScriptNotifObj As New NotifClasses.Script             ' Define project Object

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If IsPostBack = False Then

            Dim type As String = Request.QueryString("ConfigType")
            Dim Notif_Name As String = Request.QueryString("NotificationName")
            Dim group As String = ""
            Dim client As String = ""
            Dim configname As String = ""

            ' Any ConfigType other than "Clients" is treated as a named configuration, and
            ' ConfigName is kept in hdnConfigName for later saves.
            If type = "Clients" Then
                group = Request.QueryString("Group")
                client = Request.QueryString("Client")
                ScriptNotifObj.LoadData(type, _Name, group, client, "")
            Else
                configname = Request.QueryString("ConfigName")
                hdnConfigName.Value = configname
                'LOAD DATA FROM DB
                ScriptNotifObj.LoadData(type, _Name, "", "", configname)
            End If

            ' On postback, btnSave and btnAssignTo read the scope back from this field.
            hdnConfigType.Value = type


            PluginName.Text = Server.HtmlEncode(Notif_Name)
            txtHostName.Value = client

            SET_ScriptNotificationValues()


        End If

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            GET_ScriptNotificationValues()


            ' The IIf passes an empty configuration name for client scope. For named scope the
            ' host is "" because client stayed empty.
            Dim rval As Boolean = ScriptNotifObj.SaveParameters(txtHostName.Value, _Name, hdnConfigType.Value, IIf(hdnConfigType.Value = "Clients", "", hdnConfigName.Value))
            If rval = True Then
                If hdnConfigType.Value = "Clients" Then
                    ' Client scope also records a client update, keyed by host name and _Name.
                    clsPlugins.InsertIntoClientUpdate(txtHostName.Value, _Name)
                End If
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                statusLabel.Text = "Error while saving parameters !"
                statusLabel.ForeColor = Drawing.Color.Red
            End If

        Catch ex As Exception
            ' Any exception message replaces the success or failure text.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        ' Client scope sends ClientName and named scope sends ConfigName, and both also carry
        ' ConfigType and Pluginname.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString)
        End If
    End Sub


#Region "Template Functions"

    Private Sub SET_ScriptNotificationValues()

        ' If ReadParameters returns False, LoadDefaultParameters fills the object before the
        ' controls are set.
        If Not ScriptNotifObj.ReadParameters() Then
            ScriptNotifObj.LoadDefaultParameters()
        End If

        Me.txtFilePath.Text = ScriptNotifObj.ScriptPath
        Me.txtArguments.Text = ScriptNotifObj.ScriptArguments
        Me.ScriptNotificationEnabled.Checked = ScriptNotifObj.ScriptEnabled

    End Sub

    ''' <summary>
    ''' Copies the posted path, arguments and enabled flag into the object, and must run before
    ''' SaveParameters.
    ''' </summary>
    Private Sub GET_ScriptNotificationValues()


        ScriptNotifObj.ScriptPath = Me.txtFilePath.Text
        ScriptNotifObj.ScriptArguments = Me.txtArguments.Text
        ScriptNotifObj.ScriptEnabled = Me.ScriptNotificationEnabled.Checked

    End Sub

#End Region

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

    End Sub
End Class
