' Builds Telerik RadTreeView navigation menus from database data: client groups and hosts,
' notification and trouble-ticket status counts, plugins, saved searches, configurations, software
' and hardware inventories. Public loaders receive the target tree views and call private builders
' that each return one root RadTreeNode. The loaders then clear or append to each tree and expand
' its first node. Group and hardware trees are built by walking rows sorted by a key and starting
' a new parent node whenever that key changes, so rows sharing a key must be adjacent. Per-host
' counts come from a separately fetched count set and are matched to each host through a DataView
' filter on HostName.
Imports System.Data
Imports System.Web.UI
Imports Telerik.WebControls
Imports Telerik.Charting.Styles

''' <summary>
''' Holds no fields, so no state carries over between calls. Each builder creates its own
''' clsDBTransaction and queries again. The notification loader is the exception: it works from the
''' client-group DataSet its caller passes in.
''' </summary>
Public Class Menu2
    ''' <summary>
    ''' Routes by menu name. "Configure" and "Clients" both go to LoadConfigureMenu2, where Type,
    ''' not MenuType, decides which tree is built. Every other listed or unlisted MenuType returns
    ''' without touching Menu2TreeView.
    ''' </summary>
    Public Sub Load(ByVal MenuType As String, ByRef Menu2TreeView As RadTreeView, Optional ByVal Type As String = "")

        Select Case MenuType
            Case "Home"

            Case "Notifications"

            Case "Software"

            Case "Configure"
                LoadConfigureMenu2(Menu2TreeView, Type)

            Case "Clients"
                LoadConfigureMenu2(Menu2TreeView, Type)

            Case "Plug-ins"

            Case "Assets"

        End Select

    End Sub

    ''' <summary>
    ''' Fills four trees from one pass over dsClientGroup. The client tree nests groups, then hosts,
    ''' then per-host Critical/Warning/Information nodes. The notification tree has one node per
    ''' category, listing only the hosts with a nonzero count. The plugin and search trees are
    ''' rebuilt at the end.
    ''' </summary>
    Public Sub LoadNotificationsMenu2(ByRef ClientTreeView As RadTreeView, ByRef NotificationTreeView As RadTreeView, ByRef PluginsTreeView As RadTreeView, ByRef SearchTreeView As RadTreeView, ByVal dsClientGroup As DataSet, ByVal CheckDate As Date, ByVal Recovered As Boolean)

        ' When the DataSet is Nothing or its first table has no rows, nothing is cleared or
        ' rebuilt. All four trees keep whatever nodes they already had.
        If Not dsClientGroup Is Nothing Then

            If dsClientGroup.Tables(0).Rows.Count > 0 Then

                Dim clientNode As RadTreeNode
                Dim iGroupClientCount As Integer = 0
                ' Seeding pregroup with the first row's group sends the first row through the
                ' same-group branch, into ggNode, which is initialised to that group just before
                ' the loop.
                Dim pregroup As String = dsClientGroup.Tables(0).Rows(0)("GroupName")
                Dim ggNode As RadTreeNode = New RadTreeNode()
                Dim nGroup As RadTreeNode = New RadTreeNode()
                With nGroup
                    .Text = "Clients"
                    .Value = "Clients"
                    .ImageUrl = "Group.gif"
                End With
                ' Counts for every host are fetched once here, then looked up per row by GetCount,
                ' instead of querying once per host.
                Dim dsCount As DataSet = clsNotification.GetNotificationCountByHostName(CheckDate, Recovered)

                Dim CriticalCount, WarningCount, InformationCount As Integer
                CriticalCount = 0
                WarningCount = 0
                InformationCount = 0

                Dim TotalCriticalCount = 0
                Dim TotalWarningCount = 0
                Dim TotalInformationCount = 0

                ' Each category root starts with an "All Clients" child at index 0. After the
                ' loop, that child and the root both get the category total appended through
                ' Nodes(0).
                Dim nGroupCritical As RadTreeNode = New RadTreeNode
                With nGroupCritical
                    .Text = "Critical"
                    .Value = "Critical"
                    .ImageUrl = "Criticle.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    ' The "All Clients" child carries the category name as its Value, the same
                    ' Value as its parent category node.
                    nNode.Value = "Critical"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                Dim nGroupWarning As RadTreeNode = New RadTreeNode
                With nGroupWarning
                    .Text = "Warning"
                    .Value = "Warning"
                    .ImageUrl = "Warning.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    nNode.Value = "Warning"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                Dim nGroupInformation As RadTreeNode = New RadTreeNode
                With nGroupInformation
                    .Text = "Information"
                    .Value = "Information"
                    .ImageUrl = "Recovers.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    nNode.Value = "Information"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                ggNode.Text = dsClientGroup.Tables(0).Rows(0)("GroupName")
                ggNode.Value = dsClientGroup.Tables(0).Rows(0)("GroupName")
                ggNode.ImageUrl = "Group.gif"
                ' Rows are grouped only by comparing with the previous row's GroupName. If a
                ' group's rows are not adjacent, the group appears more than once as separate
                ' sibling nodes with the same name.
                For Each gRow As DataRow In dsClientGroup.Tables(0).Rows

                    If pregroup = CStr(gRow("GroupName")) Then
                        clientNode = New RadTreeNode()
                        clientNode.ImageUrl = "PC.gif"
                        With clientNode
                            .Text = gRow("HostName")
                            .Value = gRow("HostName")
                        End With

                        ' GetCount resets all three counts to zero before looking up the host, so
                        ' a host missing from dsCount shows plain labels rather than the previous
                        ' host's numbers.
                        GetCount(dsCount, gRow("HostName"), CriticalCount, WarningCount, InformationCount, CheckDate)

                        Dim crNode As New RadTreeNode
                        ' The count is appended only when nonzero. With CriticalCount = 2 the
                        ' label is "Critical(2)"; with 0 it stays "Critical".
                        crNode.Text = "Critical" & IIf(CriticalCount = 0, "", "(" & CriticalCount & ")")
                        ' All three status children carry the host name as Value, so the host is
                        ' read from Value and the category from Text.
                        crNode.Value = gRow("HostName")
                        crNode.ImageUrl = "Criticle.gif"
                        clientNode.Nodes.Add(crNode)

                        Dim waNode As New RadTreeNode
                        waNode.Text = "Warning" & IIf(WarningCount = 0, "", "(" & WarningCount & ")")
                        waNode.Value = gRow("HostName")
                        waNode.ImageUrl = "Warning.gif"
                        clientNode.Nodes.Add(waNode)

                        Dim infoNode As New RadTreeNode
                        infoNode.Text = "Information" & IIf(InformationCount = 0, "", "(" & InformationCount & ")")
                        infoNode.Value = gRow("HostName")
                        infoNode.ImageUrl = "Recovers.gif"

                        clientNode.Nodes.Add(infoNode)

                        Dim TotalHostCount As Integer = CriticalCount + WarningCount + InformationCount

                        ' Host label shows the sum of its three counts. Example: 2 critical + 1
                        ' warning + 0 information gives "HostA(3)"; a sum of 0 leaves the bare
                        ' host name.
                        clientNode.Text = IIf(TotalHostCount = 0, clientNode.Text, clientNode.Text & "(" & TotalHostCount & ")")

                        ggNode.Nodes.Add(clientNode)
                    Else
                        ' A change of group closes the current group node. It is attached to the
                        ' Clients root before ggNode is replaced, so groups appear in the order
                        ' they are first met.
                        nGroup.Nodes.Add(ggNode)

                        ggNode = New RadTreeNode
                        ggNode.ImageUrl = "Group.gif"

                        With ggNode
                            .Text = gRow("GroupName")
                            .Value = gRow("GroupName")
                        End With

                        clientNode = New RadTreeNode()
                        clientNode.ImageUrl = "PC.gif"
                        With clientNode
                            .Text = gRow("HostName")
                            .Value = gRow("HostName")
                        End With

                        GetCount(dsCount, gRow("HostName"), CriticalCount, WarningCount, InformationCount, CheckDate)
                        Dim crNode As New RadTreeNode
                        crNode.Text = "Critical" & IIf(CriticalCount = 0, "", "(" & CriticalCount & ")")
                        crNode.Value = gRow("HostName")
                        crNode.ImageUrl = "Criticle.gif"
                        clientNode.Nodes.Add(crNode)

                        Dim waNode As New RadTreeNode
                        waNode.Text = "Warning" & IIf(WarningCount = 0, "", "(" & WarningCount & ")")
                        waNode.Value = gRow("HostName")
                        waNode.ImageUrl = "Warning.gif"
                        clientNode.Nodes.Add(waNode)

                        Dim infoNode As New RadTreeNode
                        infoNode.Text = "Information" & IIf(InformationCount = 0, "", "(" & InformationCount & ")")
                        infoNode.Value = gRow("HostName")
                        infoNode.ImageUrl = "Recovers.gif"
                        clientNode.Nodes.Add(infoNode)

                        Dim TotalHostCount As Integer = CriticalCount + WarningCount + InformationCount

                        clientNode.Text = IIf(TotalHostCount = 0, clientNode.Text, clientNode.Text & "(" & TotalHostCount & ")")

                        ggNode.Nodes.Add(clientNode)

                    End If
                    ' Runs after either branch, so the next row is compared with this row's group.
                    pregroup = gRow("GroupName")

                    Dim nChildClient As RadTreeNode
                    ' Both branches have already called GetCount, so these counts belong to the
                    ' current row. A host is listed under a category only when its count there is
                    ' nonzero, and that node's Value is the category name, not the host.
                    If CriticalCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(gRow("HostName")) & "(" & CriticalCount & ")"
                        nChildClient.Value = "Critical"
                        nChildClient.ImageUrl = "PC.gif"
                        nGroupCritical.Nodes.Add(nChildClient)
                    End If
                    If WarningCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(gRow("HostName")) & "(" & WarningCount & ")"
                        nChildClient.Value = "Warning"
                        nChildClient.ImageUrl = "PC.gif"
                        nGroupWarning.Nodes.Add(nChildClient)
                    End If
                    If InformationCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(gRow("HostName")) & "(" & InformationCount & ")"
                        nChildClient.Value = "Information"
                        nChildClient.ImageUrl = "PC.gif"
                        nGroupInformation.Nodes.Add(nChildClient)
                    End If
                    ' Running totals over every row feed the category labels below. A host listed
                    ' in two rows is counted twice.
                    TotalCriticalCount = TotalCriticalCount + CriticalCount
                    TotalWarningCount = TotalWarningCount + WarningCount
                    TotalInformationCount = TotalInformationCount + InformationCount
                Next
                ' The client tree is cleared only here, after the new tree is fully built.
                ClientTreeView.Nodes.Clear()
                ' The loop attaches a group only when the next group starts, so the last group
                ' must be added here or it would be missing.
                nGroup.Nodes.Add(ggNode)
                ClientTreeView.Nodes.Add(nGroup)
                ClientTreeView.Nodes(0).Expanded = True

                Dim nFirst As New RadTreeNode("Notifications")
                nFirst.ImageUrl = "star.gif"
                ' Example: hosts with 2 and 3 critical give TotalCriticalCount = 5, so the root
                ' becomes "Critical(5)" and its "All Clients" child becomes "All Clients(5)".
                nGroupCritical.Text = IIf(TotalCriticalCount = 0, nGroupCritical.Text, nGroupCritical.Text & "(" & TotalCriticalCount & ")")
                nGroupCritical.Nodes(0).Text = IIf(TotalCriticalCount = 0, nGroupCritical.Nodes(0).Text, nGroupCritical.Nodes(0).Text & "(" & TotalCriticalCount & ")")
                nFirst.Nodes.Add(nGroupCritical)

                nGroupWarning.Text = IIf(TotalWarningCount = 0, nGroupWarning.Text, nGroupWarning.Text & "(" & TotalWarningCount & ")")
                nGroupWarning.Nodes(0).Text = IIf(TotalWarningCount = 0, nGroupWarning.Nodes(0).Text, nGroupWarning.Nodes(0).Text & "(" & TotalWarningCount & ")")
                nFirst.Nodes.Add(nGroupWarning)

                nGroupInformation.Text = IIf(TotalInformationCount = 0, nGroupInformation.Text, nGroupInformation.Text & "(" & TotalInformationCount & ")")
                nGroupInformation.Nodes(0).Text = IIf(TotalInformationCount = 0, nGroupInformation.Nodes(0).Text, nGroupInformation.Nodes(0).Text & "(" & TotalInformationCount & ")")
                nFirst.Nodes.Add(nGroupInformation)

                NotificationTreeView.Nodes.Clear()
                NotificationTreeView.Nodes.Add(nFirst)
                NotificationTreeView.Nodes(0).Expanded = True

                ' The plugin and search trees are refreshed only when client rows exist, since
                ' these calls sit inside the row-count check.
                LoadPluginMenu(PluginsTreeView, CheckDate, Recovered)
                LoadSearchMenu(SearchTreeView)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the three counts from the first dsCount row whose HostName matches. They stay zero when
    ''' dSet is Nothing or no row matches.
    ''' </summary>
    Private Sub GetCount(ByRef dSet As DataSet, ByVal HostName As String, ByRef CriticalCount As Integer, ByRef WarningCount As Integer, ByRef InformationCount As Integer, ByVal CheckDate As Date)
        CriticalCount = 0
        WarningCount = 0
        InformationCount = 0
        If Not dSet Is Nothing Then
            Dim dv As DataView = New DataView(dSet.Tables(0))
            ' Single quotes are doubled so the name stays a valid RowFilter string literal. For
            ' example, a'b becomes 'a''b'.
            dv.RowFilter = " HostName ='" & Replace(HostName, "'", "''") & "'"
            If dv.Count > 0 Then
                ' Only the first matching row is read, so dsCount is expected to hold at most one
                ' row per host.
                CriticalCount = dv.Item(0).Item("Critical")
                WarningCount = dv.Item(0).Item("Warning")
                InformationCount = dv.Item(0).Item("Information")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a "Plugins" root whose first child, "All Plugins", is followed by one node per plugin
    ''' from the count query. It then replaces the tree's contents.
    ''' </summary>
    Private Sub LoadPluginMenu(ByRef PluginsTreeView As RadTreeView, ByVal CheckDate As Date, ByVal Recovered As Boolean)
        Dim trans As clsDBTransaction = New clsDBTransaction()
        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Plugins"
            .Value = "Plugins"
            .ImageUrl = "PC.gif"
        End With

        Dim nAll As New RadTreeNode("All Plugins")
        nAll.Value = "All Plugins"
        nAll.ImageUrl = "PC.gif"
        nRoot.Nodes.Add(nAll)
        Dim AllCount As Integer = 0
        Dim ds As DataSet = clsNotification.GetNotificationCountByPlugin(CheckDate, Recovered)
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For Each rw As DataRow In ds.Tables(0).Rows
                    ' The label gets "(n)" only when the plugin's Count is nonzero. Value is the
                    ' bare plugin name.
                    nAll = New RadTreeNode(rw("PluginName").ToString & IIf(rw("Count") = 0, "", "(" & rw("Count") & ")"))
                    nAll.Value = rw("PluginName")
                    nAll.ImageUrl = "PC.gif"
                    nRoot.Nodes.Add(nAll)
                    ' Example: plugins counting 4, 0 and 3 give AllCount = 7, so the first child
                    ' becomes "All Plugins(7)".
                    AllCount = AllCount + rw("Count")
                Next
            End If
        End If

        ' Nodes(0) is the "All Plugins" node added before the loop, not a plugin row.
        nRoot.Nodes(0).Text = IIf(AllCount = 0, nRoot.Nodes(0).Text, nRoot.Nodes(0).Text & "(" & AllCount & ")")
        PluginsTreeView.Nodes.Clear()
        PluginsTreeView.Nodes.Add(nRoot)
        PluginsTreeView.Nodes(0).Expanded = True
    End Sub

    ''' <summary>
    ''' The Search root always starts with a "New Search" entry, followed by one node per distinct
    ''' saved search name. The result replaces the tree's contents.
    ''' </summary>
    Private Sub LoadSearchMenu(ByVal SearchTreeView As RadTreeView)
        Dim trans As clsDBTransaction
        Dim ds As DataSet

        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Search"
            .Value = "Search"
            .ImageUrl = "search.gif"
        End With

        Dim myNode As New RadTreeNode()
        With myNode
            .Text = "New Search"
            .Value = "New Search"
            .ImageUrl = "view.ico"
        End With
        nRoot.Nodes.Add(myNode)

        trans = New clsDBTransaction()
        ds = trans.GetData("Select Distinct SearchName From Search", "Search")
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In ds.Tables(0).Rows
                    myNode = New RadTreeNode()
                    With myNode
                        .Text = row("SearchName")
                        .Value = row("SearchName")
                        .ImageUrl = "view.ico"
                    End With
                    nRoot.Nodes.Add(myNode)
                Next
            End If
        End If
        SearchTreeView.Nodes.Clear()
        SearchTreeView.Nodes.Add(nRoot)
        SearchTreeView.Nodes(0).Expanded = True
    End Sub

    ''' <summary>
    ''' The tree is cleared first in every case, so a Type other than "Clients" or "Configurations"
    ''' leaves it empty.
    ''' </summary>
    Private Sub LoadConfigureMenu2(ByRef Menu2TreeView As RadTreeView, ByVal Type As String)
        Menu2TreeView.Nodes.Clear()
        If Type = "Clients" Then
            Dim rNode As RadTreeNode = GetClientNode()
            Menu2TreeView.Nodes.Add(rNode)
            Menu2TreeView.Nodes(0).Expanded = True
        ElseIf Type = "Configurations" Then
            Dim rNode As RadTreeNode = GetConfigurationNode()
            Menu2TreeView.Nodes.Add(rNode)
            ' The Configurations tree is fully expanded. The Clients tree expands only its root,
            ' leaving groups collapsed.
            Menu2TreeView.ExpandAllNodes()
        End If
    End Sub

    ''' <summary>
    ''' Returns a "Clients" root with one child per group and that group's hosts beneath it. It
    ''' returns the bare root when the query yields Nothing or no rows.
    ''' </summary>
    Private Function GetClientNode() As RadTreeNode
        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Clients"
            .Value = "Clients"
            .ImageUrl = "edit.ico"
        End With

        Dim ds As DataSet
        Dim trans As clsDBTransaction = New clsDBTransaction()
        ' ORDER BY GroupName keeps each group's rows adjacent, which the change-detection loop
        ' below relies on. Both columns are converted to varchar in the query.
        ds = trans.GetData("Select  Convert(varchar(1000),GroupName) As GroupName,Convert(varchar(1000),HostName) As HostName From ConfigGroup Order By GroupName", "Table")
        If Not ds Is Nothing Then

            If ds.Tables(0).Rows.Count > 0 Then

                Dim myNode As RadTreeNode
                Dim iGroupClientCount As Integer = 0
                Dim pregroup As String = ds.Tables(0).Rows(0)("GroupName")
                Dim nGroup As RadTreeNode = New RadTreeNode()
                nGroup.Text = ds.Tables(0).Rows(0)("GroupName")
                nGroup.Value = ds.Tables(0).Rows(0)("GroupName")
                nGroup.ImageUrl = "Group.gif"
                For Each row As DataRow In ds.Tables(0).Rows
                    If pregroup = CStr(row("GroupName")) Then
                        myNode = New RadTreeNode()
                        With myNode
                            .Text = row("HostName")
                            ' Host nodes here carry their group name as Value, unlike the
                            ' notification tree, where host nodes carry the host name.
                            .Value = row("GroupName")
                            .ImageUrl = "PC.gif"
                        End With
                        nGroup.Nodes.Add(myNode)
                    Else
                        nRoot.Nodes.Add(nGroup)

                        nGroup = New RadTreeNode()
                        With nGroup
                            .Text = row("GroupName")
                            .Value = row("GroupName")
                            .ImageUrl = "Group.gif"
                        End With
                        myNode = New RadTreeNode()
                        With myNode
                            .Text = row("HostName")
                            .Value = row("GroupName")
                            .ImageUrl = "PC.gif"
                        End With

                        nGroup.Nodes.Add(myNode)
                    End If
                    pregroup = row("GroupName")
                Next
                ' Attaches the last group, which the loop adds only on a group change.
                nRoot.Nodes.Add(nGroup)
            End If
        End If

        Return nRoot
    End Function

    ''' <summary>
    ''' Returns a root with a "New Configuration" entry first, then one node per distinct nonblank
    ''' ConfigName in the order the query returns them.
    ''' </summary>
    Private Function GetConfigurationNode() As RadTreeNode
        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Configurations"
            .Value = "Configuration"
            .ImageUrl = "star.gif"
        End With

        Dim myNode As New RadTreeNode
        With myNode
            .Text = "New Configuration"
            .Value = "New Configuration"
            .ImageUrl = "Config.gif"
        End With

        nRoot.Nodes.Add(myNode)
        Dim ds As DataSet
        Dim trans As clsDBTransaction = New clsDBTransaction()
        ' Rows whose converted ConfigName is an empty string are excluded, so no blank entry is
        ' listed.
        ds = trans.GetData("Select Distinct  Convert(varchar(1000),ConfigName) As ConfigName From ConfigType where Convert(varchar(1000),ConfigName) <> ''", "Table")
        If Not ds Is Nothing Then

            If ds.Tables(0).Rows.Count > 0 Then

                For Each row As DataRow In ds.Tables(0).Rows
                    myNode = New RadTreeNode()
                    With myNode
                        .Text = row("ConfigName")
                        .Value = row("ConfigName")
                        .ImageUrl = "Config.gif"
                    End With
                    nRoot.Nodes.Add(myNode)
                Next

            End If
        End If
        Return nRoot
    End Function

    ''' <summary>
    ''' Neither tree is cleared here, so existing nodes remain and the new root is appended after
    ''' them. Nodes(0) is then the first root in the tree, whether new or old.
    ''' </summary>
    Public Sub LoadSoftwareMenu2(ByRef ClientTreeView As RadTreeView, ByRef SoftwareTreeView As RadTreeView)
        Dim rNode As RadTreeNode = GetClientNode()
        ClientTreeView.Nodes.Add(rNode)
        ClientTreeView.Nodes(0).Expanded = True

        rNode = GetSoftwareNode()
        SoftwareTreeView.Nodes.Add(rNode)
        SoftwareTreeView.Nodes(0).Expanded = True

    End Sub
    ''' <summary>
    ''' Returns a Software root with one node per non-hotfix software name, labelled with its host
    ''' count, plus one aggregated patch node.
    ''' </summary>
    Private Function GetSoftwareNode() As RadTreeNode

        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Software"
            .Value = "Software"
            .ImageUrl = "Software.gif"
        End With

        Dim ds As DataSet
        Dim trans As clsDBTransaction
        Dim sql As String
        sql = ""
        ' The batch returns two result sets. The first, named "Software", groups non-hotfix rows
        ' by SWName; the second, read as Tables(1), counts hotfix rows.
        sql = "SELECT SWName,COUNT(HostName) AS HostCount FROM Software WHERE IsHotFix = 0 GROUP BY SWName;  SELECT COUNT(SWName) AS SWCOUNT FROM Software WHERE IsHotFix = 1 "
        trans = New clsDBTransaction()
        ds = trans.GetData(sql, "Software")

        If Not ds Is Nothing Then

            If ds.Tables("Software").Rows.Count > 0 Then

                For Each gRow As DataRow In ds.Tables("Software").Rows
                    Dim swNode As New RadTreeNode
                    With swNode
                        .Text = gRow("SWName") & "(" & gRow("HostCount") & ")"
                        .Value = gRow("SWName")
                        .ImageUrl = "blue.gif"
                    End With
                    nRoot.Nodes.Add(swNode)
                Next
                ' This check sits inside the first table's row check, so the patch node is added
                ' only when at least one non-hotfix software row exists.
                If ds.Tables(1).Rows.Count > 0 Then
                    Dim hotFixNode As New RadTreeNode
                    With hotFixNode
                        .Text = "Windows Patches" & "(" & ds.Tables(1).Rows(0)("SWCOUNT").ToString.Trim & ")"
                        .Value = "Windows Patchs"
                        .ImageUrl = "blue.gif"
                    End With
                    nRoot.Nodes.Add(hotFixNode)
                End If
            End If
        End If

        Return nRoot

    End Function

    ''' <summary>
    ''' Like LoadSoftwareMenu2, this appends to both trees without clearing them.
    ''' </summary>
    Public Sub LoadHardwareMenu2(ByRef ClientTreeView As RadTreeView, ByRef HardwareTreeView As RadTreeView)
        Dim rNode As RadTreeNode = GetClientNode()
        If Not rNode Is Nothing Then
            ClientTreeView.Nodes.Add(rNode)
            ClientTreeView.Nodes(0).Expanded = True
        End If


        rNode = GetHardwareNode()
        If Not rNode Is Nothing Then
            HardwareTreeView.Nodes.Add(rNode)
            HardwareTreeView.Nodes(0).Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Returns a Hardware root with one node per HWName, labelled with its category total, and one
    ''' child per HWInfo value, labelled with its host count.
    ''' </summary>
    Private Function GetHardwareNode() As RadTreeNode

        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Hardware"
            .Value = "Hardware"
            .ImageUrl = "xpAdmin.gif"
        End With
        Dim ds As DataSet
        Dim trans As clsDBTransaction
        trans = New clsDBTransaction()
        Dim sql As String
        ' The inner query counts hosts per (HWName, HWInfo) pair. The correlated subquery sums
        ' those counts per HWName into CategoryCount. Example: CPU with info A on 3 hosts and B on
        ' 2 gives rows A/3 and B/2, each with CategoryCount 5. A host listed under two HWInfo
        ' values is counted once for each.
        sql = " SELECT HWName,HWInfo,HostCount, (SELECT SUM(HostCount) FROM(SELECT HWName,HWInfo,COUNT(HostName)AS HostCount FROM Hardware GROUP BY HWName,HWInfo)tmpHardware " & _
            " WHERE tmpHardware.HWName=tblHardware.HWName) As CategoryCount " & _
            " FROM  (SELECT HWName,HWInfo,COUNT(HostName)AS HostCount FROM Hardware GROUP BY HWName,HWInfo)As tblHardware ORDER BY HWName "
        ds = trans.GetData(sql, "Hardware")
        If Not ds Is Nothing Then

            If ds.Tables("Hardware").Rows.Count > 0 Then
                Dim myNode As RadTreeNode
                Dim gNode As RadTreeNode
                Dim iGroupClientCount As Integer = 0
                Dim pregroup As String = ds.Tables("Hardware").Rows(0).Item("HWName").ToString
                gNode = New RadTreeNode()
                ' The first category is built from row 0 so the loop's first row lands in it. With
                ' the example above its label is "CPU(5)".
                gNode.Text = ds.Tables("Hardware").Rows(0).Item("HWName").ToString & "(" & ds.Tables("Hardware").Rows(0).Item("CategoryCount").ToString & ")"
                gNode.Value = ds.Tables("Hardware").Rows(0).Item("HWName").ToString
                gNode.ImageUrl = "blue.gif"
                For Each row As DataRow In ds.Tables("Hardware").Rows
                    ' ORDER BY HWName keeps each category's rows adjacent, so a change of HWName
                    ' means the previous category is complete.
                    If pregroup = row.Item("HWName").ToString Then
                        myNode = New RadTreeNode()
                        With myNode
                            .Text = row.Item("HWInfo").ToString & "(" & row.Item("HostCount").ToString & ")"
                            .Value = row.Item("HWInfo").ToString
                            .ImageUrl = "green.gif"
                        End With
                        gNode.Nodes.Add(myNode)
                    Else
                        nRoot.Nodes.Add(gNode)
                        gNode = New RadTreeNode()
                        gNode.Text = row.Item("HWName").ToString & "(" & row.Item("CategoryCount") & ")"
                        gNode.Value = row.Item("HWName").ToString
                        gNode.ImageUrl = "blue.gif"

                        myNode = New RadTreeNode()
                        With myNode
                            .Text = row.Item("HWInfo").ToString & "(" & row.Item("HostCount").ToString & ")"
                            .Value = row.Item("HWInfo").ToString
                            .ImageUrl = "green.gif"
                        End With

                        gNode.Nodes.Add(myNode)
                    End If
                    pregroup = row.Item("HWName").ToString
                Next
                ' Adds the final category, which the loop never reaches through a name change.
                nRoot.Nodes.Add(gNode)
            End If
        End If
        Return nRoot
    End Function

    ''' <summary>
    ''' Returns a Printer root with one node per printer HWInfo value, labelled with how many
    ''' Hardware rows carry it.
    ''' </summary>
    Private Function GetPrinterNode() As RadTreeNode

        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Printer"
            .Value = "Printer"
            .ImageUrl = "printer.png"
        End With
        Dim trans As clsDBTransaction
        trans = New clsDBTransaction()
        Dim ds As DataSet
        ds = trans.GetData("SELECT HWInfo,COUNT(HostName)AS HostCount FROM Hardware WHERE  HWName='Printer' GROUP BY HWInfo  ORDER BY HWInfo", "Printer")
        If Not ds Is Nothing Then

            If ds.Tables("Printer").Rows.Count > 0 Then

                For Each row As DataRow In ds.Tables("Printer").Rows
                    Dim myNode As New RadTreeNode()
                    With myNode
                        .Text = row("HWInfo") & "(" & row("HostCount") & ")"
                        .Value = row("HWInfo")
                        .ImageUrl = "blue.gif"
                    End With
                    nRoot.Nodes.Add(myNode)
                Next
            End If
        End If
        Return nRoot
    End Function

    ''' <summary>
    ''' Clears the tree, then shows the Plugins root with only the root expanded.
    ''' </summary>
    Public Sub LoadPluginsMenu2(ByRef Menu2TreeView As RadTreeView)
        Menu2TreeView.Nodes.Clear()
        Dim rNode As RadTreeNode = GetPluginNode()
        Menu2TreeView.Nodes.Add(rNode)
        Menu2TreeView.Nodes(0).Expanded = True
    End Sub

    Private Function GetPluginNode() As RadTreeNode
        Dim nRoot As New RadTreeNode
        With nRoot
            .Text = "Plugins"
            .Value = "Plugins"
            .ImageUrl = "edit.ico"
        End With
        Dim trans As clsDBTransaction
        Dim ds As DataSet
        Dim sql As String
        ' Counts distinct hosts per plugin, considering only PlugName values starting with
        ' "Check". A host configured twice for one plugin is counted once.
        sql = " Select PlugName,Count(Distinct HostName) As HostCount From ClientConfig " & _
            " Where PlugName like 'Check%' " & _
            " Group By PlugName"
        trans = New clsDBTransaction()
        ds = trans.GetData(sql, "Plugins")
        If Not ds Is Nothing Then
            If ds.Tables("Plugins").Rows.Count > 0 Then

                For Each row As DataRow In ds.Tables("Plugins").Rows
                    Dim myNode As New RadTreeNode()
                    With myNode
                        .Text = row.Item("PlugName").ToString & "(" & row.Item("HostCount").ToString & ")"
                        .Value = row.Item("PlugName").ToString
                        .ImageUrl = "blue.gif"
                    End With
                    nRoot.Nodes.Add(myNode)
                Next
            End If
        End If

        Return nRoot
    End Function

    ''' <summary>
    ''' Builds the client tree and a "Status" tree from ticket counts, following the same pattern as
    ''' LoadNotificationsMenu2 with Open, InCourse and Finished in place of Critical, Warning and
    ''' Information. Both trees are left untouched when the group query returns Nothing or no rows.
    ''' </summary>
    Public Sub NavigationMenuTroubleTickets(ByRef tViewClient As RadTreeView, ByRef tViewStatus As RadTreeView)
        Dim ds As DataSet
        Dim trans As clsDBTransaction = New clsDBTransaction()
        ' Ordering by GroupName keeps groups adjacent for the change-detection loop. Names are
        ' converted to varchar(128) here, not the 1000 used by GetClientNode.
        ds = trans.GetData("Select  Convert(varchar(128),GroupName) As GroupName,Convert(varchar(128),HostName) As HostName From ConfigGroup Order By GroupName", "Table")
        If Not ds Is Nothing Then

            If ds.Tables(0).Rows.Count > 0 Then

                Dim clientNode As RadTreeNode
                Dim iGroupClientCount As Integer = 0
                Dim pregroup As String = ds.Tables(0).Rows(0)("GroupName")
                Dim nGroup As RadTreeNode = New RadTreeNode()
                Dim nParent As RadTreeNode = New RadTreeNode()
                With nParent
                    .Text = "Clients"
                    .Value = "Clients"
                    .ImageUrl = "Group.gif"
                End With
                ' Ticket counts for all hosts are loaded once. GetTroubleTicketStatusCount treats
                ' a Nothing table as zero counts for every host.
                Dim dtCount As DataTable = TroubleTicket.GetCountByHost()

                Dim OpenCount, InCourseCount, FinishedCount As Integer
                OpenCount = 0
                InCourseCount = 0
                FinishedCount = 0
                nGroup.Text = ds.Tables(0).Rows(0)("GroupName")
                nGroup.Value = ds.Tables(0).Rows(0)("GroupName")
                nGroup.ImageUrl = "Group.gif"

                Dim TotalOpen = 0
                Dim TotalInCourse = 0
                Dim TotalFinished = 0
                Dim TotalClients = 0
                ' nEvent is the Open category root. Its "All Clients" child at index 0 later gets
                ' the Open total appended.
                Dim nEvent As RadTreeNode = New RadTreeNode()
                With nEvent
                    .Text = "Open"
                    .Value = "Open"
                    .ImageUrl = "Criticle.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    nNode.Value = "Open"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                Dim nGroupInCourse As RadTreeNode = New RadTreeNode
                With nGroupInCourse
                    .Text = "InCourse"
                    .Value = "InCourse"
                    .ImageUrl = "Warning.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    nNode.Value = "InCourse"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                Dim nGroupFinished As RadTreeNode = New RadTreeNode
                With nGroupFinished
                    .Text = "Finished"
                    .Value = "Finished"
                    .ImageUrl = "Recovers.gif"
                    Dim nNode As RadTreeNode = New RadTreeNode("All Clients")
                    nNode.Value = "Finished"
                    nNode.Text = "All Clients"
                    nNode.ImageUrl = "Group.gif"
                    .Nodes.Add(nNode)
                End With

                For Each row As DataRow In ds.Tables(0).Rows
                    If pregroup = CStr(row("GroupName")) Then
                        clientNode = New RadTreeNode()
                        clientNode.ImageUrl = "PC.gif"
                        With clientNode
                            .Text = row("HostName")
                            .Value = row("HostName")
                        End With
                        ' The counter resets all three counts before its lookup, so hosts without
                        ' tickets show plain labels instead of carrying earlier values.
                        GetTroubleTicketStatusCount(dtCount, row("HostName"), OpenCount, InCourseCount, FinishedCount)
                        Dim crNode As New RadTreeNode
                        crNode.Text = "Open" & IIf(OpenCount = 0, "", "(" & OpenCount & ")")
                        crNode.Value = row("HostName")
                        crNode.ImageUrl = "Criticle.gif"
                        clientNode.Nodes.Add(crNode)

                        Dim waNode As New RadTreeNode
                        waNode.Text = "InCourse" & IIf(InCourseCount = 0, "", "(" & InCourseCount & ")")
                        waNode.Value = row("HostName")
                        waNode.ImageUrl = "Warning.gif"
                        clientNode.Nodes.Add(waNode)

                        Dim infoNode As New RadTreeNode
                        infoNode.Text = "Finished" & IIf(FinishedCount = 0, "", "(" & FinishedCount & ")")
                        infoNode.Value = row("HostName")
                        infoNode.ImageUrl = "Recovers.gif"

                        clientNode.Nodes.Add(infoNode)
                        Dim TotalHostCount As Integer = OpenCount + InCourseCount + FinishedCount

                        ' Example: 1 open, 2 in course and 0 finished gives "HostA(3)"; a total of
                        ' 0 keeps the bare host name.
                        clientNode.Text = IIf(TotalHostCount = 0, clientNode.Text, clientNode.Text + "(" + CStr(OpenCount + InCourseCount + FinishedCount) + ")")

                        nGroup.Nodes.Add(clientNode)
                    Else
                        ' Closes the previous group before starting the new one, so groups keep
                        ' the order in which they first appear.
                        nParent.Nodes.Add(nGroup)
                        nGroup = New RadTreeNode()
                        nGroup.ImageUrl = "Group.gif"
                        With nGroup
                            .Text = row("GroupName")
                            .Value = row("GroupName")
                        End With
                        clientNode = New RadTreeNode()
                        clientNode.ImageUrl = "PC.gif"
                        With clientNode
                            .Text = row("HostName")
                            .Value = row("HostName")
                        End With
                        GetTroubleTicketStatusCount(dtCount, row("HostName"), OpenCount, InCourseCount, FinishedCount)
                        Dim crNode As New RadTreeNode
                        crNode.Text = "Open" & IIf(OpenCount = 0, "", "(" & OpenCount & ")")
                        crNode.Value = row("HostName")
                        crNode.ImageUrl = "Criticle.gif"
                        clientNode.Nodes.Add(crNode)

                        Dim waNode As New RadTreeNode
                        waNode.Text = "InCourse" & IIf(InCourseCount = 0, "", "(" & InCourseCount & ")")
                        waNode.Value = row("HostName")
                        waNode.ImageUrl = "Warning.gif"
                        clientNode.Nodes.Add(waNode)

                        Dim infoNode As New RadTreeNode
                        infoNode.Text = "Finished" & IIf(FinishedCount = 0, "", "(" & FinishedCount & ")")
                        infoNode.Value = row("HostName")
                        infoNode.ImageUrl = "Recovers.gif"
                        clientNode.Nodes.Add(infoNode)
                        Dim TotalHostCount As Integer = OpenCount + InCourseCount + FinishedCount

                        clientNode.Text = IIf(TotalHostCount = 0, clientNode.Text, clientNode.Text + "(" + CStr(OpenCount + InCourseCount + FinishedCount) + ")")
                        nGroup.Nodes.Add(clientNode)
                    End If
                    pregroup = row("GroupName")
                    Dim nChildClient As RadTreeNode
                    ' Both branches have set the counts for this row. A host is listed under a
                    ' status only when its count is nonzero, with the status name as Value.
                    If OpenCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(row("HostName")) & "(" & OpenCount & ")"
                        nChildClient.Value = "Open"
                        nChildClient.ImageUrl = "PC.gif"
                        nEvent.Nodes.Add(nChildClient)
                    End If
                    If InCourseCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(row("HostName")) & "(" & InCourseCount & ")"
                        nChildClient.Value = "InCourse"
                        nChildClient.ImageUrl = "PC.gif"
                        nGroupInCourse.Nodes.Add(nChildClient)
                    End If
                    If FinishedCount <> 0 Then
                        nChildClient = New RadTreeNode
                        nChildClient.Text = CStr(row("HostName")) & "(" & FinishedCount & ")"
                        nChildClient.Value = "Finished"
                        nChildClient.ImageUrl = "PC.gif"
                        nGroupFinished.Nodes.Add(nChildClient)
                    End If
                    TotalOpen = TotalOpen + OpenCount
                    TotalInCourse = TotalInCourse + InCourseCount
                    TotalFinished = TotalFinished + FinishedCount
                Next
                tViewClient.Nodes.Clear()
                ' Adds the final group, which the loop attaches only on a group change.
                nParent.Nodes.Add(nGroup)

                tViewClient.Nodes.Add(nParent)
                tViewClient.Nodes(0).Expanded = True

                Dim nFirst As New RadTreeNode("Status")
                nFirst.ImageUrl = "star.gif"
                ' Example: hosts with 1 and 4 open tickets give TotalOpen = 5, so the root reads
                ' "Open(5)" and its first child reads "All Clients(5)".
                nEvent.Text = IIf(TotalOpen = 0, nEvent.Text, nEvent.Text + "(" + CStr(TotalOpen) & ")")

                nEvent.Nodes(0).Text = IIf(TotalOpen = 0, nEvent.Nodes(0).Text, nEvent.Nodes(0).Text + "(" + CStr(TotalOpen) & ")")
                nFirst.Nodes.Add(nEvent)


                nGroupInCourse.Text = IIf(TotalInCourse = 0, nGroupInCourse.Text, nGroupInCourse.Text + "(" + CStr(TotalInCourse) & ")")
                nGroupInCourse.Nodes(0).Text = IIf(TotalInCourse = 0, nGroupInCourse.Nodes(0).Text, nGroupInCourse.Nodes(0).Text + "(" + CStr(TotalInCourse) & ")")
                nFirst.Nodes.Add(nGroupInCourse)

                nGroupFinished.Text = IIf(TotalFinished = 0, nGroupFinished.Text, nGroupFinished.Text + "(" + CStr(TotalFinished) & ")")
                nGroupFinished.Nodes(0).Text = IIf(TotalFinished = 0, nGroupFinished.Nodes(0).Text, nGroupFinished.Nodes(0).Text + "(" + CStr(TotalFinished) & ")")
                nFirst.Nodes.Add(nGroupFinished)
                tViewStatus.Nodes.Clear()
                tViewStatus.Nodes.Add(nFirst)
                tViewStatus.Nodes(0).Expanded = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as GetCount but over a DataTable. It reads the Open, InCourse and Finished
    ''' columns of the first row matching the host, with quotes doubled for the filter. All three
    ''' stay zero when dTable is Nothing or no row matches.
    ''' </summary>
    Private Sub GetTroubleTicketStatusCount(ByRef dTable As DataTable, ByVal HostName As String, ByRef OpenCount As Integer, ByRef InCourseCount As Integer, ByRef Finished As Integer)
        OpenCount = 0
        InCourseCount = 0
        Finished = 0
        If Not dTable Is Nothing Then
            Dim dv As DataView = New DataView(dTable)
            dv.RowFilter = " HostName ='" & Replace(HostName, "'", "''") & "'"
            If dv.Count > 0 Then
                OpenCount = dv.Item(0).Item("Open")
                InCourseCount = dv.Item(0).Item("InCourse")
                Finished = dv.Item(0).Item("Finished")
            End If
        End If
    End Sub

End Class
