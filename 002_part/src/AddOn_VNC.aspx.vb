Imports System.Data.SqlClient
Imports Telerik.WebControls
Imports System.Text.RegularExpressions

Public Class AddOn_VNC
    Inherits System.Web.UI.Page

    Friend Hostname As String = ""
    Friend dSet As DataSet

    Public _Name As String = "VNC"
    Private DefaultPassword As String = "HMonitor"

    Private _Password As String = ""
    Private _RunOnStartup As Boolean = False

    Protected WithEvents PluginName As System.Web.UI.WebControls.Label
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents txtVNCPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReqFieldVal As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents btnStartVNCServer As System.Web.UI.WebControls.Button
    Protected WithEvents btnStopVNCServer As System.Web.UI.WebControls.Button
    Protected WithEvents chkStartupVNC As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AjaxPanelSave As Telerik.WebControls.RadAjaxPanel
    Protected WithEvents hdnConfigType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtHostName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Group As String
            Dim ClientName As String
            Dim ConfigName As String
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                txtHostName.Value = ClientName

                dSet = clsPlugins.GetData(ConfigType, _Name, Group, ClientName, "")
            Else
                ConfigName = Request.QueryString("ConfigName")
                hdnConfigName.Value = ConfigName

                dSet = clsPlugins.GetData(ConfigType, _Name, "", "", ConfigName)
            End If

            hdnConfigType.Value = ConfigType
            ReadValues()
            SetValues()

        End If

        If hdnConfigType.Value <> "Clients" Then
            btnStartVNCServer.Enabled = False
            btnStopVNCServer.Enabled = False
        End If

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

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

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString())
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString())
        End If
    End Sub

    Protected Sub btnStartVNCServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartVNCServer.Click
        If (txtVNCPassword.Text.Trim() = "") Then
            statusLabel.Text = "You must set password to start the VNC Server !!"
            statusLabel.ForeColor = Drawing.Color.Red
            Return
        End If

        btnSave_Click(btnSave, New System.EventArgs())

        Dim iActionManager As New ActionManager()
        iActionManager.InsertAction(txtHostName.Value.Trim(), ActionManager.ActionType.VNC, ActionManager.CommandType.Start, "")
        statusLabel.Text = "VNC Server Start action inserted successfully !!"
        statusLabel.ForeColor = Drawing.Color.Green
    End Sub

    Protected Sub btnStopVNCServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStopVNCServer.Click
        Dim iActionManager As New ActionManager()
        iActionManager.InsertAction(txtHostName.Value.Trim(), ActionManager.ActionType.VNC, ActionManager.CommandType.Stop, "")
        statusLabel.Text = "VNC Server Stop action inserted successfully !!"
        statusLabel.ForeColor = Drawing.Color.Green


    End Sub

    Public Sub ReadValues()
        Try
            Dim bReturn As Boolean = True

            Hostname = Request.QueryString("Client")

            If clsPlugins.ReadValue("Password", _Password, dSet) = False Then
                _Password = DefaultPassword
                bReturn = False
            End If
            If clsPlugins.ReadValue("RunOnStartup", _RunOnStartup, dSet) = False Then
                _RunOnStartup = False
                bReturn = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub WriteValues(ByVal ConfigType As String)
        Try

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "Password", _Password, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "RunOnStartup", _RunOnStartup, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception
        End Try
    End Sub

    'Get the various data values from the Form
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Value
            _Password = txtVNCPassword.Text
            _RunOnStartup = chkStartupVNC.Checked

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Set the various Data values onto the Form
    Private Sub SetValues()
        Try
            txtHostName.Value = Hostname
            txtVNCPassword.Attributes.Add("Value", _Password)
            chkStartupVNC.Checked = _RunOnStartup

        Catch ex As Exception
        End Try
    End Sub
End Class
