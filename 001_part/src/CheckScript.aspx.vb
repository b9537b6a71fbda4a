' Edits the settings of a script-check plugin, either for one client or for a named configuration,
' depending on the ConfigType query value. On first load the page fetches a DataSet through
' clsPlugins.GetData. ReadValues copies each setting from that DataSet into page fields, using
' defaults where a setting is missing, and SetValues pushes those fields into the controls. On
' save, RetrieveValues copies the controls back into the fields, and WriteValues deletes the
' stored settings and writes every one again. The hidden fields hdnConfigType and hdnConfigName
' carry the mode and the configuration name across postbacks, because the page fields are rebuilt
' on every request.
#Region "Imports"

Imports System.Configuration
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Globalization


#End Region

Partial Class Plugins_CheckScript
    Inherits System.Web.UI.Page

#Region "Declarations"
    ''' <summary>
    ''' Comes from the stored setting, or from the Client query value, or from the text box on save,
    ''' and serves as the key for deleting, writing and the client update call.
    ''' </summary>
    Friend Hostname As String
    ''' <summary>
    ''' Set to True only when ReadValues reaches its end without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Filled only on the first load, so ReadValues must run after GetData within the same request.
    ''' </summary>
    Friend dSet As DataSet
    ''' <summary>
    ''' Used as the plugin key in every delete, write and client update call.
    ''' </summary>
    Public _Name As String = "CheckScript"
    Public Check1FileName As String
    Public Check1Alias As String

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skipped on postback so the stored values do not overwrite what the user has typed.
        If Not IsPostBack Then
            Dim myConfigType As String = Request.QueryString("ConfigType")
            Dim myGroup As String
            Dim myClient As String
            Dim myPluginName As String = Request.QueryString("Pluginname")

            ' Any other ConfigType, including a missing one, takes the named-configuration branch.
            If myConfigType = "Clients" Then
                myGroup = Request.QueryString("Group")
                myClient = Request.QueryString("Client")
                myPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(myConfigType, myPluginName, myGroup, myClient, "")
                DivHostName.Visible = True

            Else
                Dim myConfigName As String = Request.QueryString("ConfigName")
                myPluginName = Request.QueryString("Pluginname")
                ' Kept in a hidden field because the save and assign handlers need the name after
                ' postback, when the query string is no longer read.
                hdnConfigName.Value = myConfigName
                dSet = clsPlugins.GetData(myConfigType, myPluginName, "", "", myConfigName)
                DivHostName.Visible = False

            End If

            hdnConfigType.Value = myConfigType
            PluginName.Text = myPluginName
            ' ReadValues must run first because SetValues copies the fields it fills.
            ReadValues()
            SetValues()

        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try

            ' When the page validators fail, an error is shown and nothing is written.
            If Page.IsValid Then
                RetrieveValues()
                WriteValues(hdnConfigType.Value)

                ' Only client-mode saves call InsertIntoClientUpdate, with the Hostname taken from
                ' the text box.
                If hdnConfigType.Value = "Clients" Then
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
                End If

                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = System.Drawing.Color.Green

            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = System.Drawing.Color.Red
            End If

        Catch ex As Exception
            ' WriteValues and RetrieveValues catch their own exceptions, so only exceptions from
            ' the client update call reach this handler.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = System.Drawing.Color.Red
        End Try
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click


        'Redirect for assigning applied configuration to other clients
        If hdnConfigType.Value = "Clients" Then
            ' Client mode passes the host name from the text box, while named mode passes the
            ' hidden configuration name.
            Response.Redirect("~/Config/AssignConfiguration.aspx" + "?" + "ConfigType=" + hdnConfigType.Value + _
                              "&" + "ClientName=" + txtHostName.Text + _
                              "&" + "Pluginname=" + PluginName.Text)

        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx" + "?" + "ConfigType=" + hdnConfigType.Value + _
                              "&" + "ConfigName=" + hdnConfigName.Value + _
                              "&" + "Pluginname=" + PluginName.Text)

        End If

    End Sub

    Sub ReadValues()
        Try
            Dim placeholder As String
            Dim AllOK As Boolean = True

            ' The current field value is turned into text, passed to ReadValue, and the resulting
            ' text is converted back with CType, so "60" becomes 60.
            placeholder = CheckSeconds
            If clsPlugins.ReadValue("CheckSeconds", placeholder, dSet) = False Then
                ' A missing CheckSeconds defaults to 60.
                CheckSeconds = 60
                AllOK = False
            Else
                ' Non-numeric text makes CType throw, and the Catch then skips all remaining
                ' reads, which leaves the later fields at their type defaults and LoadedParameters
                ' False.
                CheckSeconds = CType(placeholder, Integer)
            End If

            placeholder = CheckEnabled
            If clsPlugins.ReadValue("CheckEnabled", placeholder, dSet) = False Then
                CheckEnabled = False
                AllOK = False
            Else
                CheckEnabled = CType(placeholder, Boolean)
            End If

            placeholder = LoggingEnabled
            If clsPlugins.ReadValue("LoggingEnabled", placeholder, dSet) = False Then
                LoggingEnabled = False
                AllOK = False
            Else
                LoggingEnabled = CType(placeholder, Boolean)
            End If

            ' Falls back to the Client query value, which is Nothing when the query lacks it.
            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                Hostname = Request.QueryString("Client")
                AllOK = False
            End If

            placeholder = NotifyEnabled
            If clsPlugins.ReadValue("NotifyEnabled", placeholder, dSet) = False Then
                NotifyEnabled = False
                AllOK = False
            Else
                NotifyEnabled = CType(placeholder, Boolean)
            End If

            placeholder = SMSNotifyEnable
            If clsPlugins.ReadValue("SMSNotifyEnable", placeholder, dSet) = False Then
                SMSNotifyEnable = False
                AllOK = False
            Else
                SMSNotifyEnable = CType(placeholder, Boolean)
            End If

            If clsPlugins.ReadValue("Check1FileName", Check1FileName, dSet) = False Then
                Check1FileName = ""
                AllOK = False
            End If

            If clsPlugins.ReadValue("Check1Alias", Check1Alias, dSet) = False Then
                Check1Alias = ""
                AllOK = False
            End If

            LoadedParameters = True
        Catch ex As Exception
        End Try


    End Sub

    Sub WriteValues(ByVal ConfigType As String)

        Try
            ' Deleting first makes the writes below replace the old set. The last argument is
            ' empty in client mode and the hidden configuration name otherwise, the same as in
            ' every write.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Check1Alias", Check1Alias, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Check1FileName", Check1FileName, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

        Catch ex As Exception

        End Try

    End Sub


#Region "Private Functions"


    ''' <summary>
    ''' Returns True unless copying throws, and btnSave_Click ignores the result.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text
            ' The interval comes from the frequency user control in seconds.
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Check1Alias = TxtAlias.Text
            Check1FileName = txtScriptFilePath.Text


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors RetrieveValues: CheckBox1 is the enabled flag, CheckBox2 is logging and CheckBox4 is
    ''' notification, so both methods must keep the same mapping.
    ''' </summary>
    Private Sub SetValues()
        Try
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TxtAlias.Text = Check1Alias
            txtScriptFilePath.Text = Check1FileName

        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class
