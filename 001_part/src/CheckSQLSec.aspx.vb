' An ASP.NET page that edits one plugin's stored settings: check interval, enabled, logging,
' notify and SMS flags, host name and a check threshold. On first load, the query string decides
' whether the settings belong to a client (group plus client) or to a named configuration. GetData
' fills a DataSet, ReadValues copies each parameter into fields with a default when it is absent,
' and SetValues shows the fields in the controls. On save, RetrieveValues reads the controls back
' into the fields, WriteValues deletes the stored set and rewrites every parameter, and client
' saves also record an update entry. Fields are rebuilt on each request, so the save path relies
' only on controls and hidden fields.
Imports clsPlugins
Imports System.Data

Partial Class Plugins_CheckSQLSec
    Inherits System.Web.UI.Page

#Region "Variables & Objects"

    ''' <summary>
    ''' Plugin key passed to DeleteValue, WriteValue and InsertIntoClientUpdate; changing it points
    ''' all reads and writes at a different stored record.
    ''' </summary>
    Public _Name As String = "CheckSQLSec"


    Friend Hostname As String
    Friend LoadedParameters As Boolean

    'these are the parameters we want to check
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    ''' <summary>
    ''' The initial value 50 matches the fallback in ReadValues; ValidateInput accepts 1 to 500.
    ''' </summary>
    Public CheckThreshold As Integer = 50

    ''' <summary>
    ''' Filled only on the first, non-postback request; during a save it is Nothing and is not used.
    ''' </summary>
    Friend dSet As DataSet

    Private lastIP As String = ""

#End Region

#Region "Page Load"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading runs only on the first request; on postbacks the controls keep their values
        ' through view state.
        If Not IsPostBack Then

            Dim tmpConfigType As String = Request.QueryString("ConfigType")
            Dim tmpConfigName As String
            Dim tmpGroupName As String
            Dim tmpClientName As String
            Dim tmpPluginName As String = Request.QueryString("Pluginname")

            ' Any other ConfigType, including a missing one, is treated as a named configuration.
            If tmpConfigType = "Clients" Then
                tmpGroupName = Request.QueryString("Group")
                tmpClientName = Request.QueryString("Client")
                tmpPluginName = Request.QueryString("Pluginname")
                dSet = GetData(tmpConfigType, tmpPluginName, tmpGroupName, tmpClientName, "")
                DivHostName.Visible = True
            Else
                tmpConfigName = Request.QueryString("ConfigName")
                tmpPluginName = Request.QueryString("Pluginname")
                ' The hidden fields carry the mode and configuration name across postbacks,
                ' because page fields reset on each request.
                hdnConfigName.Value = tmpConfigName
                dSet = GetData(tmpConfigType, tmpPluginName, "", "", tmpConfigName)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = tmpConfigType
            ' The name is HTML-encoded for display and decoded again in btnAssignTo_Click before
            ' it goes into a URL.
            PluginName.Text = Server.HtmlEncode(tmpPluginName)
            ReadValues()
            SetValues()
        End If
    End Sub

#End Region


#Region "Buttons"
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Values are copied and written only when the page's validators pass.
            If Page.IsValid Then
                RetrieveValues()
                ' WriteValues uses the Hostname that RetrieveValues just took from the text box,
                ' so the order of these two calls matters.
                WriteValues(hdnConfigType.Value)
                If hdnConfigType.Value = "Clients" Then
                    InsertIntoClientUpdate(Hostname, _Name) ' inserts info to ClientsPluginsUpdate table so status changes
                End If

                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            ' RetrieveValues and WriteValues catch their own exceptions, so errors inside them do
            ' not reach this handler.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' Client configurations are identified by host name, and named configurations by the
            ' hidden configuration name.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub
#End Region

#Region "Read and write values to datastore"

    ''' <summary>
    ''' ReadValue returns False when the DataSet holds no value for a parameter, and each such
    ''' parameter then gets the default assigned below.
    ''' </summary>
    Sub ReadValues()
        Try
            Dim blnMap As Boolean = True


            'get any parameters
            If Not ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60 'default value
                blnMap = False
                '[blnMap = False means that we couldn't retreive a value for that parameter]
            End If
            If Not ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                blnMap = False
            End If

            If Not ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                blnMap = False
            End If

            ' A missing Hostname falls back to the "Client" query value; named configurations have
            ' no such value, so Hostname can end up Nothing.
            If Not ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                blnMap = False
            End If

            If Not ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                blnMap = False
            End If

            If Not ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                blnMap = False
            End If

            If Not ReadValue("CheckThreshold", CheckThreshold, dSet) Then
                CheckThreshold = 50
                blnMap = False
            End If

            LoadedParameters = True

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The stored set is deleted first, then all seven parameters are rewritten. For "Clients" the
    ''' configuration name is "", and for any other type it is hdnConfigName (for example "X").
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try
            DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            WriteValue(Hostname, _Name, "CheckThreshold", CheckThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception
        End Try

    End Sub

    Private Function RetrieveValues() As Boolean
        Try

            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            ' The text is converted to Integer implicitly; text such as "abc" throws, which
            ' returns False after the earlier fields were already assigned.
            CheckThreshold = TextBox2.Text


            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TextBox2.Text = CheckThreshold

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Accepts values from 1 to 500 after CInt rounding, so "500" and "0.6" (which rounds to 1)
    ''' pass. "501" and "abc" fail and set the error text.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim blnValid As Boolean = False
        If IsNumeric(TextBox2.Text) Then
            If CInt(TextBox2.Text) >= 1 And CInt(TextBox2.Text) <= 500 Then
                blnValid = True
                statusLabel.Text = ""
            Else
                statusLabel.Text = "Check threshold value is incorrect !"
            End If
        Else
            statusLabel.Text = "Check threshold value is incorrect !"
        End If
        Return blnValid
    End Function

#End Region

End Class
