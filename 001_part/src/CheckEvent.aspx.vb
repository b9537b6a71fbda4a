' Edits the settings of the event-log check plugin, either for one client host or for a named
' shared configuration, chosen by the ConfigType query string. On the first request the stored
' parameters are loaded into dSet, copied into the page fields by ReadValues, and pushed onto the
' controls by SetValues. The event filters are kept in a two-row string array and shown as a tree
' with five fixed category roots, where btnAdd and btnRemove edit the children. On save,
' RetrieveValues copies the controls back into the fields and WriteValues deletes and rewrites
' every parameter, so the fields act as the shared state between the two directions.
#Region "Imports"

Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web.UI.WebControls
Imports Telerik.WebControls

#End Region

Partial Class Plugins_CheckEvent
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Read from the stored "Hostname" parameter, or from the "Client" query string when that is
    ''' absent; on save it is replaced by the text box and used as the key for every write.
    ''' </summary>
    Friend Hostname As String
    ''' <summary>
    ''' Set True at the end of ReadValues even when some reads fell back to defaults.
    ''' </summary>
    Friend LoadedParameters As Boolean

    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Declared but not read or assigned anywhere in this page.
    ''' </summary>
    Friend myDTFI As DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Stored parameters for this plugin; ReadEventList expects table 0 to have "Parameter" and
    ''' "value" columns.
    ''' </summary>
    Friend dSet As DataSet
    'new variables for the checkevent plugin
    Public _Name As String = "CheckEvent"
    ''' <summary>
    ''' Row 0 holds each filter's text and row 1 its kind code (ID, SO, CA, TY or ME); the second
    ''' index is the filter number, from 0 to EventFiltersNumber - 1.
    ''' </summary>
    Public EventFilters(,) As String
    ''' <summary>
    ''' -1 means no count has been read yet; ReadEventList leaves the array unsized in that case.
    ''' </summary>
    Public EventFiltersNumber As Integer = -1
    ''' <summary>
    ''' Either "Exclusion" or "Inclusion", mapped to RadioButton47 and RadioButton46.
    ''' </summary>
    Public EventFilterLogic As String = "Exclusion"
    Public ManualRecovery As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading runs only on the first request, so postbacks keep the tree and check boxes as
        ' the user edited them instead of reloading stored values.
        If Not IsPostBack Then

            Dim ConfigType As String
            Dim ClientName As String
            Dim PluginName As String
            Dim GroupName As String
            Dim ConfigName As String

            ConfigType = Request.QueryString("ConfigType")
            PluginName = Request.QueryString("Pluginname")
            ' A client configuration is looked up by group and client; any other type is looked up
            ' by configuration name.
            If ConfigType = "Clients" Then
                GroupName = Request.QueryString("Group")
                ClientName = Request.QueryString("Client")
                PluginName = Request.QueryString("Pluginname")

                dSet = clsPlugins.GetData(ConfigType, PluginName, GroupName, ClientName, "")

                DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                PluginName = Request.QueryString("Pluginname")
                ' Kept in a hidden field because the query string value is needed again on save
                ' and assign.
                hdnConfigName.Value = ConfigName

                dSet = clsPlugins.GetData(ConfigType, PluginName, "", "", ConfigName)

                DivHostName.Visible = False
            End If

            hdnConfigType.Value = ConfigType
            Me.PluginName.Text = PluginName

            ' ReadValues must run before SetValues, since SetValues only copies the fields it
            ' fills onto the controls.
            ReadValues()
            SetValues()
            ' The item values equal the root node texts that SetValues creates, which lets btnAdd
            ' find the root with FindNode.
            DropDownFilter.Items.Add(New ListItem("Event ID", "Event ID"))
            DropDownFilter.Items.Add(New ListItem("Event Source", "Event Source"))
            DropDownFilter.Items.Add(New ListItem("Event Category", "Event Category"))
            DropDownFilter.Items.Add(New ListItem("Event Type", "Event Type"))
            DropDownFilter.Items.Add(New ListItem("Event Message", "Event Message"))
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try

            ' The page validators decide whether anything is written at all.
            If Me.Page.IsValid Then

                ' RetrieveValues must come first so that WriteValues writes the edited values
                ' rather than those loaded earlier.
                RetrieveValues()
                WriteValues(hdnConfigType.Value)
                If hdnConfigType.Value = "Clients" Then
                    ' Only client configurations record a pending update for the host in the save
                    ' text box.
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
                End If

                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                statusLabel.Text = "Error in saving Configuration !!"
                statusLabel.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception

            ' Shows exceptions from the save steps; WriteValues catches its own exceptions, so
            ' failures inside it do not reach here.
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try

    End Sub

    Protected Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim RootIndex As Integer

        If (Not TextBox1.Text = "") Then
            Dim ChildNode As New TreeNode(TextBox1.Text)
            ' A root node's value path is its text, so the selected item ("Event ID", for example)
            ' finds the root of that name.
            RootIndex = TreeView2.Nodes.IndexOf(TreeView2.FindNode(DropDownFilter.SelectedValue.Trim))
            TreeView2.Nodes(RootIndex).ChildNodes.Add(ChildNode)
            TextBox1.Text = ""
        End If

    End Sub
    Protected Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim i As Short = 0
        For Each RootNode As TreeNode In TreeView2.Nodes
            If RootNode.ChildNodes.Count > 0 Then
                ' Walks children from the last to the first, so removing one does not shift the
                ' indexes still to be visited; with three children checked at 0 and 2, index 2
                ' goes first and index 0 stays in place.
                i = CShort(RootNode.ChildNodes.Count - 1)
                While i >= 0
                    If RootNode.ChildNodes(i).Checked Then
                        RootNode.ChildNodes.Remove(RootNode.ChildNodes(i))
                    End If
                    i -= 1S
                End While
            End If
        Next
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignTo.Click
        If hdnConfigType.Value = "Clients" Then
            ' A client configuration is identified by the host name text box, a shared one by the
            ' stored configuration name.
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ClientName=" + txtHostName.Text + "&Pluginname=" + PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + hdnConfigType.Value + "&ConfigName=" + hdnConfigName.Value + "&Pluginname=" + PluginName.Text)
        End If


    End Sub
    '##################################################################
    '.SYNOPSIS
    '   Reads operator relevant configuration values from the parameters.
    '.DESCRIPTION
    '   Reads operator relevant configuration values from the parameters.
    '##################################################################
    Public Sub ReadValues()
        ' Each parameter that cannot be read gets a default in place of a stored value; any
        ' exception ends the method silently.
        Try
            Dim Success As Boolean = True

            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                Success = False
            End If

            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                Success = False
            End If
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                ' Without a stored host name the page falls back to the client named in the
                ' request.
                Hostname = Request.QueryString("Client")
                Success = False
            End If

            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                Success = False
            End If
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                Success = False
            End If

            If Not clsPlugins.ReadValue("ManualRecovery", ManualRecovery, dSet) Then
                ManualRecovery = False
                Success = False
            End If

            'specific to this plugin
            If Not clsPlugins.ReadValue("EventFilterLogic", EventFilterLogic, dSet) Then
                EventFilterLogic = "Exclusion"
                Success = False
            End If

            ' With no stored count, or when the list cannot be read, the fifteen default filters
            ' replace the array and the count.
            If Not clsPlugins.ReadValue("EventFiltersNumber", EventFiltersNumber, dSet) Then
                EventFiltersNumber = 0
                Call SetDefaultFilters()
                Success = False
            Else
                If Not ReadEventList() Then
                    'default filters must be set
                    Call SetDefaultFilters()
                    Success = False
                End If

            End If

            LoadedParameters = True

        Catch ex As Exception
        End Try

    End Sub


    Public Function ReadEventList() As Boolean
        Dim FoundParameters As Boolean = False
        Try
            Dim i As Integer
            ' Filters the same view twice, once for row 0 and once for row 1 of EventFilters.
            Dim dView As DataView = dSet.Tables(0).DefaultView

            With dView
                .RowFilter = "Parameter like 'EventFilters_0_%'"
                ' Sorting is textual, so with 11 entries the order is _0, _1, _10, _2, and so on;
                ' both passes use the same order, so position i pairs a value with its own kind
                ' code.
                .Sort = "Parameter"
            End With
            i = EventFiltersNumber
            If Not i = -1 Then
                ' Sized for exactly EventFiltersNumber entries; a count of 0 gives an empty array,
                ' which still counts as found.
                ReDim EventFilters(1, i - 1)
                While i > 0
                    i -= 1
                    ' Fills from the last position down; fewer matching rows than the count makes
                    ' Item throw, and the catch then returns whatever was found before.
                    EventFilters(0, i) = CStr(dView.Item(i).Item("value"))

                End While
            End If

            With dView
                .RowFilter = ""
                .RowFilter = "Parameter like 'EventFilters_1_%'"
                .Sort = "Parameter"
            End With
            i = EventFiltersNumber
            If Not i = -1 Then
                While i > 0
                    i -= 1
                    EventFilters(1, i) = CStr(dView.Item(i).Item("value"))

                End While
            End If
            ' Success means only that the array exists, either just sized here or left from an
            ' earlier call.
            If EventFilters IsNot Nothing Then
                FoundParameters = True

            End If


        Catch ex As Exception

        End Try
        Return FoundParameters
    End Function

    Private Sub SetDefaultFilters()

        ' Fifteen entries: one event type, nine event IDs and five sources, in that index order.
        EventFiltersNumber = 15 '15 filters by default
        ReDim EventFilters(1, EventFiltersNumber - 1)
        'Event Types
        EventFilters(1, 0) = "TY"
        EventFilters(0, 0) = "Information"

        'Event IDs
        EventFilters(1, 1) = "ID"
        EventFilters(0, 1) = "100"

        EventFilters(1, 2) = "ID"
        EventFilters(0, 2) = "36"

        EventFilters(1, 3) = "ID"
        EventFilters(0, 3) = "312"

        EventFilters(1, 4) = "ID"
        EventFilters(0, 4) = "318"

        EventFilters(1, 5) = "ID"
        EventFilters(0, 5) = "537"

        EventFilters(1, 6) = "ID"
        EventFilters(0, 6) = "680"

        EventFilters(1, 7) = "ID"
        EventFilters(0, 7) = "8021"

        EventFilters(1, 8) = "ID"
        EventFilters(0, 8) = "10006"

        EventFilters(1, 9) = "ID"
        EventFilters(0, 9) = "36871"

        'Event Sources
        EventFilters(1, 10) = "SO"
        EventFilters(0, 10) = "Perflib"
        EventFilters(1, 11) = "SO"
        EventFilters(0, 11) = "MRxSmb"
        EventFilters(1, 12) = "SO"
        EventFilters(0, 12) = "Security"
        EventFilters(1, 13) = "SO"
        EventFilters(0, 13) = "Print"
        EventFilters(1, 14) = "SO"
        EventFilters(0, 14) = "PelveNia"
    End Sub

    Public Sub WriteValues(ByVal ConfigType As String)
        Try

            ' Removes all stored parameters for this host and plugin first, so filters from a
            ' longer earlier list do not remain; for clients the configuration name passed is
            ' empty.
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))

            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "ManualRecovery", ManualRecovery, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            'specific to this plugin
            clsPlugins.WriteValue(Hostname, _Name, "EventFiltersNumber", EventFiltersNumber, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            clsPlugins.WriteValue(Hostname, _Name, "EventFilterLogic", EventFilterLogic, ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))


            ' Writes each filter as a pair of parameters named by row and index, such as
            ' EventFilters_0_3 and EventFilters_1_3, which ReadEventList reads back by prefix.
            Dim p As Integer = EventFiltersNumber
            While p > 0
                p -= 1
                clsPlugins.WriteValue(Hostname, _Name, "EventFilters_0_" + p.ToString, EventFilters(0, p), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
                clsPlugins.WriteValue(Hostname, _Name, "EventFilters_1_" + p.ToString, EventFilters(1, p), ConfigType, IIf(ConfigType = "Clients", "", hdnConfigName.Value))
            End While

        Catch ex As Exception

        End Try

    End Sub

    '##################################################################
    '.SYNOPSIS
    '   Reads operator relevant values.
    '.DESCRIPTION
    '   Reads operator relevant values into the control.
    '##################################################################
    Private Function RetrieveValues() As Boolean
        Try
            Hostname = txtHostName.Text

            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            ManualRecovery = CheckBox3.Checked

            'save event filters
            Dim Index As Integer = 0
            ' Starts with a small array so that it exists even when the tree has no filters;
            ' EventFiltersNumber is then 0 and no entry is written.
            ReDim EventFilters(2, 2)
            For Each ParentNode As TreeNode In TreeView2.Nodes
                For Each ChildNode As TreeNode In ParentNode.ChildNodes
                    ' Grows by one column per child; ReDim Preserve may only change the last
                    ' dimension, which is why the filter number is the second index.
                    ReDim Preserve EventFilters(2, Index)
                    ' The root text picks the kind code, the reverse of the mapping in SetValues.
                    Select Case ParentNode.Text
                        Case "Event ID"
                            EventFilters(1, Index) = "ID"
                        Case "Event Source"
                            EventFilters(1, Index) = "SO"
                        Case "Event Category"
                            EventFilters(1, Index) = "CA"
                        Case "Event Type"
                            EventFilters(1, Index) = "TY"
                        Case "Event Message"
                            EventFilters(1, Index) = "ME"
                    End Select
                    EventFilters(0, Index) = ChildNode.Text
                    Index += 1

                Next

            Next

            ' RadioButton47 selects exclusion; any other state stores inclusion.
            If RadioButton47.Checked Then
                EventFilterLogic = "Exclusion"
            Else
                EventFilterLogic = "Inclusion"
            End If
            EventFiltersNumber = Index
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '##################################################################
    '.SYNOPSIS
    '   Sets configuration values to the parameters.
    '.DESCRIPTION
    '   Sets configuration values to the parameters.
    '##################################################################
    Private Sub SetValues()
        Try
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            CheckBox3.Checked = ManualRecovery

            ' Clearing first rebuilds the five roots in the same order as the drop-down items.
            TreeView2.Nodes.Clear()

            Dim eventidRoot As New TreeNode("Event ID")
            ' Roots get no check box, so btnRemove can only remove filter entries, never a
            ' category.
            eventidRoot.ShowCheckBox = False
            TreeView2.Nodes.Add(eventidRoot)

            Dim eventsourceRoot As New TreeNode("Event Source")
            eventsourceRoot.ShowCheckBox = False
            TreeView2.Nodes.Add(eventsourceRoot)

            Dim eventcategoryRoot As New TreeNode("Event Category")
            eventcategoryRoot.ShowCheckBox = False
            TreeView2.Nodes.Add(eventcategoryRoot)

            Dim eventtypeRoot As New TreeNode("Event Type")
            eventtypeRoot.ShowCheckBox = False
            TreeView2.Nodes.Add(eventtypeRoot)

            Dim eventmessageRoot As New TreeNode("Event Message")
            eventmessageRoot.ShowCheckBox = False
            TreeView2.Nodes.Add(eventmessageRoot)

            Dim ChildNode As TreeNode
            Dim Index As Integer = EventFiltersNumber
            ' Adds filters from the last index to the first, so each category lists them in
            ' reverse of stored order; with the defaults, "36871" comes first under Event ID and
            ' "100" last.
            While Index > 0
                Index -= 1
                ChildNode = New TreeNode(EventFilters(0, Index))
                ' Entries with any other kind code are not shown, and RetrieveValues will then not
                ' save them.
                Select Case EventFilters(1, Index)
                    Case "ID"
                        eventidRoot.ChildNodes.Add(ChildNode)
                    Case "SO"
                        eventsourceRoot.ChildNodes.Add(ChildNode)
                    Case "CA"
                        eventcategoryRoot.ChildNodes.Add(ChildNode)
                    Case "TY"
                        eventtypeRoot.ChildNodes.Add(ChildNode)
                    Case "ME"
                        eventmessageRoot.ChildNodes.Add(ChildNode)

                End Select
            End While
            If EventFilterLogic = "Exclusion" Then
                RadioButton47.Checked = True
            Else
                RadioButton46.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
