' An ASP.NET page that edits one plugin's settings: five on/off checks, each with an interval that
' is stored in seconds and shown in minutes. On the first request it uses the query string to
' fetch a DataSet through clsPlugins, either for one client (Group and Client) or for a named
' configuration (ConfigName). ReadValues copies that data into the fields, using defaults for
' entries it cannot read, and SetValues then copies the fields into the form controls. Hidden
' fields carry the config type and name across postbacks. Saving runs the other way: controls to
' fields, then every stored value is deleted and written again.
Imports System.Data.SqlClient
Imports System.Drawing
Imports Telerik.WebControls

Partial Class AddOn_AssetMgmt
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Filled from the DataSet or the Client query value on first load, and from txtHostName on
    ''' save; it is the key passed to every write.
    ''' </summary>
    Friend Hostname As String
    ''' <summary>
    ''' Set True only when ReadValues reaches its end without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean
    'Create our own Parameters
    Friend CheckSeconds As Integer

    Friend CheckEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    ''' <summary>
    ''' Assigned only on the first, non-postback request; on a postback it is Nothing, so only the
    ''' form controls hold the current values then.
    ''' </summary>
    Friend dSet As DataSet

    ''' <summary>
    ''' Plugin name passed to every clsPlugins call and to the assignment redirect.
    ''' </summary>
    Public _Name As String = "AssetMgmt"
    Public HardwareCheck As Boolean = True
    Public SoftwareCheck As Boolean = True
    Public ProcessesCheck As Boolean = True
    Public ServicesCheck As Boolean = True
    Public MediumValueCheck As Boolean = True
    ''' <summary>
    ''' 14400 seconds is 240 minutes, the value the form shows by default; ReadValues falls back to
    ''' the same number.
    ''' </summary>
    Public HardwareCheckSeconds As Integer = 14400
    Public SoftwareCheckSeconds As Integer = 14400
    Public ProcessesCheckSeconds As Integer = 14400
    Public ServicesCheckSeconds As Integer = 14400
    Public MediumValueCheckSeconds As Integer = 14400

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Check if page has been posted back
        If IsPostBack = False Then
            ' Any value other than "Clients", including a missing one, is handled as a named
            ' configuration.
            Dim configType As String = Request.QueryString("ConfigType")
            Dim configName As String
            Dim strHostName As String
            ' Get information from database
            If configType = "Clients" Then
                Dim group As String = Request.QueryString("Group")
                strHostName = Request.QueryString("Client")
                txtHostName.Value = strHostName
                dSet = clsPlugins.GetData(configType, _Name, group, strHostName, "")
            Else
                configName = Request.QueryString("ConfigName")
                hdnConfigName.Value = configName
                dSet = clsPlugins.GetData(configType, _Name, "", "", configName)
            End If
            ' Stored in a hidden control because fields are rebuilt on every request and the save
            ' and assign handlers need the mode.
            hdnConfigType.Value = configType
            ' ReadValues must run first, since SetValues only copies the fields that ReadValues
            ' filled.
            ReadValues()
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The Boolean result is not checked; if a minutes box fails to convert, fields after
            ' it keep their declared defaults, because this page instance never loaded data.
            RetrieveValues()
            ' WriteValues catches its own exceptions, so the Catch below only sees errors from the
            ' other calls.
            WriteValues(hdnConfigType.Value)
            If hdnConfigType.Value = "Clients" Then
                ' Only client-level settings record a client update, keyed by the host name taken
                ' from the form.
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If
            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Color.Green
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        ' Client mode sends the host name; configuration mode sends the configuration name
        ' instead.
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ClientName=" & txtHostName.Value.ToString & "&Pluginname=" & _Name.ToString)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value.ToString & "&ConfigName=" & hdnConfigName.Value.ToString & "&Pluginname=" & _Name.ToString)
        End If
    End Sub

    ''' <summary>
    ''' When ReadValue returns False for a key, the field is reset to the same default as its
    ''' declaration, so a DataSet lacking every key yields all checks on at 14400 seconds.
    ''' </summary>
    Public Sub ReadValues()
        Dim bRet As Boolean
        Try
            bRet = True
            'Get our parameters and apply defaults if required

            'Hostname
            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                ' For named configurations there is usually no Client value, so Hostname can end
                ' up empty or Nothing.
                Hostname = Request.QueryString("Client")
                bRet = False
            End If

            'HardwareCheck
            If clsPlugins.ReadValue("HardwareCheck", HardwareCheck, dSet) = False Then
                HardwareCheck = True
                bRet = False
            End If
            'HardwareCheckSeconds
            If clsPlugins.ReadValue("HardwareCheckSeconds", HardwareCheckSeconds, dSet) = False Then
                HardwareCheckSeconds = 14400
                bRet = False
            End If

            'SoftwareCheck
            If clsPlugins.ReadValue("SoftwareCheck", SoftwareCheck, dSet) = False Then
                SoftwareCheck = True
                bRet = False
            End If
            'SoftwareCheckSeconds
            If clsPlugins.ReadValue("SoftwareCheckSeconds", SoftwareCheckSeconds, dSet) = False Then
                SoftwareCheckSeconds = 14400
                bRet = False
            End If

            'ProcessesCheck
            If clsPlugins.ReadValue("ProcessesCheck", ProcessesCheck, dSet) = False Then
                ProcessesCheck = True
                bRet = False
            End If
            'ProcessesCheckSeconds
            If clsPlugins.ReadValue("ProcessesCheckSeconds", ProcessesCheckSeconds, dSet) = False Then
                ProcessesCheckSeconds = 14400
                bRet = False
            End If

            'ServicesCheck
            If clsPlugins.ReadValue("ServicesCheck", ServicesCheck, dSet) = False Then
                ServicesCheck = True
                bRet = False
            End If
            'ServicesCheckSeconds
            If clsPlugins.ReadValue("ServicesCheckSeconds", ServicesCheckSeconds, dSet) = False Then
                ServicesCheckSeconds = 14400
                bRet = False
            End If

            'MediumValueCheck
            If clsPlugins.ReadValue("MediumValueCheck", MediumValueCheck, dSet) = False Then
                MediumValueCheck = True
                bRet = False
            End If
            'MediumValueCheckSeconds
            If clsPlugins.ReadValue("MediumValueCheckSeconds", MediumValueCheckSeconds, dSet) = False Then
                MediumValueCheckSeconds = 14400
                bRet = False
            End If

            LoadedParameters = True

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the stored values for this host, plugin and configuration, then writes all eleven
    ''' keys again, so the order of the delete before the writes matters.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Try
            ' Client settings pass an empty configuration name; IIf evaluates both branches and
            ' returns Object.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "HardwareCheck", HardwareCheck, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "HardwareCheckSeconds", HardwareCheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SoftwareCheck", SoftwareCheck, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SoftwareCheckSeconds", SoftwareCheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ProcessesCheck", ProcessesCheck, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ProcessesCheckSeconds", ProcessesCheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ServicesCheck", ServicesCheck, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ServicesCheckSeconds", ServicesCheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "MediumValueCheck", MediumValueCheck, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "MediumValueCheckSeconds", MediumValueCheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies the minutes text by 60 and rounds with CInt, so "15" gives 900 and "2.5" gives
    ''' 150; non-numeric text throws, and the function returns False.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            'Retrieve the values from the form

            Hostname = txtHostName.Value
            'HardwareCheck
            HardwareCheck = chkHardware.Checked
            HardwareCheckSeconds = CInt(txtHardwareCheckMinutes.Text * 60)
            'SoftwareCheck
            SoftwareCheck = chkSoftware.Checked
            SoftwareCheckSeconds = CInt(txtSoftwareCheckMinutes.Text * 60)
            'ProcessesCheck
            ProcessesCheck = chkProcesses.Checked
            ProcessesCheckSeconds = CInt(txtProcessesCheckMinutes.Text * 60)
            'ServicesCheck
            ServicesCheck = chkServices.Checked
            ServicesCheckSeconds = CInt(txtServicesCheckMinutes.Text * 60)
            'MediumValueCheck
            MediumValueCheck = chkMediumValue.Checked
            MediumValueCheckSeconds = CInt(txtMdValCheckMinutes.Text * 60)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            'Set the form elements based on our defaults/parameters

            txtHostName.Value = Hostname
            'HardwareCheck
            chkHardware.Checked = HardwareCheck
            ' Division here is floating-point, so 14400 seconds shows as "240" and 90 seconds as
            ' "1.5".
            txtHardwareCheckMinutes.Text = HardwareCheckSeconds / 60
            'SoftwareCheck
            chkSoftware.Checked = SoftwareCheck
            txtSoftwareCheckMinutes.Text = SoftwareCheckSeconds / 60
            'ProcessesCheck
            chkProcesses.Checked = ProcessesCheck
            txtProcessesCheckMinutes.Text = ProcessesCheckSeconds / 60
            'ServicesCheck
            chkServices.Checked = ServicesCheck
            txtServicesCheckMinutes.Text = ServicesCheckSeconds / 60
            'MediumValueCheck
            chkMediumValue.Checked = MediumValueCheck
            txtMdValCheckMinutes.Text = MediumValueCheckSeconds / 60
        Catch ex As Exception
        End Try
    End Sub
End Class
