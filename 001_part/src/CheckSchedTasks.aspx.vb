' Edits the settings of one plugin instance, either for a single client (chosen by the Group and
' Client query values) or for a named configuration. On first load, GetData fills dSet with the
' stored parameter rows. ReadValues then copies those rows into the fields, using defaults for any
' that are missing, and SetValues pushes the fields into the controls. On save, RetrieveValues
' pulls the controls back into the fields, and WriteValues deletes the stored set before writing
' every parameter again; each excluded task is stored as a numbered Task_ row. The hidden fields
' carry the config type and name across postbacks, because page fields are rebuilt empty on every
' request.
Partial Class Plugins_CheckSchedTasks
    Inherits System.Web.UI.Page


    Public _Name As String = "CheckSchedTasks"

    ''' <summary>
    ''' Filled either from the Task_ rows by ReadExcludedTask or from ListBox1 by RetrieveValues; it
    ''' stays Nothing when no Task_ rows were loaded.
    ''' </summary>
    Public ExcludedTaskArray() As String
    Public SchedTaskName As String



    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Public ErrorCode As Integer = 0
    Friend dSet As Data.DataSet

    ''' <summary>
    ''' Only runs on the first request; later postbacks keep the control values from view state
    ''' instead of reloading from the store.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim ClientName As String
            Dim ConfigName As String

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim GroupName As String
            Dim PluginNameValue As String = Request.QueryString("Pluginname")
            If ConfigType = "Clients" Then
                GroupName = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                PluginNameValue = Request.QueryString("Pluginname")
                ' A client lookup passes an empty config name, and the named-config branch below
                ' passes empty group and client values instead.
                dSet = clsPlugins.GetData(ConfigType, PluginNameValue, GroupName, ClientName, "")

                DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                PluginNameValue = Request.QueryString("Pluginname")
                ' Kept in a hidden field so that save and assign, which run on postbacks without
                ' the query string values, still know which named configuration to use.
                hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, PluginNameValue, "", "", ConfigName)
                DivHostName.Visible = False
            End If
            hdnConfigType.Value = ConfigType
            ' Encoded for display; btnAssignTo_Click decodes it again before putting it in the
            ' redirect URL.
            PluginName.Text = Server.HtmlEncode(PluginNameValue)
            ' ReadValues must run before SetValues, because SetValues only copies the fields that
            ' ReadValues filled.
            ReadValues()
            SetValues()
        End If
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If Page.IsValid = True Then
                RetrieveValues()
                ' Uses the hidden field rather than the query string, which may no longer carry
                ' ConfigType on a postback.
                WriteValues(hdnConfigType.Value)
                If hdnConfigType.Value = "Clients" Then
                    ' Only client configurations queue an update record for the host.
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
                End If
                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    Protected Sub AddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        If TextBox1.Text <> "" Then
            ListBox1.Items.Add(TextBox1.Text)
            TextBox1.Text = ""
        End If

    End Sub
    Protected Sub RemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

        If ListBox1.SelectedIndex <> -1 Then
            ' The removed entry is put back into the text box, so it can be edited and added
            ' again.
            TextBox1.Text = ListBox1.Items(ListBox1.SelectedIndex).Text
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If

    End Sub

    Protected Sub btnAssignTo_Click(sender As Object, e As EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ClientName=" & txtHostName.Text & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If

    End Sub

    ''' <summary>
    ''' Missing parameters fall back to defaults: 60 check seconds, every flag false, and the host
    ''' name taken from the Client query value.
    ''' </summary>
    Public Sub ReadValues()
        Dim bAllRead As Boolean
        Try
            bAllRead = True
            If clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) = False Then
                CheckSeconds = 60
                bAllRead = False
            End If

            If clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) = False Then
                CheckEnabled = False
                bAllRead = False
            End If
            If clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) = False Then
                LoggingEnabled = False
                bAllRead = False
            End If
            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                Hostname = Request.QueryString("Client")
                bAllRead = False
            End If
            If clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) = False Then
                NotifyEnabled = False
                bAllRead = False
            End If
            If clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) = False Then
                SMSNotifyEnable = False
                bAllRead = False
            End If
            If ReadExcludedTask() = False Then
                bAllRead = False
            End If
            ' Set even when some parameters fell back to defaults; it stays False only if an
            ' exception skipped this line.
            LoadedParameters = True
        Catch ex As Exception

        End Try
    End Sub

    Public Function ReadExcludedTask() As Boolean

        Try
            Dim dView As DataView
            Dim TaskName As String
            With dSet.Tables(0)
                dView = .DefaultView
            End With

            With dView
                ' Picks every parameter row whose name starts with Task_, which is how WriteValues
                ' stores the excluded tasks.
                .RowFilter = "Parameter like 'Task_%'"
                ' This is a string sort, so Task_10 comes before Task_2, and the reloaded list
                ' order can differ from the saved order once ten or more tasks exist.
                .Sort = "Parameter"
            End With
            Dim drv As DataRowView

            For Each drv In dView

                If ExcludedTaskArray Is Nothing Then
                    ReDim ExcludedTaskArray(0)
                Else
                    ' Grows the array by one slot: a length of 2 becomes an upper bound of 2,
                    ' which is a length of 3, and the new value goes into index 2.
                    ReDim Preserve ExcludedTaskArray(ExcludedTaskArray.Length)
                End If
                ExcludedTaskArray(ExcludedTaskArray.Length - 1) = drv("Value")
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Sub WriteValues(ByVal ConfigType As String)
        Try

            ' Clearing the stored set first makes sure that tasks removed from the list do not
            ' survive as stale Task_ rows. Client configurations pass an empty config name.
            clsPlugins.DeleteValue(Hostname, Me._Name, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "CheckSeconds", CheckSeconds, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "CheckEnabled", CheckEnabled, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "LoggingEnabled", LoggingEnabled, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "Hostname", Hostname, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "NotifyEnabled", NotifyEnabled, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, Me._Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
            Dim NumValue As Integer = 0
            For Each ExcludeItem As String In ExcludedTaskArray
                ' Rows are numbered from 0 in array order, so three tasks are written as Task_0,
                ' Task_1 and Task_2.
                clsPlugins.WriteValue(Hostname, Me._Name, "Task_" + NumValue.ToString, ExcludeItem, ConfigType, If(ConfigType = "Clients", "", hdnConfigName.Value))
                NumValue = NumValue + 1
            Next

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
            ' With an empty list, i is 0 and ReDim to -1 creates a zero-length array, so
            ' WriteValues writes no Task_ rows.
            Dim i As Integer = ListBox1.Items.Count
            ReDim ExcludedTaskArray(i - 1)

            While i > 0
                ' Fills the array from the last index down to the first, so it keeps the same
                ' order as the list box.
                ExcludedTaskArray(i - 1) = ListBox1.Items(i - 1).Text
                i -= 1
            End While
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
            ' Rebuilds the list box from the loaded excluded tasks, in the order the sorted view
            ' returned them.
            For Each ExcludeItem As String In ExcludedTaskArray
                ListBox1.Items.Add(ExcludeItem)
            Next

        Catch ex As Exception

        End Try


    End Sub

End Class
