Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Data
Imports System.Drawing


Partial Class AddOn_ImportConfiguration
    Inherits System.Web.UI.Page
    Friend Hostname As String = "", CheckEnabled As Boolean = False
    Friend CheckSeconds As Int32
    Friend dSet As DataSet
    ' Name of the plugin
    Public _Name As String = "ImportConfiguration"
    Public ConfigServer As String = ""
    Public DefaultConfiguration As String = ""
    Public ForceAtStartUp As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'The page is being loaded, read data from database
        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString.Item("ConfigType")
            Dim ClientGroup As String
            Dim ClientName As String
            Dim ConfigName As String

            'Take the client name from the url and pass it to the webclient
            If ConfigType = "Clients" Then
                'Place the Client in the Hidden Field TxtHostname
                ClientGroup = Request.QueryString.Item("Group")
                ClientName = Request.QueryString.Item("Client")
                txtHostname.Value = ClientName
                dSet = clsPlugins.GetData(ConfigType, _Name, ClientGroup, ClientName, "")
            Else
                'Place the ConfigName in the hidden field hdnConfigName
                ConfigName = Request.QueryString.Item("ConfigName")
                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, _Name, "", "", ConfigName)
            End If

            'Place the ConfigType in the Hidden Field hdnConfigType
            hdnConfigType.Value = ConfigType

            'Read the information from the data set
            ReadValues()

            'set the controls to the values read from the information
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        'When save is pressed, the new information is retrieved
        'When the new information is retrieved, the information is saved
        'The client is logged in the InsertIntoClientUpdate table
        Try
            'Read the new values from the form
            RetrieveValues()
            'Save the changes to the database
            WriteValues(hdnConfigType.Value)
            'Mark client for update
            'No instance has to be forced to update the client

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
        If (hdnConfigType.Value = "Clients") Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?" + "ConfigType=" + hdnConfigType.Value.ToString + "&ClientName=" + txtHostName.Value.ToString + "&Pluginname=" + _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?" + "ConfigType=" + hdnConfigType.Value.ToString + "&ConfigName=" + hdnConfigName.Value.ToString + "&Pluginname=" + _Name.ToString)
        End If
    End Sub

    Public Sub ReadValues()
        ' Read values of the plugin

        Dim Success As Boolean

        Try
            ' Asume ok
            Success = True
            ' -------------------------------------------------
            ' Server Settings tab
            ' -------------------------------------------------

            ' HostName
            If Not (clsPlugins.ReadValue("Hostname", Hostname, dSet)) Then
                Hostname = Request.QueryString.Item("Client")
                Success = False
            End If
            ' CheckSeconds
            If Not (clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet)) Then
                CheckSeconds = 300
                Success = False
            End If
            ' CheckEnabled
            If Not (clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet)) Then
                CheckEnabled = False
                Success = False
            End If
            ' ConfigServer
            If Not (clsPlugins.ReadValue("ConfigServer", ConfigServer, dSet)) Then
                ConfigServer = ""
                Success = False
            End If
            ' ForceAtStartup
            If Not (clsPlugins.ReadValue("ForceAtStartUp", ForceAtStartUp, dSet)) Then
                ForceAtStartUp = False
                Success = False
            End If
            ' DefaultConfiguration
            If Not (clsPlugins.ReadValue("DefaultConfiguration", DefaultConfiguration, dSet)) Then
                DefaultConfiguration = ""
                Success = False
            End If

        Catch e As Exception
            ' ignore errors
        End Try
    End Sub

    Public Sub WriteValues(ByVal ConfigType As String)
        ' Write values to datastore
        Try
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            ' -------------------------------------------------
            ' Server Settings tab
            ' -------------------------------------------------

            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' CheckEnabled
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' CheckSeconds
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' ConfigServer
            clsPlugins.WriteValue(Hostname, _Name, "ConfigServer", ConfigServer, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' ForceAtStartUp
            clsPlugins.WriteValue(Hostname, _Name, "ForceAtStartUp", ForceAtStartUp, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' DefaultConfiguration
            clsPlugins.WriteValue(Hostname, _Name, "DefaultConfiguration", DefaultConfiguration, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


        Catch ex As Exception
            ' ignore errors

        End Try
    End Sub

    Private Function RetrieveValues() As Boolean
        Try


            Hostname = txtHostname.Value
            CheckEnabled = chkImportConfig.Checked
            CheckSeconds = CInt(txtCheckMinutes.Text.Trim * 60.0)
            DefaultConfiguration = txtConfigurationName.Text
            ForceAtStartUp = chkForceImportAtStartup.Checked
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            txtHostName.Value = Hostname
            txtCheckMinutes.Text = CheckSeconds / 60.0
            chkImportConfig.Checked = CheckEnabled
            txtConfigurationName.Text = DefaultConfiguration
            chkForceImportAtStartup.Checked = ForceAtStartUp

        Catch ex As Exception

        End Try

    End Sub

End Class
