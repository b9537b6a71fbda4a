' Shows check results (notifications) that are stored in one SQL Server table per check plugin,
' where the plugin tables are the user tables whose names start with "Check". Users browse them
' through tree views, page and sort them in a grid, open one row in a details view, chart them,
' run and save searches, and export the current result to Excel. On the first request, Page_Load
' fixes the start date from the filter index and caches the plugin table list in ViewState. Later
' Ajax requests carry newline-separated arguments that BindGrid turns into a union query through
' GetNotificationData, while btnSearch_Click and DoSearch build a similar query from the search
' controls. Both paths keep their arguments, sort state and an export query in ViewState, so
' paging, sorting, recovered toggles and export can rebuild the same result on later postbacks.
Imports Telerik.WebControls
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.IO

''' <summary>
''' Page state lives in ViewState under these keys: CheckDate, PluginList, EventArgs, SortColumn,
''' SortOrder, CurrentPage, SearchFor, SearchCondition, CheckDateSearch and ExportToExcelQuery.
''' Handlers read these keys back instead of fields, because fields are rebuilt on every request.
''' </summary>
Public Class TestPage
    Inherits clsBasePage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Server controls from the page markup; WithEvents lets the Handles clauses below attach to
    ''' their events.
    ''' </summary>
    Protected WithEvents RadPanelbar1 As Global.Telerik.WebControls.RadPanelbar
    Protected WithEvents NavigationPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitBar1 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkHeaderRecovered As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnExportToExcel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents ddlFilter As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSelect As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlRecovered As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlPlugins As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblAdvSearchText As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtAdvSearchvalue As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlAdvanceSearchValue As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents divAdvanceSearch As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlAdvanceSearch As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ddlTimeFrom As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTimeTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSaveSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents divSearch As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlSearch As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents gvNotification As Global.Telerik.WebControls.RadGrid
    Protected WithEvents pnlNotificationGrid As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents chrtNotification As Global.Telerik.WebControls.RadChart
    Protected WithEvents pnlChart As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents topPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitbar2 As Global.Telerik.WebControls.RadSplitBar
    Protected WithEvents dvNotification As Global.System.Web.UI.WebControls.DetailsView
    Protected WithEvents pnlDetails As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents BottomPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter2 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents contentPane As Global.Telerik.WebControls.RadPane
    Protected WithEvents RadSplitter1 As Global.Telerik.WebControls.RadSplitter
    Protected WithEvents PageAjaxManager As Global.Telerik.WebControls.RadAjaxManager
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel

    ''' <summary>
    ''' Data access object that runs every query on the page; a new one is created with each page
    ''' instance, that is, once per request.
    ''' </summary>
    Dim oDB As New clsDBTransaction
    ''' <summary>
    ''' Starts empty on each request; Page_Load fills it only on the first request, and every later
    ''' use reloads it from ViewState("PluginList").
    ''' </summary>
    Dim PluginList As New ArrayList
    ''' <summary>
    ''' Date format settings of the fixed en-US culture, independent of the request's culture.
    ''' </summary>
    Private myDTFI As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat

    ''' <summary>
    ''' Typed access to the current request's profile, cast to DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed access to the running application object, cast to the site's global_asax class.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example it's
    ''' becomes it''s. Nothing becomes an empty string, so callers never concatenate a null.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return ""
        End If
        Return Value.Replace("'", "''")
    End Function

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first GET. Later postbacks rely on ViewState, and the filter and
        ' recovered handlers redirect so that this block runs again with new query-string values.
        If Not Page.IsPostBack Then

            Dim dSetPlugins As New DataSet
            Dim dSetLookUpData As DataSet
            Dim strSearchValue As String = ""
            Dim xFilterIndex As Short
            Dim intDate As Date

            ' With no FilterIndex in the query string the LastRecords value is used; a non-numeric
            ' FilterIndex makes Convert.ToInt16 throw.
            If Request.QueryString("FilterIndex") Is Nothing Then
                xFilterIndex = LastRecords
            Else
                xFilterIndex = Convert.ToInt16(Request.QueryString("FilterIndex"))
            End If

            ' The filter index is both the ShowRecords value passed to FilterCondition and the
            ' dropdown index, so the dropdown items must stay in the same order as those enum
            ' values.
            intDate = FilterCondition(xFilterIndex)
            Me.ddlFilter.SelectedIndex = xFilterIndex

            'Saves The Check Date
            Me.ViewState("CheckDate") = intDate

            ' The redirect handlers write Recovered as the Boolean's text ("True" or "False"),
            ' which Boolean.Parse reads back; any other non-empty text throws.
            Dim xRecovered As String = Request.QueryString("Recovered")

            If xRecovered <> "" Then
                chkHeaderRecovered.Checked = Boolean.Parse(xRecovered)
            End If

            ' Client groups and host names, passed to the menu builder to fill the client tree.
            dSetLookUpData = oDB.GetData("Select  GroupName,HostName From ConfigGroup Order By GroupName", "Table")

            Dim xMenu2 As New Menu2
            ' Each of the four panel bar items (Clients, Notifications, Plugins, Search) must hold
            ' a tree view with the given ID in its first child item, or FindItemByText/FindControl
            ' returns Nothing and the cast or call fails.
            xMenu2.LoadNotificationsMenu2(CType(RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), RadTreeView), CType(RadPanelbar1.FindItemByText("Notifications").Items(0).FindControl("tvNotification"), RadTreeView), CType(RadPanelbar1.FindItemByText("Plugins").Items(0).FindControl("tvPlugins"), RadTreeView), CType(RadPanelbar1.FindItemByText("Search").Items(0).FindControl("tvSearch"), RadTreeView), dSetLookUpData, intDate, chkHeaderRecovered.Checked)

            'create the plugins list
            dSetPlugins = oDB.GetData("Select Name from SysObjects Where Name like 'Check%' And Type='U'", "Plugins")
            Dim x As DataRow
            ' Rows from SysObjects with Type 'U' are user tables; each table name is kept as a
            ' plugin name and later used directly as a table name in the union queries.
            If dSetPlugins IsNot Nothing Then
                If dSetPlugins.Tables(0).Rows.Count > 0 Then
                    For Each x In dSetPlugins.Tables(0).Rows
                        PluginList.Add(x("Name"))
                    Next
                End If
            End If

            'save the plugins list in the view state
            Me.ViewState("PluginList") = PluginList

            ' Chart and grid stay hidden until an Ajax request chooses which one to show.
            chrtNotification.Visible = False
            gvNotification.Visible = False
        End If

        ' The search area is hidden on every request; handlers that need it (search tree, plugin
        ' dropdown) run after Load and set it visible again.
        divSearch.Visible = False
    End Sub


    ''' <summary>
    ''' Handles the Ajax manager's request. The argument is a newline-separated list: "DrawChart",
    ''' width and height for the chart, or a tree name followed by node values for the grid.
    ''' </summary>
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)
        Dim objEv() As String
        ' CRLF is normalised to LF first so that either line ending splits the same way.
        objEv = e.Argument.Replace(vbCrLf, vbLf).Split(vbLf)

        'check if drawgraph
        If objEv(0).ToString <> "DrawChart" Then
            ' Stored so that paging, sorting and recovered toggles can replay the same selection
            ' through BindGrid.
            Me.ViewState("EventArgs") = objEv

            ' First grid load defaults to descending order; the sort handler changes it later.
            If Me.ViewState("SortOrder") Is Nothing Then
                'defult sort
                Me.ViewState("SortOrder") = SortOrder.Descending
            End If

            'stores the event args in case a postback occur we can figure out what to rebind
            'we need this in case the user checks off a notification
            chrtNotification.Visible = False
            gvNotification.Visible = True
            ' SortColumn may be Nothing here; GetNotificationData then falls back to CheckDate.
            BindGrid(objEv, Me.ViewState("SortColumn"), Me.ViewState("SortOrder"))
        Else
            ' Width and height come from the second and third tokens; non-numeric text throws on
            ' conversion.
            chrtNotification.Width = CType(objEv(1), Integer)
            chrtNotification.Height = CType(objEv(2), Integer)
            DrawGraph()
            ' The chart title uses the current filter text, for example "Last Day Notification
            ' Statistic".
            chrtNotification.Title1.Text = Me.ddlFilter.SelectedItem.Text.ToString & " Notification Statistic"
            chrtNotification.Visible = True
            gvNotification.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Binds one page of data: table 0 holds the page rows and table 1 holds a single TotalRecords
    ''' row. With a Nothing dataset only the details view is cleared and the grid keeps what it
    ''' showed.
    ''' </summary>
    Private Sub BindGridView(ByVal dSetData As DataSet, Optional ByVal intCurrentPage As Short = 1)

        ' Details from an earlier row selection are cleared whenever the grid is rebound, so they
        ' never describe a row from a different page or query.
        dvNotification.DataSource = Nothing
        dvNotification.DataBind()

        If dSetData IsNot Nothing Then
            gvNotification.DataSource = dSetData.Tables(0)

            If dSetData IsNot Nothing Then
                ' The grid only receives one page of rows, so the virtual item count gives its
                ' pager the full total; a dataset without a second table throws here.
                gvNotification.MasterTableView.VirtualItemCount = dSetData.Tables(1).Rows(0).Item("TotalRecords")
            End If

            ' The caller's page index is applied before DataBind so the pager shows the page that
            ' the query actually fetched.
            gvNotification.MasterTableView.CurrentPageIndex = intCurrentPage
            gvNotification.PageSize = PageSize
            gvNotification.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Builds a union of SELECTs over the plugin tables filtered by host and result, then pages it
    ''' with TOP/NOT IN and returns page rows plus a total. WantPluginData switches from
    ''' client/result mode to plugin mode, where ClientName carries a plugin name and Result is not
    ''' used.
    ''' </summary>
    Private Function GetNotificationData(ByVal ClientName As String, ByVal Result As String, ByVal WantPluginData As Boolean, ByVal SortColumn As String, ByVal MySortOrder As SortOrder, ByVal CurrentPage As Integer, Optional ByVal PageSize As Integer = 10) As DataSet
        Dim StrQuery As String = ""
        Dim dSetNotification As New DataSet
        ' The cut-off date set by Page_Load; it is passed as the @CheckDate parameter rather than
        ' concatenated.
        Dim intDate As Date = Me.ViewState("CheckDate")
        Dim CnString As String

        '---------------------------------------------------------------------
        '           Does Not Show Recovered Notifications
        '               Part 1 - Select Query
        '--------------------------------------------------------------------
        Dim WhereCondition As String = ""
        Dim OrderList As String = ""
        Dim AescDesc As String = ""

        ' Unless the header checkbox is ticked, recovered rows are excluded from every plugin
        ' SELECT.
        If chkHeaderRecovered.Checked = False Then
            WhereCondition = " And Recovered = 0 "
        End If
        ' Empty sort column means CheckDate; OrderList becomes, for example, " CheckDate Desc " or
        ' "HostName" when ascending.
        If SortColumn = "" Then
            SortColumn = " CheckDate"
        End If
        If MySortOrder = SortOrder.Descending Then
            AescDesc = " Desc "
        End If

        OrderList = SortColumn & AescDesc
        '---------------------------------------------------------------------
        '               Get all the Plugnis Name 
        PluginList = Me.ViewState("PluginList")
        '               Add All plugns tables to the condition
        Dim PluginName As String
        ' Client/result mode: one SELECT per plugin table, each followed by UNION ALL so that rows
        ' from all tables are kept, including duplicates.
        If WantPluginData = False Then
            For Each PluginName In PluginList
                ' All Clients filters only by result, so Result must be numeric text here.
                If ClientName = "All Clients" Then
                    StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate, '" & PluginName & "' As CheckName  From " & PluginName & " Where Result = " & Result & "  AND CheckDate >=@CheckDate " & WhereCondition & vbCrLf
                    StrQuery &= "  UNION ALL "
                Else
                    ' Result "ALL" keeps every result level for a single host.
                    If Result = "ALL" Then
                        StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate, '" & PluginName & "' As CheckName  From " & PluginName & " Where HostName='" & SqlText(ClientName) & "' AND CheckDate >=@CheckDate " & WhereCondition & vbCrLf
                        StrQuery &= "  UNION ALL "
                    Else
                        ' A single host with one result level; the host name is quoted through
                        ' SqlText.
                        StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate, '" & PluginName & "' As CheckName  From " & PluginName & " Where Result = " & Result & " And HostName='" & SqlText(ClientName) & "' AND CheckDate >=@CheckDate " & WhereCondition & vbCrLf
                        StrQuery &= "  UNION ALL "
                    End If
                End If
            Next
        Else
            ' Plugin mode with "All Plugins" unions every plugin table with only the date and
            ' recovered filters.
            If ClientName = "All Plugins" Then
                For Each PluginName In PluginList
                    StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate, '" & PluginName & "' As CheckName  From " & PluginName & " Where CheckDate >=@CheckDate " & WhereCondition & vbCrLf
                    StrQuery &= "  UNION ALL "
                Next
            Else
                ' A single plugin is accepted only if it matches a cached plugin name ignoring
                ' case, and the cached spelling is used as the table name; no match returns
                ' Nothing, which BindGridView treats as nothing to bind.
                Dim TableName As String = Nothing
                For Each PluginName In PluginList
                    If String.Equals(PluginName, ClientName, StringComparison.OrdinalIgnoreCase) Then
                        TableName = PluginName
                        Exit For
                    End If
                Next
                If TableName Is Nothing Then
                    Return Nothing
                End If
                StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate, '" & TableName & "' As CheckName  From " & TableName & " Where CheckDate >=@CheckDate " & WhereCondition & vbCrLf
            End If
        End If

        ' Every SELECT in the loops appends a trailing UNION ALL; the last one is cut off here.
        ' For example, "A UNION ALL B UNION ALL " becomes "A UNION ALL B".
        If StrQuery.IndexOf("UNION ALL") <> -1 Then
            StrQuery = StrQuery.Substring(0, StrQuery.LastIndexOf("UNION ALL")).Trim()
        End If

        ' ID alone can repeat across plugin tables, so ID text plus check name forms the row key
        ' used to skip earlier pages; for example, ID 42 in CheckPing gives "42CheckPing".
        Dim UniqueColumns As String = " convert(varchar(20), ID) + convert(varchar(20), CheckName) "
        ' Rows to skip: page index 2 with page size 10 skips the first 20 rows.
        Dim CurrentRow As Integer = CurrentPage * PageSize
        ' The total is counted over the whole union before paging, with the same @CheckDate value.
        Dim intTotalRows As Integer = oDB.GetCountWithParam("Select Count(*) From (" & StrQuery & ") As Notification", "@CheckDate", intDate)
        Dim StrHead As String = "Select Top " & PageSize & " ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate,CheckName, " & UniqueColumns & " as UniqueColumns From (" & StrQuery & ") As Notification"
        Dim AllNotification As String
        ' Takes the top PageSize rows whose key is not among the first CurrentRow keys under the
        ' same ordering; with CurrentRow 0, TOP 0 yields nothing to exclude, so the first page is
        ' returned.
        AllNotification = StrHead & " Where " & UniqueColumns & " not In ( Select Top " & CurrentRow & UniqueColumns & "From (" & StrQuery & ") As Tmp Order By " & OrderList & ") Order By " & OrderList
        ' A second statement returns the total as a literal, giving BindGridView its second table.
        AllNotification &= " ; " & vbTab & "Select " & intTotalRows & " as TotalRecords "

        ' Export query over the same union without paging; result codes map 2 to Critical, 1 to
        ' Warning and anything else to Removed, and Recovered 1 to Yes.
        CnString = "Select HostName,CheckName,(Case Result When 2 Then 'Critical' When 1 Then 'Warning' Else 'Removed' End) As Result,MessageString,CheckDate,(Case Recovered When 1 Then 'Yes' Else 'No' End) As Recovered From (" & StrQuery & ") As Notification  Order By " & OrderList
        Me.ViewState("ExportToExcelQuery") = CnString
        ' Runs both statements in one call, so the returned dataset holds the page and the total.
        dSetNotification = oDB.GetData(AllNotification, "@CheckDate", intDate, "Notification")

        Return dSetNotification

    End Function
    ''' <summary>
    ''' Returns the start of the selected period, computed as now minus the span from now to one
    ''' period ahead. An index that matches no case returns the default Date value.
    ''' </summary>
    Private Function FilterCondition(ByVal Filter As Short) As Date
        Select Case Filter
            Case ApplicationConfiguration.ShowRecords.LastMonth
                ' The month span depends on the current date; for example, on 31 January
                ' AddMonths(1) lands on the last day of February, so the span is 28 or 29 days.
                Return (Now.Subtract((Now.AddMonths(1)) - Now))
            Case ApplicationConfiguration.ShowRecords.LastWeek
                Return (Now.Subtract((Now.AddDays(7)) - Now))
            Case ApplicationConfiguration.ShowRecords.LastDay
                Return (Now.Subtract((Now.AddDays(1)) - Now))
            Case ApplicationConfiguration.ShowRecords.LastHour
                Return (Now.Subtract((Now.AddHours(1)) - Now))
        End Select
    End Function
    ''' <summary>
    ''' Looks up a saved search parameter: it scans table 0 for the first row whose Parameter
    ''' matches KeyName, ignoring case and surrounding spaces, and returns its Value. No match, a
    ''' Nothing dataset or a DBNull value all end as an empty string, because any exception is
    ''' caught.
    ''' </summary>
    Private Function ReadValue(ByVal KeyName As String, ByVal dSet As DataSet) As String
        Dim StrValue As String = ""
        Try
            For Each x As DataRow In dSet.Tables(0).Rows
                If x("Parameter").ToString.ToUpper.Trim = KeyName.ToUpper.Trim Then
                    StrValue = x("Value")
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return StrValue
    End Function
    ''' <summary>
    ''' A filter change redirects instead of rebinding, so Page_Load rebuilds the trees and
    ''' CheckDate from the query string; ViewState such as sort and the last selection is lost.
    ''' </summary>
    Protected Sub ddlFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlFilter.SelectedIndexChanged
        Response.Redirect("Notification.aspx?FilterIndex=" & Me.ddlFilter.SelectedIndex.ToString & "&Recovered=" & chkHeaderRecovered.Checked)
    End Sub
    ''' <summary>
    ''' Per-row recovered checkbox; it has no Handles clause, so it only runs if the grid template
    ''' wires it to the checkbox.
    ''' </summary>
    Protected Sub chkRecoved_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chkbox As CheckBox = DirectCast(sender, CheckBox)
        ' Parent.Parent goes from the checkbox through its cell to the grid row, so the checkbox
        ' must sit directly in a cell of the row.
        Dim gvRow As Telerik.WebControls.GridItem = DirectCast(DirectCast(sender, CheckBox).Parent.Parent, Telerik.WebControls.GridItem)
        Dim hdnRec As HiddenField = CType(gvRow.FindControl("hdnCheckRecoved"), HiddenField)
        ' The hidden field holds newline-separated values: recovered flag, ID, check name and host
        ' name, in that order; fewer than four parts throws IndexOutOfRange.
        Dim xString() As String = hdnRec.Value.Replace(vbCrLf, vbLf).Split(vbLf)
        Dim xID As String = xString(1)
        Dim xcheckname As String = xString(2)
        Dim xhostName As String = xString(3)
        Dim xRecovered As String = "0"
        If chkbox.Checked = True Then
            xRecovered = "1"
        End If
        ' Stores "1" when checked and "0" when cleared, keyed by ID, plugin table and host.
        clsPluginData.UpdateRecovedStatus(xID, xcheckname, xhostName, xRecovered)
        ' Rebinds the saved tree selection at the saved sort and page so the row reflects its new
        ' state without moving the view.
        BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), Me.ViewState("CurrentPage"))

    End Sub
    ''' <summary>
    ''' Works like the filter dropdown: the new recovered flag goes into the query string and the
    ''' page reloads from scratch.
    ''' </summary>
    Protected Sub chkHeaderRecovered_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHeaderRecovered.CheckedChanged
        Response.Redirect("Notification.aspx?FilterIndex=" & Me.ddlFilter.SelectedIndex.ToString & "&Recovered=" & chkHeaderRecovered.Checked)
    End Sub
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        'validate data - that it a numeric value
        If IsNumeric(Me.txtDate.Text) = False Then
            Exit Sub
        End If

        Dim StrQuery As String = ""
        Dim intDate As Date
        Dim AdvanceSearchCond As String
        Dim SearchFor As String = "All"

        ' SearchFor is the plugin table to search, or "All" for every plugin listed in the
        ' dropdown.
        If Me.ddlPlugins.SelectedValue <> "All" Then
            'create plugin 
            SearchFor = Me.ddlPlugins.SelectedValue.ToString
        End If

        'Search for the date condition
        If ddlSelect.SelectedValue = "Minutes" Then
            StrQuery &= " CheckDate >= @CheckDate"
            ' The cut-off is now minus N units; for example, "30" with Minutes gives now minus 30
            ' minutes. The text converts implicitly because IsNumeric passed above.
            intDate = Now.Subtract((Now.AddMinutes(Me.txtDate.Text)) - Now)
        ElseIf ddlSelect.SelectedValue = "Hours" Then
            StrQuery &= " CheckDate >= @CheckDate"
            intDate = Now.Subtract((Now.AddHours(Me.txtDate.Text)) - Now)
        ElseIf ddlSelect.SelectedValue = "Days" Then
            StrQuery &= " CheckDate >= @CheckDate"
            intDate = Now.Subtract((Now.AddDays(Me.txtDate.Text)) - Now)
        End If

        'Chck for Notificatioin Type
        If ddlType.SelectedValue = "All" Then
        ElseIf ddlType.SelectedValue = "Info" Then
            ' Type codes: Info 0, Warning 1, Critical 2; "All" adds nothing.
            StrQuery &= " AND Result = 0"
        ElseIf ddlType.SelectedValue = "Warning" Then
            StrQuery &= " AND Result = 1"
        ElseIf ddlType.SelectedValue = "Critical" Then
            StrQuery &= " AND Result = 2"
        End If


        'Chck for Notificatioin Recovered o not
        If ddlRecovered.SelectedValue = "All" Then
        ElseIf ddlRecovered.SelectedValue = "Yes" Then
            StrQuery &= " AND Recovered = 1"
        ElseIf ddlRecovered.SelectedValue = "No" Then
            StrQuery &= " AND Recovered = 0"
        End If


        'check for the condition for the plugins
        AdvanceSearchCond = RetrivePluginCondition(Me.ddlPlugins.SelectedValue)

        ' A plugin-specific condition is ANDed only when the advanced value produced one.
        If AdvanceSearchCond <> "" Then
            StrQuery &= " AND " & AdvanceSearchCond
        End If


        'create the events to be pass into the sessionvariables
        Dim xevent(0) As String
        ' A one-element event array marks search mode, which is how the paging, sort and export
        ' handlers choose DoSearch over BindGrid.
        xevent(0) = "Search"

        Me.ViewState("EventArgs") = xevent
        Me.ViewState("SearchFor") = SearchFor
        Me.ViewState("SearchCondition") = StrQuery
        ' The search inputs are kept so paging and sorting can rerun the exact same search without
        ' rereading the controls.
        Me.ViewState("CheckDateSearch") = intDate

        If Me.ViewState("SortOrder") Is Nothing Then
            'defult sort
            Me.ViewState("SortOrder") = SortOrder.Descending
        End If

        ' PageSize is not declared in this class.
        DoSearch(SearchFor, StrQuery, intDate, Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), 0, PageSize)

    End Sub

    ''' <summary>
    ''' Runs a search: one SELECT per plugin table (or a single table) with the saved condition and
    ''' an optional hour-of-day window, paged by the same TOP/NOT IN method as GetNotificationData,
    ''' then binds the result. StrQuery and strQuery name the same local, because VB identifiers
    ''' ignore case.
    ''' </summary>
    Private Sub DoSearch(ByVal SearchFor As String, ByVal SearchCondition As String, ByVal CheckDateSearch As Date, ByVal SortColumn As String, ByVal MySortOrder As SortOrder, ByVal CurrentPage As Short, ByVal PageSize As Short)
        Dim SearchStr As String = ""
        Dim strQuery As String = ""
        Dim dSetSearch As New DataSet
        Dim CnString As String
        Dim CurrentRow As Short = 0
        Dim AllNotification As String = ""
        Dim OrderList As String = ""
        Dim AescDesc As String = ""
        Dim StartTime As String = ""
        Dim EndTime As String = ""
        Dim RemoveCondition As String = ""
        Dim AdditionalCondition As String = ""

        ' Hour values come from the dropdowns filled by BindSearch, 0 to 23; blank means no hour
        ' limit.
        If Me.ddlTimeFrom.SelectedValue <> "" Then
            StartTime = Me.ddlTimeFrom.SelectedValue
        End If
        If Me.ddlTimeTo.SelectedValue <> "" Then
            EndTime = Me.ddlTimeTo.SelectedValue
        End If

        ' When From is greater than To, the window wraps past midnight; for example, From 22 and
        ' To 3 keeps hours 22, 23 and 0 to 3. Otherwise, From 9 and To 17 keeps hours 9 through 17
        ' inclusive.
        If StartTime <> "" And EndTime <> "" Then
            If CType(StartTime, Double) > CType(EndTime, Double) Then
                AdditionalCondition = " and (DatePart(HH,CheckDate) >= " & StartTime.ToString & " or DatePart(HH,CheckDate) <= " & EndTime.ToString & ") " & vbCrLf
            Else
                AdditionalCondition = " and DatePart(HH,CheckDate) between " & StartTime.ToString & " and " & EndTime.ToString & vbCrLf
            End If
        End If

        If SortColumn Is Nothing Then
            SortColumn = ""
        End If

        If IsNothing(MySortOrder) = True Then
            MySortOrder = SortOrder.Descending
        End If

        ' Maps grid sort names to column names; Client becomes HostName and Description becomes
        ' MessageString.
        If SortColumn = "Client" Then
            SortColumn = "HostName"
        ElseIf SortColumn = "Description" Then
            SortColumn = "MessageString"
        End If


        If SortColumn = "" Then
            SortColumn = " CheckDate"
        End If
        If MySortOrder = SortOrder.Descending Then
            AescDesc = " Desc "
        End If
        OrderList = SortColumn & AescDesc
        ' For "All", the plugin list is taken from the dropdown items, skipping the "All" entry,
        ' not from the cached PluginList.
        If SearchFor = "All" Then
            For Each v As ListItem In ddlPlugins.Items
                If v.Value <> "All" Then
                    StrQuery &= "Select ID, HostName, Result, MessageString, CheckDate, Recovered,RecoveredDate,'" & v.Value.ToString & "' As CheckName From " & v.Value.ToString & " Where " & SearchCondition & AdditionalCondition
                    StrQuery &= "  UNION   " & vbCrLf
                End If
            Next
        Else
            StrQuery &= "Select ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate,' " & SearchFor & "' As CheckName From " & SearchFor & " Where " & SearchCondition & AdditionalCondition
        End If

        ' Plain UNION is used here, so identical rows from the combined SELECTs appear once; the
        ' trailing UNION is cut off as in GetNotificationData.
        If StrQuery.IndexOf("UNION") <> -1 Then
            StrQuery = StrQuery.Substring(0, StrQuery.LastIndexOf("UNION")).Trim()
        End If
        Dim UniqueColumns As String = " convert(varchar(20), ID) + convert(varchar(20), CheckName) "
        ' Computed as a Short, so page index times page size must stay within 32767.
        CurrentRow = CurrentPage * PageSize
        Dim intTotalRows As Integer = oDB.GetCountWithParam("Select Count(*) From (" & StrQuery & ") As Notification", "@CheckDate", CheckDateSearch)

        AllNotification = "Select Top " & PageSize & " ID,HostName,Result,MessageString,CheckDate,Recovered,RecoveredDate,CheckName, " & UniqueColumns & " as UniqueColumns From (" & StrQuery & ") As Notification"
        ' Same paging pattern as GetNotificationData: rows whose ID-plus-check-name key falls in
        ' the first CurrentRow rows are excluded before TOP.
        AllNotification &= " Where " & UniqueColumns & " not In ( Select Top " & CurrentRow & UniqueColumns & "From (" & StrQuery & ") As Tmp Order By " & OrderList & " ) Order By " & OrderList
        AllNotification &= " ; " & vbTab & "Select " & intTotalRows & " as TotalRecords "

        CnString = "Select HostName,CheckName,(Case Result When 2 Then 'Critical' When 1 Then 'Warning' Else 'Removed' End) As Result,MessageString,CheckDate,(Case Recovered When 1 Then 'Yes' Else 'No' End) As Recovered From (" & StrQuery & ") As Notification Order By " & OrderList
        Me.ViewState("ExportToExcelQuery") = CnString

        ' The page query binds only the date part (midnight) of the cut-off.
        dSetSearch = oDB.GetData(AllNotification, "@CheckDate", CheckDateSearch.Date, "Notification")
        BindGridView(dSetSearch, CurrentPage)
        ' Search results come from many hosts, so column index 3 is shown.
        gvNotification.Columns(3).Visible = True
    End Sub
    ''' <summary>
    ''' Picking a plugin adjusts the advanced search label and inputs and clears the previous value;
    ''' "All" hides the advanced area. The search area is reshown because Page_Load hides it on
    ''' every request.
    ''' </summary>
    Protected Sub ddlPlugins_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlPlugins.SelectedIndexChanged
        If Me.ddlPlugins.SelectedValue <> "All" Then
            SetText(Me.ddlPlugins.SelectedValue)
            'Reset the search value text box
            txtAdvSearchvalue.Text = ""
            divAdvanceSearch.Visible = True
        Else
            divAdvanceSearch.Visible = False
        End If
        divSearch.Visible = True
    End Sub
    ''' <summary>
    ''' Sets the advanced search label and which input is visible for a plugin, matched ignoring
    ''' case. Most plugins use the text box, CheckAdminGroup uses the dropdown, CheckInstalledSW
    ''' uses both, and some show neither; an unknown name leaves the controls as they were.
    ''' </summary>
    Private Sub SetText(ByVal PluginName As String)
        Select Case PluginName.ToUpper
            '______________________________________________________________________________________________________________________________________________
            '                                               NET
            '______________________________________________________________________________________________________________________________________________
            Case "CheckPing".ToUpper
                'Destination IP
                lblAdvSearchText.Text = "IP:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckHttp".ToUpper
                'Destination Http
                lblAdvSearchText.Text = "IP:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckFTP".ToUpper
                'Remote
                lblAdvSearchText.Text = "IP:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
                '______________________________________________________________________________________________________________________________________________
                '                                               DBs
                '______________________________________________________________________________________________________________________________________________
            Case "CheckMSSQL".ToUpper
                'SQL Server
                lblAdvSearchText.Text = "SQL Server:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckMySQL".ToUpper
                'MySQL Server
                lblAdvSearchText.Text = "MySQL Server:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckOracle".ToUpper
                'Oracle Server
                lblAdvSearchText.Text = "Oracle Server:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
                '______________________________________________________________________________________________________________________________________________
                '                                               Mails
                '______________________________________________________________________________________________________________________________________________
            Case "CheckSMTP".ToUpper
                'SMTP Server
                lblAdvSearchText.Text = "SMTP:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckPOP3".ToUpper
                'POP3 Server
                lblAdvSearchText.Text = "POP3 Server:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckIMAP4".ToUpper
                'IMAP4 Server
                lblAdvSearchText.Text = "IMAP4 Server:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
                '______________________________________________________________________________________________________________________________________________
                '                                               Performance
                '______________________________________________________________________________________________________________________________________________
            Case "CheckDisk".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Usage Percentage >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckCPU".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "CPU Usage >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckPageFaults".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Value >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckMemory".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Usage Percentage >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckNetwork".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Net Traffic >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckNumOfProcesses".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Processes Num >"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
                '______________________________________________________________________________________________________________________________________________
                '                                               Security
                '______________________________________________________________________________________________________________________________________________
            Case "CheckFolderChanges".ToUpper
                lblAdvSearchText.Text = ""
                txtAdvSearchvalue.Visible = False
                ddlAdvanceSearchValue.Visible = False
            Case "CheckSQLSec".ToUpper
                'BOX
                lblAdvSearchText.Text = "IP:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckMalwareProcess".ToUpper
                'BOX
                lblAdvSearchText.Text = "Process Name:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckAdminGroup".ToUpper
                'Added A User Removed User Added To Group Removed From Group
                lblAdvSearchText.Text = "Added/Removed:"
                ' The dropdown is reset to its first entry before it is shown.
                ddlAdvanceSearchValue.SelectedIndex = 0
                ddlAdvanceSearchValue.Visible = True
                txtAdvSearchvalue.Visible = False
            Case "CheckEvent".ToUpper
                lblAdvSearchText.Text = ""
                txtAdvSearchvalue.Visible = False
                ddlAdvanceSearchValue.Visible = False
                '______________________________________________________________________________________________________________________________________________
                '                                               Other
                '______________________________________________________________________________________________________________________________________________
            Case "CheckServices".ToUpper
                'Txt box
                lblAdvSearchText.Text = "Service Name:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            ' Both inputs are visible: the text box holds a name fragment and the dropdown holds
            ' an action, which is "All" when unused.
            Case "CheckInstalledSW".ToUpper
                'Txt box
                lblAdvSearchText.Text = "Sw Name:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = True
                ddlAdvanceSearchValue.SelectedIndex = 0
            Case "CheckScript".ToUpper
                'Txt Box Script name
                lblAdvSearchText.Text = "Script Name:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckSchedTasks".ToUpper
                'Txt Box
                lblAdvSearchText.Text = "Task Name:"
                txtAdvSearchvalue.Visible = True
                ddlAdvanceSearchValue.Visible = False
            Case "CheckNTBackup".ToUpper
                lblAdvSearchText.Text = ""
                txtAdvSearchvalue.Visible = False
                ddlAdvanceSearchValue.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Turns the advanced value into a SQL condition for the chosen plugin's own columns. Text
    ''' values become a substring LIKE with quotes doubled, numeric values become "column &gt;
    ''' value", and an unknown plugin gives an empty string.
    ''' </summary>
    Private Function RetrivePluginCondition(ByVal PluginName As String) As String
        ' An empty text box gives no condition for any plugin, including those whose value comes
        ' from the dropdown.
        If txtAdvSearchvalue.Text = "" Then
            Return ""
        End If
        Dim xCondition As String = ""
        Select Case PluginName.ToUpper
            '______________________________________________________________________________________________________________________________________________
            '                                               NET
            '______________________________________________________________________________________________________________________________________________
            Case "CheckPing".ToUpper
                'Destination IP
                xCondition = " PingDestination LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckHttp".ToUpper
                'Destination Http
                xCondition = " WebServer LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckFTP".ToUpper
                'Remote
                xCondition = " RemoteHost LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
                '______________________________________________________________________________________________________________________________________________
                '                                               DBs
                '______________________________________________________________________________________________________________________________________________
            Case "CheckMSSQL".ToUpper
                'SQL Server
                xCondition = " DBServerName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckMySQL".ToUpper
                'MY SQL Server
                xCondition = " DBServerName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckOracle".ToUpper
                'Oracle Server
                xCondition = " DBServerName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
                '______________________________________________________________________________________________________________________________________________
                '                                               Mails
                '______________________________________________________________________________________________________________________________________________
            Case "CheckSMTP".ToUpper
                'SMTP Server
                xCondition = " cSMTPDestination LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckPOP3".ToUpper
                'POP3 Server
                xCondition = " POP3Server LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckIMAP4".ToUpper
                'IMAP4 Server
                xCondition = " IMAP4Server LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
                '______________________________________________________________________________________________________________________________________________
                '                                               Performance
                '______________________________________________________________________________________________________________________________________________
            Case "CheckDisk".ToUpper
                'Usage Percentage >
                If IsNumeric(Me.txtAdvSearchvalue.Text.Trim) = True Then
                    ' The comparison is added only for numeric input; for example, "80" gives "
                    ' UsagePercentage >80", and non-numeric text adds nothing.
                    xCondition = " UsagePercentage >" & Me.txtAdvSearchvalue.Text.Trim
                End If
            Case "CheckCPU".ToUpper
                'CPU Usage >
                If IsNumeric(Me.txtAdvSearchvalue.Text.Trim) = True Then
                    xCondition = " CPUUsage >" & Me.txtAdvSearchvalue.Text.Trim
                End If
            Case "CheckPageFaults".ToUpper
                'Value >
                If IsNumeric(Me.txtAdvSearchvalue.Text.Trim) = True Then
                    xCondition = " PFValues >" & Me.txtAdvSearchvalue.Text.Trim
                End If
            Case "CheckMemory".ToUpper
                'Usage Percentage >
                If IsNumeric(Me.txtAdvSearchvalue.Text.Trim) = True Then
                    xCondition = " MemUsage >" & Me.txtAdvSearchvalue.Text.Trim
                End If
            ' For CheckNetwork only the label is set, so no condition is produced.
            Case "CheckNetwork".ToUpper
                'Net Traffic >
                Me.lblAdvSearchText.Text = "Net Traffic >"
            Case "CheckNumOfProcesses".ToUpper
                'Processes Num >
                If IsNumeric(Me.txtAdvSearchvalue.Text.Trim) = True Then
                    xCondition = " ProcNum >" & Me.txtAdvSearchvalue.Text.Trim
                End If
                '______________________________________________________________________________________________________________________________________________
                '                                               Security
                '______________________________________________________________________________________________________________________________________________
            Case "CheckFolderChanges".ToUpper

            Case "CheckSQLSec".ToUpper
                'IP
                xCondition = " InvalidIP LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckMalwareProcess".ToUpper
                'Process Name
                xCondition = " ProcName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            ' Exact match on the chosen dropdown value instead of a LIKE.
            Case "CheckAdminGroup".ToUpper
                'Added A User Removed User Added To Group Removed From Group
                xCondition = " UserAction ='" & Me.ddlAdvanceSearchValue.SelectedValue.Trim & "'"
            Case "CheckEvent".ToUpper
                'Event Logs

                '______________________________________________________________________________________________________________________________________________
                '                                               Other
                '______________________________________________________________________________________________________________________________________________
            Case "CheckServices".ToUpper
                'Service Name
                xCondition = " ServiceName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            ' "All" in the dropdown searches by name only; any other value also requires SWAction
            ' to equal it.
            Case "CheckInstalledSW".ToUpper
                'Name
                If Me.ddlAdvanceSearchValue.SelectedValue = "All" Then
                    xCondition = " SWName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
                Else
                    xCondition = " SWName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'  AND SWAction='" & Me.ddlAdvanceSearchValue.SelectedValue & "'"
                End If
            Case "CheckScript".ToUpper
                'Script Name
                xCondition = " ScriptName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckSchedTasks".ToUpper
                'Task Name
                xCondition = " SchedTaskName LIKE '%" & SqlText(Me.txtAdvSearchvalue.Text.Trim) & "%'"
            Case "CheckNTBackup".ToUpper

            Case Else
                xCondition = ""
        End Select

        Return xCondition
    End Function
    ''' <summary>
    ''' Fills the hour dropdowns once, then either loads a saved search by name and runs it, or for
    ''' "New Search" clears the form and empties the grid.
    ''' </summary>
    Private Sub BindSearch(ByVal SearchName As String)

        ' Both lists are filled together whenever either is empty, with a blank first entry
        ' meaning no hour limit.
        If ddlTimeFrom.Items.Count = 0 Or ddlTimeTo.Items.Count = 0 Then
            ddlTimeFrom.Items.Add("")
            ddlTimeTo.Items.Add("")
            For t As Integer = 1 To 11
                ' Values are 24-hour numbers: 1 AM to 11 AM give 1 to 11, 12 PM gives 12, 1 PM to
                ' 11 PM give 13 to 23, and 12 AM gives 0, which DoSearch compares with
                ' DatePart(HH).
                ddlTimeFrom.Items.Add(New ListItem(t.ToString & " AM", t))
                ddlTimeTo.Items.Add(New ListItem(t.ToString & " AM", t))
            Next

            ddlTimeFrom.Items.Add(New ListItem("12 PM", 12))
            ddlTimeTo.Items.Add(New ListItem("12 PM", 12))


            For t As Integer = 1 To 11
                ddlTimeFrom.Items.Add(New ListItem(t.ToString & " PM", t + 12))
                ddlTimeTo.Items.Add(New ListItem(t.ToString & " PM", t + 12))
            Next

            ddlTimeFrom.Items.Add(New ListItem("12 AM", 0))
            ddlTimeTo.Items.Add(New ListItem("12 AM", 0))

        End If

        ' A saved search is stored as rows of SearchName, Parameter and Value, as written by
        ' btnSaveSearch_Click.
        If SearchName <> "New Search" Then
            Dim StrQuery As String = "Select SearchName,Parameter,Value From Search Where SearchName='" & SqlText(SearchName) & "'"
            Dim dSetSearch As DataSet = oDB.GetData(StrQuery, "Table")

            If dSetSearch Is Nothing Then
                Exit Sub
            End If

            'Read the query values
            Me.TextBox1.Text = SearchName
            ' Setting SelectedValue to a value that is not in a dropdown throws, so saved values
            ' must still exist in these lists.
            Me.txtDate.Text = ReadValue("Last", dSetSearch)
            Me.ddlSelect.SelectedValue = ReadValue("DaysHourMinuteSelection", dSetSearch)
            Me.ddlType.SelectedValue = ReadValue("NotificationType", dSetSearch)
            Me.ddlRecovered.SelectedValue = ReadValue("Recovered", dSetSearch)

            Me.ddlTimeFrom.SelectedValue = ReadValue("FromTime", dSetSearch)
            Me.ddlTimeTo.SelectedValue = ReadValue("ToTime", dSetSearch)

            'plugin name
            Dim xPlugin As String
            xPlugin = ReadValue("Plugin", dSetSearch)
            ' ListItem equality compares text and value, and plugin items were added with both set
            ' to the name. The "All" entry has the text "All Plugins", so a saved "All" does not
            ' match and the selection stays as it was.
            If ddlPlugins.Items.Contains(New ListItem(xPlugin, xPlugin)) Then
                Me.ddlPlugins.SelectedValue = ReadValue("Plugin", dSetSearch)
            End If

            'set the advance search
            SetText(Me.ddlPlugins.SelectedValue)
            ' SetText runs first because it resets the dropdown index for some plugins;
            ' SetPluginParam then restores the saved values over it.
            SetPluginParam(dSetSearch)

            If Me.ddlPlugins.SelectedValue <> "All" Then
                Me.divAdvanceSearch.Visible = True
            End If

            ' Runs the loaded search directly through the button handler, so the grid shows its
            ' results at once.
            btnSearch_Click(btnSearch, New System.EventArgs())
        Else
            ' New Search clears the inputs, selects the first entry in each dropdown and unbinds
            ' the grid.
            Me.TextBox1.Text = ""
            Me.txtDate.Text = ""
            Me.ddlSelect.SelectedIndex = 0
            Me.ddlType.SelectedIndex = 0
            Me.ddlRecovered.SelectedIndex = 0

            Me.ddlPlugins.SelectedIndex = 0
            Me.divAdvanceSearch.Visible = False

            gvNotification.DataSource = Nothing
            gvNotification.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' Returns the INSERT statements that save the advanced value for the selected plugin as
    ''' PluginParam1, and for CheckInstalledSW with an action also as PluginParam2. "All" and
    ''' plugins without a saved value give an empty string.
    ''' </summary>
    Private Function GetPluginParam() As String
        Dim StrQuery As String = ""
        Select Case Me.ddlPlugins.SelectedValue.ToUpper
            '______________________________________________________________________________________________________________________________________________
            '                                               NET
            '______________________________________________________________________________________________________________________________________________
            Case "CheckPing".ToUpper
                'Destination IP
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckHttp".ToUpper
                'Destination Http
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckFTP".ToUpper
                'Remote
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
                '______________________________________________________________________________________________________________________________________________
                '                                               DBs
                '______________________________________________________________________________________________________________________________________________
            Case "CheckMSSQL".ToUpper
                'SQL Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckMySQL".ToUpper
                'MY SQL Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckOracle".ToUpper
                'Oracle Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
                '______________________________________________________________________________________________________________________________________________
                '                                               Mails
                '______________________________________________________________________________________________________________________________________________
            Case "CheckSMTP".ToUpper
                'SMTP Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckPOP3".ToUpper
                'POP3 Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckIMAP4".ToUpper
                'IMAP4 Server
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
                '______________________________________________________________________________________________________________________________________________
                '                                               Performance
                '______________________________________________________________________________________________________________________________________________
            Case "CheckDisk".ToUpper
                'Usage Percentage >
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckCPU".ToUpper
                'CPU Usage >
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckPageFaults".ToUpper
                'Value >
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckMemory".ToUpper
                'Usage Percentage >
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckNetwork".ToUpper
                'Net Traffic >
                Me.lblAdvSearchText.Text = "Net Traffic >"
            Case "CheckNumOfProcesses".ToUpper
                'Processes Num >
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
                '______________________________________________________________________________________________________________________________________________
                '                                               Security
                '______________________________________________________________________________________________________________________________________________
            Case "CheckFolderChanges".ToUpper

            Case "CheckSQLSec".ToUpper
                'IP
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckMalwareProcess".ToUpper
                'Process Name
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckAdminGroup".ToUpper
                'Added A User Removed User Added To Group Removed From Group
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & ddlAdvanceSearchValue.SelectedValue.Trim & "')"
            Case "CheckEvent".ToUpper


                '______________________________________________________________________________________________________________________________________________
                '                                               Other
                '______________________________________________________________________________________________________________________________________________
            Case "CheckServices".ToUpper
                'Service Name
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            ' PluginParam2 is written only when an action other than "All" is chosen, matching how
            ' SetPluginParam reads it back.
            Case "CheckInstalledSW".ToUpper
                'Name
                If Me.ddlAdvanceSearchValue.SelectedValue = "All" Then
                    StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
                Else
                    StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')" & vbCrLf
                    StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam2','" & ddlAdvanceSearchValue.SelectedValue & "')"
                End If
            Case "CheckScript".ToUpper
                'Script Name
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckSchedTasks".ToUpper
                'Task Name
                StrQuery = "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','PluginParam1','" & SqlText(txtAdvSearchvalue.Text) & "')"
            Case "CheckNTBackup".ToUpper

            ' Covers "All" and any plugin with no case above.
            Case Else
                Return ""
        End Select

        Return StrQuery

    End Function
    ''' <summary>
    ''' Reverse of GetPluginParam: it copies PluginParam1 (and PluginParam2) from a loaded search
    ''' into the advanced input for the selected plugin. The return value is always an empty string.
    ''' </summary>
    Private Function SetPluginParam(ByVal dSet As DataSet) As String
        Dim StrQuery As String = ""
        Select Case Me.ddlPlugins.SelectedValue.ToUpper
            '______________________________________________________________________________________________________________________________________________
            '                                               NET
            '______________________________________________________________________________________________________________________________________________
            Case "CheckPing".ToUpper
                'Destination IP
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckHttp".ToUpper
                'Destination Http
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckFTP".ToUpper
                'Remote
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                '______________________________________________________________________________________________________________________________________________
                '                                               DBs
                '______________________________________________________________________________________________________________________________________________
            Case "CheckMSSQL".ToUpper
                'SQL Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckMySQL".ToUpper
                'MY SQL Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckOracle".ToUpper
                'Oracle Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                '______________________________________________________________________________________________________________________________________________
                '                                               Mails
                '______________________________________________________________________________________________________________________________________________
            Case "CheckSMTP".ToUpper
                'SMTP Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckPOP3".ToUpper
                'POP3 Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckIMAP4".ToUpper
                'IMAP4 Server
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                '______________________________________________________________________________________________________________________________________________
                '                                               Performance
                '______________________________________________________________________________________________________________________________________________
            Case "CheckDisk".ToUpper
                'Usage Percentage >
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckCPU".ToUpper
                'CPU Usage >
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckPageFaults".ToUpper
                'Value >
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckMemory".ToUpper
                'Usage Percentage >
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckNetwork".ToUpper
                'Net Traffic >
                Me.lblAdvSearchText.Text = "Net Traffic >"
            Case "CheckNumOfProcesses".ToUpper
                'Processes Num >
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                '______________________________________________________________________________________________________________________________________________
                '                                               Security
                '______________________________________________________________________________________________________________________________________________
            Case "CheckFolderChanges".ToUpper

            Case "CheckSQLSec".ToUpper
                'IP
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckMalwareProcess".ToUpper
                'Process Name
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            ' A saved value missing from the dropdown makes the SelectedValue assignment throw.
            Case "CheckAdminGroup".ToUpper
                'Added A User Removed User Added To Group Removed From Group
                ddlAdvanceSearchValue.SelectedValue = ReadValue("PluginParam1", dSet)
            Case "CheckEvent".ToUpper

                '______________________________________________________________________________________________________________________________________________
                '                                               Other
                '______________________________________________________________________________________________________________________________________________
            Case "CheckServices".ToUpper
                'Service Name
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckInstalledSW".ToUpper
                'Name
                If Me.ddlAdvanceSearchValue.SelectedValue = "All" Then
                    txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                Else
                    txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
                    ddlAdvanceSearchValue.SelectedValue = ReadValue("PluginParam2", dSet)
                End If
            Case "CheckScript".ToUpper
                'Script Name
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckSchedTasks".ToUpper
                'Task Name
                txtAdvSearchvalue.Text = ReadValue("PluginParam1", dSet)
            Case "CheckNTBackup".ToUpper

        End Select
        Return ""

    End Function
    ''' <summary>
    ''' Saves the current search form under the name in TextBox1, replacing any earlier search with
    ''' that name. The delete and all inserts go in one batch, and the user is told whether it
    ''' worked.
    ''' </summary>
    Protected Sub btnSaveSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSearch.Click
        Dim StrQuery As String

        ' A search without a name is not saved.
        If Me.TextBox1.Text = "" Then
            Exit Sub
        End If

        Try
            StrQuery = ""
            'Delete previous serach if with the same name
            StrQuery = "Delete From Search Where SearchName='" & SqlText(TextBox1.Text) & "'" & vbCrLf

            'Insert the search definition
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','Last','" & SqlText(txtDate.Text) & "')" & vbCrLf
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','DaysHourMinuteSelection','" & ddlSelect.SelectedValue & "')" & vbCrLf
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','NotificationType','" & ddlType.SelectedValue & "')" & vbCrLf
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','Recovered','" & ddlRecovered.SelectedValue & "')" & vbCrLf
            ' These parameter names must match the keys BindSearch reads back through ReadValue.
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','Plugin','" & ddlPlugins.SelectedValue & "')" & vbCrLf

            'Fill in the plugin param
            StrQuery &= GetPluginParam()

            'insert the from and to time
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','FromTime','" & ddlTimeFrom.SelectedValue.ToString & "')" & vbCrLf
            ' Hour values are saved as their 24-hour numbers, or empty when no hour was chosen.
            StrQuery &= "Insert Into Search Values('" & SqlText(TextBox1.Text) & "','ToTime','" & ddlTimeTo.SelectedValue.ToString & "')" & vbCrLf

            'update the data
            oDB.ExecuteNonQuery(StrQuery)
            'Msgbox here that it was success fully saved
            PageAjaxManager.Alert("Search saved successfully")
        Catch ex As Exception
            'msgbox error while save
            PageAjaxManager.Alert("Error while saving search")
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the query from the tree name in EventArgs(0) and its node values, binds the grid and
    ''' sets the caption. "tvSearch" opens the search form instead of binding data.
    ''' </summary>
    Private Sub BindGrid(ByVal EventArgs() As String, Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As SortOrder = SortOrder.Ascending, Optional ByVal intCurrentPage As Integer = 0)
        Dim StrCondition As String = ""
        Dim dSetNotification As DataSet
        Dim ClientName As String = ""
        Dim ResulType As Short = 2
        Dim FilterIndex As Short
        Dim FilterDefination As String
        dSetNotification = Nothing

        Dim CurremtPage As Integer = intCurrentPage
        ' The page is saved so a recovered toggle can rebind the same page.
        Me.ViewState("CurrentPage") = intCurrentPage

        Select Case EventArgs(0).ToString.Trim
            Case "tvClients"
                ' Node values arrive as text and are converted to a Short; non-numeric text throws
                ' InvalidCastException.
                ResulType = EventArgs(3).ToString

                Select Case ResulType
                    Case "1"
                        'expand
                    Case "2"
                        'All clients
                        '2) All clients  (Get all from the specified ResultType)
                        StrCondition = "ALL"
                        ' Level 2 of the client tree: every result level for the host named in
                        ' EventArgs(1).
                        ClientName = EventArgs(1).ToString()
                        dSetNotification = GetNotificationData(ClientName, StrCondition, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                        gvNotification.Columns(3).Visible = False
                    Case "3"
                        'each client notification param: (client name, by results) 
                        If EventArgs(2).IndexOf("(") > 0 Then
                            ' Node text can carry a count in brackets; for example, "Warning (12)"
                            ' becomes "Warning", which selects result 1.
                            StrCondition = EventArgs(2).Substring(0, EventArgs(2).IndexOf("(")).ToString.Trim
                        Else
                            StrCondition = EventArgs(2).ToString.Trim
                        End If

                        ClientName = EventArgs(1).ToString()
                        Select Case StrCondition
                            Case "Critical"
                                dSetNotification = GetNotificationData(ClientName, 2, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                            Case "Warning"
                                dSetNotification = GetNotificationData(ClientName, 1, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                            Case "Information"
                                dSetNotification = GetNotificationData(ClientName, 0, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                        End Select
                        gvNotification.Columns(3).Visible = False
                End Select
                BindGridView(dSetNotification, CurremtPage)
                ' Level 1 of the client tree binds nothing, so the grid keeps its data while the
                ' caption changes.
                lblName.Text = "Clients [" & ClientName & "] [" & EventArgs(2).ToString.Trim & "]"
            Case "tvNotification"
                ResulType = EventArgs(3).ToString

                Select Case ResulType

                    ' Level 1 of the notification tree covers all clients; level 2 takes the host
                    ' name from the node text, without any bracketed count.
                    Case "1"
                        'All Clients (Get all from specified notification type
                        ClientName = "All Clients"
                        '--------------------------------------------------
                    Case "2"
                        'each client notification param: (client name, by results) 
                        If EventArgs(2).IndexOf("(") > 0 Then
                            ClientName = EventArgs(2).Substring(0, EventArgs(2).IndexOf("(")).ToString.Trim
                        Else
                            ClientName = EventArgs(2).ToString.Trim
                        End If
                        '--------------------------------------------------
                End Select
                ' EventArgs(1) holds the notification type, which maps Critical to 2, Warning to 1
                ' and Information to 0; any other text leaves the dataset Nothing.
                StrCondition = EventArgs(1).ToString()

                'by selection ( client names, by results) if for all 
                Select Case StrCondition
                    Case "Critical"
                        dSetNotification = GetNotificationData(ClientName, 2, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                    Case "Warning"
                        dSetNotification = GetNotificationData(ClientName, 1, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                    Case "Information"
                        dSetNotification = GetNotificationData(ClientName, 0, False, SortColumn, MySortOrder, CurremtPage, PageSize)
                End Select

                ' Column index 3 is shown only when rows can come from several hosts.
                If ClientName = "All Clients" Then
                    gvNotification.Columns(3).Visible = True
                Else
                    gvNotification.Columns(3).Visible = False
                End If
                BindGridView(dSetNotification, CurremtPage)
                lblName.Text = "Notifications [" & StrCondition & "] [" & EventArgs(2).ToString.Trim & "]"
            Case "tvPlugins"
                StrCondition = EventArgs(1).ToString()
                ' Plugin mode: EventArgs(1) holds a plugin name or "All Plugins", and the result
                ' argument is not used.
                dSetNotification = GetNotificationData(StrCondition, 1, True, SortColumn, MySortOrder, CurremtPage, PageSize)
                gvNotification.Columns(3).Visible = True
                BindGridView(dSetNotification, CurremtPage)
                lblName.Text = "Plugins [" & EventArgs(2).ToString & "]"
            Case "tvSearch"

                'create the plugin list drop down list
                If ddlPlugins.Items.Count = 0 Then
                    ' The plugin dropdown is built once from the cached list, with "All Plugins"
                    ' (value "All") first; later postbacks keep the items through the control's
                    ' own state.
                    PluginList = Me.ViewState("PluginList")
                    ddlPlugins.Items.Add(New ListItem("All Plugins", "All"))
                    Dim xPlugin As String
                    For Each xPlugin In PluginList
                        ddlPlugins.Items.Add(New ListItem(xPlugin, xPlugin))
                    Next
                End If

                StrCondition = EventArgs(1).ToString
                ' EventArgs(1) is the saved search name, or "New Search".
                BindSearch(StrCondition)
                divSearch.Visible = True
                lblName.Text = "Search"
        End Select
    End Sub
    ''' <summary>
    ''' Reruns the last stored export query with the matching cut-off date and sends the result as
    ''' an Excel download; nothing happens if no grid or search has been run yet.
    ''' </summary>
    Protected Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnExportToExcel.Click
        Dim strQuery As String = Nothing

        strQuery = ViewState("ExportToExcelQuery")

        If strQuery Is Nothing Then
            Exit Sub
        Else

            Dim dGridExp As New System.Web.UI.WebControls.GridView
            Dim dSetNotification As DataSet
            Dim EventDateArgs() As String = ViewState("EventArgs")
            Dim intDate As Date

            If Not EventDateArgs Is Nothing Then

                ' Search results use the search cut-off; tree selections use the page's filter
                ' date.
                If EventDateArgs(0) = "Search" Then
                    dSetNotification = oDB.GetData(strQuery, "@CheckDate", Me.ViewState("CheckDateSearch"), "Notification")
                Else
                    dSetNotification = oDB.GetData(strQuery, "@CheckDate", Me.ViewState("CheckDate"), "Notification")
                End If

                ' A plain GridView is built and bound just to render the rows as an HTML table.
                dGridExp.DataSource = dSetNotification.Tables("Notification")
                dGridExp.DataBind()
                Me.ExpExcel(dGridExp, "Notification")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole response with the HTML rendering of the given control, served as an Excel
    ''' attachment named FileName.xls. The control is late-bound as Object, so RenderControl is
    ''' resolved at run time.
    ''' </summary>
    Public Sub ExpExcel(ByVal objList As Object, ByVal FileName As String)

        ' Clearing and buffering first keeps the page's own markup out of the download.
        System.Web.HttpContext.Current.Response.Clear()
        System.Web.HttpContext.Current.Response.Buffer = True

        System.Web.HttpContext.Current.Response.ContentType = "application/vnd.ms-excel"

        'adding the file name in the AddHeader function  
        System.Web.HttpContext.Current.Response.AddHeader("Content-Disposition", "Attachment;filename=" & FileName & ".xls")

        ' The content is written as UTF-8 so non-ASCII text survives in the file.
        System.Web.HttpContext.Current.Response.Charset = ""

        'changing the content encoding 
        Response.ContentEncoding = Encoding.UTF8

        'creating the StringWriter object  
        Dim sw As New System.IO.StringWriter
        Dim hw As New System.Web.UI.HtmlTextWriter(sw)

        'calling rendercontrol function 
        objList.Rendercontrol(hw)
        ' Response.End stops the rest of the page from running, and it does so by throwing
        ' ThreadAbortException.
        System.Web.HttpContext.Current.Response.Write(sw.ToString())

        'ending it 
        System.Web.HttpContext.Current.Response.End()

    End Sub
    ''' <summary>
    ''' Any command from a data row loads that row's full record from its plugin table into the
    ''' details view. The table comes from the CheckName cell and the key from the ID cell.
    ''' </summary>
    Protected Sub gvNotification_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvNotification.ItemCommand
        If (e.Item.ItemType = GridItemType.Item) Or (e.Item.ItemType = GridItemType.AlternatingItem) Then
            Dim id As String
            Dim checkName As String
            Dim Query As String
            Dim eGridDataItem As GridDataItem = CType(e.Item, GridDataItem)
            id = eGridDataItem("ID").Text
            checkName = eGridDataItem("CheckName").Text
            ' Both values come from the rendered cell text, so the CheckName column must hold the
            ' exact table name.
            Query = "Select * From " & checkName & " Where ID=" & id
            Dim dSetNotification As DataSet = oDB.GetData(Query, "Table")
            dvNotification.DataSource = dSetNotification
            dvNotification.DataBind()
            Dim refreshControl As New AjaxUpdatedControl("pnlNotificationGrid", "LoadingPanel1")
            ' Removes an entry for the grid panel with the loading panel from the updated controls
            ' of the second Ajax setting; the index assumes at least two settings exist.
            Me.PageAjaxManager.AjaxSettings.Item(1).UpdatedControls.Remove(refreshControl)
        End If
    End Sub
    ''' <summary>
    ''' For each data row, replaces the cell at index 8 with an icon for the result code and sets
    ''' the recovered checkbox from the hidden field's first value.
    ''' </summary>
    Protected Sub gvNotification_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvNotification.ItemDataBound
        If (e.Item.ItemType = GridItemType.Item) Or (e.Item.ItemType = GridItemType.AlternatingItem) Then
            Dim StrString() As String
            Dim StrParm() As String
            Dim HostName As String
            Dim WayRadChart As String
            Dim ResultType As String
            Dim GroupName As String
            Dim hdnCheckRecoved As HiddenField
            Dim imgNotifType As New HtmlImage
            Dim chkRecovedDisplay As CheckBox
            Dim eGridDataItem As GridDataItem

            eGridDataItem = CType(e.Item, GridDataItem)

            'get the updated image html
            ResultType = eGridDataItem("Result").Text


            ' Codes 0 and 3 both use the recovered icon, 1 uses the warning icon and 2 the
            ' critical icon; any other value adds an image with no source.
            Select Case ResultType
                Case "0"
                    'Information
                    imgNotifType.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
                Case "1"
                    '  Warning
                    imgNotifType.Src = "~/App_Themes/Theme1/Images/Warning.gif"
                Case "2"
                    '  Critical
                    imgNotifType.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
                Case "3"
                    '  Recovered
                    imgNotifType = New HtmlImage
                    imgNotifType.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
            End Select

            ' The image is always created, so the cell text is always replaced.
            If imgNotifType IsNot Nothing Then
                CType(e.Item, TableRow).Cells(8).Text = ""
                CType(e.Item, TableRow).Cells(8).Controls.Add(imgNotifType)
            End If

            'compare if the value is different
            hdnCheckRecoved = CType(e.Item.FindControl("hdnCheckRecoved"), HiddenField)
            chkRecovedDisplay = CType(e.Item.FindControl("chkRecoved"), CheckBox)

            ' The first newline-separated value is the recovered flag; only "True" ticks the box,
            ' and the box is never cleared here.
            StrString = hdnCheckRecoved.Value.Replace(vbCrLf, vbLf).Split(vbLf)

            If StrString(0) = "True" Then
                chkRecovedDisplay.Checked = True
            End If

        End If
    End Sub
    ''' <summary>
    ''' Repeats the last search or tree selection at the new zero-based page index, with the saved
    ''' sort. ViewState("EventArgs") must already be set, or indexing Nothing throws.
    ''' </summary>
    Protected Sub gvNotification_PageIndexChanged(ByVal source As Object, ByVal e As GridPageChangedEventArgs) Handles gvNotification.PageIndexChanged
        Dim EventDateArgs() As String = ViewState("EventArgs")

        If EventDateArgs(0) = "Search" Then
            DoSearch(Me.ViewState("SearchFor"), Me.ViewState("SearchCondition"), Me.ViewState("CheckDateSearch"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), e.NewPageIndex, PageSize)
        Else
            BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), e.NewPageIndex)
        End If

    End Sub
    ''' <summary>
    ''' Clicking the current sort column again flips its direction, while a new column starts
    ''' ascending; the comparison ignores case and surrounding spaces.
    ''' </summary>
    Protected Sub gvNotification_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvNotification.SortCommand
        'set sort order
        If Trim(LCase(Me.ViewState("SortColumn"))) = LCase(e.SortExpression).Trim Then
            'same column - reverse direction
            If Me.ViewState("SortOrder") = SortOrder.Ascending Then Me.ViewState("SortOrder") = SortOrder.Descending Else Me.ViewState("SortOrder") = SortOrder.Ascending
        Else
            'new column - start with ascending defult
            Me.ViewState("SortColumn") = e.SortExpression
            Me.ViewState("SortOrder") = SortOrder.Ascending
        End If

        ' After a sort change the data is reloaded from page 0 for both searches and tree
        ' selections.
        Dim EventDateArgs() As String = ViewState("EventArgs")

        If EventDateArgs(0) = "Search" Then
            'get the page cound -  get number of records 
            DoSearch(Me.ViewState("SearchFor"), Me.ViewState("SearchCondition"), Me.ViewState("CheckDateSearch"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"), 0, PageSize)
        Else
            BindGrid(Me.ViewState("EventArgs"), Me.ViewState("SortColumn"), Me.ViewState("SortOrder"))
        End If
    End Sub

    ''' <summary>
    ''' Draws the statistics chart from the cached plugin list, the filter index, the recovered flag
    ''' and the cut-off date. If no plugin list was cached, only the chart panel is made visible.
    ''' </summary>
    Private Sub DrawGraph()

        PluginList = Me.ViewState("PluginList")

        If Not PluginList Is Nothing Then
            Dim xGraph As New clsNotificationGraph

            xGraph.DrawGraph(Me.chrtNotification, PluginList, ddlFilter.SelectedIndex, chkHeaderRecovered.Checked, Me.ViewState("CheckDate"))

            ' Last Day labels are drawn level; every other filter slants them by -45 degrees.
            If ddlFilter.SelectedIndex = ApplicationConfiguration.ShowRecords.LastDay Then
                Me.chrtNotification.XAxis.LabelRotationAngle = 0
            Else
                Me.chrtNotification.XAxis.LabelRotationAngle = -45
            End If

        End If
        pnlChart.Visible = True
    End Sub
End Class
