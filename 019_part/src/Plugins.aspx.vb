' Shows the hosts configured for a chosen plugin in a paged, sortable grid, lets the user open a
' host's notification history or its configuration page, and draws a chart of host counts per
' plugin. An Ajax request carries newline-separated arguments whose first line picks the path:
' chart drawing, or binding the plugin grid through BindGrid and GetPluginData. Grid commands then
' switch between the notification and configure panels. The selected arguments, plugin name, host
' name and both grids' sort column and order are kept in ViewState, so paging and sort postbacks
' can rebuild the same query. Both grids page in SQL with TOP/NOT IN and get their total from a
' second result set.
Imports Telerik.Charting
Imports Telerik.WebControls


Partial Public Class Plugins
    Inherits clsBasePage
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Page & Control Events"


    ''' <summary>
    ''' On the first request only, fills the plugin tree and hides the chart and both detail panels;
    ''' later Ajax requests and grid commands make them visible.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Page.IsPostBack = False Then

            'Load Menu
            Dim Menu2 As New Menu2

            ' The tree view is found through the panel bar item whose text is exactly "Plugins",
            ' so renaming that item breaks this lookup.
            Call Menu2.LoadPluginsMenu2(CType(RadPanelbar1.FindItemByText("Plugins").Items(0).FindControl("tvPlugins"), RadTreeView))


            chartPlugins.Visible = False

            pnlNotification.Visible = False
            pnlConfigure.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Arguments arrive as lines: "DrawChart", width, height draws the chart, e.g.
    ''' "DrawChart\n800\n400" gives an 800 by 400 chart; any other first line is passed to BindGrid
    ''' as a plugin selection.
    ''' </summary>
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)


        Dim EventArgs() As String

        ' CRLF is folded to LF first so that splitting on LF leaves no trailing CR, which would
        ' break the "DrawChart" comparison and the CInt conversions.
        Dim myString As String = e.Argument.Replace(vbCrLf, vbLf)
        EventArgs = myString.Split(Chr(10))

        If EventArgs(0).ToString() = "DrawChart" Then


            ' CInt throws if the width or height line is missing or not numeric.
            chartPlugins.Width = CInt(EventArgs(1))
            chartPlugins.Height = CInt(EventArgs(2))

            DrawChart()
            chartPlugins.Visible = True

        Else

            chartPlugins.Visible = False

            ' Stored so that paging and sorting postbacks can rebind the same selection.
            ViewState("EventArgs") = EventArgs

            ' Before any sort click the sort entries in ViewState are empty; GetPluginData then
            ' forces a descending order on the default column.
            Call BindGrid(EventArgs, CType(ViewState("SortColumn"), String), CType(ViewState("SortOrder"), SortOrder), 0)

            pnlNotification.Visible = True
            pnlConfigure.Visible = False

        End If


    End Sub


    ''' <summary>
    ''' Only a first argument of "tvPlugins" binds anything: the second argument is the plugin name
    ''' used in the query and saved for later commands, and the third is used only in the heading
    ''' label.
    ''' </summary>
    Private Sub BindGrid(ByVal EventArgs() As String, Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As SortOrder = SortOrder.Asc, Optional ByVal intCurrentPage As Integer = 0)

        Dim PluginName As String = ""
        Dim DSetData As DataSet = Nothing
        Dim IntCurrentPage2 As Integer = intCurrentPage

        ViewState("CurrentPage") = intCurrentPage

        Select Case EventArgs(0).ToString()

            Case "tvPlugins"

                PluginName = EventArgs(1).ToString()

                ViewState("PluginName") = PluginName

                DSetData = GetPluginData(PluginName, SortColumn, MySortOrder, IntCurrentPage2)
                BindGridView(DSetData, IntCurrentPage2)
                lblName.Text = "Plugins [" & EventArgs(2).ToString() & "]"

        End Select

    End Sub

    ''' <summary>
    ''' Builds one row per distinct host configured for the plugin, with OS name, last check time
    ''' and result. Three key/value parameters are read from ClientConfig by correlated subqueries.
    ''' Returns a DataSet whose first table holds one page of rows and whose second holds
    ''' TotalRecords.
    ''' </summary>
    Private Function GetPluginData(ByVal PluginName As String, ByVal SortColumn As String, ByVal MySortOrder As SortOrder, ByVal CurrentPage As Integer) As DataSet

        Dim strSQL As String = ""
        Dim myDataSet As New DataSet

        Dim strSortOrder As String = ""
        Dim strOrderBy As String = ""
        Dim strSortExcept As String = ""

        Dim intStart As Integer
        Dim intTotalRecords As Integer
        Dim strWhereClause As String
        Dim DBTrnSaction As clsDBTransaction

        DBTrnSaction = New clsDBTransaction
        '\\\\\\\\\\Define Pagination Variables\\\\\\\\\\
        If CType(ViewState("SortOrder"), Object) Is Nothing = True Then
            MySortOrder = SortOrder.Desc
        End If

        ' Only whitelisted column names reach ORDER BY; an empty or unknown name falls back to
        ' HostName, while "[result]" becomes " [Result]".
        SortColumn = ResolveSortColumn(SortColumn, New String() {"HostName", "OSName", "LastCheck", "Result", "CheckSeconds", "CheckEnabled", "NotifyEnabled"}, " HostName")

        If MySortOrder = SortOrder.Desc Then
            strSortOrder = " Desc "
        End If
        strOrderBy = SortColumn & strSortOrder

        ' Single quotes in the plugin name are doubled before it is embedded. Each parameter
        ' subquery is used as a scalar, so SQL Server raises an error if a host has more than one
        ' row for the same plugin and parameter.
        strSQL = " SELECT " & _
            "DISTINCT CONVERT(VARCHAR(60),ClientConfig.HostName) AS HostName," & _
            "CONVERT(VARCHAR(200),ConfigGroup.OSName) AS OSName, " & _
            " LastCheckInfo.LastCheck," & _
            "LastCheckInfo.Result, " & _
            " (SELECT value " & _
            "FROM (SELECT HostName, PlugName, Parameter, Value FROM ClientConfig) tmp1 " & _
            " WHERE tmp1.HostName = ClientConfig.HostName " & _
            "And tmp1.PlugName = ClientConfig.PlugName " & _
            " AND tmp1.Parameter = 'CheckSeconds') AS CheckSeconds, " & _
            " (SELECT value " & _
            "FROM (SELECT HostName, PlugName, Parameter, Value FROM ClientConfig) tmp2 " & _
            " WHERE tmp2.HostName = ClientConfig.HostName " & _
            "And tmp2.PlugName = ClientConfig.PlugName " & _
            " AND tmp2.Parameter = 'CheckEnabled') AS CheckEnabled, " & _
            " (SELECT value " & _
            "FROM (SELECT HostName, PlugName, Parameter, Value FROM ClientConfig) tmp3 " & _
            " WHERE tmp3.HostName = ClientConfig.HostName " & _
            "And tmp3.PlugName = ClientConfig.PlugName " & _
            " AND tmp3.Parameter = 'NotifyEnabled') AS NotifyEnabled " & _
            " FROM ClientConfig " & _
            " LEFT OUTER JOIN ConfigGroup " & _
            " ON CONVERT(VARCHAR(60),ClientConfig.HostName) = CONVERT(VARCHAR(60),ConfigGroup.HostName) " & _
            " LEFT OUTER JOIN LastCheckInfo " & _
            " ON CONVERT(VARCHAR(60),ClientConfig.HostName) = CONVERT(VARCHAR(60),LastCheckInfo.HostName) " & _
            " AND CONVERT(VARCHAR(60),ClientConfig.PlugName) = CONVERT(VARCHAR(60),LastCheckInfo.PluginName) " & _
            " WHERE CONVERT(VARCHAR(60),ClientConfig.PlugName)='" & Replace(PluginName, "'", "''") & "'"

        ' Pages are cut by excluding host names, so rows that share a HostName always fall on the
        ' same side of a page boundary.
        strSortExcept = "convert(varchar(100), HostName) "

        ' With page index 2 and a PageSize of 20, intStart is 40: the inner TOP 40 lists the hosts
        ' on pages 0 and 1, and the outer TOP 20 takes the next 20 not in that list.
        intStart = CurrentPage * PageSize

        ' Counted over the unpaged query so that the grid's virtual item count covers all rows,
        ' not only the current page.
        intTotalRecords = DBTrnSaction.GetCount("Select Count(*) From (" & strSQL & ") As Plugins")

        strWhereClause = "Select Top " & PageSize & " HostName, OSName, LastCheck, Result,CheckSeconds,CheckEnabled,NotifyEnabled, " & strSortExcept & " as UniqueColumns From (" & strSQL & ") As Plugins"

        ' The inner and outer ORDER BY must be identical, or pages overlap or skip rows; on page 0
        ' the inner TOP 0 excludes nothing.
        strWhereClause &= " Where " & strSortExcept & " not In ( Select Top " & intStart & strSortExcept & "From (" & strSQL & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
        ' The second statement returns the total as a separate table, which BindGridView reads as
        ' Tables(1).
        strSQL = strWhereClause & " ; " & vbTab & "Select " & intTotalRecords & " as TotalRecords "
        myDataSet = DBTrnSaction.GetData(strSQL, "Plugins")

        Return myDataSet

    End Function

    ''' <summary>
    ''' Strips surrounding spaces and brackets and compares case-insensitively, returning the
    ''' allowed name in its canonical case, bracketed and with a leading space so it can follow
    ''' other SQL text directly. A Nothing or unmatched name returns DefaultColumn unchanged.
    ''' </summary>
    Private Function ResolveSortColumn(ByVal SortColumn As String, ByVal AllowedColumns() As String, ByVal DefaultColumn As String) As String
        If SortColumn Is Nothing Then
            Return DefaultColumn
        End If
        Dim strName As String = SortColumn.Trim().TrimStart("["c).TrimEnd("]"c).Trim()
        For Each strAllowed As String In AllowedColumns
            If String.Compare(strAllowed, strName, True) = 0 Then
                Return " [" & strAllowed & "]"
            End If
        Next
        Return DefaultColumn
    End Function

    ''' <summary>
    ''' Clears the notification grid first so that rows from a previously chosen host do not stay
    ''' visible under a new plugin listing.
    ''' </summary>
    Private Sub BindGridView(ByVal dSetData As DataSet, Optional ByVal intCurrentPage As Short = 1)


        gvPluginNotification.DataSource = Nothing
        gvPluginNotification.DataBind()


        gvPlugins.DataSource = dSetData

        If dSetData IsNot Nothing Then
            ' The virtual item count lets the pager show every page while only one page of rows is
            ' bound; on a Nothing DataSet the previous count is left as it was.
            gvPlugins.MasterTableView.VirtualItemCount = CInt(dSetData.Tables(1).Rows(0).Item("TotalRecords"))
        End If

        ' Callers pass an Integer page index, which is narrowed to this Short parameter.
        gvPlugins.MasterTableView.CurrentPageIndex = intCurrentPage
        gvPlugins.PageSize = PageSize

        gvPlugins.DataBind()


    End Sub

#End Region

#Region "Pluginnotification"

    ''' <summary>
    ''' Reads the notification rows for one host from a table named after the plugin. Brackets in
    ''' the table name and quotes in the host name are doubled before they are embedded, and
    ''' Recovered 0 is shown as "No" while any other value is shown as "Yes". It sorts by CheckDate
    ''' by default and pages by ID with the same TOP/NOT IN scheme as GetPluginData.
    ''' </summary>
    Private Sub BindGridNotification(ByVal HostName As String, ByVal PlugName As String, Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As SortOrder = SortOrder.Asc, Optional ByVal CurrentPage As Integer = 0)

        Dim strSQL As String = ""
        Dim myDataSet As New DataSet

        Dim strSortOrder As String = ""
        Dim strOrderBy As String = ""
        Dim strSortExcept As String = ""

        Dim intStart As Integer
        Dim intTotalRecords As Integer
        Dim strWhereClause As String
        Dim DBTrnSaction As clsDBTransaction

        DBTrnSaction = New clsDBTransaction
        '\\\\\\\\\\Define Pagination Variables\\\\\\\\\\
        SortColumn = ResolveSortColumn(SortColumn, New String() {"ID", "Hostname", "CheckDate", "Result", "Description", "Recovered"}, " CheckDate")

        If MySortOrder = SortOrder.Desc Then
            strSortOrder = " Desc "
        End If
        strOrderBy = SortColumn & strSortOrder


        strSQL = " SELECT ID,Hostname,CheckDate ,Result, MessageString AS [Description], (CASE Recovered WHEN 0 THEN 'No' ELSE 'Yes' END) As Recovered " & _
            "  FROM [" & Replace(PlugName, "]", "]]") & "] WHERE Hostname='" & Replace(HostName, "'", "''") & "'"


        strSortExcept = " ID "

        intStart = CurrentPage * PageSize

        intTotalRecords = DBTrnSaction.GetCount("Select Count(*) From (" & strSQL & ") As Notification")

        strWhereClause = "Select Top " & PageSize & " ID,Hostname,CheckDate, Result, [Description], Recovered, " & strSortExcept & " as UniqueColumns From (" & strSQL & ") As Notification"

        strWhereClause &= " Where " & strSortExcept & " not In ( Select Top " & intStart & strSortExcept & " From (" & strSQL & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
        strSQL = strWhereClause & " ; " & vbTab & "Select " & intTotalRecords & " as TotalRecords "
        myDataSet = DBTrnSaction.GetData(strSQL, "Notification")

        ' A Nothing DataSet is taken to mean that the plugin's table does not exist, and the
        ' reason is appended to the heading.
        If myDataSet Is Nothing Then
            lblNotificationHostname.Text &= "   --- This table is not created yet"
        End If

        gvPluginNotification.DataSource = myDataSet

        If myDataSet IsNot Nothing Then
            gvPluginNotification.MasterTableView.VirtualItemCount = CInt(myDataSet.Tables(1).Rows(0).Item("TotalRecords"))
        End If

        gvPluginNotification.MasterTableView.CurrentPageIndex = CurrentPage
        gvPluginNotification.PageSize = PageSize
        gvPluginNotification.DataBind()


    End Sub

    ''' <summary>
    ''' The host name comes from the row's HostName cell, and the plugin name from the ViewState
    ''' value set in BindGrid, so a command only works after a plugin has been bound.
    ''' </summary>
    Protected Sub gvPlugins_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvPlugins.ItemCommand

        Dim PluginName As String

        If e.Item.ItemType = GridItemType.Item Or e.Item.ItemType = GridItemType.AlternatingItem Then

            Dim dataItem As GridDataItem = CType(e.Item, GridDataItem)
            Dim Hostname As String = dataItem("HostName").Text
            PluginName = Convert.ToString(ViewState("PluginName"))

            If e.CommandName = "Notification" Then

                ' Opening notifications resets their sort to CheckDate descending, so the newest
                ' checks show first.
                ViewState("NotificationSortOrder") = SortOrder.Desc
                ViewState("NotificationSortColumn") = Nothing
                ViewState("HostName") = Hostname

                lblNotificationHostname.Text = "Notifications [" & Hostname & "]"

                BindGridNotification(Hostname, PluginName, "", SortOrder.Desc, 0)

                ''Remove grid in PageAjax

                Dim updatedControl As New AjaxUpdatedControl("gvPlugins", "LoadingPanel1")
                ' Relies on the second entry of the page's Ajax settings being the one that
                ' updates gvPlugins.
                PageAjaxManager.AjaxSettings(1).UpdatedControls.Remove(updatedControl)


                pnlNotification.Visible = True
                pnlConfigure.Visible = False

            ElseIf e.CommandName = "Configure" Then


                lblNotificationHostname.Text = "Configuration [" & Hostname & "]"
                ' The configuration pane loads the page Plugins/<PluginName>.aspx, so each plugin
                ' needs a page of that exact name.
                paneConfigure.ContentUrl = "Plugins/" & PluginName & ".aspx?ConfigType=Clients&Group=" & "Clients" & "&Client=" & Hostname & "&Pluginname=" & PluginName
                pnlNotification.Visible = False
                pnlConfigure.Visible = True

            End If


        End If

    End Sub

    ''' <summary>
    ''' Maps the check result code to an icon: 0 and 3 show the recovered image, 1 the warning image
    ''' and 2 the critical image, while any other text, including an empty cell, shows "-". Cell
    ''' index 7 is tied to the grid's column layout.
    ''' </summary>
    Protected Sub gvPlugins_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvPlugins.ItemDataBound
        If e.Item.ItemType = GridItemType.Item Or e.Item.ItemType = GridItemType.AlternatingItem Then

            Dim dataItem As GridDataItem = CType(e.Item, GridDataItem)

            Dim ImageResult As String = dataItem("Result").Text.ToString()


            Select Case ImageResult

                Case "0"

                    Dim imgTemp1 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp1 = New HtmlControls.HtmlImage()
                    imgTemp1.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
                    e.Item.Cells(7).Text = ""
                    e.Item.Cells(7).Controls.Add(imgTemp1)

                Case "1"

                    Dim imgTemp2 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp2 = New HtmlControls.HtmlImage()
                    imgTemp2.Src = "~/App_Themes/Theme1/Images/Warning.gif"
                    e.Item.Cells(7).Text = ""
                    e.Item.Cells(7).Controls.Add(imgTemp2)

                Case "2"

                    Dim imgTemp3 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp3 = New HtmlControls.HtmlImage()
                    imgTemp3.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
                    e.Item.Cells(7).Text = ""
                    e.Item.Cells(7).Controls.Add(imgTemp3)

                Case "3"

                    Dim imgTemp4 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp4 = New HtmlControls.HtmlImage()
                    imgTemp4.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
                    e.Item.Cells(7).Text = ""
                    e.Item.Cells(7).Controls.Add(imgTemp4)

                Case Else

                    e.Item.Cells(7).Text = "-"

            End Select


        End If
    End Sub

    ''' <summary>
    ''' Rebinds the stored selection with the stored sort at the new page index.
    ''' </summary>
    Protected Sub gvPlugins_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvPlugins.PageIndexChanged

        Call BindGrid(CType(ViewState("EventArgs"), String()), CType(ViewState("SortColumn"), String), CType(ViewState("SortOrder"), SortOrder), e.NewPageIndex)

    End Sub

    ''' <summary>
    ''' Clicking the current sort column toggles between ascending and descending, and clicking
    ''' another column starts it ascending; either way the listing returns to page 0.
    ''' </summary>
    Protected Sub gvPlugins_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvPlugins.SortCommand
        If Trim(LCase(ViewState("SortColumn"))) = LCase(e.SortExpression).Trim() Then
            If ViewState("SortOrder") = SortOrder.Asc Then
                ViewState("SortOrder") = SortOrder.Desc
            Else
                ViewState("SortOrder") = SortOrder.Asc
            End If
        Else
            ViewState("SortColumn") = e.SortExpression
            ViewState("SortOrder") = SortOrder.Asc
        End If
        Call BindGrid(CType(ViewState("EventArgs"), String()), CType(ViewState("SortColumn"), String), CType(ViewState("SortOrder"), SortOrder), 0)
    End Sub

    ''' <summary>
    ''' The host and plugin names come from ViewState, written by the Notification command and by
    ''' BindGrid.
    ''' </summary>
    Protected Sub gvPluginNotification_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvPluginNotification.PageIndexChanged
        BindGridNotification(CType(ViewState("HostName"), String), CType(ViewState("PluginName"), String), CType(ViewState("NotificationSortColumn"), String), CType(ViewState("NotificationSortOrder"), SortOrder), e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' Uses the same toggle rules as the plugin grid, kept under separate ViewState keys so the two
    ''' grids sort independently.
    ''' </summary>
    Protected Sub gvPluginNotification_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvPluginNotification.SortCommand
        If Trim(LCase(ViewState("NotificationSortColumn"))) = LCase(e.SortExpression).Trim() Then
            If ViewState("NotificationSortOrder") = SortOrder.Asc Then
                ViewState("NotificationSortOrder") = SortOrder.Desc
            Else
                ViewState("NotificationSortOrder") = SortOrder.Asc
            End If
        Else
            ViewState("NotificationSortColumn") = e.SortExpression
            ViewState("NotificationSortOrder") = SortOrder.Asc
        End If
        BindGridNotification(CType(ViewState("HostName"), String), CType(ViewState("PluginName"), String), CType(ViewState("NotificationSortColumn"), String), CType(ViewState("NotificationSortOrder"), SortOrder), 0)
    End Sub


    ''' <summary>
    ''' Uses the same result code to icon mapping as the plugin grid, but the result sits in cell 5
    ''' of this grid's layout.
    ''' </summary>
    Protected Sub gvPluginNotification_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvPluginNotification.ItemDataBound
        If e.Item.ItemType = GridItemType.Item Or e.Item.ItemType = GridItemType.AlternatingItem Then

            Dim dataItem As GridDataItem = CType(e.Item, GridDataItem)

            Dim ImageResult As String = dataItem("Result").Text.ToString()


            Select Case ImageResult

                Case "0"

                    Dim imgTemp1 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp1 = New HtmlControls.HtmlImage()
                    imgTemp1.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
                    e.Item.Cells(5).Text = ""
                    e.Item.Cells(5).Controls.Add(imgTemp1)

                Case "1"

                    Dim imgTemp2 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp2 = New HtmlControls.HtmlImage()
                    imgTemp2.Src = "~/App_Themes/Theme1/Images/Warning.gif"
                    e.Item.Cells(5).Text = ""
                    e.Item.Cells(5).Controls.Add(imgTemp2)

                Case "2"

                    Dim imgTemp3 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp3 = New HtmlControls.HtmlImage()
                    imgTemp3.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
                    e.Item.Cells(5).Text = ""
                    e.Item.Cells(5).Controls.Add(imgTemp3)

                Case "3"

                    Dim imgTemp4 As System.Web.UI.HtmlControls.HtmlImage
                    imgTemp4 = New HtmlControls.HtmlImage()
                    imgTemp4.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
                    e.Item.Cells(5).Text = ""
                    e.Item.Cells(5).Controls.Add(imgTemp4)

                Case Else

                    e.Item.Cells(5).Text = "-"

            End Select

        End If
    End Sub

#End Region

#Region "Plugins chart"
    ''' <summary>
    ''' Takes the plugin list from the first table of App_Data/Plugins.xml, treating rows with a
    ''' non-empty Node_Id_0 as plugins. It pairs each one, case-insensitively by its Text, with the
    ''' count of distinct hosts that the database reports for plugin names starting with "Check".
    ''' Plugins with no database match keep the default count of 0.
    ''' </summary>
    Private Sub DrawChart()
        ' Plugin chart

        Dim source As New DataSet
        Dim column As DataColumn
        Dim row As DataRow

        source.ReadXml(Server.MapPath("~/App_Data/Plugins.xml"))

        ' Create New Result data table
        Dim result As New DataTable
        column = New DataColumn("PlugName", GetType(System.String))
        result.Columns.Add(column)

        column = New DataColumn("HostCount", GetType(System.Int32))
        column.DefaultValue = 0
        result.Columns.Add(column)

        'Call Database
        Dim PlugData As New DataSet
        Dim HostCount As DataRow
        Dim SQLPluginName As String = (" Select PlugName,Count(Distinct HostName) As HostCount From ClientConfig " & _
                 " Where PlugName like 'Check%' " & _
                 " Group By PlugName")
        Dim MyDBtran As New clsDBTransaction
        PlugData = MyDBtran.GetData(SQLPluginName, "Table")

        ' Connect created data table and call database
        Dim newRow As DataRow
        If source IsNot Nothing Then
            For Each row In source.Tables(0).Rows
                If (row.Item("Node_Id_0").ToString <> "") Then

                    newRow = result.NewRow

                    ' Removes every "Check" from the label, so "CheckDisk" is shown as "Disk";
                    ' chartPlugins_Click adds the prefix back to rebuild the plugin name.
                    newRow.Item("PlugName") = row.Item("Text").ToString.Replace("Check", "")


                    If PlugData IsNot Nothing AndAlso PlugData.Tables(0).Rows.Count > 0 Then

                        For Each HostCount In PlugData.Tables(0).Rows

                            If String.Compare(HostCount.Item("PlugName").ToString, row.Item("Text").ToString, True) = 0 Then

                                ' Convert.ToInt16 throws an OverflowException for host counts
                                ' above 32767.
                                newRow.Item("HostCount") = Convert.ToInt16(HostCount.Item("HostCount"))

                                Exit For

                            End If

                        Next

                    End If

                    result.Rows.Add(newRow)

                End If
            Next
        End If

        ' Draw Graph
        Dim DrawGraph As New clsDrawGraph
        ' The row count is passed along with the table so the graph can size itself to the number
        ' of plugins.
        DrawGraph.DrawGraph(chartPlugins, result, result.Rows.Count)
        chartPlugins.Title1.Text = "Configured Plugins"


    End Sub

    ''' <summary>
    ''' A click on an item of the "Plugin" series rebuilds the same argument shape as a tree
    ''' selection, restoring the "Check" prefix. It stores the arguments for paging and sorting,
    ''' hides the chart panel, then binds page 0 with the stored sort.
    ''' </summary>
    Protected Sub chartPlugins_Click(ByVal sender As Object, ByVal args As ChartClickEventArgs) Handles chartPlugins.Click
        If args.Series IsNot Nothing Then
            If args.Series.Name.Equals("Plugin") Then
                If args.SeriesItem IsNot Nothing Then

                    Dim argEventData() As String = {"tvPlugins", "Check" & args.SeriesItem.Name.ToString, "Check" & args.SeriesItem.Name.ToString}
                    ViewState("EventArgs") = argEventData

                    pnlChart.Visible = False
                    Call BindGrid(argEventData, CType(ViewState("SortColumn"), String), CType(ViewState("SortOrder"), SortOrder), 0)
                End If
            End If
        End If
    End Sub


#End Region


End Class
