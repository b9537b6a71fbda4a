' Lists software records on an ASP.NET page, chosen through Ajax requests, a search form or a
' clicked chart slice, and can chart or export them. Each selection becomes a string array whose
' first element names its source, and it is kept in ViewState("EventArgs") so that paging, sorting
' and the hot-fix checkbox can rebuild the same query together with the sort column and order kept
' in view state. BindGrid turns that array into a call to GetSoftwareData, which builds SQL text
' and fetches one page plus a total count, and BindGridView binds both to the grid using custom
' paging. GetSoftwareData also saves the unpaged query, and the Excel export later runs it again.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls.Image
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.ImageClickEventArgs
Imports System.Text
Imports Telerik.WebControls
Imports System.IO
Imports System.Web.Profile
Imports System.Web.HttpContext

Partial Class Software
    Inherits clsBasePage


    Dim oDB As New clsDBTransaction
    ''' <summary>
    ''' Number of top software names requested by the pie-chart query in DrawChart.
    ''' </summary>
    Dim GraphSoftwareCount As Int16 = 20

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            Dim MyMenu2 As New Menu2
            ' Fills the two tree views held inside the "Clients" and "Software" panel bar items,
            ' which are found by their item text. This runs only on the first request.
            MyMenu2.LoadSoftwareMenu2(DirectCast(RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), RadTreeView), DirectCast(RadPanelbar1.FindItemByText("Software").Items(0).FindControl("tvSoftware"), RadTreeView))
            chartSoftware.Visible = False
            gvSoftware.Visible = False
        End If

    End Sub


    ' Event Handler to handle "AjaxRequest" events of PageAjaxManagers
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)

        ' The argument is split into lines, with CRLF reduced to LF first. Element 0 selects the
        ' action and the rest are its values, for example "tvClients", group, client and OS.
        Dim DelimStr As String = e.Argument.Replace(vbCrLf, vbLf)
        Dim strArgument As String() = DelimStr.Split(New [Char]() {vbLf})

        If strArgument(0).ToString() = "DrawChart" Then
            chartSoftware.Width = strArgument(1)
            chartSoftware.Height = strArgument(2)
            DrawChart()
            chartSoftware.Visible = True
        ElseIf strArgument(0).ToString() <> "Search" Then
            ' The array is stored so that later paging, sorting and hot-fix changes can reapply
            ' the same selection.
            ViewState("EventArgs") = strArgument
            pnlChart.Visible = False
            BindGrid(strArgument, ViewState("SortColumn"), ViewState("SortOrder"), Nothing, chkHotFix.Checked)
        End If


    End Sub

    'Search Button Click
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        ' Builds the body of a WHERE clause from the filled boxes, joined with AND and with single
        ' quotes doubled. Name and producer match anywhere in the text, but version is a prefix
        ' match: name "Office" and version "12" give " SWName LIKE '%Office%' AND Version LIKE
        ' '12%'".
        Dim strSearchQuery = ""

        If txtSoftwareName.Text <> "" Then
            strSearchQuery = " SWName LIKE '%" + Replace(txtSoftwareName.Text, "'", "''") + "%'"
        End If

        If txtSoftwareProducer.Text <> "" Then

            If strSearchQuery <> "" Then
                strSearchQuery = strSearchQuery + " AND Producer LIKE '%" + Replace(txtSoftwareProducer.Text, "'", "''") + "%'"
            Else
                strSearchQuery = strSearchQuery + " Producer LIKE '%" + Replace(txtSoftwareProducer.Text, "'", "''") + "%'"
            End If
        End If

        If txtSoftwareVersion.Text <> "" Then

            If strSearchQuery <> "" Then
                strSearchQuery = strSearchQuery + " AND Version LIKE '" + Replace(txtSoftwareVersion.Text, "'", "''") + "%'"
            Else
                strSearchQuery = strSearchQuery + " Version LIKE '" + Replace(txtSoftwareVersion.Text, "'", "''") + "%'"
            End If
        End If

        ' With every box empty, nothing is searched and the grid is left as it was.
        If strSearchQuery <> "" Then

            Dim HostName As String = ViewState("HostName")

            If HostName IsNot Nothing Then
                ' The host filter is added only when a host name is stored in view state and the
                ' filter checkbox is ticked.
                If chkFilterHost.Checked = True Then
                    strSearchQuery = strSearchQuery + " AND HostName='" + Replace(HostName, "'", "''") + "'"
                End If
            End If

            ' The fragment travels as element 1 of a "Search" array, and GetSoftwareData places it
            ' straight after WHERE.
            Dim args As String() = New String(1) {"Search", strSearchQuery}
            ViewState("EventArgs") = args
            BindGrid(args, "", SortOrder.ASC, Nothing, Nothing)
        End If

    End Sub

    'GridView item commanded
    Protected Sub gvSoftware_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvSoftware.ItemCommand
        ' Header, footer and pager commands are ignored; only data rows load the detail view.
        If e.Item.ItemType = GridItemType.Item Or e.Item.ItemType = GridItemType.AlternatingItem Then


            Dim item As GridDataItem = e.Item
            Dim ItemID As String = item("ID").Text
            Dim ItemHostName As String = item("HostName").Text
            ' Fetches the full row for the clicked item by its ID and host name, taken from the
            ' grid's cell text.
            Dim Query As String = "Select * From Software Where ID=" + Replace(ItemID, "'", "''") + " AND HostName='" + Replace(ItemHostName, "'", "''") & "'"

            Dim DataSet As DataSet = oDB.GetData(Query, "Table")

            dvSoftware.DataSource = DataSet
            dvSoftware.DataBind()


            Dim pnlSW As New AjaxUpdatedControl("pnlSoftwareGrid", "LoadingPanel1")
            ' Asks the second Ajax setting to drop the pnlSoftwareGrid/LoadingPanel1 pair from its
            ' updated controls.
            Me.PageAjaxManager.AjaxSettings(1).UpdatedControls.Remove(pnlSW)

        End If

    End Sub

    'GridView Page index changed
    Protected Sub gvSoftware_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvSoftware.PageIndexChanged


        ' The grid reports zero-based page indexes, and GetSoftwareData uses them directly to
        ' compute how many rows to skip.
        BindGrid(ViewState("EventArgs"), ViewState("SortColumn"), ViewState("SortOrder"), e.NewPageIndex, chkHotFix.Checked)

    End Sub
    'GridView column sort command
    Protected Sub gvSoftware_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvSoftware.SortCommand

        ' Clicking the current sort column again flips its order, while a new column always starts
        ' ascending. The comparison ignores case and spaces, and an unset column reads as "", so
        ' the first click always counts as a new column.
        If (Trim(LCase(ViewState("SortColumn"))) = LCase(e.SortExpression).Trim()) Then

            If (ViewState("SortOrder") = SortOrder.ASC) Then
                ViewState("SortOrder") = SortOrder.DESC
            Else
                ViewState("SortOrder") = SortOrder.ASC
            End If
        Else
            ViewState("SortColumn") = e.SortExpression
            ViewState("SortOrder") = SortOrder.ASC
        End If


        BindGrid(ViewState("EventArgs"), ViewState("SortColumn"), ViewState("SortOrder"), Nothing, chkHotFix.Checked)

    End Sub


    'Bind the GridView data
    Private Sub BindGrid(ByVal EventArgs As String(), Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As SortOrder = SortOrder.ASC, Optional ByVal intCurrentPage As Integer = Nothing, Optional ByVal InCludeHotFix As Boolean = Nothing)


        Dim ClientName As String = ""
        Dim GroupName As String = ""
        Dim WantGroupData As Boolean = False
        Dim ClientOS As Short = 2

        Dim SWDataSet As DataSet = Nothing
        ' Omitted page values arrive as 0 (the first page), and an omitted hot-fix flag arrives as
        ' False.
        intCurrentPage = intCurrentPage
        ViewState("CurrentPage") = intCurrentPage

        ' Any other first element binds nothing, so the grid keeps its previous contents.
        Select Case EventArgs(0).ToString()

            Case "tvClients"
                GroupName = EventArgs(1).ToString()
                ClientName = EventArgs(2).ToString()
                ClientOS = EventArgs(3).ToString()

                ' OS value "1" widens the query to every host in the group and shows grid column
                ' 2. Any other value limits the rows to the named client's host and hides that
                ' column.
                If ClientOS = "1" Then
                    WantGroupData = True
                    gvSoftware.Columns(2).Visible = True
                Else
                    WantGroupData = False
                    gvSoftware.Columns(2).Visible = False
                End If

                SWDataSet = GetSoftwareData(ClientName, GroupName, "Clients", SortColumn, MySortOrder, intCurrentPage, Me.PageSize, InCludeHotFix, WantGroupData)
                BindGridView(SWDataSet, intCurrentPage)
                lblName.Text = "Software [" + ClientName + "]"

            Case "tvSoftware"
                ClientName = EventArgs(1).ToString()
                ' The hot-fix flag is not passed here because the "Software" branch of
                ' GetSoftwareData does not use it.
                SWDataSet = GetSoftwareData(ClientName, "", "Software", SortColumn, MySortOrder, intCurrentPage, Me.PageSize)
                gvSoftware.Columns(2).Visible = True
                BindGridView(SWDataSet, intCurrentPage)
                lblName.Text = "Software [" + ClientName + "]"

            Case "Search"
                SWDataSet = GetSoftwareData(EventArgs(1).ToString(), "", "Search", SortColumn, MySortOrder, intCurrentPage, Me.PageSize)
                gvSoftware.Columns(2).Visible = True
                BindGridView(SWDataSet, intCurrentPage)

        End Select
    End Sub

    Private Function GetSoftwareData(ByVal ClientName As String, ByVal GroupName As String, ByVal Type As String, ByVal SortColumn As String, ByVal MySortOrder As SortOrder, ByVal CurrentPage As Integer, Optional ByVal PageSize As Integer = 10, Optional ByVal IncludeHotFix As Boolean = False, Optional ByVal WantGroupData As Boolean = False) As DataSet

        Dim strQuery As String = ""
        Dim oDataSet As New DataSet

        Dim strUniqueColumn As String = ""
        Dim strOrderColumns As String = ""
        Dim strSortedorder As String = ""
        Dim strFilter As String = ""

        ' Only the five column names accepted by IsSortableColumn reach ORDER BY; anything else
        ' falls back to SWName.
        If SortColumn = "" OrElse Not IsSortableColumn(SortColumn) Then
            SortColumn = " SWName"
        End If

        If MySortOrder = SortOrder.DESC Then
            strSortedorder = " Desc "
        End If

        strOrderColumns = SortColumn + strSortedorder

        ' The "Clients" branch joins ConfigGroup on host name so that rows can be filtered by
        ' group, and hot fixes are excluded unless requested.
        If Type = "Clients" Then

            Dim strSwHotFix As String = ""
            If Not IncludeHotFix Then
                strSwHotFix = " AND IsHotFix = 0"
            End If
            strQuery = " SELECT Software.ID,Software.HostName,Software.SWName,Software.Producer,Software.Version  FROM Software " & _
                        " INNER JOIN ConfigGroup ON ConfigGroup.HOSTNAME=Software.HOSTNAME "


            ' A per-row key built from ID and name, used below to tell which rows the skipped
            ' pages already contain.
            strUniqueColumn = " convert(varchar(20), ID) + convert(varchar(100), SWName) "


            If WantGroupData Then
                strFilter = " WHERE ConfigGroup.GroupName='" + Replace(GroupName, "'", "''") + "' " + strSwHotFix
            Else
                strFilter = " WHERE ConfigGroup.GroupName='" + Replace(GroupName, "'", "''") + "' AND Software.HostName='" & Replace(ClientName, "'", "''") & "' " & strSwHotFix

            End If

        ElseIf Type = "Software" Then

            ' This exact name selects every hot-fix row instead of a name match.
            If ClientName = "Windows Patchs" Then
                strFilter = " WHERE IsHotFix = 1 "
            Else
                strFilter = " WHERE SWName='" & Replace(ClientName, "'", "''") & "'"
            End If

            strQuery = "SELECT ID,HostName,SWName,Producer,Version FROM Software "

            strUniqueColumn = " convert(varchar(20), ID) + convert(varchar(100), SWName) "

            'Search Software
        ElseIf Type = "Search" Then

            strQuery = "SELECT ID,HostName,SWName,Producer,Version FROM Software "

            ' Search results use ID plus host name as the row key.
            strUniqueColumn = " convert(varchar(20), ID) + convert(varchar(100), HostName) "

            strFilter = "  WHERE " & ClientName

        End If
        Dim iTotalRecords As Integer
        Dim iEndRecord As Integer
        Dim strFinalQuery As String

        ' Pages are zero-based, so this is the number of rows to skip. For page 2 with a page size
        ' of 10, the inner TOP 20 rows are excluded and the outer TOP 10 returns rows 21–30; on
        ' page 0, TOP 0 excludes nothing.
        iEndRecord = CurrentPage * PageSize
        ' The total is counted over the same filtered query, so the pager reflects all matching
        ' rows and not just one page.
        iTotalRecords = oDB.GetCount("Select Count(*) From (" + strQuery + strFilter + ") As Software")

        strFinalQuery = "Select Top " & PageSize & " ID,HostName,SWName,Producer,Version, " & strUniqueColumn & " as UniqueColumns From (" & strQuery & strFilter & ") As Software"

        strFinalQuery = strFinalQuery + " Where " & strUniqueColumn + " not In ( Select Top " & iEndRecord & strUniqueColumn & _
                        "From (" + strQuery + strFilter + ") As Tmp Order By " & strOrderColumns + ") Order By " + strOrderColumns + ""

        ' The second statement returns the total as its own result set, which BindGridView reads
        ' from Tables(1).
        strFinalQuery = strFinalQuery + " ; " & vbTab & "Select " & iTotalRecords & " as TotalRecords "

        ' This query is used for export to excel
        strQuery = strQuery + strFilter + " Order By " & strOrderColumns

        'Call data layer function to get the data from database for current page.
        ViewState("ExportToExcelQuery") = strQuery
        oDataSet = oDB.GetData(strFinalQuery, "Software")
        Return oDataSet


    End Function

    Private Function IsSortableColumn(ByVal ColumnName As String) As Boolean
        Select Case ColumnName.Trim().ToLowerInvariant()
            Case "id", "hostname", "swname", "producer", "version"
                Return True
        End Select
        Return False
    End Function

    Private Sub BindGridView(ByVal dSetData As DataSet, Optional ByVal intCurrentPage As Int16 = 1)

        ' The detail view is emptied so it does not keep showing a row from an earlier selection.
        dvSoftware.DataSource = Nothing
        dvSoftware.DataBind()

        gvSoftware.DataSource = dSetData

        If Not dSetData Is Nothing Then
            ' VirtualItemCount lets the grid page through the total row count while it is bound to
            ' one page only.
            gvSoftware.MasterTableView.VirtualItemCount = dSetData.Tables(1).Rows(0)("TotalRecords")
        End If

        gvSoftware.MasterTableView.CurrentPageIndex = intCurrentPage
        gvSoftware.PageSize = PageSize
        gvSoftware.DataBind()
        chartSoftware.Visible = False
        gvSoftware.Visible = True

    End Sub

    'Export to excel the software GridView data
    Protected Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExportToExcel.Click

        Dim strExportToExcelQuery As String = Nothing

        strExportToExcelQuery = ViewState("ExportToExcelQuery")

        ' Export is possible only after GetSoftwareData has saved a query. It reruns that query
        ' without paging, so every matching row is exported.
        If Not strExportToExcelQuery Is Nothing Then

            Dim dataGrid As GridView = New System.Web.UI.WebControls.GridView()
            Dim SWDataSet As DataSet = oDB.GetData(strExportToExcelQuery, "Software")

            dataGrid.DataSource = SWDataSet.Tables("Software")

            dataGrid.DataBind()
            ExpExcel(dataGrid, "Software")

        End If

    End Sub

    'Export data to excel
    Public Sub ExpExcel(ByVal objList As Object, ByVal FileName As String)

        ' The buffer is cleared first so that only the rendered table is sent, named as an .xls
        ' attachment.
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.Buffer = True
        HttpContext.Current.Response.ContentType = "application/vnd.ms-excel"
        HttpContext.Current.Response.AddHeader("Content-Disposition", "Attachment;filename=" & FileName & ".xls")
        HttpContext.Current.Response.Charset = ""


        Me.Response.ContentEncoding = Encoding.UTF8
        Dim strWriter As New System.IO.StringWriter
        Dim htmlTxtWriter As New System.Web.UI.HtmlTextWriter(strWriter)
        ' The body is the control's rendered HTML markup. Response.End then stops the rest of the
        ' page lifecycle.
        objList.Rendercontrol(htmlTxtWriter)
        HttpContext.Current.Response.Write(strWriter.ToString())
        HttpContext.Current.Response.End()

    End Sub

    'Get the data if HotFix checkbox is checked
    Protected Sub chkHotFix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHotFix.CheckedChanged

        ' Rebinds only when a selection exists, and paging restarts at the first page.
        If Not ViewState("EventArgs") Is Nothing Then
            BindGrid(ViewState("EventArgs"), ViewState("SortColumn"), ViewState("SortOrder"), Nothing, chkHotFix.Checked)
        End If

    End Sub

    'Draw a chart for software 
    Private Sub DrawChart()

        ' Returns two result sets: the most-installed non-hot-fix names with their host counts,
        ' and the total non-hot-fix row count.
        Dim strChartPieQuery As String = " SELECT TOP " & GraphSoftwareCount & " SWName,COUNT(HostName)AS HostCount FROM Software  " & _
                                            "WHERE IsHotFix = 0 GROUP BY SWName ORDER BY HostCount DESC ; " & _
                                            " SELECT COUNT(*) AS TotalSWCount FROM Software WHERE IsHotFix = 0 "


        'Call data layer function to get the data from database for current page.
        Dim SWDataSet As DataSet = oDB.GetData(strChartPieQuery, "Table")

        If Not SWDataSet Is Nothing Then
            Dim oChart As New clsDrawGraph()
            oChart.DrawGraph(chartSoftware, SWDataSet, 20)
        End If

    End Sub


    ''' <summary>
    ''' A click on an item in the "Software" series lists that software name as if it had been
    ''' picked in the software tree. BindGrid reads only element 1 of this array.
    ''' </summary>
    Protected Sub chartSoftware_Click(ByVal sender As Object, ByVal args As Telerik.WebControls.ChartClickEventArgs) Handles chartSoftware.Click

        If Not args.Series Is Nothing AndAlso args.Series.Name.Equals("Software") Then
            If Not args.SeriesItem Is Nothing Then

                Dim sArgs As String() = New String(2) {"tvSoftware", args.SeriesItem.Name.ToString(), args.SeriesItem.Name.ToString()}
                ViewState("EventArgs") = sArgs
                pnlChart.Visible = False
                BindGrid(sArgs, ViewState("SortColumn"), ViewState("SortOrder"), Nothing, Nothing)

            End If
        End If
    End Sub

End Class
