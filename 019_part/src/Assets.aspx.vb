Imports System.Text
Imports System.Web.UI.WebControls
Imports Telerik.WebControls
Imports System.IO

''' <summary>
''' Code-behind for the assets page; the controls below are its server controls, and their events
''' are wired through WithEvents and Handles.
''' </summary>
Public Class Assets
    Inherits clsBasePage

    Protected WithEvents RadPanelbar1 As Global.Telerik.WebControls.RadPanelbar
    Protected WithEvents NavigationPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitBar1 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnExportToExcel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents gvAssets As Global.Telerik.WebControls.RadGrid
    Protected WithEvents gvAdditionalAssets As Global.Telerik.WebControls.RadGrid
    Protected WithEvents pnlGridView As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents chartAssets As Global.Telerik.WebControls.RadChart
    Protected WithEvents pnlChart As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents topPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitbar2 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents dvAssets As Global.System.Web.UI.WebControls.DetailsView
    Protected WithEvents pnlDetails As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents BottomPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter2 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents contentPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter1 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents PageAjaxManager As Global.Telerik.WebControls.RadAjaxManager
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel

    ''' <summary>
    ''' Database helper shared by the details lookup, the hardware paging and count queries, the
    ''' Excel export and the chart query.
    ''' </summary>
    Dim oDB As New clsDBTransaction


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The navigation trees are filled only on the first request, not on postbacks.
        If Not Page.IsPostBack Then
            'Load the Navigation menu with hardware data
            Dim myMenu As New Menu2
            ' Each tree is found by its panel item's text, then the control ID inside that item's
            ' first child; if either text or ID changes, the lookup fails and the cast or member
            ' access throws.
            myMenu.LoadHardwareMenu2(CType(RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), RadTreeView), _
                                   CType(RadPanelbar1.FindItemByText("Hardware").Items(0).FindControl("tvHardware"), RadTreeView))

            Dim AdditionalAssetsNodes As RadTreeNode = Nothing
            Dim addAssets As New clsAdditionalAssets
            ' Get addtional assets tree menu by loading list of configured categories from database
            AdditionalAssetsNodes = addAssets.NavigationMenu

            ' The additional-asset root is expanded so its category nodes show without a further
            ' click.
            AdditionalAssetsNodes.Expanded = True

            Dim tvAdditionalAssets As RadTreeView = CType(RadPanelbar1.FindItemByText("Additional Asset").Items(0).FindControl("tvAdditionalAssets"), RadTreeView)
            ' Clearing first ensures the tree holds only the single root returned by
            ' NavigationMenu.
            tvAdditionalAssets.Nodes.Clear()
            tvAdditionalAssets.Nodes.Add(AdditionalAssetsNodes)
            tvAdditionalAssets = Nothing

            ' The chart stays hidden until the client sends a "DrawChart" request.
            chartAssets.Visible = False
        End If

    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Event Handler to handle Ajax Request generated form client side, e.g.  treeview
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)
        Dim EventArgs() As String
        ' CRLF is normalised to LF before splitting, so "tvClients\r\nGroupA\r\nHost1\r\n2"
        ' becomes {"tvClients","GroupA","Host1","2"}. Index 0 names the source. Every BindGrid
        ' branch reads indexes 1 to 3, so a tree request with fewer than four parts throws.
        EventArgs = e.Argument.Replace(vbCrLf, vbLf).Split(CChar(vbLf))

        ' A chart request such as "DrawChart\n800\n400" only resizes and redraws the chart to 800
        ' by 400; it does not replace the stored selection.
        If Not EventArgs(0).ToString = "DrawChart" Then 'Only if not request to draw graphics (to Re-size)

            chartAssets.Visible = False 'Don't show chart in non-chart selection

            ' Stored so that later paging, sorting, grid commands and the export replay this
            ' selection.
            Me.ViewState("EventArgs") = EventArgs

            'Bind the new selected menu to grid
            BindGrid(EventArgs, Me.ViewState("SortColumn"), CType(Me.ViewState("SortOrder"), SortOrder), 0)
        Else
            ' CInt throws if the client sends a non-numeric width or height.
            chartAssets.Width = CInt(EventArgs(1))
            chartAssets.Height = CInt(EventArgs(2))
            DrawAssetsGraph()
            chartAssets.Visible = True
        End If

    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Event Handlers For GridView
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    Protected Sub gvAssets_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvAssets.ItemCommand

        ' Only "Details" is handled; any other command on the hardware grid is left to the grid's
        ' default behaviour.
        Select Case e.CommandName.ToString
            Case "Details"
                Dim item As GridDataItem = CType(e.Item, GridDataItem)
                Dim ID As String = item("ID").Text
                Dim HWName As String = item("HostName").Text

                ' Single quotes are doubled so names that contain an apostrophe stay inside the
                ' SQL string literal.
                Dim strSQL As String = "Select * From Hardware Where ID='" & Replace(ID, "'", "''") & "' AND HostName='" & Replace(HWName, "'", "''") & "'"
                Dim DataSet As DataSet = oDB.GetData(strSQL, "Table")
                ' The full Hardware row is shown in the shared details view, which BindGridView
                ' clears on every rebind.
                dvAssets.DataSource = DataSet
                dvAssets.DataBind()
        End Select

    End Sub

    Protected Sub gvAssets_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvAssets.PageIndexChanged
        ' NewPageIndex is zero-based; GetHardwareData multiplies it by the page size to find how
        ' many rows to skip.
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), CType(Me.ViewState("SortOrder"), SortOrder), e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' Clicking HostName three times gives Ascending, then Descending, then Ascending. The
    ''' comparison is trimmed and case-insensitive, and a different column always restarts at
    ''' Ascending.
    ''' </summary>
    Protected Sub gvAssets_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvAssets.SortCommand
        ' Retrieve the current sort order
        If Trim(LCase(Me.ViewState("SortColumn"))) = LCase(e.SortExpression).Trim Then
            ' same column was clicked, toggle the sort order
            If Me.ViewState("SortOrder") = SortOrder.Ascending Then
                Me.ViewState("SortOrder") = SortOrder.Descending
            Else
                Me.ViewState("SortOrder") = SortOrder.Ascending
            End If
        Else
            ' new column clicked, record its sort order, default to ascending
            Me.ViewState("SortColumn") = e.SortExpression
            Me.ViewState("SortOrder") = SortOrder.Ascending
        End If

        ' Every sort change returns to the first page (index 0).
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), CType(Me.ViewState("SortOrder"), SortOrder), 0)

    End Sub


    'Handler for Additional Assets Grid
    Protected Sub gvAdditionalAssets_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvAdditionalAssets.ItemCommand
        ' Filled only by Update and Insert; after an insert it selects which category is reloaded.
        Dim Category As String = ""

        Select Case e.CommandName
            Case "Update", "PerformInsert"
                ' Update and insert read the same edit-form controls; a missing control ID makes
                ' the cast or .Text throw outside the Try.
                Dim item As GridEditableItem = CType(e.Item, GridEditableItem)

                'This class is used for both operations
                Dim oAdditionalAsset As New clsAdditionalAssets
                oAdditionalAsset.Name = CType(item.FindControl("txtName"), TextBox).Text
                oAdditionalAsset.Category = CType(item.FindControl("txtCategory"), TextBox).Text
                oAdditionalAsset.Producer = CType(item.FindControl("txtProducer"), TextBox).Text
                oAdditionalAsset.Location = CType(item.FindControl("txtLocation"), TextBox).Text
                oAdditionalAsset.Notes = CType(item.FindControl("txtNotes"), TextBox).Text
                oAdditionalAsset.IsRemoved = CType(item.FindControl("chkEditRemoved"), CheckBox).Checked

                Category = oAdditionalAsset.Category
                ' Any failure cancels the grid's own handling of the command; the grid is still
                ' rebound below.
                Try
                    If e.CommandName = "Update" Then
                        ' The record key is the text of the row's ID cell.
                        oAdditionalAsset.ID = item("ID").Text
                        oAdditionalAsset.Update()
                    ElseIf e.CommandName = "PerformInsert" Then
                        oAdditionalAsset.Insert()
                    End If
                Catch ex As Exception
                    e.Canceled = True
                End Try
            ' Delete failures are swallowed, and the grid is rebound below as if the delete had
            ' succeeded.
            Case "Delete"
                Dim item As GridEditableItem = CType(e.Item, GridEditableItem)

                Dim oAdditionalAsset As New clsAdditionalAssets

                Try
                    oAdditionalAsset.ID = item("ID").Text
                    oAdditionalAsset.Delete()
                Catch ex As Exception
                End Try
            ' Details for an additional asset come from clsAdditionalAssets rather than from a
            ' query built here.
            Case "Details"
                ' Get the currently selected row using the SelectedItem property.
                Dim item As GridDataItem = CType(e.Item, GridDataItem)

                ' Retrieve the primary key from the selected row.
                Dim ID As String = item("ID").Text

                ' Load Details here, call a function from class
                Dim ResultDataSet As DataSet = clsAdditionalAssets.GetAdditionalAsset(ID)

                ' Bind grid to the connection's return DataSet.
                dvAssets.DataSource = ResultDataSet
                ' Bind gridView to display the product selected.
                dvAssets.DataBind()
        End Select

        ' Every command other than "Details" rebinds from page 0 with the additional-asset sort
        ' state, including command names not handled above.
        If Not e.CommandName = "Details" Then
            If e.CommandName = "PerformInsert" Then
                If Not ViewState("EventArgs") Is Nothing Then
                    ' The array in ViewState is edited in place and stored again. Example: stored
                    ' {"tvAdditionalAssets","NewAdditionalAssets",x,"1"} with Category "Printers"
                    ' becomes {...,"Printers",...}. BindGrid then calls SelectAll("", "Printers",
                    ' ...), sets the label to "Assets [Printers]" and leaves insert mode off.
                    Dim EventArgs() As String = CType(ViewState("EventArgs"), String())

                    EventArgs(1) = Category 'Determine which category is to be called to re-bind (refresh) after Insert
                    ViewState("EventArgs") = EventArgs
                End If
            End If
            'Bind the grid and at the same time, preserve a sort state of grid
            BindGrid(Me.ViewState("EventArgs"), Me.ViewState("AdditionalAssetsSortColumn"), CType(Me.ViewState("AdditionalAssetsSortOrder"), SortOrder), 0)

        Else
            'Collapse the Details PaneL
            Dim CollapseElements As New AjaxUpdatedControl("pnlGridView", "LoadingPanel1")
            ' Index 2 selects the third AJAX setting, so reordering the settings changes which one
            ' loses the pnlGridView entry.
            PageAjaxManager.AjaxSettings(2).UpdatedControls.Remove(CollapseElements)
        End If

    End Sub


    Protected Sub gvAdditionalAssets_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvAdditionalAssets.PageIndexChanged
        ' Same as the hardware grid's paging, but it replays the additional-asset sort keys.
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("AdditionalAssetsSortColumn"), CType(Me.ViewState("AdditionalAssetsSortOrder"), SortOrder), e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' The toggle rules match gvAssets_SortCommand, but the ViewState keys are separate so each
    ''' grid keeps its own sort.
    ''' </summary>
    Protected Sub gvAdditionalAssets_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvAdditionalAssets.SortCommand
        ' Retrieve the current sort order
        If Trim(LCase(Me.ViewState("AdditionalAssetsSortColumn"))) = LCase(e.SortExpression).Trim Then
            ' same column was clicked, toggle the sort order
            If Me.ViewState("AdditionalAssetsSortOrder") = SortOrder.Ascending Then
                Me.ViewState("AdditionalAssetsSortOrder") = SortOrder.Descending
            Else
                Me.ViewState("AdditionalAssetsSortOrder") = SortOrder.Ascending
            End If
        Else
            ' new column clicked, record its sort order, default to ascending
            Me.ViewState("AdditionalAssetsSortColumn") = e.SortExpression
            Me.ViewState("AdditionalAssetsSortOrder") = SortOrder.Ascending
        End If

        ' Bind the new sort order
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("AdditionalAssetsSortColumn"), CType(Me.ViewState("AdditionalAssetsSortOrder"), SortOrder), 0)

    End Sub


    Protected Sub gvAdditionalAssets_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvAdditionalAssets.ItemDataBound
        ' Applies only to display and edit rows; header, footer and pager items have no such
        ' controls.
        If e.Item.ItemType = GridItemType.EditItem Or e.Item.ItemType = GridItemType.Item Then

            Dim hdnchkRemoved As System.Web.UI.WebControls.HiddenField = CType(e.Item.FindControl("hdnchkRemoved"), System.Web.UI.WebControls.HiddenField)
            Dim chkRemoved As System.Web.UI.WebControls.CheckBox = CType(e.Item.FindControl("chkRemoved"), System.Web.UI.WebControls.CheckBox)
            ' The hidden field carries the bound flag as text. Only the exact string "True" checks
            ' the box; any other value leaves it as rendered.
            If hdnchkRemoved.Value = "True" Then
                chkRemoved.Checked = True
            End If
        End If
    End Sub


    Protected Sub chkRemoved_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chkRemoved As System.Web.UI.WebControls.CheckBox = CType(sender, CheckBox)
        ' The row is reached by going two parents up from the checkbox, so changing how the
        ' checkbox is nested in the template breaks this cast.
        Dim item As GridDataItem = CType(CType(sender, System.Web.UI.WebControls.CheckBox).Parent.Parent, GridDataItem)
        Dim ID As String = item("ID").Text
        ' The removed flag is saved immediately, then the grid is rebound on the page stored in
        ' ViewState("CurrentPage") so the user stays where they were.
        clsAdditionalAssets.ChangeIsRemovedStatus(ID, chkRemoved.Checked)

        'Bind the grid and at the same time, preserve a sort state of grid
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("AdditionalAssetsSortColumn"), CType(Me.ViewState("AdditionalAssetsSortOrder"), SortOrder), Me.ViewState("CurrentPage"))
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Funtion(s) used to bind our GridView
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Pass the Event Argument delimited by vblf and parse it
    Private Sub BindGrid(ByVal EventArgs() As String, Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As SortOrder = SortOrder.Ascending, Optional ByVal intCurrentPage As Integer = 1)

        ' Routes the stored argument array by its source (index 0). Each branch builds a DataSet
        ' and hands it to BindGridView. The default page is 1, but every caller in this page
        ' passes an explicit zero-based index.
        Dim ClientName As String = ""
        Dim hwname As String = ""
        Dim GroupName As String = ""
        Dim WantAllHardware As Boolean = False
        ' Assigned from the argument string by implicit conversion, so "1" becomes 1; a
        ' non-numeric value throws InvalidCastException.
        Dim ViewGroup As Int16 = 2
        Dim dSet As DataSet = Nothing

        Dim CurrentPage As Integer = intCurrentPage
        ' The checkbox handler reads this value to rebind on the same page.
        Me.ViewState("CurrentPage") = intCurrentPage 'This is important for page refresh for non-paging action


        ' Insert mode is reset on every bind; only the "NewAdditionalAssets" node switches it back
        ' on.
        gvAdditionalAssets.MasterTableView.IsItemInserted = False

        '''''''''''''''''''''''''''''''''''''''''''
        'Build Hardware/Client Data
        '''''''''''''''''''''''''''''''''''''''''''
        Select Case EventArgs(0).ToString
            ' Arguments are {source, group, client, viewGroup}. With viewGroup "1", the host
            ' filter is dropped so the whole group is listed, and column 2 is shown; otherwise one
            ' host is listed and column 2 is hidden.
            Case "tvClients"
                GroupName = EventArgs(1).ToString
                ClientName = EventArgs(2).ToString
                ViewGroup = EventArgs(3).ToString

                If ViewGroup = "1" Then
                    WantAllHardware = True
                    gvAssets.Columns(2).Visible = True
                Else
                    WantAllHardware = False
                    gvAssets.Columns(2).Visible = False
                End If
                dSet = GetHardwareData(ClientName, GroupName, "Clients", SortColumn, MySortOrder, CurrentPage, PageSize, False, WantAllHardware)

                BindGridView(dSet, CurrentPage, False)
                Me.lblName.Text = "Assets [" & EventArgs(1).ToString & "][" & ClientName & "]"

            ' From the tree, viewGroup "1" filters by HWName and anything else by HWInfo. A
            ' "FromChart" request always filters by HWName and ignores viewGroup.
            Case "tvHardware"
                hwname = EventArgs(1).ToString
                ViewGroup = EventArgs(3).ToString
                'It's from Chart
                If Not EventArgs(2).ToString = "FromChart" Then 'Obviously from menu tree
                    If ViewGroup = "1" Then WantAllHardware = True Else WantAllHardware = False
                    dSet = GetHardwareData(hwname, "", "Hardware", SortColumn, MySortOrder, CurrentPage, PageSize, WantAllHardware, WantAllHardware)
                Else
                    dSet = GetHardwareData(hwname, "", "Hardware", SortColumn, MySortOrder, CurrentPage, PageSize, True, True)
                End If

                ' Column 2 is shown for every hardware listing, whichever filter was used.
                gvAssets.Columns(2).Visible = True
                BindGridView(dSet, CurrentPage, False)
                Me.lblName.Text = "Assets [" & hwname & "]"
                '''''''''''''''''''''''''''''''''''''''''''
                'Build AdditionaL Assets Data
                '''''''''''''''''''''''''''''''''''''''''''
            Case "tvAdditionalAssets"
                ' With viewGroup "1", index 1 is a node name passed as SelectAll's second
                ' argument; otherwise it is a category name passed as the first.
                ViewGroup = EventArgs(3).ToString
                Dim AssetsNode As String
                If ViewGroup = "1" Then
                    AssetsNode = EventArgs(1).ToString
                    dSet = clsAdditionalAssets.SelectAll("", AssetsNode, SortColumn, IIf(True, "DESC", ""), CurrentPage, PageSize)

                    If Not AssetsNode = "NewAdditionalAssets" Then 'Post-Back for update a new group record made insertion
                        Me.lblName.Text = "Assets [" & AssetsNode & "]"
                    Else
                        gvAdditionalAssets.MasterTableView.IsItemInserted = True
                        Me.lblName.Text = "Assets [Add New Additional Asset]"
                    End If
                Else
                    Dim CategoryName As String = EventArgs(1).ToString
                    dSet = clsAdditionalAssets.SelectAll(CategoryName, "", SortColumn, IIf(True, "DESC", ""), CurrentPage, PageSize)
                    Me.lblName.Text = "Assets [" & CategoryName & "]"
                End If

                ' True selects the additional-asset grid, which hides the hardware grid.
                BindGridView(dSet, CurrentPage, True)
        End Select


    End Sub
    '''''''''''''''''''''''''''''''''''''''''''
    'Function to build DataSet for Hardware/Clients DataView
    '''''''''''''''''''''''''''''''''''''''''''
    Private Function GetHardwareData(ByVal ClientName As String, ByVal GroupName As String, ByVal Type As String, ByVal SortColumn As String, ByVal MySortOrder As SortOrder, ByVal CurrentPage As Integer, Optional ByVal PageSize As Integer = 10, Optional ByVal UseHWname As Boolean = False, Optional ByVal WantGroupData As Boolean = False) As DataSet
        ' Pages with the TOP / NOT IN pattern. It takes the first PageSize rows whose composite
        ' key is not among the first CurrentPage*PageSize keys, using the same ORDER BY in both
        ' places. Example: PageSize 10, page 2 skips 20 and returns rows 21-30. On page 0 the
        ' subquery is "Top 0", which excludes nothing.
        Dim sqlBase As String = ""
        Dim dSet As New DataSet
        Dim sqlConditions As String = ""
        Dim sqlOrderBy As String = ""
        Dim sqlColumns As String = ""
        Dim sqlOrder As String = ""

        sqlOrderBy = BuildHardwareOrderBy(SortColumn, MySortOrder)

        BuildHardwareSelect(ClientName, GroupName, Type, UseHWname, WantGroupData, sqlBase, sqlConditions, sqlColumns)



        Dim RowsToSkip As Integer = CurrentPage * PageSize
        ' The total is counted in a separate round trip and embedded as a literal into the second
        ' statement.
        Dim TotalrowsToShow As Integer = oDB.GetCount("Select Count(*) From (" & sqlBase & sqlConditions & ") As Hardware")

        ' The key expression concatenates ID with HWName (client view) or HWInfo (hardware view)
        ' as text, and it identifies the rows being skipped.
        sqlOrder = "Select Top " & PageSize & " ID,HostName,HWName,HWInfo, " & sqlColumns & " as UniqueColumns " & _
                              "From (" & sqlBase & sqlConditions & ") As Hardware"

        sqlOrder = sqlOrder & " Where " & sqlColumns & " not In ( Select Top " & RowsToSkip & sqlColumns & _
                                "From (" & sqlBase & sqlConditions & ") As Tmp Order By " & sqlOrderBy & _
                                ") Order By " & sqlOrderBy

        ' The second statement returns a one-row table, which BindGridView reads as Tables(1) for
        ' the virtual item count.
        sqlOrder = sqlOrder & " ; " & vbTab & "Select " & TotalrowsToShow & " as TotalRecords "

        ' Seven strings in a fixed order, with the sort order as integer text and the flags as
        ' "True"/"False"; the export checks the count and parses them back in this order.
        Me.ViewState("ExportToExcelArgs") = New String() {ClientName, GroupName, Type, SortColumn, CInt(MySortOrder).ToString(), UseHWname.ToString(), WantGroupData.ToString()}

        dSet = oDB.GetData(sqlOrder, "Hardware")
        Return dSet
    End Function

    ''' <summary>
    ''' Maps a sort expression onto a fixed set of columns; empty, Nothing or unknown values fall
    ''' back to HWName. Example: ("HostName", Descending) returns " HostName Desc ".
    ''' </summary>
    Private Function BuildHardwareOrderBy(ByVal SortColumn As String, ByVal MySortOrder As SortOrder) As String
        Dim Column As String
        Select Case LCase(Trim(SortColumn & ""))
            Case "id"
                Column = " ID"
            Case "hostname"
                Column = " HostName"
            Case "hwinfo"
                Column = " HWInfo"
            Case Else
                Column = " HWName"
        End Select

        If MySortOrder = SortOrder.Descending Then
            Return Column & " Desc "
        End If
        Return Column
    End Function

    ''' <summary>
    ''' Produces its three parts through ByRef parameters. The client view joins ConfigGroup on
    ''' HostName, and WantGroupData drops the host filter. For "Hardware", ClientName carries the
    ''' hardware value. Any other Type leaves the caller's strings unchanged.
    ''' </summary>
    Private Sub BuildHardwareSelect(ByVal ClientName As String, ByVal GroupName As String, ByVal Type As String, ByVal UseHWname As Boolean, ByVal WantGroupData As Boolean, ByRef sqlBase As String, ByRef sqlConditions As String, ByRef sqlColumns As String)
        If Type = "Clients" Then
            sqlBase = " SELECT Hardware.ID,Hardware.HostName,Hardware.HWName,Hardware.HWInfo " & _
                      " FROM Hardware " & _
                       " INNER JOIN ConfigGroup ON ConfigGroup.HOSTNAME=Hardware.HOSTNAME "
            sqlColumns = " convert(varchar(20), ID) + convert(varchar(100), HWName) "
            If WantGroupData Then
                sqlConditions = " WHERE ConfigGroup.GroupName='" & Replace(GroupName, "'", "''") & "' "
            Else
                sqlConditions = " WHERE ConfigGroup.GroupName='" & Replace(GroupName, "'", "''") & "' AND Hardware.HostName='" & Replace(ClientName, "'", "''") & "' "
            End If

        ElseIf Type = "Hardware" Then
            ' UseHWname chooses the column compared with ClientName: HWName when True, HWInfo when
            ' False.
            If Not UseHWname Then
                sqlBase = "SELECT ID,HostName,HWName,HWInfo FROM Hardware "
                sqlConditions = " WHERE HWInfo='" & Replace(ClientName, "'", "''") & "'"
            Else
                sqlBase = "SELECT ID,HostName,HWName,HWInfo FROM Hardware "
                sqlConditions = " WHERE HWName='" & Replace(ClientName, "'", "''") & "'"
            End If
            sqlColumns = " convert(varchar(20), ID) + convert(varchar(100), HWInfo) "
        End If
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''
    'To multiplex GridView Controls
    '''''''''''''''''''''''''''''''''''''''''
    Private Sub BindGridView(ByVal dSetData As DataSet, Optional ByVal intCurrentPage As Int16 = 1, Optional ByVal IsAdditionalAsset As Boolean = False)
        ' The details view is emptied first so it never shows a record from a previous selection.
        dvAssets.DataSource = Nothing
        dvAssets.DataBind()

        If Not IsAdditionalAsset Then
            gvAdditionalAssets.DataSource = Nothing
            gvAdditionalAssets.DataBind()
            gvAdditionalAssets.Visible = False
            gvAssets.Visible = True

            gvAssets.DataSource = dSetData
            If Not dSetData Is Nothing Then
                ' Expects a second table holding TotalRecords, so both GetHardwareData and
                ' SelectAll must return that two-table shape; otherwise this line throws.
                gvAssets.MasterTableView.VirtualItemCount = dSetData.Tables(1).Rows(0).Item("TotalRecords")
            End If
            ' The index is zero-based and tells the grid which page the already-paged rows belong
            ' to.
            gvAssets.MasterTableView.CurrentPageIndex = intCurrentPage
            gvAssets.PageSize = PageSize
            gvAssets.DataBind()
        Else
            gvAssets.DataSource = Nothing
            gvAssets.DataBind()
            gvAssets.Visible = False
            gvAdditionalAssets.Visible = True

            gvAdditionalAssets.DataSource = dSetData
            If Not dSetData Is Nothing Then
                gvAdditionalAssets.MasterTableView.VirtualItemCount = dSetData.Tables(1).Rows(0).Item("TotalRecords")
            End If
            gvAdditionalAssets.MasterTableView.CurrentPageIndex = intCurrentPage
            gvAdditionalAssets.PageSize = PageSize
            gvAdditionalAssets.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Exports every matching row in the current sort, not only the visible page. Hardware rows are
    ''' re-queried from the saved arguments; additional assets always export SelectAll("", "ALL",
    ''' ...) whatever category is selected. If nothing was selected yet, nothing is sent.
    ''' </summary>
    Protected Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExportToExcel.Click

        Dim EventArgs() As String = CType(Me.ViewState("EventArgs"), String())
        Dim DataSet As DataSet = Nothing

        If Not EventArgs Is Nothing Then
            If Not EventArgs(0) = "tvAdditionalAssets" Then
                Dim sqlQuery As String = Nothing
                Dim ExportArgs() As String = CType(Me.ViewState("ExportToExcelArgs"), String())
                If Not ExportArgs Is Nothing AndAlso ExportArgs.Length = 7 Then
                    Dim sqlBase As String = ""
                    Dim sqlConditions As String = ""
                    Dim sqlColumns As String = ""
                    BuildHardwareSelect(ExportArgs(0), ExportArgs(1), ExportArgs(2), CBool(ExportArgs(5)), CBool(ExportArgs(6)), sqlBase, sqlConditions, sqlColumns)
                    ' The same base query and ORDER BY as the grid, but without TOP or the NOT IN
                    ' page filter.
                    sqlQuery = sqlBase & sqlConditions & " Order By " & BuildHardwareOrderBy(ExportArgs(3), CType(CInt(ExportArgs(4)), SortOrder))
                End If
                If Not sqlQuery Is Nothing Then
                    DataSet = oDB.GetData(sqlQuery, "Hardware")
                End If
            Else
                DataSet = clsAdditionalAssets.SelectAll("", "ALL", "", "", 0, 10)
            End If
        End If

        If Not DataSet Is Nothing Then
            'Convert to Gridview and export to excel
            Dim ExportToExcel As New System.Web.UI.WebControls.GridView
            ExportToExcel.DataSource = DataSet.Tables(0)
            ExportToExcel.DataBind()
            ExpExcel(ExportToExcel, "Hardware")
        End If

    End Sub

    ''' <summary>
    ''' Sends the control's rendered HTML as a UTF-8 attachment named FileName.xls with the Excel
    ''' MIME type. Response.End stops the rest of the page, so no further page output is appended.
    ''' </summary>
    Public Sub ExpExcel(ByVal objList As Object, ByVal FileName As String)
        System.Web.HttpContext.Current.Response.Clear()
        System.Web.HttpContext.Current.Response.Buffer = True

        System.Web.HttpContext.Current.Response.ContentType = "application/vnd.ms-excel"
        System.Web.HttpContext.Current.Response.AddHeader("Content-Disposition", "Attachment;filename=" & FileName & ".xls")
        System.Web.HttpContext.Current.Response.Charset = ""
        Me.Response.ContentEncoding = System.Text.Encoding.UTF8

        Dim oStringWriter As New System.IO.StringWriter()
        Dim oHtmlTextWriter As New System.Web.UI.HtmlTextWriter(oStringWriter)

        ' Late-bound, so objList must expose RenderControl at run time.
        objList.Rendercontrol(oHtmlTextWriter)
        System.Web.HttpContext.Current.Response.Write(oStringWriter.ToString())
        System.Web.HttpContext.Current.Response.End()
    End Sub

    '**********Draw Graph Here***************
    Private Sub DrawAssetsGraph()
        ' One point per HWName with its row count, largest first.
        Dim sqlQuery As String = "SELECT HWName AS Xvalue, Count(*) AS Yvalue " & _
                                 "FROM hardware " & _
                               "GROUP BY HWName ORDER BY Yvalue DESC"
        Dim dptSet As DataSet = oDB.GetData(sqlQuery, "Table")
        If Not dptSet Is Nothing Then
            Dim oGraph As New clsDrawGraph
            ' The row count is passed along with the data as the number of points.
            oGraph.DrawGraph(chartAssets, dptSet, dptSet.Tables(0).Rows.Count)
        End If
        ' The title is set even when the query returned no DataSet.
        Me.chartAssets.Title1.Text = "Configured Hardware"
    End Sub


    ''' <summary>
    ''' Only clicks on a point of the "Hardware" series act. They build the same four-element array
    ''' as a tree request, so paging and sorting later replay the chart selection.
    ''' </summary>
    Protected Sub chartAssets_Click(ByVal sender As Object, ByVal args As Telerik.WebControls.ChartClickEventArgs) Handles chartAssets.Click
        If Not args.Series Is Nothing Then

            If args.Series.Name.Equals("Hardware") Then

                If Not args.SeriesItem Is Nothing Then
                    ' Dim EventArgs(3) gives indexes 0 to 3, matching the four parts BindGrid
                    ' reads.
                    Dim EventArgs(3) As String

                    EventArgs(0) = "tvHardware"
                    EventArgs(1) = args.SeriesItem.Name.ToString
                    EventArgs(2) = "FromChart"
                    EventArgs(3) = "2"

                    Me.ViewState("EventArgs") = EventArgs
                    chartAssets.Visible = False
                    BindGrid(EventArgs, Me.ViewState("SortColumn"), CType(Me.ViewState("SortOrder"), SortOrder), 0)
                End If

            End If
        End If
    End Sub
End Class
