' Edits the settings of the CheckInstalledSW plugin, either for one client or for a named
' configuration, depending on the ConfigType query value. On the first request, Page_Load loads
' the stored parameter rows through clsPlugins.GetData. ReadValues then copies those rows into the
' page fields, using defaults where a value is missing, and SetValues shows the fields in the
' controls. The fields are not kept between requests, so saving first runs RetrieveValues to
' refill them from the controls before WriteValues replaces the stored rows. Hidden fields carry
' the configuration type and name across postbacks.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Imports System.Configuration
Imports System.Data

Partial Class Plugins_CheckInstalledSW
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Host whose parameters are written. It comes from the stored Hostname parameter, or from the
    ''' Client query value if that parameter is missing, and on save from the host name text box.
    ''' </summary>
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    ''' <summary>
    ''' Parameter rows loaded in Page_Load on the first request only, so ReadValues and ReadSWList
    ''' depend on running during that request.
    ''' </summary>
    Friend dSet As DataSet
    Public _Name As String = "CheckInstalledSW"
    ''' <summary>
    ''' Software names, one per SWArray_ parameter row; stays Nothing when no such rows were found.
    ''' </summary>
    Public SWarray() As String
    ''' <summary>
    ''' Count of software entries held as text. On save it is the list box item count, so three
    ''' items store 3.
    ''' </summary>
    Public NumOfSW As String
    Public CheckFilterPatch As Boolean
    Public CheckAutoFix As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim Group, Client As String
            Dim Configname As String

            Dim ConfigurationType As String = Request.QueryString("ConfigType")
            Dim PlugName As String = Request.QueryString("Pluginname")
            ' "Clients" selects per-client rows by group and client; any other value, including a
            ' missing one, selects rows by configuration name.
            Select Case ConfigurationType
                Case "Clients"
                    Group = Request.QueryString("Group")
                    Client = Request.QueryString("Client")
                    PlugName = Request.QueryString("Pluginname")
                    dSet = clsPlugins.GetData(ConfigurationType, PlugName, Group, Client, "")
                    DivHostName.Visible = True
                Case Else
                    Configname = Request.QueryString("ConfigName")
                    PlugName = Request.QueryString("Pluginname")
                    ' Kept in a hidden field so WriteValues and the assign button still have the
                    ' name after a postback.
                    hdnConfigName.Value = Configname
                    dSet = clsPlugins.GetData(ConfigurationType, PlugName, "", "", Configname)
                    DivHostName.Visible = False
            End Select
            hdnConfigType.Value = ConfigurationType
            ' The label holds the encoded name, which btnAssignTo decodes again before building
            ' its URL.
            PluginName.Text = HttpUtility.HtmlEncode(PlugName)

            ' ReadValues must fill the fields before SetValues copies them into the controls.
            ReadValues()
            SetValues()
        End If
    End Sub

  
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            If Page.IsValid Then
                ' The fields are empty on a postback, so they must be refilled from the controls
                ' before anything is written.
                RetrieveValues()
                WriteValues(hdnConfigType.Value)
                ' For client configurations, the host is also recorded through
                ' InsertIntoClientUpdate together with this plugin's name.
                If hdnConfigType.Value = "Clients" Then clsPlugins.InsertIntoClientUpdate(Me.Hostname, _Name)
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Color.Green
            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = Color.Red
            End If
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub

    Protected Sub AddItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' Empty text is ignored, so blank software names are never added.
        If Me.TextBox1.Text <> "" Then
            Me.ListBox1.Items.Add(Me.TextBox1.Text)
            Me.TextBox1.Text = ""
        End If
    End Sub

    Protected Sub RemoveItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        If Me.ListBox1.SelectedIndex <> -1 Then
            ' The removed entry goes back into the text box so it can be edited and added again.
            Me.TextBox1.Text = Me.ListBox1.Items(Me.ListBox1.SelectedIndex).Text
            Me.ListBox1.Items.RemoveAt(Me.ListBox1.SelectedIndex)
        End If
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' The label text is HTML-encoded, so it is decoded before it is placed in the query
            ' string.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & HttpUtility.HtmlDecode(Me.PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & HttpUtility.HtmlDecode(Me.PluginName.Text))
        End If
    End Sub

    Sub ReadValues()
        Dim val As String
        Dim IsOK As Boolean
        Try
            IsOK = True

            ' val starts as the field's current value. When ReadValue reports failure, the field
            ' gets a default (60 seconds here, False for the flags below); otherwise val is
            ' converted back to the field's type.
            val = CheckSeconds
            If Not clsPlugins.ReadValue("CheckSeconds", val, dSet) Then
                CheckSeconds = 60
                IsOK = False
            Else
                CheckSeconds = CInt(val)
            End If
            val = CheckEnabled
            If Not clsPlugins.ReadValue("CheckEnabled", val, dSet) Then
                CheckEnabled = False
                IsOK = False
            Else
                CheckEnabled = CBool(val)
            End If
            val = LoggingEnabled
            If Not clsPlugins.ReadValue("LoggingEnabled", val, dSet) Then
                LoggingEnabled = False
                IsOK = False
            Else
                LoggingEnabled = CBool(val)
            End If
            ' A missing Hostname parameter falls back to the Client query value.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                IsOK = False
            End If

            val = NotifyEnabled
            If Not clsPlugins.ReadValue("NotifyEnabled", val, dSet) Then
                NotifyEnabled = False
                IsOK = False
            Else
                NotifyEnabled = CBool(val)
            End If

            val = SMSNotifyEnable
            If Not clsPlugins.ReadValue("SMSNotifyEnable", val, dSet) Then
                SMSNotifyEnable = False
                IsOK = False
            Else
                SMSNotifyEnable = CBool(val)
            End If

            'Read list of software to add to the Array
            If Not ReadSWList() Then
                ' If the list could not be read, this leaves a one-element array with an empty
                ' slot.
                ReDim SWarray(0)
                IsOK = False
            End If

            val = CheckFilterPatch
            If Not clsPlugins.ReadValue("FilterMSPatch", val, dSet) Then
                CheckFilterPatch = False
                IsOK = False
            Else
                CheckFilterPatch = CBool(val)
            End If


            val = CheckAutoFix
            If Not clsPlugins.ReadValue("AutoFix", val, dSet) Then
                CheckAutoFix = False
                IsOK = False
            Else
                CheckAutoFix = CBool(val)
            End If


            If Not clsPlugins.ReadValue("NumOfSW", NumOfSW, dSet) Then
                NumOfSW = 0
                IsOK = False
            End If


            ' Reached only when no exception escaped. An exception skips the remaining reads, so
            ' those fields keep whatever values they had.
            LoadedParameters = True

        Catch ex As Exception

        End Try
    End Sub

    Function ReadSWList() As Boolean
        Dim SWline As DataRowView
        Try

            Dim dv As DataView = dSet.Tables(0).DefaultView
            With dv
                ' Selects the software rows, whose Parameter begins with SWArray_, and orders them
                ' by their Parameter text.
                .RowFilter = "Parameter like 'SWArray_%'"
                .Sort = "Parameter"
            End With

            For Each SWline In dv
                If SWarray Is Nothing Then
                    ReDim SWarray(0)
                Else
                    ' Each row grows the array by one: a length of 2 becomes 3, and the new value
                    ' goes into index Length - 1.
                    ReDim Preserve SWarray(SWarray.Length)
                End If
                SWarray(SWarray.Length - 1) = SWline("Value")
            Next
            ' Also returns True when no rows match, which leaves SWarray as Nothing.
            Return True

        Catch ex As Exception
            Return False
        End Try
        
    End Function

    Sub WriteValues(ByVal ConfigType As String)
        Dim SW As String
        Dim cnt As Integer
        Try

            ' Existing rows for this host and plugin are deleted first, so entries removed from
            ' the list are not left behind. The configuration name is empty for Clients and taken
            ' from the hidden field otherwise.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            cnt = 0
            For Each SW In SWarray
                ' Entries are written as SWArray_0, SWArray_1 and so on, in list order, which is
                ' the row pattern ReadSWList reads back.
                clsPlugins.WriteValue(Hostname, _Name, "SWArray_" & cnt.ToString, SW, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                cnt += 1
            Next
            clsPlugins.WriteValue(Hostname, _Name, "FilterMSPatch", CheckFilterPatch, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "AutoFix", CheckAutoFix, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NumOfSW", NumOfSW, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
        Catch ex As Exception

        End Try
    End Sub

    Private Function RetrieveValues() As Boolean
        Dim i, imax As Integer
        Try

            Hostname = Me.txtHostName.Text
            CheckSeconds = UcFrequency1.CheckSeconds
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            imax = ListBox1.Items.Count
            ' With no items imax is 0, so ReDim(-1) creates an empty array, no SWArray_ rows are
            ' written and NumOfSW is 0.
            ReDim SWarray(imax - 1)
            For i = 0 To imax - 1
                SWarray(i) = ListBox1.Items(i).Text
            Next


            NumOfSW = imax
            CheckFilterPatch = chkFilterPatch.Checked
            CheckAutoFix = chkAutoFix.Checked
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SetValues()
        Try
            ' Copies the fields into the controls; any exception is ignored and leaves the
            ' remaining controls at their defaults.
            UcFrequency1.CheckSeconds = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            ' Guards against the case where ReadSWList found no software rows.
            If SWarray IsNot Nothing Then
                For Each SW As String In SWarray
                    ListBox1.Items.Add(SW)
                Next
            End If
            chkFilterPatch.Checked = CheckFilterPatch
            chkAutoFix.Checked = CheckAutoFix

        Catch ex As Exception

        End Try

    End Sub

    
End Class
