' Edits the settings of a process-count check plugin, either for one client (ConfigType "Clients")
' or for a named configuration. On first load the page fetches a data set with clsPlugins.GetData.
' ReadValues turns it into the page fields, and SetValues pushes those fields into the controls.
' On save, RetrieveValues copies the controls back into the fields, and WriteValues clears the
' stored values and rewrites every setting. A client save then also calls InsertIntoClientUpdate.
' The fields are the shared state between these steps, so each pair must run in that order.
Imports System.Resources
Imports System.Globalization

Partial Class Plugins_CheckNumOfProcesses
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Plugin key passed to DeleteValue, WriteValue and InsertIntoClientUpdate, so stored rows are
    ''' grouped under this value.
    ''' </summary>
    Public _Name As String = "CheckNumOfProcesses"


    Public ProcessCount As Short

    ''' <summary>
    ''' Stored as Short; RetrieveValues sets it to 0 when the threshold box holds non-numeric text.
    ''' </summary>
    Public ErrorThreshold As Short

    Public WarningThreshold As Short

#Region "Parameter Variables"

    Friend Hostname As String
    Friend LoadedParameters As Boolean

    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean


#End Region

    Friend dSet As DataSet

    ''' <summary>
    ''' Runs only on the first request; postbacks rely on the hidden fields set here to remember the
    ''' configuration type and name.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Group As String
            Dim ClientName As String
            Dim ConfigName As String
            Dim Pluginname As String = Request.QueryString("Pluginname")
            ' Any ConfigType other than "Clients", including a missing one, is treated as a named
            ' configuration and loads by ConfigName.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                Pluginname = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, Pluginname, Group, ClientName, "")
                DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                Pluginname = Request.QueryString("Pluginname")
                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, Pluginname, "", "", ConfigName)
                DivHostName.Visible = False
            End If
            hdnConfigType.Value = ConfigType
            ' Encoded for display; btnAssignTo_Click decodes it again before putting it in the
            ' redirect URL.
            Me.PluginName.Text = Server.HtmlEncode(Pluginname)
            ' ReadValues must come first because SetValues only copies the already-loaded fields
            ' into the controls.
            ReadValues()
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            ' Only client configurations are queued for the host; named configurations are just
            ' written.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = System.Drawing.Color.Green
        Catch ex As Exception
            ' WriteValues and RetrieveValues catch their own exceptions, so the message shown here
            ' comes from the other calls in this block.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' A client is identified by the host name box, while a named configuration uses the
            ' hidden ConfigName saved on first load.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If


    End Sub

#Region "Functions"

    ''' <summary>
    ''' Each ReadValue call looks the key up in dSet and returns False when it cannot supply it; the
    ''' field then gets its default. For example, a missing CheckSeconds becomes 60, and a missing
    ''' Hostname falls back to the Client query value.
    ''' </summary>
    Public Sub ReadValues()
        Dim Dirty As Boolean

        Try

            'CheckSeconds
            Dirty = True
            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                Dirty = False
            End If

            'CheckEnabled
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                Dirty = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                Dirty = False
            End If

            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                Dirty = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                Dirty = False
            End If


            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                Dirty = False
            End If


            If Not clsPlugins.ReadValue("ErrorThreshold", ErrorThreshold, dSet) Then
                ' Assigning Nothing to a Short gives 0, so an absent threshold shows as 0.
                ErrorThreshold = Nothing
                Dirty = False
            End If


            If Not clsPlugins.ReadValue("WarningThreshold", WarningThreshold, dSet) Then
                WarningThreshold = Nothing
                Dirty = False
            End If


            ' Reached only if no read above threw, since any exception jumps past it to the empty
            ' Catch.
            LoadedParameters = True


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the stored values first and then writes all eight keys. Clients pass an empty config
    ''' name, while other types pass the hidden ConfigName.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Try
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ErrorThreshold", ErrorThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "WarningThreshold", WarningThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the controls into the fields that WriteValues saves; it returns False if any
    ''' conversion throws, and the fields assigned before that point keep their new values.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try

            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds

            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            ' IsNumeric guards the conversion: "12" stores 12, while "abc" or an empty box stores
            ' 0.
            ErrorThreshold = IIf(IsNumeric(txtErrthreshold.Text), txtErrthreshold.Text, 0)
            WarningThreshold = IIf(IsNumeric(txtWarningthreshold.Text), txtWarningthreshold.Text, 0)


            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverse of RetrieveValues; the Short thresholds are converted to text, so a defaulted
    ''' threshold appears as "0".
    ''' </summary>
    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            txtErrthreshold.Text = ErrorThreshold
            txtWarningthreshold.Text = WarningThreshold

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
