' Edits the net send notification settings, either for one client (picked by the Group and Client
' query values) or for a named configuration. On first load, Page_Load loads the stored data into
' NETSENDNotifObj and SET_NETSENDNotificationValues copies it into the controls. Hidden fields
' keep the config type and name across postbacks. Saving copies the controls back with
' GET_NETSENDNotificationValues and then calls SaveParameters. A test button runs a net send
' command.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Class Notifications_NETSEND
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This key identifies this notification kind to LoadData, SaveParameters,
    ''' InsertIntoClientUpdate and the assignment page.
    ''' </summary>
    Friend _Name As String = "NotificationNETSEND"
    ''' <summary>
    ''' A new object is created on every request, so on a postback it holds none of the data loaded
    ''' in Page_Load.
    ''' </summary>
    Friend NETSENDNotifObj As New NotifClasses.NETSEND

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Controls are filled only on the first request; on postbacks they keep their posted
        ' values.
        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim NotificationDisplayName As String = Request.QueryString("NotificationName")

            Dim Group As String = ""
            Dim Client As String = ""

            Dim ConfigName As String = ""

            ' Any other ConfigType, including a missing one, is handled as a named configuration.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                Client = Request.QueryString("Client")

                'Load Data
                NETSENDNotifObj.LoadData(ConfigType, _Name, Group, Client, "")

            Else
                ConfigName = Request.QueryString("ConfigName")
                hdnConfigName.Value = ConfigName

                NETSENDNotifObj.LoadData(ConfigType, _Name, "", "", ConfigName)
            End If

            hdnConfigType.Value = ConfigType

            PluginName.Text = Server.HtmlEncode(NotificationDisplayName)
            ' For named configurations Client is empty, so the host field is empty and
            ' SaveParameters receives an empty host.
            txtHostName.Value = Client

            SET_NETSENDNotificationValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' This must run before SaveParameters, because the object is empty on a postback.
            GET_NETSENDNotificationValues()

            ' For Clients an empty config name is passed; otherwise the name comes from the hidden
            ' field set on first load.
            If NETSENDNotifObj.SaveParameters(Me.txtHostName.Value, _Name, hdnConfigType.Value, IIf(hdnConfigType.Value = "Clients", "", hdnConfigName.Value)) Then
                If hdnConfigType.Value = "Clients" Then clsPlugins.InsertIntoClientUpdate(txtHostName.Value, _Name)
                Me.statusLabel.Text = "Configuration saved successfully !!"
                Me.statusLabel.ForeColor = System.Drawing.Color.Green

            Else
                Me.statusLabel.Text = "Error while saving parameters !"
                Me.statusLabel.ForeColor = System.Drawing.Color.Red
            End If
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try
    End Sub


    Protected Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If Trim(txtReciever.Text) = "" Then
                statusLabel.Text = "Enter receiver address"
                Exit Sub
            End If
            ' The trimmed receiver goes straight into the command line, so it may contain only
            ' letters, digits and the characters ".", "_", "-" and "*". For example, "PC-01"
            ' passes but "PC 01" fails.
            If Not Regex.IsMatch(Trim(txtReciever.Text), "^[A-Za-z0-9._\-\*]+$") Then
                statusLabel.Text = "Invalid receiver address"
                Exit Sub
            End If
            Dim taskid As Long

            ' With Wait set to False, Shell starts a hidden process and returns without waiting,
            ' so the message below means only that the process was launched.
            taskid = Shell("net send " & Trim(txtReciever.Text) & " " & Chr(34) & "Test from PelveNia-Server" & Chr(34), AppWinStyle.Hide, False, -1)

            statusLabel.Text = "NETSEND Notification Test Completed Succesfully !"
            statusLabel.ForeColor = Drawing.Color.Green

        Catch ex As Exception
            statusLabel.Text = "NETSEND Notification Test Failed !"
            statusLabel.ForeColor = System.Drawing.Color.Red

        End Try

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        ' Clients are identified by host name; other configurations by their config name.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & Me.txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString)
        End If
    End Sub

    Private Sub SET_NETSENDNotificationValues()

        ' Defaults are used when ReadParameters returns False.
        If NETSENDNotifObj.ReadParameters = False Then
            NETSENDNotifObj.LoadDefaultParameters()
        End If

        Me.txtReciever.Text = NETSENDNotifObj.ReceiverAddress

        Me.NETSENDNotificationEnabled.Checked = NETSENDNotifObj.NETSENDEnabled
    End Sub


    Private Sub GET_NETSENDNotificationValues()
        NETSENDNotifObj.ReceiverAddress = Me.txtReciever.Text

        NETSENDNotifObj.NETSENDEnabled = Me.NETSENDNotificationEnabled.Checked
    End Sub

End Class
