' Runs a dashboard page of docked panels that show hardware, software, plugin, notification,
' service, process and utilization data from the database, each as a paged grid or a bar chart. An
' Ajax request carrying the screen size stores it in Session, sizes every panel through SetLayout
' and fills each panel through Configurepanel. Configurepanel builds a paging SQL query for each
' panel. Grid page, sort, filter, search and layout-toggle events call Configurepanel again, with
' sort state kept per panel in ViewState. A configuration panel loads and saves connection and
' display settings and lists maintenance and action data.
Imports Telerik.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports System.Text.RegularExpressions

''' <summary>
''' Implementing IRequiresSessionState gives the page access to Session. The Ajax handler stores the
''' screen resolution there and SetLayout reads it back on later postbacks.
''' </summary>
Public Class Home
    Inherits clsBasePage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each RadDockableObject hosts one panel. Its grid, chart, toggle buttons, search box and
    ''' inner panel are looked up by ID with FindControl, so the string IDs used throughout this
    ''' class must match the controls placed inside each dock.
    ''' </summary>
    Protected WithEvents DocManager1 As Global.Telerik.WebControls.RadDockingManager
    Protected WithEvents RadDockNotifications As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockStatistics As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockSoftware As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockPlugins As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockingZone1 As Global.Telerik.WebControls.RadDockingZone
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents RadDockServices As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockProcesses As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockHardware As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockConfigure As Global.Telerik.WebControls.RadDockableObject
    Protected WithEvents RadDockingZone2 As Global.Telerik.WebControls.RadDockingZone
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents myAjaxManager As Global.Telerik.WebControls.RadAjaxManager
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel

    ''' <summary>
    ''' One data-access object serves every query on the page: the connection test, the counts, the
    ''' paged selects and the chart aggregates all go through it.
    ''' </summary>
    Dim objDA As New clsDBTransaction()

    ''' <summary>
    ''' Display the number of records
    ''' </summary>
    ''' <remarks></remarks>
    Dim ChartItemCount As Int16 = 10

    ''' <summary>
    ''' Typed shortcuts to the request's profile and application objects, cast from the values held
    ''' by the current HttpContext.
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

#Region "Event Handlers"
    ''' <summary>
    ''' check if database has been configured
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The connection is tested only on the first request; postbacks assume the stored settings
        ' have already passed. If the test fails, Response.Redirect ends this response and sends
        ' the user to the configuration page in database mode, so no panel is built.
        If Not IsPostBack Then
            If objDA.TestConnection(ApplicationConfiguration.ServerName, _
                                   ApplicationConfiguration.DatabaseName, _
                                   ApplicationConfiguration.AuthMode, _
                                   ApplicationConfiguration.DatabaseUserName, _
                                   ApplicationConfiguration.DatabasePassword) = False Then
                Response.Redirect("~/Config/SiteConfiguration.aspx?Type=DBConfig")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load the data of a panel and show it as grid or chart
    ''' </summary>
    ''' <param name="PanelName"></param>
    ''' <param name="SortColumn"></param>
    ''' <param name="MySortOrder"></param>
    ''' <param name="CurrentPage"></param>
    ''' <param name="PerFormSearch"></param>
    ''' <remarks></remarks>
    Private Sub Configurepanel(ByVal PanelName As String, Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As clsBasePage.SortOrder = clsBasePage.SortOrder.Asc, Optional ByVal CurrentPage As Integer = 0, Optional ByVal PerFormSearch As Boolean = False)
        Dim dSet As DataSet
        Dim TotalCount As Integer
        Dim SkipCount As Integer
        Dim strQuery As String
        Dim strInnerQuery As String
        Dim strOrderBy As String
        Dim strDesc As String = ""
        strOrderBy = ""
        strInnerQuery = ""
        Dim strUnique As String = ""
        SkipCount = 0
        TotalCount = 0
        strQuery = ""
        dSet = Nothing
        Dim grid As RadGrid
        Dim chart As RadChart

        ' Sort columns come from grid events and ViewState and are placed straight into ORDER BY,
        ' so anything that is not a single identifier is blanked and the panel's default applies.
        ' Statistics is exempt because its sort column is only used on an in-memory DataView whose
        ' column names, such as 'CPU Usage', contain spaces. Example: 'HostName' passes, while
        ' 'Host Name' becomes empty.
        If PanelName <> "Statistics" AndAlso Not IsColumnName(SortColumn) Then
            SortColumn = ""
        End If

        ' Every grid branch follows the same recipe. An inner query selects the rows, a composite
        ' key string identifies a row, and the total is counted separately. The page is taken as
        ' the TOP PageSize rows whose key is not among the first SkipCount keys in the same order.
        ' A second statement returns the total as TotalRecords; it becomes Tables(1) and feeds
        ' VirtualItemCount, so the pager shows the right number of pages.
        Select Case PanelName
            Case "Hardware"
                ' Subtracting a seven-day TimeSpan from Now gives the moment seven days ago; at
                ' noon on a Friday the cutoff is noon on the previous Friday. Only rows updated
                ' since then are counted and shown, unless a search is active.
                Dim LastUpdate As DateTime = Now.Subtract(Now.AddDays(7).Subtract(Now))
                If ApplicationConfiguration.HomepageHardwareLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                    If SortColumn = "" Then
                        SortColumn = " LastUpdate"
                    End If
                    ' Direction is appended as ' Desc ' after the column. Ascending adds nothing,
                    ' because SQL ORDER BY defaults to ascending.
                    If MySortOrder = clsBasePage.SortOrder.Desc Then
                        strDesc = " Desc "
                    End If
                    strOrderBy = SortColumn & strDesc
                    If PerFormSearch Then
                        ' A search replaces the date filter with a substring match on the hardware
                        ' name. Single quotes are doubled so the typed text stays inside the SQL
                        ' string literal. The count and data calls then use the overloads without
                        ' @LastUpdate, because the query no longer contains that parameter.
                        strInnerQuery = "Select HostName, HWname,HWInfo,LastUpdate From Hardware Where HWname Like '%" & Replace(CStr(ViewState("HardwareSearchArg")), "'", "''") & "%'"
                    Else
                        strInnerQuery = "Select HostName, HWname,HWInfo,LastUpdate From Hardware  Where LastUpdate>=@LastUpdate"
                    End If
                    ' Host name plus hardware info, converted to fixed varchar widths and
                    ' concatenated, is the row key for the NOT IN paging. The leading and trailing
                    ' spaces matter: the key is spliced directly after a TOP number and directly
                    ' before the word From, with no other separator.
                    strUnique = " convert(varchar(50), HostName) + convert(varchar(300), HWInfo) "
                    ' Worked example: with HomepagePageSize 10 and CurrentPage 2, SkipCount is 20.
                    ' The subquery lists the first 20 keys in sort order, and the outer TOP 10
                    ' returns rows 21 to 30. On page 0 the subquery is TOP 0, returns nothing, and
                    ' every row passes NOT IN.
                    SkipCount = CurrentPage * HomepagePageSize
                    If PerFormSearch Then
                        TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Hardware")
                    Else
                        TotalCount = objDA.GetCountWithParam("Select Count(*) From (" & strInnerQuery & ") As Hardware", "@LastUpdate", LastUpdate)
                    End If
                    strQuery = "Select Top " & HomepagePageSize & " HostName, HWname, HWInfo, LastUpdate, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Hardware"
                    ' The same ORDER BY is used in the skip subquery and in the outer select. Both
                    ' must stay identical, so that the skipped keys are exactly the rows that come
                    ' before the requested page.
                    strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                    ' The total is embedded as a literal in a second SELECT of the same batch, so
                    ' one call returns both the page rows and the count.
                    strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                    If PerFormSearch Then
                        dSet = objDA.GetData(strQuery, "Hardware")
                    Else
                        dSet = objDA.GetData(strQuery, "@LastUpdate", LastUpdate, "Hardware")
                    End If
                    ' A Nothing result leaves the grid untouched. Otherwise the grid receives only
                    ' the current page's rows, so it is told the full count, the page index and
                    ' the page size explicitly to render its pager.
                    If Not dSet Is Nothing Then
                        grid = DirectCast(RadDockHardware.FindControl("gvHardware"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        grid.DataBind()
                    End If
                Else
                    ' Chart mode ignores sorting and paging. It counts hardware rows per host
                    ' updated within the last seven days, largest first, so DrawGraph's cap keeps
                    ' the hosts with the most entries. DrawGraph reads XValue and YValue;
                    ' DataTable column lookup ignores case when names are otherwise unique, so the
                    ' aliases Xvalue and Yvalue still match.
                    strInnerQuery = " Select HostName As Xvalue,Count(*) As Yvalue From  Hardware  Where LastUpdate >= @LastUpdate  Group By HostName Order By Yvalue Desc "
                    dSet = objDA.GetData(strInnerQuery, "@LastUpdate", LastUpdate, "Hardware")
                    If Not dSet Is Nothing Then
                        chart = DirectCast(RadDockHardware.FindControl("chartHardware"), RadChart)
                        DrawGraph(chart, dSet)
                    End If
                End If

            Case "Software"
                ' Software mirrors the hardware branch: the same seven-day cutoff, a search on
                ' software name that replaces the date filter, host plus software name as the
                ' paging key, and a per-host count for the chart.
                Dim LastUpdate As DateTime = Now.Subtract(Now.AddDays(7).Subtract(Now))
                If ApplicationConfiguration.HomepageSoftwareLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                    If SortColumn = "" Then
                        SortColumn = " LastUpdate"
                    End If
                    If MySortOrder = clsBasePage.SortOrder.Desc Then
                        strDesc = " Desc "
                    End If
                    strOrderBy = SortColumn & strDesc
                    If PerFormSearch Then
                        strInnerQuery = "Select Hostname,SWName,LastUpdate From Software Where SWName Like '%" & Replace(CStr(ViewState("SoftwareSearchArg")), "'", "''") & "%'"
                    Else
                        strInnerQuery = "Select Hostname,SWName,LastUpdate From Software Where LastUpdate>=@LastUpdate"
                    End If
                    strUnique = " convert(varchar(50), Hostname) + convert(varchar(300), SWName) "
                    SkipCount = CurrentPage * HomepagePageSize
                    If PerFormSearch Then
                        TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Software")
                    Else
                        TotalCount = objDA.GetCountWithParam("Select Count(*) From (" & strInnerQuery & ") As Software", "@LastUpdate", LastUpdate)
                    End If
                    strQuery = "Select Top " & HomepagePageSize & " HostName,SWName,LastUpdate, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Software"
                    strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                    strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                    If PerFormSearch Then
                        dSet = objDA.GetData(strQuery, "Table")
                    Else
                        dSet = objDA.GetData(strQuery, "@LastUpdate", LastUpdate, "Table")
                    End If
                    If Not dSet Is Nothing Then
                        grid = DirectCast(RadDockSoftware.FindControl("gvSoftware"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        grid.DataBind()
                    End If
                Else
                    strInnerQuery = " Select HostName As Xvalue,Count(*) As Yvalue From  Software  Where LastUpdate >= @LastUpdate  Group By HostName Order By Yvalue Desc "
                    dSet = objDA.GetData(strInnerQuery, "@LastUpdate", LastUpdate, "Software")
                    If Not dSet Is Nothing Then
                        chart = DirectCast(RadDockSoftware.FindControl("chartSoftware"), RadChart)
                        DrawGraph(chart, dSet)
                    End If
                End If

            Case "Plugins"
                ' The plugin grid lists every host and plugin pair from ClientUpdate, with no date
                ' filter or search, sorted by host name by default. The chart counts plugin rows
                ' per host, largest first.
                If ApplicationConfiguration.HomepagePluginsLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                    If SortColumn = "" Then
                        SortColumn = " HostName"
                    End If
                    If MySortOrder = clsBasePage.SortOrder.Desc Then
                        strDesc = " Desc "
                    End If
                    strOrderBy = SortColumn & strDesc
                    strInnerQuery = "Select convert(varchar(50), HostName) As HostName,convert(varchar(50), PluginName) As PluginName From ClientUpdate"
                    strUnique = " convert(varchar(50), Hostname) + convert(varchar(50), PluginName) "
                    SkipCount = CurrentPage * HomepagePageSize
                    TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Plugins")
                    strQuery = "Select Top " & HomepagePageSize & " HostName, PluginName, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Plugins"
                    strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                    strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                    dSet = objDA.GetData(strQuery, "Plugins")
                    If Not dSet Is Nothing Then
                        grid = DirectCast(RadDockPlugins.FindControl("gvPlugins"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        grid.DataBind()
                    End If
                Else
                    strInnerQuery = " Select HostName As Xvalue,Count(*) As Yvalue From  ClientUpdate  Group By HostName Order By Yvalue Desc "
                    dSet = objDA.GetData(strInnerQuery, "Plugins")
                    If Not dSet Is Nothing Then
                        chart = DirectCast(RadDockPlugins.FindControl("chartPlugins"), RadChart)
                        DrawGraph(chart, dSet)
                    End If
                End If

            Case "Notification"
                ' Notifications default to sorting by Minutes, the age of the last check computed
                ' with DATEDIFF in the inner query. A request to sort by LastCheck is also
                ' redirected to Minutes, so both time columns sort through the same computed
                ' value. The sort is resolved before the layout check because the grid branch
                ' needs it.
                If SortColumn = "" Then
                    SortColumn = " Minutes"
                ElseIf SortColumn.Trim() = "LastCheck" Then
                    SortColumn = " Minutes"
                End If
                If MySortOrder = clsBasePage.SortOrder.Desc Then
                    strDesc = " Desc "
                End If
                strOrderBy = SortColumn & strDesc
                If ApplicationConfiguration.HomepageNotificationLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                    ' Only rows whose Result equals 2 are listed. The count query wraps the same
                    ' inner query, so TotalRecords matches the rows the grid pages through.
                    strInnerQuery = "Select HostName,PluginName,DATEDIFF(Minute, LastCheck, getdate()) AS Minutes, LastCheck  From LastCheckInfo Where Result=2"
                    strUnique = " convert(varchar(50), Hostname) + convert(varchar(50), PluginName) "
                    SkipCount = CurrentPage * HomepagePageSize
                    TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Notification")
                    ' SET DATEFORMAT mdy is placed at the start of the batch, ahead of the paged
                    ' select and the TotalRecords select sent in the same call.
                    strQuery = " SET DATEFORMAT mdy " & vbCrLf
                    strQuery = strQuery & "Select Top " & HomepagePageSize & " HostName, PluginName,  Minutes, LastCheck, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Notification"
                    strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                    strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                    dSet = objDA.GetData(strQuery, "Table")
                    If Not dSet Is Nothing Then
                        grid = DirectCast(RadDockNotifications.FindControl("gvNotification"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        grid.DataBind()
                    End If
                Else
                    ' Chart mode bypasses the paging query entirely. Notification counts for the
                    ' last day come from clsNotification and are drawn by clsDrawGraph with the
                    ' LastDay range.
                    dSet = clsNotification.GetLast24HourNotificationCount(True)
                    If Not dSet Is Nothing Then
                        chart = DirectCast(RadDockNotifications.FindControl("chartNotification"), RadChart)
                        Dim objGraph As New clsDrawGraph
                        objGraph.DrawNotificationGraph(chart, dSet, ApplicationConfiguration.ShowRecords.LastDay)
                    End If
                End If

            Case "Services"
                ' Services lists services set to start automatically whose status is Stopped. The
                ' left join to LastCheckInfo for the services plugin keeps services that have no
                ' check record; their LastCheck is then NULL. ID is selected because
                ' gvServices_ItemCommand reads it from the row's data keys.
                If ApplicationConfiguration.HomepageServicesLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                    If SortColumn = "" Then
                        SortColumn = " LastCheck"
                    End If
                    If MySortOrder = clsBasePage.SortOrder.Desc Then
                        strDesc = " Desc "
                    End If
                    strOrderBy = SortColumn & strDesc
                    strInnerQuery = "Select Services.ID, Services.HostName,Services.ServiceName, LastCheckInfo.LastCheck From Services  Left Outer Join LastCheckInfo  On LastCheckInfo.HostName = Services.HostName  And LastCheckInfo.PluginName='AssetMgmt.Services' Where Services.StartUpType = 'Auto' AND Services.Status = 'Stopped' "
                    strUnique = " convert(varchar(50), Hostname) + convert(varchar(50), ServiceName) "
                    SkipCount = CurrentPage * HomepagePageSize
                    TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Services")
                    strQuery = "Select Top " & HomepagePageSize & " ID , HostName, ServiceName, LastCheck, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Services"
                    strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                    strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                    dSet = objDA.GetData(strQuery, "Services")
                    If Not dSet Is Nothing Then
                        grid = DirectCast(RadDockServices.FindControl("gvServices"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        grid.DataBind()
                    End If
                Else
                    strInnerQuery = " Select Services.HostName As XValue, Count(*) As YValue From Services  Where Services.StartUpType = 'Auto' AND Services.Status = 'Stopped'  Group By Services.HostName Order By YValue Desc"
                    dSet = objDA.GetData(strInnerQuery, "Services")
                    If Not dSet Is Nothing Then
                        chart = DirectCast(RadDockServices.FindControl("chartServices"), RadChart)
                        DrawGraph(chart, dSet)
                    End If
                End If

            Case "Process"
                ' The process panel builds its query before looking at the layout, so grid and
                ' chart both work from the same page of rows; the chart draws the first
                ' ChartItemCount of them. The default sort is the computed Value column.
                If SortColumn = "" Then
                    SortColumn = " Value"
                End If
                If MySortOrder = clsBasePage.SortOrder.Desc Then
                    strDesc = " Desc "
                End If
                strOrderBy = SortColumn & strDesc
                If PerFormSearch Then
                    ' During a search the value column comes from the stored ProcessFilter,
                    ' checked with IsColumnName before being spliced into the select list;
                    ' anything else falls back to CPUUsage. ProcessFilter must already be in
                    ' ViewState on every path here, because ToString is called on it. The Ajax
                    ' handler, the search button and the filter combo each set it before calling
                    ' in.
                    Dim ProcessFilterColumn As String = ViewState("ProcessFilter").ToString().Trim()
                    If Not IsColumnName(ProcessFilterColumn) Then
                        ProcessFilterColumn = "CPUUsage"
                    End If
                    strInnerQuery = "Select ProcessID, HostName,ProcessName, " & ProcessFilterColumn & " As value From Processes Where ProcessName Like '%" & Replace(CStr(ViewState("ProcessSearchArg")), "'", "''") & "%'"
                ElseIf ViewState("ProcessFilter").ToString() = "CPUUsage" Then
                    ' Without a search, the CPU view leaves out processes reporting zero CPU,
                    ' while the memory view lists every process.
                    strInnerQuery = "Select ProcessID, HostName,ProcessName, CPUUsage As value From Processes Where CPUUsage <> 0"
                Else
                    ' Memory is divided by 1024 twice and cast to two decimals to match the
                    ' Value[MB] header; for example 52,428,800 becomes 50.00.
                    strInnerQuery = "Select ProcessID, HostName,ProcessName, CAST((MemoryUsage/1024)/1024 AS Numeric(18,2)) As value From Processes"
                End If
                strUnique = " convert(varchar(50), Hostname) + convert(varchar(50), ProcessName) "
                SkipCount = CurrentPage * HomepagePageSize
                TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As Process")
                strQuery = "Select Top " & HomepagePageSize & " ProcessID, HostName, ProcessName, Value, " & strUnique & " as UniqueColumns From (" & strInnerQuery & ") As Process"
                strQuery = strQuery & " Where " & strUnique & " not In ( Select Top " & SkipCount & strUnique & "From (" & strInnerQuery & ") As Tmp Order By " & strOrderBy & ") Order By " & strOrderBy
                strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                dSet = objDA.GetData(strQuery, "Process")
                If Not dSet Is Nothing Then
                    If ApplicationConfiguration.HomepageProcessesLayout = ApplicationConfiguration.DesignTemplate.Grid Then
                        grid = DirectCast(RadDockProcesses.FindControl("gvProcess"), RadGrid)
                        grid.DataSource = dSet.Tables(0)
                        grid.MasterTableView.VirtualItemCount = CInt(dSet.Tables(1).Rows(0)("TotalRecords"))
                        grid.MasterTableView.CurrentPageIndex = CurrentPage
                        grid.PageSize = HomepagePageSize
                        ' The header of the grid column at index 2 is switched to match the
                        ' filter: plain Value for CPUUsage, Value[MB] for memory.
                        If ViewState("ProcessFilter").ToString() = "CPUUsage" Then
                            grid.MasterTableView.Columns(2).HeaderText = "Value"
                        Else
                            grid.MasterTableView.Columns(2).HeaderText = "Value[MB]"
                        End If
                        grid.DataBind()
                    Else
                        chart = DirectCast(RadDockProcesses.FindControl("chartProcess"), RadChart)
                        DrawGraphProcesses(chart, dSet)
                    End If
                End If

            Case "Statistics"
                ' The caller's sort column is set aside for BindStatisticsGrid, and the SQL order
                ' is fixed to HostName then ID. BindStatisticsGrid folds consecutive rows of one
                ' host or one drive into a single table row, so those rows must arrive next to
                ' each other.
                Dim StatisticsSortColumn As String = SortColumn
                SortColumn = " HostName, ID"
                strOrderBy = SortColumn
                ' StatisticsFilter picks which UtilizationInfo value types are read. CPU and
                ' NETWORK take one non-zero value type each; RAM takes three value types and DISK
                ' two, which BindStatisticsGrid later pivots into columns.
                Dim StatisticsFilter As String = CStr(ViewState("StatisticsFilter"))
                Select Case StatisticsFilter
                    Case "CPU"
                        strInnerQuery = "Select HostName,ValueType,Value,ID From UtilizationInfo Where ValueType='CPUMediumUtilization' AND Value<>0"
                    Case "NETWORK"
                        strInnerQuery = "Select HostName,ValueType,Value,ID From UtilizationInfo Where ValueType='MediumNetworkTraffic' AND Value<>0 "
                    Case "RAM"
                        strInnerQuery = "Select HostName,ValueType,Value,ID From UtilizationInfo Where ValueType='TotalRAM' OR ValueType='CurrentRAMUtilization' OR ValueType='MediumRAMUtilization'"
                    Case "DISK"
                        strInnerQuery = "Select HostName,ValueType,Value,ID From UtilizationInfo Where ValueType='HDFreeSpace' OR ValueType='TotalHD' "
                End Select
                TotalCount = objDA.GetCount("Select Count(*) From (" & strInnerQuery & ") As tblStatistics")
                ' strQuery is still empty at this point, so the result is the inner query with its
                ' ORDER BY. The whole result is loaded and paged in memory by BindStatisticsGrid
                ' rather than with the NOT IN technique used by the other panels.
                strQuery = strQuery & strInnerQuery & " Order By " & strOrderBy
                strQuery = strQuery & " ; " & vbTab & "Select " & TotalCount & " as TotalRecords "
                dSet = objDA.GetData(strQuery, "tblStatistics")
                If Not dSet Is Nothing Then
                    BindStatisticsGrid(StatisticsFilter, dSet, CurrentPage, StatisticsSortColumn, MySortOrder)
                End If

            Case "Configure"
                ' The configuration panel has no data query of its own; it fills the General tab
                ' from the stored settings.
                BindTab("tabGeneral")
        End Select
    End Sub

    ''' <summary>
    ''' Build the statistics table and show it as grid or chart
    ''' </summary>
    ''' <param name="Type"></param>
    ''' <param name="dSet"></param>
    ''' <param name="CurrentPage"></param>
    ''' <param name="SortColumn"></param>
    ''' <param name="MySortOrder"></param>
    ''' <remarks></remarks>
    Private Sub BindStatisticsGrid(ByVal Type As String, ByVal dSet As DataSet, ByVal CurrentPage As Integer, ByVal SortColumn As String, ByVal MySortOrder As clsBasePage.SortOrder)
        ' Turns raw UtilizationInfo rows into a display table whose columns depend on Type, sorts
        ' it through a DataView, and then either pages it into the statistics grid or draws it.
        ' Because sorting and paging happen here in memory, sort keys with spaces such as 'CPU
        ' Usage' never reach SQL.
        Dim dCol As DataColumn
        Dim dRow As DataRow
        Dim dtStatistics As New DataTable
        Dim dvData As DataView
        Dim HostName As String = ""
        Dim newRow As DataRow
        Dim SortExpression As String
        Dim DriveID As String
        Dim SortDirection As String
        Dim grid As RadGrid
        Dim pagedData As PagedDataSource
        Dim RecordCount As Integer
        Dim chart As RadChart

        Select Case Type
            Case "CPU"
                dCol = New DataColumn
                dCol.ColumnName = "Host Name"
                dCol.DataType = GetType(String)
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "CPU Usage"
                dCol.DataType = GetType(Integer)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                For Each dRow In dSet.Tables(0).Rows
                    newRow = dtStatistics.NewRow
                    newRow("Host Name") = dRow("HostName")
                    newRow("CPU Usage") = dRow("Value")
                    dtStatistics.Rows.Add(newRow)
                Next
                ' Default sort is highest CPU usage first. This branch also records the default
                ' column in ViewState, so a first header click on CPU Usage counts as a repeat in
                ' gvStatistics_SortCommand and flips the stored order instead of resetting it.
                If SortColumn = "" Then
                    SortColumn = "CPU Usage"
                    ViewState("StatisticsSortColumn") = SortColumn
                End If
                ' When no order is stored yet, descending is used and stored, so the next sort
                ' click toggles from it.
                If ViewState("StatisticsSortOrder") Is Nothing Then
                    MySortOrder = clsBasePage.SortOrder.Desc
                    ViewState("StatisticsSortOrder") = MySortOrder
                End If

            ' Same shape as CPU: one row per source row, with Network Traffic as both the value
            ' column and the default sort column, descending when no order is stored.
            Case "NETWORK"
                dCol = New DataColumn
                dCol.ColumnName = "Host Name"
                dCol.DataType = GetType(String)
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Network Traffic"
                dCol.DataType = GetType(Integer)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                For Each dRow In dSet.Tables(0).Rows
                    newRow = dtStatistics.NewRow
                    newRow("Host Name") = dRow("HostName")
                    newRow("Network Traffic") = dRow("Value")
                    dtStatistics.Rows.Add(newRow)
                Next
                If SortColumn = "" Then
                    SortColumn = "Network Traffic"
                End If
                If ViewState("StatisticsSortOrder") Is Nothing Then
                    MySortOrder = clsBasePage.SortOrder.Desc
                End If

            Case "RAM"
                dCol = New DataColumn
                dCol.ColumnName = "Host Name"
                dCol.DataType = GetType(String)
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Total"
                dCol.DataType = GetType(Integer)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Current Usage"
                dCol.DataType = GetType(Integer)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Medium Usage"
                dCol.DataType = GetType(Integer)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                ' Pivot loop. Rows arrive ordered by host, and the three value types of one host
                ' are written into newRow until the host changes. On a change, the finished row is
                ' stamped with the previous host name and added, and a fresh row starts with the
                ' current value. Example: (A, TotalRAM, 4096), (A, CurrentRAMUtilization, 1024),
                ' (A, MediumRAMUtilization, 2048), (B, TotalRAM, 8192) give A = 4096/1024/2048 and
                ' B = 8192/0/0, because missing types keep the column default of 0.
                newRow = dtStatistics.NewRow
                For Each dRow In dSet.Tables(0).Rows
                    If HostName = "" Or HostName = dRow("HostName") Then
                        Select Case dRow("ValueType").ToString.Trim
                            Case "TotalRAM"
                                newRow("Total") = dRow("Value")
                            Case "CurrentRAMUtilization"
                                newRow("Current Usage") = dRow("Value")
                            Case "MediumRAMUtilization"
                                newRow("Medium Usage") = dRow("Value")
                        End Select
                    Else
                        newRow("Host Name") = HostName
                        dtStatistics.Rows.Add(newRow)
                        newRow = dtStatistics.NewRow
                        Select Case dRow("ValueType").ToString.Trim
                            Case "TotalRAM"
                                newRow("Total") = dRow("Value")
                            Case "CurrentRAMUtilization"
                                newRow("Current Usage") = dRow("Value")
                            Case "MediumRAMUtilization"
                                newRow("Medium Usage") = dRow("Value")
                        End Select
                    End If
                    HostName = CStr(dRow("HostName"))
                Next
                ' The last host's row is still pending after the loop and is completed and added
                ' here.
                newRow("Host Name") = HostName
                dtStatistics.Rows.Add(newRow)
                If SortColumn = "" Then
                    SortColumn = "Medium Usage"
                End If
                If ViewState("StatisticsSortOrder") Is Nothing Then
                    MySortOrder = clsBasePage.SortOrder.Desc
                End If

            Case "DISK"
                dCol = New DataColumn
                dCol.ColumnName = "Host Name"
                dCol.DataType = GetType(String)
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Drive"
                dCol.DataType = GetType(String)
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Total[GB]"
                dCol.DataType = GetType(Double)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Free[GB]"
                dCol.DataType = GetType(Double)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                dCol = New DataColumn
                dCol.ColumnName = "Usage Percentage"
                dCol.DataType = GetType(Double)
                dCol.DefaultValue = 0
                dtStatistics.Columns.Add(dCol)
                ' Disk rows are grouped by drive ID instead of host: TotalHD and HDFreeSpace rows
                ' for the same ID fill one row. Each value is divided by 1024 and formatted to two
                ' decimals before being stored in the GB columns. The host name is refreshed from
                ' every row, so the finished row carries the host of the drive's last row.
                newRow = dtStatistics.NewRow
                DriveID = ""
                For Each dRow In dSet.Tables(0).Rows
                    If DriveID = "" Or DriveID = dRow("ID").ToString Then
                        HostName = CStr(dRow("HostName"))
                        Select Case dRow("ValueType").ToString.Trim
                            Case "TotalHD"
                                newRow("Total[GB]") = FormatNumber(dRow("Value") / 1024, 2)
                            Case "HDFreeSpace"
                                newRow("Free[GB]") = FormatNumber(dRow("Value") / 1024, 2)
                        End Select
                    Else
                        ' When the ID changes, the pending row is completed with Free times 100
                        ' over Total, the host and the previous drive ID, then added. Example:
                        ' TotalHD 102400 and HDFreeSpace 25600 give Total 100.00, Free 25.00 and a
                        ' percentage of 25.00.
                        newRow("Usage Percentage") = FormatNumber(newRow("Free[GB]") * 100 / newRow("Total[GB]"), 2)
                        newRow("Host Name") = HostName
                        newRow("Drive") = DriveID
                        dtStatistics.Rows.Add(newRow)
                        newRow = dtStatistics.NewRow
                        HostName = CStr(dRow("HostName"))
                        Select Case dRow("ValueType").ToString.Trim
                            Case "TotalHD"
                                newRow("Total[GB]") = FormatNumber(dRow("Value") / 1024, 2)
                            Case "HDFreeSpace"
                                newRow("Free[GB]") = FormatNumber(dRow("Value") / 1024, 2)
                        End Select
                    End If
                    DriveID = CStr(dRow("ID"))
                Next
                ' The final drive's row is still pending after the loop and is completed the same
                ' way as inside it.
                newRow("Usage Percentage") = FormatNumber(newRow("Free[GB]") * 100 / newRow("Total[GB]"), 2)
                newRow("Host Name") = HostName
                newRow("Drive") = DriveID
                dtStatistics.Rows.Add(newRow)
        End Select

        ' The sort is applied only when a column is known and the table has rows. The same
        ' expression is also registered with the grid's sort expressions, so grid and view agree
        ' on the active sort.
        dvData = New DataView(dtStatistics)
        SortExpression = ""
        If SortColumn <> "" AndAlso dtStatistics.Rows.Count > 0 Then
            SortDirection = " ASC"
            If MySortOrder = clsBasePage.SortOrder.Desc Then
                SortDirection = " DESC "
            End If
            SortExpression = SortColumn & SortDirection
            dvData.Sort = SortExpression
        End If
        ' For the grid, PagedDataSource slices the sorted view to the current page, while
        ' VirtualItemCount carries the full row count for the pager. For the chart, the same
        ' sorted view is drawn, so the first ChartItemCount rows in the current sort order appear.
        If ApplicationConfiguration.HomepageStatisticsLayout = ApplicationConfiguration.DesignTemplate.Grid Then
            RecordCount = dtStatistics.Rows.Count
            pagedData = New PagedDataSource
            pagedData.DataSource = dvData
            pagedData.CurrentPageIndex = CurrentPage
            pagedData.PageSize = HomepagePageSize
            pagedData.AllowPaging = True
            grid = DirectCast(RadDockStatistics.FindControl("gvStatistics"), RadGrid)
            grid.MasterTableView.SortExpressions.Clear()
            grid.MasterTableView.SortExpressions.AddSortExpression(SortExpression)
            grid.DataSource = pagedData
            grid.MasterTableView.VirtualItemCount = RecordCount
            grid.MasterTableView.CurrentPageIndex = CurrentPage
            grid.PageSize = HomepagePageSize
            grid.DataBind()
        Else
            chart = DirectCast(RadDockStatistics.FindControl("chartStatistics"), RadChart)
            DrawGraphStatistics(chart, dvData, Type)
        End If
    End Sub

    ''' <summary>
    ''' Create a small pie chart of used and free space
    ''' </summary>
    ''' <param name="Title"></param>
    ''' <param name="FirstYValue"></param>
    ''' <param name="SecondYValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DrawChart(ByVal Title As String, ByVal FirstYValue As Integer, ByVal SecondYValue As Integer) As RadChart
        ' Builds a detached 100 by 100 pie chart with two slices: the first value as used space in
        ' blue and the second as free space in violet, each labelled as a percentage. The legend
        ' is hidden, and the returned chart is not placed in any container here, so the caller
        ' must add it to the page.
        Dim chart As New RadChart
        Dim series As ChartSeries
        Dim FreeItem As ChartSeriesItem
        Dim UsedItem As ChartSeriesItem
        With chart
            .Height = 100
            .Width = 100
            .Title = Title
            .Margins.Left = 25
            .Margins.Bottom = 0
            DirectCast(chart, WebControl).BorderStyle = BorderStyle.Solid
            DirectCast(chart, WebControl).BorderColor = Color.Black
            .Legend.Visible = False
            .Title1.TextFont = New Font("Verdana", 8, FontStyle.Regular)
            .Title1.Position = CType(2, Telerik.WebControls.ChartPosition)
            .Background.MainColor = Color.White
            .Background.SecondColor = Color.White
            .Background.BorderColor = Color.White
            .PlotArea.MainColor = Color.Transparent
            .PlotArea.SecondColor = Color.AntiqueWhite
            .PlotArea.FillStyle = Telerik.WebControls.FillStyle.Solid
            .PlotArea.BorderColor = Nothing
        End With
        UsedItem = New ChartSeriesItem
        With UsedItem
            .YValue = FirstYValue
            .Label = "#%"
            .ItemMap.ToolTip = "Used Space"
            .MainColor = Color.AliceBlue
            .Appearance.MainColor = Color.Blue
            .Appearance.BorderColor = Color.DimGray
            .Appearance.FillStyle = Telerik.WebControls.FillStyle.Solid
        End With
        FreeItem = New ChartSeriesItem
        With FreeItem
            .YValue = SecondYValue
            .Label = "#%"
            .ItemMap.ToolTip = "Free Space"
            .MainColor = Color.AliceBlue
            .Appearance.MainColor = Color.Violet
            .Appearance.BorderColor = Color.DimGray
            .Appearance.FillStyle = Telerik.WebControls.FillStyle.Solid
        End With
        series = New ChartSeries
        With series
            .Type = ChartSeriesType.Pie
            .LabelAppearance.Distance = "0"
            .LabelAppearance.Alignment = ContentAlignment.TopCenter
            .Items.Add(UsedItem)
            .Items.Add(FreeItem)
        End With
        chart.ChartSeriesCollection.Add(series)
        Return chart
    End Function

    ''' <summary>
    ''' Save the applicationsettings
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnSave_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' Required fields are checked in order, and the first empty one stops the save with an
        ' alert, leaving every setting unchanged. The database username and password are required
        ' only when the authentication combo's selected index is 1.
        Try
            Dim txtBox As TextBox = DirectCast(RadDockConfigure.FindControl("txtServerName"), TextBox)
            If txtBox.Text.Trim.ToString = "" Then
                myAjaxManager.Alert("Missing Server name")
                Exit Sub
            End If
            txtBox = DirectCast(RadDockConfigure.FindControl("txtDatabaseName"), TextBox)
            If txtBox.Text.Trim.ToString = "" Then
                myAjaxManager.Alert("Missing Database name")
                Exit Sub
            End If
            Dim Combo As RadComboBox = DirectCast(RadDockConfigure.FindControl("cmbAuthentication"), RadComboBox)
            If Combo.SelectedIndex = 1 Then
                txtBox = DirectCast(RadDockConfigure.FindControl("txtDBUsername"), TextBox)
                If txtBox.Text.Trim.ToString = "" Then
                    myAjaxManager.Alert("Missing Database User name")
                    Exit Sub
                End If
                txtBox = DirectCast(RadDockConfigure.FindControl("txtDBPassword"), TextBox)
                If txtBox.Text.Trim.ToString = "" Then
                    myAjaxManager.Alert("Missing Database Password")
                    Exit Sub
                End If
            End If
            ' After validation, the display settings are assigned first, then the connection
            ' settings, and SaveSettings persists ApplicationConfiguration. The username and
            ' password are copied for either authentication index, so under the other index they
            ' may be stored empty.
            txtBox = DirectCast(RadDockConfigure.FindControl("txtCompanyName"), TextBox)
            CompanyName = txtBox.Text.Trim.ToString
            txtBox = DirectCast(RadDockConfigure.FindControl("txtPageSize"), TextBox)
            PageSize = txtBox.Text.Trim.ToString
            txtBox = DirectCast(RadDockConfigure.FindControl("txtHomepagePageSize"), TextBox)
            HomepagePageSize = txtBox.Text.Trim.ToString
            Combo = DirectCast(RadDockConfigure.FindControl("RadComboConfigure"), RadComboBox)
            LastRecords = Combo.SelectedIndex
            Combo = DirectCast(RadDockConfigure.FindControl("cmbLayout"), RadComboBox)
            HomepageLayOut = Combo.SelectedIndex
            txtBox = DirectCast(RadDockConfigure.FindControl("txtServerName"), TextBox)
            ApplicationConfiguration.ServerName = txtBox.Text.Trim.ToString
            txtBox = DirectCast(RadDockConfigure.FindControl("txtDatabaseName"), TextBox)
            ApplicationConfiguration.DatabaseName = txtBox.Text.Trim.ToString
            txtBox = DirectCast(RadDockConfigure.FindControl("txtDBUsername"), TextBox)
            ApplicationConfiguration.DatabaseUserName = txtBox.Text.Trim.ToString
            txtBox = DirectCast(RadDockConfigure.FindControl("txtDBPassword"), TextBox)
            ApplicationConfiguration.DatabasePassword = txtBox.Text.Trim.ToString
            ' The password is written into the rendered value attribute so the field still shows
            ' it after this postback, the same way BindTab fills it.
            txtBox.Attributes.Add("value", ApplicationConfiguration.DatabasePassword)
            Combo = DirectCast(RadDockConfigure.FindControl("cmbAuthentication"), RadComboBox)
            ApplicationConfiguration.AuthMode = Combo.SelectedIndex
            ApplicationConfiguration.SaveSettings()
            Dim Status As Label = DirectCast(RadDockConfigure.FindControl("lblStatus"), Label)
            Status.Text = "Settings saved successfully!!!"
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Resize the controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetLayout()
        Dim ScreenSize As String()
        Dim ScreenWidth As Int16
        Dim ScreenHeight As Int16
        Dim ImgBtn As ImageButton
        Dim GridWidth As Double
        Dim chart As RadChart
        Dim div As HtmlGenericControl
        Dim grid As RadGrid
        Dim GridHeight As Int16
        Dim Panel As Panel

        ' Width and height come from the string array the Ajax handler stored in Session, at index
        ' 1 and index 2. Each chart gets half the screen width minus 30 pixels; for a width of
        ' 1280 that is 610.
        ScreenWidth = 0
        ScreenHeight = 0
        If Not Session("ScreenResolution") Is Nothing Then
            ScreenSize = DirectCast(Session("ScreenResolution"), String())
            ScreenWidth = ScreenSize(1)
            ScreenHeight = ScreenSize(2)
        End If
        GridWidth = (ScreenWidth / 2) - 30
        GridHeight = 200
        ' Every panel follows the same pattern. In chart mode the grid is hidden, its panel is
        ' collapsed to height 0, and the button for switching back to the grid is shown. In grid
        ' mode the panel gets 200 pixels, the chart is hidden, and the chart button is shown.
        ' Chart width is set in both modes, so the chart is already sized when it is toggled on.
        If ApplicationConfiguration.HomepageNotificationLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockNotifications.FindControl("gvNotification"), RadGrid)
            chart = DirectCast(RadDockNotifications.FindControl("chartNotification"), RadChart)
            Panel = DirectCast(RadDockNotifications.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockNotifications.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockNotifications.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockNotifications.FindControl("gvNotification"), RadGrid)
            chart = DirectCast(RadDockNotifications.FindControl("chartNotification"), RadChart)
            Panel = DirectCast(RadDockNotifications.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockNotifications.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockNotifications.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If

        If ApplicationConfiguration.HomepageStatisticsLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockStatistics.FindControl("gvStatistics"), RadGrid)
            chart = DirectCast(RadDockStatistics.FindControl("chartStatistics"), RadChart)
            Panel = DirectCast(RadDockStatistics.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockStatistics.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockStatistics.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockStatistics.FindControl("gvStatistics"), RadGrid)
            chart = DirectCast(RadDockStatistics.FindControl("chartStatistics"), RadChart)
            Panel = DirectCast(RadDockStatistics.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockStatistics.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockStatistics.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        If ApplicationConfiguration.HomepageSoftwareLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockSoftware.FindControl("gvSoftware"), RadGrid)
            chart = DirectCast(RadDockSoftware.FindControl("chartSoftware"), RadChart)
            Panel = DirectCast(RadDockSoftware.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockSoftware.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockSoftware.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockSoftware.FindControl("gvSoftware"), RadGrid)
            chart = DirectCast(RadDockSoftware.FindControl("chartSoftware"), RadChart)
            Panel = DirectCast(RadDockSoftware.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockSoftware.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockSoftware.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        If ApplicationConfiguration.HomepagePluginsLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockPlugins.FindControl("gvPlugins"), RadGrid)
            chart = DirectCast(RadDockPlugins.FindControl("chartPlugins"), RadChart)
            Panel = DirectCast(RadDockPlugins.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockPlugins.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockPlugins.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockPlugins.FindControl("gvPlugins"), RadGrid)
            chart = DirectCast(RadDockPlugins.FindControl("chartPlugins"), RadChart)
            Panel = DirectCast(RadDockPlugins.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockPlugins.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockPlugins.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        If ApplicationConfiguration.HomepageServicesLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockServices.FindControl("gvServices"), RadGrid)
            chart = DirectCast(RadDockServices.FindControl("chartServices"), RadChart)
            Panel = DirectCast(RadDockServices.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockServices.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockServices.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockServices.FindControl("gvServices"), RadGrid)
            chart = DirectCast(RadDockServices.FindControl("chartServices"), RadChart)
            Panel = DirectCast(RadDockServices.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockServices.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockServices.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        If ApplicationConfiguration.HomepageProcessesLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockProcesses.FindControl("gvProcess"), RadGrid)
            chart = DirectCast(RadDockProcesses.FindControl("chartProcess"), RadChart)
            Panel = DirectCast(RadDockProcesses.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockProcesses.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockProcesses.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockProcesses.FindControl("gvProcess"), RadGrid)
            chart = DirectCast(RadDockProcesses.FindControl("chartProcess"), RadChart)
            Panel = DirectCast(RadDockProcesses.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockProcesses.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockProcesses.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        If ApplicationConfiguration.HomepageHardwareLayout = ApplicationConfiguration.DesignTemplate.Chart Then
            grid = DirectCast(RadDockHardware.FindControl("gvHardware"), RadGrid)
            chart = DirectCast(RadDockHardware.FindControl("chartHardware"), RadChart)
            Panel = DirectCast(RadDockHardware.FindControl("pnlGrid"), Panel)
            grid.Visible = False
            chart.Visible = True
            chart.Width = GridWidth
            Panel.Height = 0
            ImgBtn = DirectCast(RadDockHardware.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = True
            ImgBtn = DirectCast(RadDockHardware.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = False
        Else
            grid = DirectCast(RadDockHardware.FindControl("gvHardware"), RadGrid)
            chart = DirectCast(RadDockHardware.FindControl("chartHardware"), RadChart)
            Panel = DirectCast(RadDockHardware.FindControl("pnlGrid"), Panel)
            grid.Visible = True
            chart.Visible = False
            chart.Width = GridWidth
            Panel.Height = GridHeight
            ImgBtn = DirectCast(RadDockHardware.FindControl("btnGrid"), ImageButton)
            ImgBtn.Visible = False
            ImgBtn = DirectCast(RadDockHardware.FindControl("btnGraph"), ImageButton)
            ImgBtn.Visible = True
        End If
        ' The configuration panel's multipage div follows the same width, two pixels narrower.
        div = DirectCast(RadDockConfigure.FindControl("divMultipage"), HtmlGenericControl)
        div.Style.Add("Width", (GridWidth - 2).ToString)
    End Sub

#Region "Sorting event Handlers"
    ''' <summary>
    ''' Filters the process according to the selected filter
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub RadComboProcess_SelectedIndexChanged(ByVal o As Object, ByVal e As Telerik.WebControls.RadComboBoxSelectedIndexChangedEventArgs)
        ' Changing the process filter clears the stored sort column and stores Desc and the new
        ' filter. It then rebuilds page 0 in descending order of Value, so the largest values come
        ' first. An empty selection is ignored.
        Dim RadCombo As RadComboBox = DirectCast(o, RadComboBox)
        If RadCombo.SelectedValue.ToString() <> "" Then
            ViewState("ProcessSortColumn") = ""
            ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Desc
            ViewState("ProcessFilter") = RadCombo.SelectedValue.ToString()
            Configurepanel("Process", , clsBasePage.SortOrder.Desc)
        End If
    End Sub

    ''' <summary>
    '''  Filters the statistics according to the selected filter
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub RadComboStatistics_SelectedIndexChanged(ByVal o As Object, ByVal e As Telerik.WebControls.RadComboBoxSelectedIndexChangedEventArgs)
        ' Changing the statistics filter resets the stored sort state and rebuilds the panel.
        ' Because the sort column passed in is empty, BindStatisticsGrid falls back to its default
        ' column for the new type.
        Dim RadCombo As RadComboBox = DirectCast(o, RadComboBox)
        If RadCombo.SelectedValue.ToString() <> "" Then
            ViewState("StatisticsSortColumn") = ""
            ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Desc
            ViewState("StatisticsFilter") = RadCombo.SelectedValue.ToString()
            Configurepanel("Statistics")
        End If
    End Sub
    ''' <summary>
    ''' Paging handlers rebuild their panel at the new page index with the sort column and order
    ''' stored in ViewState, so the sort survives paging. A column that was never stored arrives as
    ''' Nothing, fails IsColumnName, and is replaced by the panel default.
    ''' </summary>
    Protected Sub gvHardware_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Hardware", ViewState("HardwareSortColumn"), ViewState("HardwareSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvSoftware_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Software", ViewState("SoftwareSortColumn"), ViewState("SoftwareSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvServices_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Services", ViewState("ServicesSortColumn"), ViewState("ServicesSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvNotification_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Notification", ViewState("NotificationSortColumn"), ViewState("NotificationSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvPlugins_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Plugins", ViewState("PluginsSortColumn"), ViewState("PluginsSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvProcess_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Process", ViewState("ProcessSortColumn"), ViewState("ProcessSortOrder"), e.NewPageIndex)
    End Sub

    Protected Sub gvStatistics_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        Configurepanel("Statistics", ViewState("StatisticsSortColumn"), ViewState("StatisticsSortOrder"), e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' The actions grid sits in the configuration tab, so its page is kept in ViewState and the tab
    ''' recorded in ConfigureTabID is rebound.
    ''' </summary>
    Protected Sub gvAction_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs)
        ViewState("ActionGridCurrentPage") = e.NewPageIndex
        BindTab(ViewState("ConfigureTabID"))
    End Sub

    ''' <summary>
    ''' Statistics grid columns are generated from the DataTable built in BindStatisticsGrid, so
    ''' this matches that table's 'Host Name' column and hides it.
    ''' </summary>
    Protected Sub gvStatistics_ColumnCreated(ByVal sender As Object, ByVal e As Telerik.WebControls.GridColumnCreatedEventArgs)
        If e.Column.UniqueName = "Host Name" Then
            e.Column.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Search the Processes
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnProcessSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' A non-empty term is stored, the filter defaults to CPUUsage if none was chosen yet, and
        ' the panel is forced into grid mode because search results are only shown as a grid.
        ' Configurepanel reads the term back from ViewState, not from the text box, and SetLayout
        ' then makes the grid visible.
        Dim txtBox As TextBox = DirectCast(RadDockProcesses.FindControl("txtProcessSearch"), TextBox)
        If txtBox.Text <> "" Then
            ViewState("ProcessSearchArg") = txtBox.Text.Trim
            If ViewState("ProcessFilter") Is Nothing Then
                ViewState("ProcessFilter") = "CPUUsage"
            End If
            ApplicationConfiguration.HomepageProcessesLayout = ApplicationConfiguration.DesignTemplate.Grid
            Configurepanel("Process", , clsBasePage.SortOrder.Desc, 0, True)
            SetLayout()
        End If
    End Sub

    ''' <summary>
    ''' Search the software details
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnSoftwareSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Works like the process search: it stores the trimmed term, forces grid mode, loads page
        ' 0 in ascending order with searching on, and then refreshes which controls are visible.
        Dim txtBox As TextBox = DirectCast(RadDockSoftware.FindControl("txtSoftwareSearch"), TextBox)
        If txtBox.Text <> "" Then
            ViewState("SoftwareSearchArg") = txtBox.Text.Trim
            ApplicationConfiguration.HomepageSoftwareLayout = ApplicationConfiguration.DesignTemplate.Grid
            Configurepanel("Software", , clsBasePage.SortOrder.Asc, 0, True)
            SetLayout()
        End If
    End Sub

    ''' <summary>
    ''' Search the Hardware
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnHardwareSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim txtBox As TextBox = DirectCast(RadDockHardware.FindControl("txtHardwareSearch"), TextBox)
        If txtBox.Text <> "" Then
            ViewState("HardwareSearchArg") = txtBox.Text.Trim
            ApplicationConfiguration.HomepageHardwareLayout = ApplicationConfiguration.DesignTemplate.Grid
            Configurepanel("Hardware", , clsBasePage.SortOrder.Asc, 0, True)
            SetLayout()
        End If
    End Sub

    ''' <summary>
    ''' Sort the Notification data
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvNotification_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        ' Clicking the stored column again flips its order; any other column becomes the stored
        ' column in ascending order. The comparison ignores case and surrounding spaces. The panel
        ' is rebuilt without a page argument, so sorting always returns to page 0. Example: two
        ' clicks on PluginName give Asc, then Desc.
        If Trim(LCase(ViewState("NotificationSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("NotificationSortColumn") = e.SortExpression
            ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Notification", e.SortExpression, ViewState("NotificationSortOrder"))
    End Sub


    ''' <summary>
    ''' Sort the process information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvProcess_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        ' Process sorting uses the same toggle. e.SortExpression still passes through IsColumnName
        ' in Configurepanel before it reaches SQL.
        If Trim(LCase(ViewState("ProcessSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("ProcessSortColumn") = e.SortExpression
            ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Process", e.SortExpression, ViewState("ProcessSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the software information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvSoftware_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        If Trim(LCase(ViewState("SoftwareSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("SoftwareSortColumn") = e.SortExpression
            ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Software", e.SortExpression, ViewState("SoftwareSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the plugin information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvPlugins_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        If Trim(LCase(ViewState("PluginsSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("PluginsSortColumn") = e.SortExpression
            ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Plugins", e.SortExpression, ViewState("PluginsSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the services information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvServices_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        If Trim(LCase(ViewState("ServicesSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("ServicesSortColumn") = e.SortExpression
            ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Services", e.SortExpression, ViewState("ServicesSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the Hardware information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvHardware_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        If Trim(LCase(ViewState("HardwareSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("HardwareSortColumn") = e.SortExpression
            ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Hardware", e.SortExpression, ViewState("HardwareSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the Statistics information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvStatistics_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        ' Statistics sort expressions are DataTable column names such as 'CPU Usage';
        ' BindStatisticsGrid applies them to its DataView in memory.
        If Trim(LCase(ViewState("StatisticsSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("StatisticsSortColumn") = e.SortExpression
            ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Asc
        End If
        Configurepanel("Statistics", e.SortExpression, ViewState("StatisticsSortOrder"))
    End Sub

    ''' <summary>
    ''' Sort the action information
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvAction_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs)
        ' Same toggle as the other grids. The action page is reset to 0 in ViewState explicitly,
        ' because BindTab reads the page from ViewState rather than taking it as an argument.
        If Trim(LCase(ViewState("ActionSortColumn"))) = LCase(e.SortExpression).Trim Then
            If ViewState("ActionSortOrder") = clsBasePage.SortOrder.Asc Then
                ViewState("ActionSortOrder") = clsBasePage.SortOrder.Desc
            Else
                ViewState("ActionSortOrder") = clsBasePage.SortOrder.Asc
            End If
        Else
            ViewState("ActionSortColumn") = e.SortExpression
            ViewState("ActionSortOrder") = clsBasePage.SortOrder.Asc
        End If
        ViewState("ActionGridCurrentPage") = 0
        BindTab(ViewState("ConfigureTabID"))
    End Sub
#End Region


#Region "Common functions"
    ''' <summary>
    ''' Iterate through the data and draw the chart
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="dSetData"></param>
    ''' <remarks></remarks>
    Private Sub DrawGraph(ByRef chart As RadChart, ByVal dSetData As DataSet)
        ' Reuses the chart's first existing series, so the chart must already contain one. Its
        ' points and axis labels are cleared before refilling, so repeated calls do not
        ' accumulate. The callers' queries order rows by count descending, so the first
        ' ChartItemCount rows are the largest.
        chart.XAxis.Items.Clear()
        chart.ChartSeriesCollection(0).Clear()
        Dim dRow As DataRow
        Dim Count As Int16 = 0
        For Each dRow In dSetData.Tables(0).Rows
            chart.XAxis.AddItem(dRow("XValue").ToString)
            chart.ChartSeriesCollection(0).AddItem(CDbl(dRow("YValue")))
            Count = Count + 1
            ' Count is checked after each point is added, so exactly ChartItemCount points are
            ' drawn when enough rows exist.
            If Count = ChartItemCount Then Exit For
        Next
        AddExtraXItems(chart, Count)

    End Sub

    ''' <summary>
    ''' Iterate through the data and draw the chart
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="dvData"></param>
    ''' <remarks></remarks>
    Private Sub DrawGraphStatistics(ByRef chart As RadChart, ByVal dvData As DataView, ByVal Type As String)
        ' Unlike DrawGraph, this clears the whole series collection and creates new series for
        ' each Type, since RAM needs three series and DISK two. Rows are read from the sorted
        ' DataView, so the chart shows the first ChartItemCount rows of the current sort.
        chart.XAxis.Items.Clear()
        chart.ChartSeriesCollection.Clear()
        Dim drRow As DataRowView
        Dim Count As Int16 = 0
        Select Case Type

            Case "CPU"
                chart.YAxis.Label.Text = "CPU Usage"
                Dim SerValue As New ChartSeries("CPU Usage", Color.Red, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=SerValue)
                For Each drRow In dvData
                    ' Count is incremented before the point is added and checked after it, which
                    ' gives the same cap of ChartItemCount points.
                    Count = Count + 1
                    chart.XAxis.AddItem(drRow("Host Name").ToString)
                    SerValue.AddItem(CDbl(drRow("CPU Usage").ToString))
                    If Count = ChartItemCount Then Exit For
                Next
                chart.ChartSeriesCollection.Add(SerValue)
                AddExtraXItems(chart, Count)

            Case "NETWORK"
                chart.YAxis.Label.Text = "Network Usage"
                Dim SerValue As New ChartSeries("Network Usage", Color.Red, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=SerValue)
                For Each drRow In dvData
                    Count = Count + 1
                    chart.XAxis.AddItem(drRow("Host Name").ToString)
                    SerValue.AddItem(CDbl(drRow("Network Traffic").ToString))
                    If Count = ChartItemCount Then Exit For
                Next
                chart.ChartSeriesCollection.Add(SerValue)
                AddExtraXItems(chart, Count)

            Case "RAM"
                chart.YAxis.Label.Text = "Memory Usage"
                Dim TotalVal As New ChartSeries("Total", Color.Blue, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=TotalVal)
                Dim CurrentVal As New ChartSeries("Current", Color.Green, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=CurrentVal)
                Dim MedVal As New ChartSeries("Medium", Color.Red, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=MedVal)
                For Each drRow In dvData
                    Count = Count + 1
                    chart.XAxis.AddItem(drRow("Host Name").ToString)
                    TotalVal.AddItem(CDbl(drRow("Total").ToString))
                    CurrentVal.AddItem(CDbl(drRow("Current Usage").ToString))
                    MedVal.AddItem(CDbl(drRow("Medium Usage").ToString))
                    If Count = ChartItemCount Then Exit For
                Next
                chart.ChartSeriesCollection.Add(TotalVal)
                chart.ChartSeriesCollection.Add(CurrentVal)
                chart.ChartSeriesCollection.Add(MedVal)
                AddExtraXItems(chart, Count)

            Case "DISK"
                chart.YAxis.Label.Text = "Disk Usage"
                Dim TotalVal As New ChartSeries("Total", Color.Blue, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=TotalVal)
                Dim FreeVal As New ChartSeries("Free", Color.Green, ChartSeriesType.Bar)
                SetAppearance(chrtSeries:=FreeVal)
                For Each drRow In dvData
                    Count = Count + 1
                    ' Disk labels put the drive ID in brackets above the host name, and the labels
                    ' are kept horizontal.
                    chart.XAxis.AddItem("[" & drRow("Drive") & "]" & vbNewLine & drRow("Host Name").ToString)
                    TotalVal.AddItem(CDbl(drRow("Total[GB]")))
                    FreeVal.AddItem(CDbl(drRow("Free[GB]")))
                    If Count = ChartItemCount Then Exit For
                Next
                chart.ChartSeriesCollection.Add(TotalVal)
                chart.ChartSeriesCollection.Add(FreeVal)
                chart.XAxis.LabelRotationAngle = 0
                AddExtraXItems(chart, Count)

        End Select
    End Sub

    ''' <summary>
    ''' Accepts a single identifier after trimming: a letter or underscore, followed by letters,
    ''' digits or underscores. Nothing, empty text, inner spaces, brackets, dots and punctuation all
    ''' fail. Example: ' LastUpdate' passes, while 'Host Name' and 'LastUpdate Desc' fail, so
    ''' direction words must come from the separate sort order argument.
    ''' </summary>
    Private Shared Function IsColumnName(ByVal Name As String) As Boolean
        Return Name IsNot Nothing AndAlso Regex.IsMatch(Name.Trim(), "^[A-Za-z_][A-Za-z0-9_]*$")
    End Function

    ''' <summary>
    ''' Shared styling for the statistics bar series: labels hidden, a gradient fill from the series
    ''' color to a fixed second color, and gray borders. Callers apply it before adding points.
    ''' </summary>
    Private Sub SetAppearance(ByRef chrtSeries As ChartSeries)
        chrtSeries.ShowLabels = False
        chrtSeries.Appearance.SecondColor = Color.FromArgb(255, 229, 215)
        chrtSeries.Appearance.GradientFocus = 0.3
        chrtSeries.Appearance.FillStyle = Telerik.WebControls.FillStyle.Gradient
        chrtSeries.Appearance.BorderColor = Color.DimGray
        chrtSeries.LabelAppearance.TextColor = Color.Black
        chrtSeries.LabelAppearance.Distance = 0
        chrtSeries.LabelAppearance.Alignment = System.Drawing.ContentAlignment.TopCenter
    End Sub

    ''' <summary>
    ''' Iterates the data and draws the chart
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="dSetData"></param>
    ''' <remarks></remarks>
    Private Sub DrawGraphProcesses(ByRef chart As RadChart, ByVal dSetData As DataSet)
        ' Draws the same page of rows the grid would show, labelling each bar with the process and
        ' host on two lines. The series name and Y label depend on ProcessFilter, so it must
        ' already be set in ViewState.
        chart.XAxis.Items.Clear()
        chart.ChartSeriesCollection(0).Clear()
        Dim dRow As DataRow
        Dim Count As Int16 = 0
        For Each dRow In dSetData.Tables(0).Rows
            Count = Count + 1
            chart.XAxis.AddItem(dRow("ProcessName").ToString & vbNewLine & dRow("HostName").ToString)
            chart.ChartSeriesCollection(0).AddItem(CDbl(dRow("Value")))
            If Count = ChartItemCount Then Exit For
        Next
        AddExtraXItems(chart, Count)
        If ViewState("ProcessFilter").ToString = "CPUUsage" Then
            chart.ChartSeriesCollection(0).Name = "CPU Usage"
            chart.YAxis.Label.Text = "CPU Usage"
        Else
            chart.ChartSeriesCollection(0).Name = "Memory Usage"
            chart.YAxis.Label.Text = "Memory Usage in MB"
        End If

    End Sub


    ''' <summary>
    ''' Add extra text to the XValue
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="index"></param>
    ''' <remarks></remarks>
    Private Sub AddExtraXItems(ByRef chart As RadChart, ByVal index As Int16)
        ' Pads the x-axis with empty labels when fewer than ChartItemCount points were drawn. The
        ' loop runs from index to ChartItemCount inclusive: with 4 points and a cap of 10 it adds
        ' 7 labels, giving 11 in all. With exactly 10 points nothing is added.
        If index < ChartItemCount Then
            Dim i As Int16 = 0
            For i = index To ChartItemCount
                chart.XAxis.AddItem("")
            Next
        End If
    End Sub
#End Region

#Region "Change layout between chart and grid"

    ''' <summary>
    ''' Show chart
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Protected Sub btnGraph_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' The button's CommandArgument names the panel and must match a Configurepanel case. The
        ' layout choice is stored in ApplicationConfiguration, which both Configurepanel and
        ' SetLayout read, and the panel's sort state is reset to no column, descending.
        Dim ID As String = DirectCast(sender, ImageButton).CommandArgument.ToString
        Select Case ID
            Case "Notification"
                ApplicationConfiguration.HomepageNotificationLayout = ApplicationConfiguration.DesignTemplate.Chart
            Case "Statistics"
                ApplicationConfiguration.HomepageStatisticsLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("StatisticsSortColumn") = ""
                ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Desc
            Case "Software"
                ApplicationConfiguration.HomepageSoftwareLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("SoftwareSortColumn") = ""
                ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Desc
            Case "Plugins"
                ApplicationConfiguration.HomepagePluginsLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("PluginsSortColumn") = ""
                ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Desc
            Case "Services"
                ApplicationConfiguration.HomepageServicesLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("ServicesSortColumn") = ""
                ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Desc
            Case "Hardware"
                ApplicationConfiguration.HomepageHardwareLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("HardwareSortColumn") = ""
                ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Desc
            Case "Process"
                ApplicationConfiguration.HomepageProcessesLayout = ApplicationConfiguration.DesignTemplate.Chart
                ViewState("ProcessSortColumn") = ""
                ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Desc
        End Select
        ' Every panel except Notification is reloaded in descending order; Notification uses the
        ' default ascending order. SetLayout runs last to swap the visible control.
        If ID <> "Notification" Then
            Configurepanel(ID, , clsBasePage.SortOrder.Desc)
        Else
            Configurepanel(ID)
        End If

        SetLayout()

    End Sub

    ''' <summary>
    ''' Show grid
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnGrid_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Mirror of btnGraph_Click: it switches the named panel back to grid mode and resets its
        ' sort state the same way.
        Dim ID As String = DirectCast(sender, ImageButton).CommandArgument.ToString
        Select Case ID
            Case "Notification"
                ApplicationConfiguration.HomepageNotificationLayout = ApplicationConfiguration.DesignTemplate.Grid
            Case "Statistics"
                ApplicationConfiguration.HomepageStatisticsLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("StatisticsSortColumn") = ""
                ViewState("StatisticsSortOrder") = clsBasePage.SortOrder.Desc
            Case "Software"
                ApplicationConfiguration.HomepageSoftwareLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("SoftwareSortColumn") = ""
                ViewState("SoftwareSortOrder") = clsBasePage.SortOrder.Desc
            Case "Plugins"
                ApplicationConfiguration.HomepagePluginsLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("PluginsSortColumn") = ""
                ViewState("PluginsSortOrder") = clsBasePage.SortOrder.Desc
            Case "Services"
                ApplicationConfiguration.HomepageServicesLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("ServicesSortColumn") = ""
                ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Desc
            Case "Hardware"
                ApplicationConfiguration.HomepageHardwareLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("HardwareSortColumn") = ""
                ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Desc
            Case "Process"
                ApplicationConfiguration.HomepageProcessesLayout = ApplicationConfiguration.DesignTemplate.Grid
                ViewState("ProcessSortColumn") = ""
                ViewState("ProcessSortOrder") = clsBasePage.SortOrder.Desc
        End Select
        If ID <> "Notification" Then
            Configurepanel(ID, , clsBasePage.SortOrder.Desc)
        Else
            Configurepanel(ID)
        End If
        SetLayout()

    End Sub

    ''' <summary>
    ''' The client sends the resolution as lines of text. CR LF is reduced to LF before splitting,
    ''' so either line ending works. Index 1 is the width and index 2 the height: a three-line
    ''' argument whose second line is 1280 and third is 1024 gives width 1280 and height 1024.
    ''' </summary>
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)
        'Redraw the webpage as per new dimensions'
        Dim ScreenSize As String() = e.Argument.Replace(vbCrLf, vbLf).Split(vbLf)
        Dim ScreenWidth As Int16
        Dim ScreenHeight As Int16

        ' The array must be stored before SetLayout runs, because SetLayout reads the size from
        ' Session, not from these locals; the stored copy also serves later postbacks.
        Session("ScreenResolution") = ScreenSize
        ScreenWidth = ScreenSize(1)
        ScreenHeight = ScreenSize(2)
        SetLayout()
        ' Every panel is loaded here rather than in Page_Load. The filters are written to
        ' ViewState just before the Process and Statistics panels because Configurepanel reads
        ' them; moving those writes after the calls would leave ProcessFilter unset when the
        ' process branch reads it.
        Configurepanel("Configure")

        Configurepanel("Plugins")

        Configurepanel("Hardware", , clsBasePage.SortOrder.Desc)
        Configurepanel("Software", , clsBasePage.SortOrder.Desc)
        Configurepanel("Notification")
        ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Desc
        Configurepanel("Services", , clsBasePage.SortOrder.Desc)

        ViewState("ProcessFilter") = "CPUUsage"
        Configurepanel("Process", , clsBasePage.SortOrder.Desc)

        ViewState("StatisticsFilter") = "CPU"
        Configurepanel("Statistics")
    End Sub
#End Region

#Region "Services Grid commands"
    ''' <summary>
    '''  Insert a record in the database for this service
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvServices_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs)
        ' Reads the clicked row's ID and HostName from the grid's data keys, so both must be
        ' declared as data keys of the services grid. It records a service action through
        ' ActionManager and then alerts the user; the grid is not rebound.
        If e.CommandName = "ServiceAction" Then
            Dim ID As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("ID").ToString
            Dim HostName As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("HostName").ToString
            Dim objData As New ActionManager
            objData.InsertServiceAction(ID, HostName)
            myAjaxManager.Alert("Record inserted successfully for this service")

        End If
    End Sub
#End Region


#Region "Process covered Grids Item Command "

    ''' <summary>
    ''' Insert a record in the database for this process
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvProcess_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs)
        ' Same as the services command, but it reads ProcessID and HostName from the process
        ' grid's data keys and records a process action.
        If e.CommandName = "ProcessAction" Then
            Dim ID As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("ProcessID").ToString
            Dim HostName As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("HostName").ToString
            Dim objData As New ActionManager
            objData.InsertProcessAction(ID, HostName)
            myAjaxManager.Alert("Record inserted successfully for this process")

        End If
    End Sub

#End Region

#Region "Configuration tab"
    Protected Sub tabConfigure_Click(ByVal sender As Object, ByVal e As Telerik.WebControls.TabStripEventArgs)
        ' The clicked tab's ID selects the BindTab case.
        BindTab(e.Tab.ID.ToString)

    End Sub
    Private Sub BindTab(ByVal tabID As String)
        Dim txtBox As TextBox
        Dim dSet As DataSet
        Dim datePick As RadDatePicker
        Dim objManager As clsPluginData
        Dim grid As RadGrid
        Dim Combo As RadComboBox
        ' Fills one configuration tab and records it in ConfigureTabID, which the gvAction paging
        ' and sorting handlers use to rebind it. An unknown tab ID binds nothing but is still
        ' recorded.
        Select Case tabID
            Case "tabGeneral"
                ' Loads the current settings into the General tab controls, the reverse of
                ' btnSave_Click. Combo boxes are set by index, so the item order in each combo
                ' must match the stored values.
                txtBox = DirectCast(RadDockConfigure.FindControl("txtCompanyName"), TextBox)
                txtBox.Text = CompanyName
                txtBox = DirectCast(RadDockConfigure.FindControl("txtPageSize"), TextBox)
                txtBox.Text = PageSize
                txtBox = DirectCast(RadDockConfigure.FindControl("txtHomepagePageSize"), TextBox)
                txtBox.Text = HomepagePageSize
                Combo = DirectCast(RadDockConfigure.FindControl("RadComboConfigure"), RadComboBox)
                Combo.SelectedIndex = LastRecords

                Combo = DirectCast(RadDockConfigure.FindControl("cmbLayOut"), RadComboBox)
                Combo.SelectedIndex = HomepageLayOut
                txtBox = DirectCast(RadDockConfigure.FindControl("txtServerName"), TextBox)
                txtBox.Text = ApplicationConfiguration.ServerName
                txtBox = DirectCast(RadDockConfigure.FindControl("txtDatabaseName"), TextBox)
                txtBox.Text = ApplicationConfiguration.DatabaseName
                txtBox = DirectCast(RadDockConfigure.FindControl("txtDBUsername"), TextBox)
                txtBox.Text = ApplicationConfiguration.DatabaseUserName
                txtBox = DirectCast(RadDockConfigure.FindControl("txtDBPassword"), TextBox)
                txtBox.Attributes.Add("value", ApplicationConfiguration.DatabasePassword)
                Combo = DirectCast(RadDockConfigure.FindControl("cmbAuthentication"), RadComboBox)
                Combo.SelectedIndex = ApplicationConfiguration.AuthMode


            Case "tabMaintenance"
                objManager = New clsPluginData
                ' Maintenance shows per-plugin totals from clsPluginData and resets the cutoff
                ' date picker to now; DeleteRecords reads that date later.
                dSet = objManager.GetPluginTotalCount
                If Not dSet Is Nothing Then
                    grid = DirectCast(RadDockConfigure.FindControl("gvMaintenanceGrid"), RadGrid)
                    grid.DataSource = dSet.Tables(0)
                    grid.DataBind()
                End If
                datePick = DirectCast(RadDockConfigure.FindControl("dtPicker1"), RadDatePicker)
                datePick.SelectedDate = Now

            Case "tabActions"
                Dim dSetData As DataSet
                ' Page index and sort state come from ViewState, and missing sort values default
                ' to no column and descending. On first use ActionGridCurrentPage is Nothing,
                ' which converts to page 0.
                Dim PageIndex As Int16 = ViewState("ActionGridCurrentPage")
                If ViewState("ActionSortColumn") Is Nothing Then
                    ViewState("ActionSortColumn") = ""
                End If
                If ViewState("ActionSortOrder") Is Nothing Then
                    ViewState("ActionSortOrder") = clsBasePage.SortOrder.Desc
                End If
                Dim objDAl As New ActionManager
                dSetData = objDAl.GetActionData("", ViewState("ActionSortColumn"), ViewState("ActionSortOrder"), ViewState("ActionGridCurrentPage"))
                If Not dSetData Is Nothing Then
                    Dim gvAction As RadGrid = DirectCast(RadDockConfigure.FindControl("gvAction"), RadGrid)
                    gvAction.DataSource = dSetData.Tables(0)
                    ' The second result table carries the total row count for the pager, as it
                    ' does for the homepage grids.
                    gvAction.MasterTableView.VirtualItemCount = CType(dSetData.Tables(1).Rows(0)("TotalRecords"), Integer)
                    gvAction.MasterTableView.CurrentPageIndex = PageIndex
                    gvAction.PageSize = HomepagePageSize
                    gvAction.DataBind()
                End If
        End Select
        ViewState("ConfigureTabID") = tabID
    End Sub

    ''' <summary>
    ''' Delete records from the database according to the configuration
    ''' </summary>
    ''' <param name="Type"></param>
    ''' <remarks></remarks>
    Protected Sub DeleteRecords(ByVal Type As String)
        Dim ListOfItemstoDelete As New ArrayList
        Dim datePick As RadDatePicker = DirectCast(RadDockConfigure.FindControl("dtPicker1"), RadDatePicker)
        Dim Days As Date = datePick.SelectedDate
        Dim itm As GridItem
        Dim name As String
        Dim GVMaintenance As RadGrid = DirectCast(RadDockConfigure.FindControl("gvMaintenanceGrid"), RadGrid)
        ' Only Item and AlternatingItem rows are data rows; header, footer and other item types
        ' have no checkbox or data key and are skipped.
        For Each itm In GVMaintenance.MasterTableView.Items
            If itm.ItemType = GridItemType.AlternatingItem Or itm.ItemType = GridItemType.Item Then
                Dim chk As CheckBox = DirectCast(itm.FindControl("chkDelete"), CheckBox)
                If chk.Checked Then
                    name = CType(itm.OwnerTableView.DataKeyValues(itm.ItemIndex), Hashtable).Item("CheckName").ToString
                    ListOfItemstoDelete.Add(name)
                End If
            End If
        Next
        ' With at least one checked row, the CheckName list and the picker's date go to
        ' DeletePluginData, and the maintenance tab is rebound so its counts reflect the deletion.
        ' With nothing checked, no data call is made and the user is asked to select a check name.
        If ListOfItemstoDelete.Count > 0 Then
            Dim objplugin As New clsPluginData()
            objplugin.DeletePluginData(ListOfItemstoDelete, Days)
            BindTab("tabMaintenance")
            myAjaxManager.Alert("Records deleted successfully")
        Else
            myAjaxManager.Alert("Please select checkName to delete it's record")
        End If
    End Sub
    ''' <summary>
    ''' Delete plugin data according to the configuration
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnDelete_Click(ByVal Sender As Object, ByVal e As EventArgs)
        ' The delete button always passes 'Plugin' as the type.
        DeleteRecords("Plugin")
    End Sub
#End Region
#End Region
End Class
