' Edits the settings of a network-check plugin for either one client or one named configuration.
' On first load the query string picks the scope, clsPlugins.GetData fills dSet, ReadValues copies
' the stored settings into the class fields, and SetValues shows those fields in the form
' controls. On save, RetrieveValues copies the controls back into the fields and WriteValues
' deletes the stored keys and then rewrites them. For client scope,
' clsPlugins.InsertIntoClientUpdate is then called with the hostname. A postback builds a new page
' instance, so the fields hold only their initializers until RetrieveValues runs, and the hidden
' fields carry the scope and the configuration name between requests.
Imports Microsoft
Imports System.Web.Profile
Imports System
Imports System.Configuration
Imports System.Globalization
Imports System.web
Imports System.UnhandledExceptionEventArgs
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Class Plugins_CheckNetwork
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


#Region "Public Designer Tool Variables + Methods"

    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call, so
    ''' renaming it points the page at different stored data.
    ''' </summary>
    Public _Name As String = "CheckNetwork"

#Region "Class Variables"
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As DataSet
#End Region

    ''' <summary>
    ''' Starts at 5, the same value ReadValues, RetrieveValues and SetValues fall back to.
    ''' </summary>
    Public CheckThreshold As Double = 5
    Public CheckType As String = "Medium"
    Public MediumMbitSec As Int64

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Loading runs only on the first request; on a postback the controls keep the values the
        ' user entered, and nothing is read again.
        If Not IsPostBack Then

            Dim sPluginType As String
            Dim sClient As String
            Dim sGroup As String
            Dim sConfigName As String
            Dim sPluginName As String

            sPluginType = Request.QueryString("ConfigType")
            sPluginName = Request.QueryString("Pluginname")

            ' "Clients" loads data by group and client and shows the hostname box; any other type
            ' loads by ConfigName, which is kept in a hidden field because WriteValues and
            ' btnAssignTo_Click need it later.
            If sPluginType = "Clients" Then

                sGroup = Request.QueryString("Group")
                sClient = Request.QueryString("Client")
                sPluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(sPluginType, sPluginName, sGroup, sClient, "")
                DivHostName.Visible = True

            Else
                sConfigName = Request.QueryString("ConfigName")
                sPluginName = Request.QueryString("Pluginname")
                hdnConfigName.Value = sConfigName
                dSet = clsPlugins.GetData(sPluginType, sPluginName, "", "", sConfigName)
                DivHostName.Visible = False

            End If

            hdnConfigType.Value = sPluginType
            ' The name is stored encoded for display, and btnAssignTo_Click decodes it again
            ' before putting it in the redirect URL.
            PluginName.Text = HttpUtility.HtmlEncode(sPluginName)

            ' The order matters: SetValues only copies the fields, so ReadValues must fill them
            ' first.
            ReadValues()
            SetValues()

        End If


    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try

            ' This call is what fills the fields, since the ones read during the first load do not
            ' survive the postback.
            RetrieveValues()

            WriteValues(hdnConfigType.Value)

            If (hdnConfigType.Value = "Clients") Then
                clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
            End If

            statusLabel.Text = "Configuration saved successfully !!"
            statusLabel.ForeColor = Drawing.Color.Green

        Catch ex As Exception
            ' Only exceptions that escape the called methods reach this point; the message is
            ' shown in red in place of the success text.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        If (hdnConfigType.Value = "Clients") Then

            ' For client scope the target page gets the hostname currently in the text box, not
            ' the one originally loaded.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & HttpUtility.HtmlDecode(PluginName.Text))

        Else

            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & HttpUtility.HtmlDecode(PluginName.Text))

        End If
    End Sub

#Region "Reading and Writing values to the Database"

    'This function reads values from the loaded configuration data
    Public Sub ReadValues()
        Dim bExistingConfig As Boolean

        Try

            bExistingConfig = True

            ' ReadValue returns False when the key is missing from dSet; each setting then takes
            ' its default (60 seconds, flags off, "Medium", threshold 5).
            If ClsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) = False Then
                CheckSeconds = 60
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) = False Then
                CheckEnabled = False
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) = False Then
                LoggingEnabled = False
                bExistingConfig = False
            End If

            ' If no hostname is stored, the Client query value is used, so a new client
            ' configuration starts with that client's name.
            If ClsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                Hostname = Request.QueryString("Client")
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) = False Then
                NotifyEnabled = False
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) = False Then
                SMSNotifyEnable = False
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("CheckType", CheckType, dSet) = False Then
                CheckType = "Medium"
                bExistingConfig = False
            End If

            If ClsPlugins.ReadValue("CheckThreshold", CheckThreshold, dSet) = False Then
                CheckThreshold = 5
                bExistingConfig = False
            End If
            LoadedParameters = True

        Catch ex As Exception

        End Try
    End Sub

    'Adds values to the database.
    Public Sub WriteValues(ByVal ConfigType As String)

        Try
            'Deletes existing config, to clear config on a client level.
            ClsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            ' The last argument is empty for client scope and the hidden configuration name
            ' otherwise. Hostname is sent both as the owner key and as a stored value.
            ClsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "CheckType", CheckType, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            ClsPlugins.WriteValue(Hostname, _Name, "CheckThreshold", CheckThreshold, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


        Catch ex As Exception

        End Try

    End Sub

    Private Function RetrieveValues() As Boolean

        Try
            ' Read for both scopes; when the hostname box is hidden, the value comes from the text
            ' that SetValues put there.
            Hostname = txtHostName.Text

            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' Only the first two radio buttons are tested, so any other state, including none
            ' checked, saves "Accurate".
            If (RadioButton31.Checked = True) Then
                CheckType = "Simple"
            ElseIf (RadioButton32.Checked = True) Then
                CheckType = "Medium"
            Else
                CheckType = "Accurate"
            End If

            ' IIf evaluates both branches and returns Object, which is then converted to Double.
            ' For example, " 7.5 " becomes 7.5 and blank text becomes 5. Non-numeric text throws,
            ' and the method returns False with CheckThreshold unchanged.
            CheckThreshold = IIf(Not CheckNetworkValue.Text.Trim = "", CheckNetworkValue.Text.Trim, 5)

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

#End Region

    'This function writes data to the form from the variables.
    Private Sub SetValues()

        Try

            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            ' A stored threshold of 0 is treated as unset and is shown as 5, so saving without
            ' editing it writes 5.
            If CheckThreshold = 0 Then
                CheckThreshold = 5
            End If

            CheckNetworkValue.Text = CheckThreshold
            ' A CheckType other than these three values checks no radio button here, so whatever
            ' the page markup sets is shown.
            Select Case CheckType
                Case "Simple"
                    RadioButton31.Checked = True
                Case "Medium"
                    RadioButton32.Checked = True
                Case "Accurate"
                    RadioButton33.Checked = True
            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
