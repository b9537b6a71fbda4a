' Edits the settings of one monitoring plugin, either for a single client host or for a named
' shared configuration. On first load it picks a data set using query-string values, copies each
' stored setting into a page field (or a fallback when missing), then pushes those fields into the
' form controls. Saving runs the other way: controls into fields, then fields into storage. Hidden
' fields carry the configuration type and name across postbacks, because page fields start fresh
' on every request.
Imports System.Data

Partial Class Plugins_CheckFTP
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' These fields are the staging area between storage and controls; each handler must fill them
    ''' before reading them.
    ''' </summary>
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As DataSet

    ''' <summary>
    ''' Plugin key passed to every storage call and to the client-update insert.
    ''' </summary>
    Public _Name As String = "CheckFTP"
    Public FTPServerNameStr As String = "ftp.domain.com"
    Public FTPUserNameStr As String = "user1"
    Public FTPPasswordStr As String = "password"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request; on a postback it would overwrite the user's edits before
        ' the save handler reads them.
        If Not IsPostBack Then

            Dim MyConfigType As String = Me.Request.QueryString("ConfigType")
            Dim ConfigName As String
            Dim ClientName As String
            Dim GroupName As String
            Dim PluginName As String = Me.Request.QueryString("Pluginname")

            'Clients
            If MyConfigType = "Clients" Then
                GroupName = Me.Request.QueryString("Group")
                ClientName = Me.Request.QueryString("Client")
                PluginName = Me.Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(MyConfigType, PluginName, GroupName, ClientName, "")

                DivHostName.Visible = True
            Else
                ' Any other ConfigType, including a missing one, is treated as a named
                ' configuration; its name goes into a hidden field because the button handlers run
                ' on postbacks where this branch does not.
                ConfigName = Me.Request.QueryString("ConfigName")
                PluginName = Me.Request.QueryString("Pluginname")
                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(MyConfigType, PluginName, String.Empty, String.Empty, ConfigName)
                DivHostName.Visible = False
            End If

            hdnConfigType.Value = MyConfigType

            Me.PluginName.Text = PluginName

            ' Order matters: ReadValues fills the fields from dSet, then SetValues copies them to
            ' controls.
            ReadValues()
            SetValues()

        End If

    End Sub


    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            ' RetrieveValues must come first; otherwise WriteValues would store the declaration
            ' defaults and a Nothing host name.
            RetrieveValues()
            WriteValues(hdnConfigType.Value)

            If hdnConfigType.Value = "Clients" Then
                ' Only client configs record a client update, keyed by the host name taken from
                ' the text box.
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
            ' Client configs pass the host name from the text box; named configs pass the config
            ' name from the hidden field.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ClientName=" + Me.txtHostName.Text + "&Pluginname=" + Me.PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ConfigName=" + hdnConfigName.Value + "&Pluginname=" + Me.PluginName.Text)
        End If

    End Sub


    ''' <summary>
    ''' Each key is read from dSet; when ReadValue returns False the field gets a fallback, e.g. a
    ''' data set with no CheckSeconds row yields 60.
    ''' </summary>
    Sub ReadValues()
        Dim ReadOK As Boolean
        Try
            ReadOK = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                ' Assigning Nothing to a Boolean gives False, so missing flags load unchecked.
                CheckEnabled = Nothing
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = Nothing
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' Falls back to the Client query value; for named configs that parameter is
                ' usually absent, giving Nothing.
                Hostname = Me.Request.QueryString("Client")
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = Nothing
                ReadOK = False
            End If
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = Nothing
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("FTPServerNameStr", FTPServerNameStr, dSet) Then
                FTPServerNameStr = "ftp.domain.com"
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("FTPUserNameStr", FTPUserNameStr, dSet) Then
                FTPUserNameStr = "FTPUserName"
                ReadOK = False
            End If

            If Not clsPlugins.ReadValue("FTPPasswordStr", FTPPasswordStr, dSet) Then
                FTPPasswordStr = "FTPPassword"
                ReadOK = False
            End If


            ' Set even when some keys fell back to defaults.
            LoadedParameters = True

        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this host and plugin's stored values, then writes each field under its own key;
    ''' client configs use an empty config name, others use the hidden config name.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)
        Try

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "FTPServerNameStr", FTPServerNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "FTPUserNameStr", FTPUserNameStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "FTPPasswordStr", FTPPasswordStr, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies control values into the fields; CheckSeconds comes from the frequency user control
    ''' rather than a text box.
    ''' </summary>
    Private Function RetrieveValues() As Boolean

        Try
            Hostname = txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = Me.CheckBox1.Checked
            LoggingEnabled = Me.CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = Me.chkSMSNotify.Checked
            FTPServerNameStr = TxtServerName.Text
            FTPUserNameStr = TxtUsername.Text
            FTPPasswordStr = TxtPassword.Text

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
            TxtServerName.Text = FTPServerNameStr
            TxtUsername.Text = FTPUserNameStr
            ' Sets the rendered Value attribute instead of Text; a TextBox in password mode does
            ' not emit its Text, so this is how a stored value would appear in the form.
            TxtPassword.Attributes.Add("Value", FTPPasswordStr)

        Catch ex As Exception

        End Try
    End Sub

End Class
