' Shows trouble tickets in a paged, sortable Telerik grid, filtered by a client and a status
' picked in two tree views, with a details view for one ticket and status updates made inside the
' grid. A tree click arrives as a newline-separated Ajax argument. That argument is kept in
' ViewState together with the sort column, sort order and current page, so paging, sorting and
' item commands can rebuild the same query through BindGrid. BindGrid turns the argument into
' client and status filters and fetches one page. BindGridView binds that page and keeps the
' DataSet in the application-wide Cache under "TroubleTicketData". Later commands rebind from that
' cached set while it exists and refetch once it has been removed, which happens on first load, on
' each tree click and after a successful update.
Imports System.Web.UI.WebControls

Public Class Config_TroubleTickets
    Inherits clsBasePage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Server controls declared on the page; the splitter panes, panel bar and Ajax manager are
    ''' referenced by the code below through these fields or by their IDs.
    ''' </summary>
    Protected WithEvents RadPanelbar1 As Global.Telerik.WebControls.RadPanelbar
    Protected WithEvents NavigationPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitBar1 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents gvTroubleTicket As Global.Telerik.WebControls.RadGrid
    Protected WithEvents pnlTroubleTicketGrid As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents topPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitbar2 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents dvTroubleTickets As Global.System.Web.UI.WebControls.DetailsView
    Protected WithEvents pnlDetails As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents BottomPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter2 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents contentPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter1 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents PageAjaxManager As Global.Telerik.WebControls.RadAjaxManager
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel

    ''' <summary>
    ''' Typed accessors over the current context's profile and application instance.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' On the first request only, this clears any DataSet left in the shared cache and fills the
    ''' Clients and Status tree views. Each tree is found inside the first item of the panel bar
    ''' entry with that text.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.Page.IsPostBack Then

            'This cache item which contains data set object for 
            'Trouble Tickets will be removed on First time page load 

            Cache.Remove("TroubleTicketData")

            Dim objMenu As Menu2 = New Menu2
            objMenu.NavigationMenuTroubleTickets( _
                DirectCast(Me.RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), Telerik.WebControls.RadTreeView), _
                DirectCast(Me.RadPanelbar1.FindItemByText("Status").Items(0).FindControl("tvStatus"), Telerik.WebControls.RadTreeView))
        End If
    End Sub

    'Event fires when user clicks on any node of tree views 
    Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)

        ' Field 0 names the tree (tvClients or tvStatus), fields 1 and 2 carry node texts, and
        ' field 3 carries the request code read by BindGrid. CRLF is folded to LF first, so either
        ' line ending yields the same fields.
        Dim EventArgs() As String



        'Using new line as seperator to seperate all required parameter from  tree view 
        EventArgs = e.Argument.Replace(Chr(13) & Chr(10), Chr(10)).Split(vbLf)

        'This cache item which contains data set object for 
        'Trouble Tickets will be removed every time user clicks a node.
        Cache.Remove("TroubleTicketData")

        ' These are saved so later postbacks can rebuild the same query; a new tree selection
        ' resets sorting to no column, descending.
        Me.ViewState("EventArgs") = EventArgs
        Me.ViewState("SortColumn") = ""
        Me.ViewState("SortOrder") = SortDirection.Descending

        ' No page is passed, so a tree click always shows page 0.
        BindGrid(EventArgs, Me.ViewState("SortColumn"), SortDirection.Descending)

    End Sub


    ''' <summary>
    ''' Builds a client name and a status filter from the saved tree fields, sets the heading label,
    ''' and fetches only the requested page through TroubleTicket.SelectTroubleTickets. The label
    ''' shows ALL for an empty name or filter. The page index is kept in ViewState so ItemCommand
    ''' can rebind the same page.
    ''' </summary>
    Private Sub BindGrid(ByVal EventArgs() As String, Optional ByVal SortColumn As String = "", _
        Optional ByVal SrtOrder As SortDirection = SortDirection.Ascending, Optional ByVal intCurrentPage As Integer = 0)

        Dim strFilter As String = ""
        Dim strClientName As String = ""
        Dim intRequest As Short = 2
        Dim dSetData As DataSet = Nothing
        Dim intPage As Integer = intCurrentPage
        Dim blnIsFilterdDropDown As Boolean = False

        Me.ViewState("CurrentPage") = intCurrentPage

        'strRequested designate either of the tree view 
        Dim strRequested As String = EventArgs(0).ToString.Trim

        ' For tvClients, code 1 leaves both values empty, code 2 takes the client from field 1,
        ' and code 3 takes the client from field 1 and the status from field 2. A non-numeric
        ' field 3 makes the Short conversion throw.
        If strRequested = "tvClients" Then

            'intRequest designate Either All customer has been selected or 
            'Single customer has been selected or Single customer with all status 
            intRequest = CType(EventArgs(3).ToString, Short)


            Select Case intRequest
                Case 1 'All clients
                Case 2
                    blnIsFilterdDropDown = True
                    'Single Customer 
                    strClientName = EventArgs(1).ToString
                    strFilter = ""
                Case 3
                    blnIsFilterdDropDown = True

                    'Single customer with Single status 
                    If EventArgs(2).IndexOf("(") > 0 Then
                        ' Node text such as "Open (12)" becomes "Open" by trimming everything
                        ' before the first "(". A "(" at position 0 is kept, because the test is
                        ' greater than 0.
                        strFilter = EventArgs(2).Substring(0, EventArgs(2).IndexOf("(")).ToString.Trim
                    Else
                        strFilter = EventArgs(2).ToString.Trim
                    End If

                    strClientName = EventArgs(1).ToString
            End Select
            ' The names are HTML-encoded because they come from the Ajax argument.
            lblName.Text = "Clients [" & Server.HtmlEncode(strClientName) & "] [" & Server.HtmlEncode(CStr(IIf(strFilter = "", "ALL", strFilter))) & "]"

        ElseIf strRequested = "tvStatus" Then

            'intRequest designate Either All clients has been selected or 
            'Single status has been selected or Single customer with all status 
            intRequest = CType(EventArgs(3).ToString, Short)

            ' For tvStatus, field 1 is the status. Code 1 means all clients, and code 2 takes the
            ' client from field 2. Any other code leaves both values empty.
            Select Case intRequest
                Case 1 'All clients
                    blnIsFilterdDropDown = True
                    strClientName = ""
                    strFilter = EventArgs(1).ToString
                Case 2
                    blnIsFilterdDropDown = True
                    'Single Status 
                    If EventArgs(2).IndexOf("(") > 0 Then
                        strClientName = EventArgs(2).Substring(0, EventArgs(2).IndexOf("(")).ToString.Trim
                    Else
                        strClientName = EventArgs(2).ToString.Trim
                    End If

                    ' A node labelled "All Clients…" maps to an empty client name.
                    If strClientName.StartsWith("All Clients") Then strClientName = ""

                    strFilter = EventArgs(1).ToString
            End Select
            lblName.Text = "Status [" & Server.HtmlEncode(CStr(IIf(strClientName = "", "ALL", strClientName))) & "] [" & Server.HtmlEncode(CStr(IIf(strFilter = "", "ALL", strFilter))) & "]"

        End If

        ' The sort order is passed as " DESC " or an empty string. If the tree name matched
        ' neither branch, both filters are empty and the label is left unchanged.
        dSetData = TroubleTicket.SelectTroubleTickets(strClientName, strFilter, SortColumn, IIf(SrtOrder = SortDirection.Descending, " DESC ", ""), _
            intPage, PageSize)

        'Setting up the page and bind the grid 

        BindGridView(dSetData, intPage)


    End Sub

    ''' <summary>
    ''' Binds an already fetched page to the grid and caches the DataSet for later commands; it is
    ''' called by BindGrid and by ItemCommand when a cached set exists.
    ''' </summary>
    Private Sub BindGridView(ByVal dSetData As DataSet, Optional ByVal intCurrentPage As Short = 1)

        ' Clears the details view so that a ticket from an earlier selection is not left showing.
        dvTroubleTickets.DataSource = Nothing
        dvTroubleTickets.DataBind()

        gvTroubleTicket.DataSource = dSetData

        If Not dSetData Is Nothing Then
            ' Custom paging: the DataSet carries only one page of rows, and the first row of table
            ' 1 holds TotalRecords. VirtualItemCount lets the grid size its pager from that total;
            ' for example, 45 records with a PageSize of 20 gives 3 pages.
            gvTroubleTicket.MasterTableView.VirtualItemCount = CType(dSetData.Tables(1).Rows(0)("TotalRecords"), Integer)
        End If


        ' The page index arrives as a Short parameter, so BindGrid's Integer value is narrowed on
        ' the call.
        gvTroubleTicket.MasterTableView.CurrentPageIndex = intCurrentPage
        gvTroubleTicket.PageSize = PageSize
        gvTroubleTicket.DataBind()

        'Insert object in the cache to access it for other event process like sorting and paging in the grid 
        If Not dSetData Is Nothing Then
            ' Both branches leave the newest DataSet cached under the same key.
            If Me.Cache("TroubleTicketData") Is Nothing Then
                Me.Cache.Insert("TroubleTicketData", dSetData)
            Else
                Me.Cache.Remove("TroubleTicketData")
                Me.Cache.Insert("TroubleTicketData", dSetData)
            End If
        Else
            ' When nothing was fetched, the entry is dropped so that the next command refetches.
            Me.Cache.Remove("TroubleTicketData")
        End If


    End Sub

    ''' <summary>
    ''' Handles grid commands. Update writes the edited status and notes; Details fills the details
    ''' view. Every command except Details rebinds the grid afterwards.
    ''' </summary>
    Protected Sub gvTroubleTicket_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvTroubleTicket.ItemCommand

        Select Case e.CommandName

            'We will save updating from this event . 
            Case "Update"

                Dim Item As Telerik.WebControls.GridEditableItem = CType(e.Item, Telerik.WebControls.GridEditableItem)
                Dim TID As String = CStr(Item.Item("ID").Text)
                Dim HostName As String = CStr(Item.Item("HostName").Text)

                'Retreive new status from drop down list 
                Dim ddlStatus As DropDownList = CType(e.Item.FindControl("ddlStatus"), DropDownList)

                Dim objTroubleTicket As New TroubleTicket()
                ' SelectedIndex is cast straight to the Status enum, so the dropdown items must
                ' follow the enum's values, starting at 0.
                objTroubleTicket.TicketStatus = CType(ddlStatus.SelectedIndex, TroubleTicket.Status)
                objTroubleTicket.HostName = CStr(HostName)
                objTroubleTicket.ID = CInt(TID)

                Dim txtNotes As TextBox = CType(e.Item.FindControl("txtNotes"), TextBox)
                objTroubleTicket.Notes = txtNotes.Text.ToString

                'Cancel the update if stored procedure returns error 
                If TroubleTicket.Update(objTroubleTicket) <> 1 Then
                    ' Any result from Update other than 1 shows an alert and cancels the command;
                    ' the cached set is kept in that case.
                    Me.PageAjaxManager.Alert(" Error while updating status !!")
                    e.Canceled = True
                Else
                    'Bind the effected tree node 
                    Dim objMenu As Menu2 = New Menu2
                    ' The trees are rebuilt because the ticket's status changed.
                    objMenu.NavigationMenuTroubleTickets( _
                        DirectCast(Me.RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), Telerik.WebControls.RadTreeView), _
                        DirectCast(Me.RadPanelbar1.FindItemByText("Status").Items(0).FindControl("tvStatus"), Telerik.WebControls.RadTreeView))

                    Me.PageAjaxManager.Alert(" Trouble Ticket Updated successfully !!")

                    'Remove the cached object as grid has been updated 
                    Cache.Remove("TroubleTicketData")
                End If


            ' Details reads the ticket keys from the clicked row and leaves the grid unbound.
            Case "Details"

                'If  user clicks on the details detail view will be populated dynamically 
                Dim Item As Telerik.WebControls.GridDataItem = CType(e.Item, Telerik.WebControls.GridDataItem)
                Dim TID As String = CStr(Item.Item("ID").Text)
                Dim HostName As String = CStr(Item.Item("HostName").Text)

                BindTroubleTicketDetails(TID, HostName)

                ' Asks the Ajax manager to drop the grid panel (with LoadingPanel1) and
                ' RadPanelbar1 from the updated controls of its second Ajax setting.
                Dim upc As New Telerik.WebControls.AjaxUpdatedControl("pnlTroubleTicketGrid", "LoadingPanel1")
                Me.PageAjaxManager.AjaxSettings(1).UpdatedControls.Remove(upc)

                Dim upc1 As New Telerik.WebControls.AjaxUpdatedControl()
                upc1.ControlID = "RadPanelbar1"
                Me.PageAjaxManager.AjaxSettings(1).UpdatedControls.Remove(upc1)

        End Select

        'Bind the grid from cache itself , wich suffice most of the operation 
        If e.CommandName <> "Details" Then
            'Check if we have the cached object 
            If Not Me.Cache("TroubleTicketData") Is Nothing Then
                ' Other commands rebind from the cached page when it exists, otherwise refetch
                ' with the saved arguments. After a successful update the cache was just cleared,
                ' so this path refetches.
                Dim dtData As DataSet = CType(Me.Cache("TroubleTicketData"), DataSet)
                BindGridView(dtData, CType(Me.ViewState("CurrentPage"), Short))
            Else
                BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), Me.ViewState("CurrentPage"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' For normal and edit rows, the value in the hidden hdnStatus field is parsed into Status.
    ''' Enum.Parse accepts either a name or its number. The result picks the icon: Open gives
    ''' Criticle.gif, InCourse gives Warning.gif and Finished gives Recovers.gif. Any other value
    ''' leaves the image source unchanged.
    ''' </summary>
    Protected Sub gvTroubleTicket_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvTroubleTicket.ItemDataBound

        If e.Item.ItemType = Telerik.WebControls.GridItemType.EditItem Or e.Item.ItemType = Telerik.WebControls.GridItemType.Item Then

            Dim hdnStatus As System.Web.UI.HtmlControls.HtmlInputHidden = CType(e.Item.FindControl("hdnStatus"), System.Web.UI.HtmlControls.HtmlInputHidden)
            Dim imgStatus As System.Web.UI.HtmlControls.HtmlImage = CType(e.Item.FindControl("imgStatus"), System.Web.UI.HtmlControls.HtmlImage)

            Select Case [Enum].Parse(GetType(TroubleTicket.Status), hdnStatus.Value)
                Case TroubleTicket.Status.Open
                    imgStatus.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
                Case TroubleTicket.Status.InCourse
                    imgStatus.Src = "~/App_Themes/Theme1/Images/Warning.gif"
                Case TroubleTicket.Status.Finished
                    imgStatus.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
            End Select
            hdnStatus.Dispose()
            imgStatus.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A page change always refetches with the new index, keeping the saved filter and sort.
    ''' </summary>
    Protected Sub gvTroubleTicket_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvTroubleTicket.PageIndexChanged
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' Clicking the saved column again, compared ignoring case and surrounding spaces, flips the
    ''' order; a different column starts ascending. For example, clicking Status twice gives
    ''' ascending, then descending.
    ''' </summary>
    Protected Sub gvTroubleTicket_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvTroubleTicket.SortCommand

        If Trim(LCase(Me.ViewState("SortColumn"))) = LCase(e.SortExpression).Trim() Then
            If Me.ViewState("SortOrder") = SortDirection.Ascending Then
                Me.ViewState("SortOrder") = SortDirection.Descending
            Else
                Me.ViewState("SortOrder") = SortDirection.Ascending
            End If
        Else
            Me.ViewState("SortColumn") = CType(e.SortExpression, String)
            Me.ViewState("SortOrder") = CType(SortDirection.Ascending, Web.UI.WebControls.SortDirection)
        End If

        ' No page is passed, so each sort returns to page 0.
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"))
    End Sub

    ''' <summary>
    ''' Passes on the status names supplied by TroubleTicket.GetTroubleTicketStatus.
    ''' </summary>
    Protected Function GetTroubleTicketStatus() As String()
        Return TroubleTicket.GetTroubleTicketStatus()
    End Function


    ''' <summary>
    ''' Fills the details view for one ticket. It takes the rows from the cached page when that
    ''' exists, otherwise from TroubleTicket.SelectTroubleTicket, and then filters them by ID and
    ''' HostName.
    ''' </summary>
    Protected Sub BindTroubleTicketDetails(ByVal ID As String, ByVal HostName As String)

        Dim dataTable1 As DataTable = Nothing

        'If Object is in cache take it from cache of call business call 

        If Not Me.Cache("TroubleTicketData") Is Nothing Then
            dataTable1 = CType(Me.Cache("TroubleTicketData"), DataSet).Tables(0)
        Else
            dataTable1 = TroubleTicket.SelectTroubleTicket(ID, HostName)
        End If

        'Filter the content of the table  based on ID and Hostname 
        If Not dataTable1 Is Nothing Then

            Dim dV As New DataView(dataTable1)
            ' ID is inserted unquoted, so it must be numeric. Single quotes in HostName are
            ' doubled for the filter syntax, so a'b becomes 'a''b'.
            dV.RowFilter = " ID=" & ID & " And HostName='" & HostName.Replace("'", "''") & "'"

            If dV.Table.Columns.Contains("UniqueColumns") Then
                ' The view wraps the same table, so when the data came from the cache this also
                ' removes the column from the cached DataSet's table.
                dV.Table.Columns.Remove("UniqueColumns")
            End If

            dvTroubleTickets.DataSource = dV
            dvTroubleTickets.DataBind()
        Else
            dvTroubleTickets.DataSource = dataTable1
            dvTroubleTickets.DataBind()

        End If

        dataTable1.Dispose()


    End Sub

    Protected Sub dvTroubleTickets_DataBound(ByVal sender As Object, ByVal e As EventArgs) Handles dvTroubleTickets.DataBound

        Dim detailsView11 As DetailsView = DirectCast(sender, DetailsView)
        Dim current As Object = detailsView11.DataItem
        If Not (current Is Nothing) Then
            ' The fifth row (index 4) is expected to show Status. Its text is replaced by the enum
            ' name parsed from the raw Status value, for example a numeric value becomes its name.
            detailsView11.Rows(4).Cells(1).Text = [Enum].Parse(GetType(TroubleTicket.Status), current("Status")).ToString

        End If

    End Sub

End Class
