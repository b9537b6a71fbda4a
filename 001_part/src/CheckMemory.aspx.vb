' Lets a user view and edit the settings of a memory-check plugin, either for one client host or
' for a named configuration. On the first request, query-string values choose which dataset
' clsPlugins.GetData returns. ReadValues then copies the stored settings into the page fields,
' filling in defaults, and SetValues pushes those fields into the controls. On save,
' ValidateControl checks the threshold, RetrieveValues pulls the controls back into the fields,
' and WriteValues replaces the stored settings. Page fields are rebuilt on every request, so a
' save depends on RetrieveValues filling them before WriteValues runs.
Imports System.Web.UI.WebControls

Partial Public Class Plugins_CheckMemory
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Filled only in Page_Load on the first request, and read only by ReadValues.
    ''' </summary>
    Friend dSet As DataSet

    Public _Name As String = "CheckMemory"
    ''' <summary>
    ''' Together with MemoryCheckType, this default is also reapplied by ReadValues when the stored
    ''' value cannot be read.
    ''' </summary>
    Public MemoryThreshold As Double = 20
    Public MemoryCheckType As String = "Percentage"
    Dim UsedMegaBytes As Integer
    Dim TotalMegaBytes As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then

            Dim ClientName As String
            Dim ConfigName As String
            Dim Group As String
            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim pluginNameValue As String = Request.QueryString("Pluginname")
            ' "Clients" loads per-host data keyed by Group and Client and shows the host box. Any
            ' other value, including a missing one, loads by ConfigName and hides the host box.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                pluginNameValue = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, pluginNameValue, Group, ClientName, "")
                Me.DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                pluginNameValue = Request.QueryString("Pluginname")
                ' Kept in a hidden field so that the save and assign handlers can still read the
                ' configuration name on postback.
                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, pluginNameValue, "", "", ConfigName)
                Me.DivHostName.Visible = False
            End If
            hdnConfigType.Value = ConfigType
            ' Encoded for display, and btnAssignTo_Click decodes it again when building its
            ' redirect.
            PluginName.Text = Server.HtmlEncode(pluginNameValue)
            ' ReadValues must run before SetValues, or the controls would show the field
            ' initialisers instead of the stored values.
            ReadValues()
            SetValues()

        End If

    End Sub

    ''' <summary>
    ''' Fails only in percentage mode when the value is outside 0 to 100. For example, 150 fails and
    ''' 100 passes. Value (Mb) mode gets no range check here.
    ''' </summary>
    Protected Function ValidateControl() As Boolean

        ValidateControl = True
        If Page.IsValid Then
            If Me.RadioButton34.Checked Then
                If (Convert.ToInt32(Me.CheckMemoryValue.Text) > 100) Or (Convert.ToInt32(Me.CheckMemoryValue.Text) < 0) Then
                    Me.statusLabel.Text = "Memory Percentage value is incorrct !!"
                    ValidateControl = False
                End If
            End If
        End If
    End Function


    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If ValidateControl() Then
            RetrieveValues()

            WriteValues(hdnConfigType.Value)
            ' For a client, a pending update is also recorded for the host and plugin name, in
            ' addition to the stored values.
            If hdnConfigType.Value = "Clients" Then
                clsPlugins.InsertIntoClientUpdate(Me.Hostname, Me._Name)
            End If
            Me.statusLabel.Text = "Configuration saved successfully !!"
            Me.statusLabel.ForeColor = Drawing.Color.Green
        Else
            Me.statusLabel.ForeColor = Drawing.Color.Red
        End If

    End Sub


    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        If hdnConfigType.Value = "Clients" Then
            ' A client assignment passes the host from the text box, while a named configuration
            ' passes the hidden config name.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub
    Sub ReadValues()

        Dim returnBoolean As Boolean
        Dim ReadValuesSuccess As Boolean

        Try

            ReadValuesSuccess = True

            ' Every setting follows the same pattern: when ReadValue returns False, the field gets
            ' a default. The defaults are 60 seconds, all flags off, the host from the Client
            ' query value, a threshold of 20 and type "Percentage".
            returnBoolean = clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet)
            If returnBoolean = False Then CheckSeconds = 60 : ReadValuesSuccess = False
            returnBoolean = clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet)
            If returnBoolean = False Then CheckEnabled = False : ReadValuesSuccess = False
            returnBoolean = clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet)
            If returnBoolean = False Then LoggingEnabled = False : ReadValuesSuccess = False

            returnBoolean = clsPlugins.ReadValue("Hostname", Me.Hostname, dSet)
            If returnBoolean = False Then Hostname = Request.QueryString("Client") : ReadValuesSuccess = False

            returnBoolean = clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet)
            If returnBoolean = False Then NotifyEnabled = False : ReadValuesSuccess = False

            returnBoolean = clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet)
            If returnBoolean = False Then SMSNotifyEnable = False : ReadValuesSuccess = False

            returnBoolean = clsPlugins.ReadValue("MemoryThreshold", MemoryThreshold, dSet)
            If returnBoolean = False Then MemoryThreshold = 20 : ReadValuesSuccess = False
            returnBoolean = clsPlugins.ReadValue("MemoryCheckType", MemoryCheckType, dSet)
            If returnBoolean = False Then MemoryCheckType = "Percentage" : ReadValuesSuccess = False

            ' Set only if every read above finished without throwing.
            LoadedParameters = True

        Catch Ex As Exception

        End Try

    End Sub

    Sub WriteValues(ByVal ConfigType As String)

        Try
            ' All stored settings for this host and plugin are deleted first, so the writes below
            ' rebuild the full set. The config-name argument is empty for clients and otherwise
            ' comes from the hidden field.
            clsPlugins.DeleteValue(Me.Hostname, Me._Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "CheckSeconds", Me.CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "CheckEnabled", Me.CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "LoggingEnabled", Me.LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ' The host is stored both as the record key and as its own "Hostname" setting, which
            ' ReadValues reads back.
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "Hostname", Me.Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "NotifyEnabled", Me.NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "SMSNotifyEnable", Me.SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "MemoryCheckType", Me.MemoryCheckType, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Me.Hostname, Me._Name, "MemoryThreshold", Me.MemoryThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch Ex As Exception

        End Try

    End Sub

    Private Function RetrieveValues() As Boolean

        Try
            Me.Hostname = txtHostName.Text
            Me.CheckSeconds = Me.UcFrequency1.CheckSeconds
            Me.CheckEnabled = CheckBox1.Checked
            Me.LoggingEnabled = CheckBox2.Checked
            Me.NotifyEnabled = CheckBox4.Checked
            Me.SMSNotifyEnable = chkSMSNotify.Checked
            ' RadioButton34 means percentage mode, and any other choice is stored as "Value".
            If RadioButton34.Checked = True Then
                MemoryCheckType = "Percentage"
            Else
                MemoryCheckType = "Value"
            End If
            ' The text is converted implicitly to Double. Text that is not a number throws, and
            ' the function returns False with the earlier fields already updated.
            MemoryThreshold = CheckMemoryValue.Text

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

    Private Sub SetValues()

        Try
            Me.UcFrequency1.CheckSeconds = CheckSeconds
            Me.CheckBox1.Checked = Me.CheckEnabled
            Me.CheckBox2.Checked = Me.LoggingEnabled
            Me.txtHostName.Text = Me.Hostname
            Me.CheckBox4.Checked = Me.NotifyEnabled
            Me.chkSMSNotify.Checked = Me.SMSNotifyEnable

            ' Any type other than "Percentage" selects value mode and shows the "Mb" unit.
            If MemoryCheckType = "Percentage" Then
                Me.RadioButton34.Checked = True
                Label12.Text = "%"
            Else
                Me.RadioButton35.Checked = True
                Label12.Text = "Mb"
            End If

            ' The Double threshold is converted implicitly to text, so 20 is displayed as "20".
            Me.CheckMemoryValue.Text = MemoryThreshold


            ' Each radio button calls the client-side OnChange function with its mode name. These
            ' are the same names RetrieveValues stores.
            RadioButton34.Attributes.Add("onClick", "OnChange('Percentage')")
            RadioButton35.Attributes.Add("onClick", "OnChange('Value')")

        Catch ex As Exception

        End Try

    End Sub


End Class
