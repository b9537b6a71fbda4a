' Serves the settings page for the NTBackup check plugin: on the first load it reads stored
' parameters for either one client or a named configuration, fills the form controls, and on save
' copies the controls back into fields and writes them all again. Page_Load picks the data set
' from the query string, ReadValues turns rows into fields with defaults, and SetValues pushes
' fields into controls. btnSave_Click runs the reverse path through RetrieveValues and
' WriteValues. The fields only live for one request, so each path must fill them before they are
' used.
Imports System.Globalization

Partial Class Plugins_CheckNTBackup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Key passed to every write and shown in the host name box; comes from the stored "Hostname"
    ''' parameter or, failing that, the "Client" query value.
    ''' </summary>
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer = 60
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend dSet As DataSet
    ''' <summary>
    ''' Plugin key under which all parameters are written and the client update is queued.
    ''' </summary>
    Public _Name As String = "CheckNTBackup"
    Public SearchArray() As String
    ''' <summary>
    ''' Default backup data folder on the system drive: for a system directory of
    ''' C:\Windows\system32 the root is "C:\", and the fixed relative path is appended. ReadValues
    ''' repeats the same expression as its fallback.
    ''' </summary>
    Public Path As String = System.IO.Path.GetPathRoot(Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar).ToString & "Documents and Settings\Administrator\Local Settings\Application Data\Microsoft\Windows NT\NTBackup\data"
    Public LogPath As String = ""
    ''' <summary>
    ''' Defaults of 2 and 0 agree with the fallbacks in ReadValues, and CheckHour must stay within 1
    ''' to 24 for SetValues to select it.
    ''' </summary>
    Public CheckHour As Integer = 2
    Public CheckMinutes As Integer = 0

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs only on the first request; on postbacks the controls keep their own state and the
        ' fields stay unset.
        If Not IsPostBack Then
            Dim ConfigType, ClientName, Group, ConfigName, Plugin As String
            ConfigType = Request.QueryString("ConfigType")
            Plugin = Request.QueryString("Pluginname")


            ' "Clients" loads one client's rows by group and client name and shows the host name
            ' box; any other type loads a named configuration, whose name is kept in a hidden
            ' field for later saves and redirects.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                Plugin = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, Plugin, Group, ClientName, "")
                DivHostName.Visible = True
            Else

                ConfigName = Request.QueryString("ConfigName")
                Plugin = Request.QueryString("Pluginname")

                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, Plugin, "", "", ConfigName)
                DivHostName.Visible = False

            End If

            hdnConfigType.Value = ConfigType
            ' Encoded here and decoded again in btnAssignTo_Click before it goes into the
            ' redirect.
            PluginName.Text = Server.HtmlEncode(Plugin)


            ' ReadValues must come first, since SetValues reads the fields it fills.
            ReadValues()
            SetValues()

        End If

    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click


        Try
            ' RetrieveValues has to run before WriteValues, because the fields are empty on a
            ' postback until copied from the controls.
            If Page.IsValid Then
                RetrieveValues()
                WriteValues(hdnConfigType.Value)

                ' Only client configurations queue an update for the host; named configurations
                ' are only stored.
                If hdnConfigType.Value = "Clients" Then clsPlugins.InsertIntoClientUpdate(Hostname, _Name)


                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green

            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            ' WriteValues catches its own exceptions, so only errors raised elsewhere in this
            ' block reach this message.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try


    End Sub


    Protected Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Empty input is ignored, but repeated keywords are added again.
        If txtSearch.Text <> "" Then

            ListBox1.Items.Add(txtSearch.Text)

            txtSearch.Text = ""
        End If

    End Sub

    Protected Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If ListBox1.SelectedIndex <> -1 Then
            ' Puts the removed keyword back in the text box so it can be edited and added again.
            txtSearch.Text = ListBox1.Items(ListBox1.SelectedIndex).Text
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If

    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        If hdnConfigType.Value = "Clients" Then

            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))

        Else

            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))

        End If

    End Sub

    ''' <summary>
    ''' Each parameter that ReadValue cannot supply gets its default, so every field has a value
    ''' even for a new client or configuration.
    ''' </summary>
    Sub ReadValues()
        Try
            Dim ret As Boolean = True
            If clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) = False Then
                CheckSeconds = 60
                ret = False
            End If
            If clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) = False Then
                CheckEnabled = False
                ret = False
            End If
            If clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) = False Then
                LoggingEnabled = False
                ret = False
            End If

            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                Hostname = Request.QueryString("Client")
                ret = False
            End If

            If clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) = False Then
                NotifyEnabled = False
                ret = False
            End If


            If clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) = False Then
                SMSNotifyEnable = False
                ret = False
            End If

            If clsPlugins.ReadValue("Path", Path, dSet) = False Then
                Path = System.IO.Path.GetPathRoot(Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar).ToString & "Documents and Settings\Administrator\Local Settings\Application Data\Microsoft\Windows NT\NTBackup\data"
                ret = False
            End If
            If clsPlugins.ReadValue("CheckHour", CheckHour, dSet) = False Then
                CheckHour = 2
                ret = False
            End If
            If clsPlugins.ReadValue("CheckMinutes", CheckMinutes, dSet) = False Then
                CheckMinutes = 0
                ret = False
            End If


            ' With no stored keywords, three defaults are used: "Error", "Critical" and "Unable".
            If ReadSearchArray() = False Then
                ReDim SearchArray(2)
                SearchArray(0) = "Error"
                SearchArray(1) = "Critical"
                SearchArray(2) = "Unable"

                ret = False
            End If

            ' Set only when no exception was raised above.
            LoadedParameters = True
        Catch ex As Exception
        End Try
    End Sub

    Function ReadSearchArray() As Boolean

        ' False stays the result if an exception is caught below.
        ReadSearchArray = False

        Dim RowView As DataRowView
        Dim dView As DataView

        Try
            If dSet.Tables(0).Rows.Count = 0 Then
                Return False
            End If

            dView = dSet.Tables(0).DefaultView

            With dView
                ' DataView LIKE treats only % and * as wildcards, so this keeps rows whose
                ' Parameter starts with "Keyword_", the names WriteValues creates.
                .RowFilter = "Parameter like '" & "Keyword" & "_%" & "'"
                ' Sorting is textual, so "Keyword_10" comes before "Keyword_2".
                .Sort = "Parameter"
            End With

            If dView.Count = 0 Then
                Return False
            End If

            For Each RowView In dView
                If SearchArray Is Nothing Then
                    ReDim SearchArray(0)
                Else
                    ' Grows the array by one: a length of 2 becomes ReDim(2), length 3, and the
                    ' new value goes in the last slot.
                    ReDim Preserve SearchArray(SearchArray.Length)
                End If

                SearchArray(SearchArray.Length - 1) = CStr(RowView("Value"))

            Next

            Return True

        Catch ex As Exception
        End Try

    End Function


    Sub WriteValues(ByVal ConfigType As String)
        Try
            ' The delete comes before the writes so that it cannot remove the values written next;
            ' client rows use an empty configuration name, others the hidden configuration name.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "Path", Path, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckHour", CheckHour, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "CheckMinutes", CheckMinutes, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


            Dim count As Integer
            ' Keywords are written as Keyword_0, Keyword_1 and so on, with count starting at 0, in
            ' list order.
            For Each Keyword As String In SearchArray
                clsPlugins.WriteValue(Hostname, _Name, "Keyword_" & count.ToString, Keyword, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                count += 1
            Next

        Catch ex As Exception

        End Try


    End Sub

    Private Function RetrieveValues() As Boolean

        Try
            Dim count As Integer
            Hostname = txtHostName.Text
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Path = txtLogPath.Text
            count = ListBox1.Items.Count
            ' With no list items this is ReDim(-1), which gives an empty array, so no keywords are
            ' written.
            ReDim SearchArray(count - 1)

            ' Fills from the last item down to the first, keeping list order in the array.
            While count > 0
                SearchArray(count - 1) = ListBox1.Items(count - 1).Text
                count -= 1
            End While

            ' ComboBox1 holds hours 1 to 24, so index 0 means hour 1; ComboBox2 holds minutes 0 to
            ' 59, so its index is the minute.
            CheckHour = ComboBox1.SelectedIndex + 1
            CheckMinutes = ComboBox2.SelectedIndex

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub SetValues()
        Try
            Dim count As Integer

            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable


            ' ReadValues always leaves SearchArray filled, with defaults if needed.
            For Each s As String In SearchArray
                ListBox1.Items.Add(s)
            Next

            For count = 1 To 24

                ComboBox1.Items.Add(CStr(count))
            Next

            ' A CheckHour of 2 selects index 1, the item "2"; a value outside 1 to 24 throws, and
            ' the catch then skips the minute list and the path box.
            ComboBox1.SelectedIndex = CheckHour - 1

            For count = 0 To 59

                ComboBox2.Items.Add(CStr(count))
            Next

            ComboBox2.SelectedIndex = CheckMinutes


            txtLogPath.Text = Path

        Catch ex As Exception

        End Try
    End Sub

End Class
