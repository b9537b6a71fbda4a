' Builds a client-monitoring page. On first load it fills the client tree. Without a HostName
' query value it shows a grid with one row per host and one column per plugin listed in
' Plugins.xml; with one, it opens that host's detail view. Tree selections arrive as
' newline-separated Ajax arguments and pass through BindClientData, which fills the general labels
' and charts; tab clicks, paging and sorting all go through BindTab, which asks GetData for a SQL
' batch and binds the matching grid. The chosen host, each tab's page index, sort column and sort
' order, and the last unpaged query used by Excel export are all kept in ViewState and shared by
' these handlers.
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' The page inherits from clsBasePage, whose SortOrder enum is used for every per-tab sort state
''' kept in ViewState.
''' </summary>
Public Class Clients
 Inherits clsBasePage


#Region "Global Variables and Objects"

 ''' <summary>
 ''' Shared data-access object used by GetData and the two export handlers. DisplayClientDetail
 ''' declares its own local instance with the same name, which hides this field inside that method.
 ''' </summary>
 Dim oDB As New clsDBTransaction

#End Region

#Region "Procedures and Functions for Page"

#Region "Page Event"

 ''' <summary>
 ''' All setup runs only on the first request. Later postbacks rely on ViewState and the event
 ''' handlers below, so nothing here is repeated when a grid pages or sorts.
 ''' </summary>
 Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
  If Not Page.IsPostBack Then
   Dim oMenu As New Menu2

   ' The tree control is reached through the first child of the panel item whose text is Clients.
   ' If the panel bar's layout changes so that item or child is missing, this lookup fails before
   ' anything else is bound.
   oMenu.Load("Clients", CType(RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), Telerik.WebControls.RadTreeView), "Clients")

   ' With no HostName in the query string, the overview grid is shown. Otherwise a tree selection
   ' is simulated by building the same three-part array that AjaxManager1_AjaxRequest produces,
   ' using an empty display name.
   Dim HostName As String = Request.QueryString("HostName")
   If HostName Is Nothing Then
    DisplayClientDetail()
   Else
    ' EventArgs(2) declares indexes 0 to 2: the source name that BindClientData switches on, the
    ' display name shown in the label, and the host name.
    Dim EventArgs(2) As String
    EventArgs(0) = "tvClients"
    EventArgs(1) = ""
    EventArgs(2) = HostName
    BindClientData(EventArgs)
    ' When the page opens directly on a host, the bottom pane starts expanded and a client-side
    ' resize hook is attached so the detail pane is shown at once.
    BottomPane.InitiallyCollapsed = False
    RadSplitter2.OnClientResized = "ExpandDetailPane();"
   End If
   ' Restores the notification filter selection from LastRecords. Its index is what
   ' FilterCondition later turns into the cutoff date for the Notification tab.
   ddlNotificationFilter.SelectedIndex = Convert.ToInt16(LastRecords)
  End If
 End Sub

 ''' <summary>
 ''' Receives tree selections from the client. The argument is text with one value per line, in the
 ''' same order Page_Load builds by hand: source name, display name, host name.
 ''' </summary>
 Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)
  ' CRLF is normalised to LF before splitting so a Windows line break does not leave a carriage
  ' return on the end of each value. For example, "tvClients", CR LF, "GroupA", CR LF, "HOST1"
  ' becomes the array {"tvClients", "GroupA", "HOST1"}.
  Dim eventArguments As String = e.Argument.Replace(vbCrLf, vbLf)
  Dim EventArgs() As String = eventArguments.Split(vbLf)

  BindClientData(EventArgs)
 End Sub
 ''' <summary>
 ''' Builds the overview grid in memory. It creates two fixed columns, GroupName and HostName, then
 ''' one column per plugin from Plugins.xml. Each host gets one row, and each plugin cell holds that
 ''' host's last result or the '-' default when no result is matched.
 ''' </summary>
 Protected Sub DisplayClientDetail()
  Dim xmlDS As New DataSet()
  xmlDS.ReadXml(Server.MapPath("~/App_Data/Plugins.xml"))

  Dim dt As New DataTable()
  Dim newColumn As DataColumn
  Dim drGroup, drClient As DataRow


  newColumn = New DataColumn()
  newColumn.ColumnName = "GroupName"
  newColumn.DataType = GetType(System.String)
  dt.Columns.Add(newColumn)

  newColumn = New DataColumn()
  newColumn.ColumnName = "HostName"
  newColumn.DataType = GetType(System.String)
  dt.Columns.Add(newColumn)

  ' Only XML rows with a non-empty Node_Id_0 become columns. The word Check is removed from the
  ' plugin text, so an entry like CheckDisk yields a column named Disk. Two entries that reduce to
  ' the same name would make Columns.Add throw a DuplicateNameException.
  For Each drClient In xmlDS.Tables(0).Rows()
   If drClient("Node_Id_0").ToString() <> "" Then
    newColumn = New DataColumn()
    newColumn.ColumnName = drClient("Text").ToString().Replace("Check", "")
    newColumn.DataType = GetType(System.String)
    ' The '-' default is what a cell shows when no enabled result was found.
    ' gvClientDetails_ItemDataBound only swaps codes 0 to 3 for icons and leaves this text as it
    ' is.
    newColumn.DefaultValue = "-"
    dt.Columns.Add(newColumn)
   End If
  Next
  ' The XML DataSet is discarded and replaced so the same variable can receive the database
  ' result.
  xmlDS = Nothing
  xmlDS = New DataSet

  Dim newRow As DataRow
  Dim Query As New System.Text.StringBuilder()
  ' The batch returns two tables. Table 0 pairs hosts with results for plugins whose ClientConfig
  ' rows have CheckEnabled set to True. Table 1 lists the distinct host and group pairs that
  ' decide which rows the grid gets. The inner join tests LastCheckInfo.PluginName, so a host with
  ' no matching LastCheckInfo row is absent from table 0, and its cells keep the '-' default.
  Query.Append(" Select ConfigGroup.HostName,ConfigGroup.GroupName,LastCheckInfo.PluginName,LastCheckInfo.Result")
  Query.Append(" From ConfigGroup")
  Query.Append(" Left Outer Join LastCheckInfo")
  Query.Append(" On LastCheckInfo.Hostname=ConfigGroup.HostName")
  Query.Append(" Inner Join ClientConfig ")
  Query.Append(" On (Convert(Varchar(128),ClientConfig.HostName)=ConfigGroup.HostName ")
  Query.Append(" And (Convert(Varchar(128),ClientConfig.PlugName)=LastCheckInfo.PluginName ")
  Query.Append(" And (Convert(Varchar(15),ClientConfig.Parameter)='CheckEnabled') And (Convert(Varchar(4),ClientConfig.Value)='True'))) ")
  Query.Append(" Order By ConfigGroup.GroupName ")
  Query.Append(" ; Select Distinct HostName, GroupName From ConfigGroup Order By GroupName")

  Dim oDB As New clsDBTransaction
  ' Results are read by position, Tables(0) for results and Tables(1) for hosts, not by the base
  ' name passed here.
  xmlDS = oDB.GetData(Query.ToString(), "Table")
  If xmlDS IsNot Nothing Then
   ' Nested loops compare every result with every host, so the work grows as hosts times results.
   ' Each result for the current host is copied into the column named after its plugin, with Check
   ' stripped as when the columns were made.
   For Each drGroup In xmlDS.Tables(1).Rows()
    newRow = dt.NewRow()
    newRow("GroupName") = drGroup("GroupName")
    newRow("HostName") = drGroup("HostName")
    For Each drClient In xmlDS.Tables(0).Rows()

     If drClient("HostName") = drGroup("HostName") Then
      ' IndexOf returns -1 when no column has that name. Results for plugins that are not in
      ' Plugins.xml are therefore skipped instead of raising a missing-column error.
      If dt.Columns.IndexOf(drClient("PluginName").ToString().Replace("Check", "")) > 0 Then
       newRow(drClient("PluginName").ToString().Replace("Check", "")) = drClient("Result")
      End If
     End If
    Next
    dt.Rows.Add(newRow)
   Next

   gvClientDetails.DataSource = dt
   gvClientDetails.DataBind()
  Else
   ' When GetData returns Nothing, the grid is bound to no data, so it renders empty instead of
   ' showing rows from an earlier bind.
   gvClientDetails.DataSource = Nothing
   gvClientDetails.DataBind()
  End If
 End Sub

 ''' <summary>
 ''' Replaces numeric result codes in the overview grid with status icons, starting at cell 2. Cells
 ''' 0 and 1 hold GroupName and HostName, as DisplayClientDetail puts them first. Codes 0 and 3 both
 ''' map to the recovered icon, 1 to the warning icon and 2 to the critical icon. Any other cell
 ''' text, such as '-', gets no icon.
 ''' </summary>
 Protected Sub gvClientDetails_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvClientDetails.ItemDataBound
  If e.Item.ItemType = Telerik.WebControls.GridItemType.AlternatingItem Or e.Item.ItemType = Telerik.WebControls.GridItemType.Item Then
   Dim imgResult As System.Web.UI.HtmlControls.HtmlImage

   For i As Integer = 2 To CType(e.Item, TableRow).Cells.Count - 1
    imgResult = New System.Web.UI.HtmlControls.HtmlImage
    imgResult.Align = "Centre"
    Dim strValue As String = CType(e.Item, TableRow).Cells(i).Text
    Select Case strValue
     Case "0"
      imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
      CType(e.Item, TableRow).Cells(i).Controls.Add(imgResult)
      CType(e.Item, TableRow).Cells(i).HorizontalAlign = HorizontalAlign.Center
     Case "1"
      imgResult.Src = "~/App_Themes/Theme1/Images/Warning.gif"
      CType(e.Item, TableRow).Cells(i).Controls.Add(imgResult)
      CType(e.Item, TableRow).Cells(i).HorizontalAlign = HorizontalAlign.Center
     Case "2"
      imgResult.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
      CType(e.Item, TableRow).Cells(i).Controls.Add(imgResult)
      CType(e.Item, TableRow).Cells(i).HorizontalAlign = HorizontalAlign.Center
     Case "3"
      imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
      CType(e.Item, TableRow).Cells(i).Controls.Add(imgResult)
      CType(e.Item, TableRow).Cells(i).HorizontalAlign = HorizontalAlign.Center
    End Select
   Next
  End If
 End Sub

 ''' <summary>
 ''' Acts only when the first element is tvClients; any other source name changes nothing except the
 ''' copy of the array saved in ViewState. The trimmed host name is stored in ViewState because
 ''' every tab, paging, sorting and action handler reads the host from there, so a host must be
 ''' chosen here before those handlers can target one.
 ''' </summary>
 Private Sub BindClientData(ByVal EventArgs() As String)
  ViewState("EventArgs") = EventArgs


  Dim HostName As String
  Select Case EventArgs(0).ToString()
   Case "tvClients"
    HostName = EventArgs(2).Trim().ToString()
    ViewState("HostName") = HostName
    ' The display name and host are HTML-encoded because the label writes its text into the page
    ' as markup.
    lblName.Text = "Clients [" & HttpUtility.HtmlEncode(EventArgs(1).ToString()) & "] [" & HttpUtility.HtmlEncode(HostName) & "]"
    BindGeneralInfo(HostName)
    BindTab("tabGeneral", HostName)
    ' Switches from the overview grid to the single-host panel. It also resets the tab strip and
    ' multipage to the first tab so they match the General data just bound.
    pnlClientDetailGrid.Visible = False
    pnlClientGeneralInformation.Visible = True

    tabClientInfo.SelectedIndex = 0
    multiPageClientInfo.SelectedIndex = 0

  End Select
 End Sub
 ''' <summary>
 ''' Fills the General tab from a Client object built for the host. The OS label adds the serial
 ''' number in brackets on a second line only when the serial is not empty. The values are encoded
 ''' before being joined with a literal &lt;br/&gt;, so the break stays markup and the values stay
 ''' text.
 ''' </summary>
 Private Sub BindGeneralInfo(ByVal HostName As String)
  Dim oClient As Client = New Client(HostName)

  lblHostName.Text = oClient.HostName

  If oClient.OSSerialNo = "" Then
   lblOS.Text = HttpUtility.HtmlEncode(oClient.OSName)
  Else
   lblOS.Text = HttpUtility.HtmlEncode(oClient.OSName) & "<br/>[" & HttpUtility.HtmlEncode(oClient.OSSerialNo) & "]"
  End If

  lblHMServiceStartTime.Text = oClient.HMServiceStartTime

  txtWorkGroup.Text = oClient.WorkGroup
  lblClientVersion.Text = oClient.HMClientversion
  txtClientLocation.Text = oClient.Location

  oClient = Nothing
 End Sub

 ''' <summary>
 ''' Central binder for every tab. Each grid case reads its page index from ViewState and gets a
 ''' DataSet from GetData, whose table 0 is the current page and table 1 a single TotalRecords row.
 ''' It sets VirtualItemCount from that count, so the pager offers every page while only one page is
 ''' fetched. General draws charts instead, and LogBook goes to BorderDiary with its own sort
 ''' handling. SetVisibility runs after every case.
 ''' </summary>
 Private Sub BindTab(ByVal tabID As String, ByVal HostName As String)
  Dim PageNumber As Integer = 0
  Select Case tabID
   Case "tabGeneral"
    Dim dSet As DataSet = GetData(tabID, HostName)
    DrawChart(dSet)
   Case "tabPlugin"
    ' CType of a missing ViewState entry yields 0, so the first visit to a tab starts on page
    ' index 0.
    PageNumber = CType(ViewState("PluginCurrentPage"), Integer)
    Dim dSet As DataSet = GetData(tabID, HostName)
    gvPlugin.DataSource = dSet

    ' When GetData returns Nothing, VirtualItemCount keeps whatever value it had before, and the
    ' grid is bound to no data.
    If Not (dSet Is Nothing) Then
     gvPlugin.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    ' Page index and size are set before DataBind so the pager matches the rows GetData already
    ' fetched. PageSize here is the same value GetData used to work out how many rows to skip, so
    ' the two must stay in step.
    gvPlugin.MasterTableView.CurrentPageIndex = PageNumber
    gvPlugin.PageSize = PageSize
    gvPlugin.DataBind()
   Case "tabSoftware"

    PageNumber = CType(ViewState("SoftwareCurrentPage"), Integer)
    Dim dSet As DataSet = GetData(tabID, HostName)
    gvSoftware.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvSoftware.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvSoftware.MasterTableView.CurrentPageIndex = PageNumber
    gvSoftware.PageSize = PageSize
    gvSoftware.DataBind()
   Case "tabHardware"

    PageNumber = CType(ViewState("HardwareCurrentPage"), Integer)
    Dim dSet As DataSet = GetData(tabID, HostName)
    gvHardware.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvHardware.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvHardware.MasterTableView.CurrentPageIndex = PageNumber
    gvHardware.PageSize = PageSize
    gvHardware.DataBind()
   Case "tabProcesses"

    PageNumber = CType(ViewState("ProcessesCurrentPage"), Integer)
    Dim dSet As DataSet = GetData(tabID, HostName)
    gvProcesses.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvProcesses.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvProcesses.MasterTableView.CurrentPageIndex = PageNumber
    gvProcesses.PageSize = PageSize
    gvProcesses.DataBind()
   Case "tabServices"
    PageNumber = CType(ViewState("ServicesCurrentPage"), Integer)
    Dim dSet As DataSet = GetData(tabID, HostName)
    gvServices.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvServices.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvServices.MasterTableView.CurrentPageIndex = PageNumber
    gvServices.PageSize = PageSize
    gvServices.DataBind()
   Case "tabNotification"

    ' The cutoff date is computed from the filter dropdown and saved to ViewState before GetData
    ' runs, because GetData reads it from there for the @CheckDate parameter.
    Dim CheckDate As DateTime = FilterCondition(ddlNotificationFilter.SelectedIndex)
    ViewState("CheckDate") = CheckDate
    PageNumber = CType(ViewState("NotificationCurrentPage"), Integer)

    Dim dSet As DataSet = GetData(tabID, HostName)
    gvNotification.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvNotification.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvNotification.MasterTableView.CurrentPageIndex = PageNumber
    gvNotification.PageSize = PageSize
    gvNotification.DataBind()

   Case "tabLogBook"
    PageNumber = CType(ViewState("LogBookCurrentPage"), Integer)
    Dim strSortField As String = CType(ViewState("LogBookSortColumn"), String)
    Dim eOrderType As clsBasePage.SortOrder
    ' A missing LogBook order defaults to descending and is saved, so the next header click on the
    ' same column toggles it to ascending. A saved order is converted to text and parsed back;
    ' Enum.Parse accepts the numeric text that this conversion produces.
    If ViewState("LogBookSortOrder") Is Nothing Then
     ViewState("LogBookSortOrder") = clsBasePage.SortOrder.Desc
     eOrderType = clsBasePage.SortOrder.Desc
    Else
     eOrderType = [Enum].Parse(GetType(clsBasePage.SortOrder), CType(ViewState("LogBookSortOrder"), String))
    End If




    ' LogBook paging and sorting are done by BorderDiary, which gets the page index and size
    ' directly. Descending is passed as the text ' DESC ' and ascending as an empty string. Its
    ' result follows the same two-table shape, with TotalRecords in table 1.
    Dim dSet As DataSet = BorderDiary.SelectAllByHostName(HostName, strSortField, IIf(eOrderType = clsBasePage.SortOrder.Desc, " DESC ", ""), PageNumber, PageSize)
    gvLogBook.DataSource = dSet

    If Not (dSet Is Nothing) Then
     gvLogBook.MasterTableView.VirtualItemCount = CType(dSet.Tables(1).Rows(0).Item("TotalRecords"), Integer)
    End If
    gvLogBook.MasterTableView.CurrentPageIndex = PageNumber
    gvLogBook.PageSize = PageSize
    gvLogBook.DataBind()


  End Select
  ' Runs for every tab ID, so the filter and export controls always match the tab just bound.
  SetVisibility(tabID)
 End Sub
 ''' <summary>
 ''' Returns the data for one tab by building SQL text. Each paged tab sends a batch of two
 ''' statements: the requested page, then a Count(*) over the whole result, which BindTab reads from
 ''' table 1. Sort column, sort order and page index come from ViewState keys prefixed with the tab
 ''' name, and each tab has a default column when none is saved. An unrecognised tab ID returns
 ''' Nothing.
 ''' </summary>
 Private Function GetData(ByVal tabID As String, ByVal HostName As String) As DataSet
  Dim dSet As DataSet = Nothing

  ' Quotes in the host name are doubled so that it stays a SQL string literal
  HostName = Replace(HostName, "'", "''")

  'Query String for R/C
  Dim Query As String = ""
  Dim SortExpression, SortColumn As String
  Dim eOrderType As clsBasePage.SortOrder
  SortExpression = ""
  SortColumn = ""
  ' Ascending is the starting order. Any case that leaves SortExpression empty produces an ORDER
  ' BY with no direction, which sorts ascending.
  eOrderType = clsBasePage.SortOrder.Asc
  Dim Order, UniqueColumns, QueryString, SQLQuery As String
  Order = ""
  Dim intTopItem As Integer = 0
  Dim intCrntPageIndex As Int16 = 0
  SQLQuery = ""
  Dim CheckDate As DateTime
  Select Case tabID
   Case "tabGeneral"

    ' General returns four tables in this order: RAM total with current and medium utilisation
    ' (0), medium CPU usage (1), medium network traffic (2), and per-drive total and free space
    ' (3). The chart methods read them by these positions, so the order of statements must not
    ' change. Each derived table plus Distinct turns separate ValueType rows into one row per host
    ' and ID.
    Query = " Select Distinct HostName, " & _
    " (Select isNULL(Value,0) from  UtilizationInfo a" & _
    " Where a.ID = org.ID and a.HostName = org.HostName" & _
    " " & _
    " And a.ValueType='TotalRAM') As Total, " & _
    " (Select isNULL(Value,0) from  UtilizationInfo b" & _
    " Where b.ID = org.ID and b.HostName = org.HostName" & _
    " " & _
    " And b.ValueType='CurrentRAMUtilization') As CurrentRAMUtilization, " & _
    " (Select isNULL(Value,0) from  UtilizationInfo c" & _
    " Where c.ID = org.ID and c.HostName = org.HostName" & _
    " " & _
    " And c.ValueType='MediumRAMUtilization') As MediumRAMUtilization " & _
    " From (Select HostName,ValueType,Value,ID From UtilizationInfo " & _
    " Where (ValueType='TotalRAM' OR ValueType='CurrentRAMUtilization' OR ValueType='MediumRAMUtilization') " & _
    " AND (Convert(varchar(64),HostName)='" & HostName & "' )) org "

    ' Statements are joined with semicolons. The tab characters after them are only whitespace in
    ' the SQL text.
    Query &= " ;     Select HostName,Value As [CPUUsage] From UtilizationInfo Where ValueType='CPUMediumUtilization' " & _
             " AND Convert(varchar(64),HostName)='" & HostName & "' "

    Query &= ";" & vbTab & vbTab & "Select HostName,Value As [NetworkTraffic] From UtilizationInfo Where ValueType='MediumNetworkTraffic' " & _
             " AND Convert(varchar(64),HostName)='" & HostName & "' "

    ' ID is kept in the disk query so each drive yields its own row. DrawChartDisk draws one chart
    ' for each of these rows.
    Query &= ";" & vbTab & "Select Distinct HostName,ID, " & _
             " (Select isNULL(Value,0) from  UtilizationInfo a" & _
             " Where a.ID = org.ID and a.HostName = org.HostName" & _
             " " & _
             " And a.ValueType='TotalHD') As TotalHD, " & _
             " (Select isNULL(Value,0) from  UtilizationInfo a" & _
             " Where a.ID = org.ID and a.HostName = org.HostName" & _
             " " & _
             " And a.ValueType='HDFreeSpace') As HDFreeSpace " & _
             " From (Select HostName,ValueType,Value,ID From UtilizationInfo" & _
             " Where (ValueType='HDFreeSpace' OR ValueType='TotalHD') " & _
             " AND (Convert(varchar(64),HostName)='" & HostName & "' )) org "

    dSet = oDB.GetData(Query, "ClientInfo")
   Case "tabPlugin"
    SortColumn = CType(ViewState("PluginSortColumn"), String)
    ' A missing ViewState entry converts to 0 here, so the Nothing test below is what turns an
    ' unset order into descending.
    eOrderType = CType(ViewState("PluginSortOrder"), Integer)
    If ViewState("PluginSortOrder") Is Nothing Then ' No sort order Default Desc
     eOrderType = clsBasePage.SortOrder.Desc
    End If
    If SortColumn = "" Then
     SortColumn = " LastCheck"
    End If
    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    ElseIf ViewState("PluginSortOrder") Is Nothing Then
     SortExpression = " Desc "
    End If
    ' With no saved state, Order becomes ' LastCheck Desc '. After a first header click on Result,
    ' SortCommand saves Result with Asc, so Order becomes 'Result' with no suffix.
    Order = SortColumn & SortExpression

    intCrntPageIndex = CType(ViewState("PluginCurrentPage"), Int16)

    ' Page index times page size gives the number of rows to skip. With PageSize 10 and page index
    ' 2, intTopItem is 20.
    intTopItem = intCrntPageIndex * PageSize

    ' The plugin list joins two kinds of row with UNION. First come all Check-prefixed plugins
    ' configured for the host, with three self-joins on ClientConfig that turn the CheckEnabled,
    ' NotifyEnabled and CheckSeconds parameters into columns. Then come fixed rows for the five
    ' AssetMgmt sub-checks, each taking CheckEnabled from its own *Check parameter, CheckSeconds
    ' from the matching *CheckSeconds parameter, and the literal 'False' for NotifyEnabled. UNION
    ' also removes duplicate rows.
    Query = "Select Distinct " & _
          "(Convert(Varchar(128),ClientConfig.HostName))HostName, " & _
          "(Convert(Varchar(128),ClientConfig.PlugName))PluginName, " & _
          "LastCheckInfo.Result," & _
          "LastCheckInfo.LastCheck, " & _
          "(Convert(Varchar(128),ClientConfigCheckEnable.Value))CheckEnabled, " & _
          " (Convert(Varchar(128),ClientConfigNotifyEnabled.Value))NotifyEnabled, " & _
          "(Convert(Varchar(128),ClientConfigCheckSeconds.Value))CheckSeconds " & _
          "From ClientConfig " & _
          "Left Outer Join LastCheckInfo " & _
          "On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          "  And (Convert(Varchar(128),LastCheckInfo.PluginName))=(Convert(Varchar(128),ClientConfig.PlugName))" & _
          " Left Outer Join ClientConfig ClientConfigCheckEnable On (Convert(Varchar(128),ClientConfigCheckEnable.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),ClientConfigCheckEnable.PlugName))=(Convert(Varchar(128),ClientConfig.PlugName))" & _
          " And (Convert(Varchar(128),ClientConfigCheckEnable.Parameter))='CheckEnabled'" & _
          " Left Outer Join ClientConfig ClientConfigNotifyEnabled On (Convert(Varchar(128),ClientConfigNotifyEnabled.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),ClientConfigNotifyEnabled.PlugName))=(Convert(Varchar(128),ClientConfig.PlugName))" & _
          " And (Convert(Varchar(128),ClientConfigNotifyEnabled.Parameter))='NotifyEnabled'" & _
          " Left Outer Join ClientConfig ClientConfigCheckSeconds On (Convert(Varchar(128),ClientConfigCheckSeconds.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),ClientConfigCheckSeconds.PlugName))=(Convert(Varchar(128),ClientConfig.PlugName))" & _
          " And (Convert(Varchar(128),ClientConfigCheckSeconds.Parameter))='CheckSeconds'" & _
          " Where (Convert(Varchar(128),ClientConfig.HostName))='" & HostName & "'" & _
          "And ClientConfig.PlugName Like 'Check%'" & _
          " Union" & _
          " Select" & _
          " (Convert(Varchar(128),ClientConfig.HostName))HostName," & _
          " 'AssetMgmt.Software' As PluginName," & _
          " LastCheckInfo.Result,LastCheckInfo.LastCheck," & _
          " (Convert(Varchar(128),ClientConfig.Value))CheckEnabled," & _
          " 'False' As NotifyEnabled," & _
          " (Select (Convert(Varchar(128),tmptable.Value)) From ClientConfig tmptable" & _
          " Where Convert(Varchar(128),tmptable.Hostname)=Convert(Varchar(128),ClientConfig.Hostname)" & _
          " And (Convert(Varchar(128),tmptable.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),tmptable.Parameter))='SoftwareCheckSeconds')" & _
          " As CheckSeconds" & _
          " From ClientConfig" & _
          " Left Outer Join LastCheckInfo" & _
          " On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),LastCheckInfo.PluginName))='AssetMgmt.Software'" & _
          " Where Convert(Varchar(128),ClientConfig.Hostname)='" & HostName & "'" & _
          "And (Convert(Varchar(128),ClientConfig.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),ClientConfig.Parameter))='SoftwareCheck'" & _
          " Union " & _
          " Select" & _
          " (Convert(Varchar(128),ClientConfig.HostName))HostName," & _
          " 'AssetMgmt.Hardware' As PluginName," & _
          " LastCheckInfo.Result,LastCheckInfo.LastCheck," & _
          " (Convert(Varchar(128),ClientConfig.Value))CheckEnabled," & _
          " 'False' As NotifyEnabled," & _
          " (Select (Convert(Varchar(128),tmptable.Value)) From ClientConfig tmptable" & _
          " Where Convert(Varchar(128),tmptable.Hostname)=Convert(Varchar(128),ClientConfig.Hostname)" & _
          " And (Convert(Varchar(128),tmptable.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),tmptable.Parameter))='HardwareCheckSeconds')" & _
          " As CheckSeconds" & _
          " From ClientConfig" & _
          " Left Outer Join LastCheckInfo" & _
          " On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),LastCheckInfo.PluginName))='AssetMgmt.Hardware'" & _
          " Where Convert(Varchar(128),ClientConfig.Hostname)='" & HostName & "'" & _
          "And (Convert(Varchar(128),ClientConfig.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),ClientConfig.Parameter))='HardwareCheck'" & _
          " Union " & _
          " Select" & _
          " (Convert(Varchar(128),ClientConfig.HostName))HostName," & _
          " 'AssetMgmt.Processes' As PluginName," & _
          " LastCheckInfo.Result,LastCheckInfo.LastCheck," & _
          " (Convert(Varchar(128),ClientConfig.Value))CheckEnabled," & _
          " 'False' As NotifyEnabled," & _
          " (Select (Convert(Varchar(128),tmptable.Value)) From ClientConfig tmptable" & _
          " Where Convert(Varchar(128),tmptable.Hostname)=Convert(Varchar(128),ClientConfig.Hostname)" & _
          " And (Convert(Varchar(128),tmptable.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),tmptable.Parameter))='ProcessesCheckSeconds')" & _
          " As CheckSeconds" & _
          " From ClientConfig" & _
          " Left Outer Join LastCheckInfo" & _
          " On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),LastCheckInfo.PluginName))='AssetMgmt.Processes'" & _
          " Where Convert(Varchar(128),ClientConfig.Hostname)='" & HostName & "'" & _
          "And (Convert(Varchar(128),ClientConfig.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),ClientConfig.Parameter))='ProcessesCheck'" & _
          " Union " & _
          " Select" & _
          " (Convert(Varchar(128),ClientConfig.HostName))HostName," & _
          " 'AssetMgmt.Services' As PluginName," & _
          " LastCheckInfo.Result,LastCheckInfo.LastCheck," & _
          " (Convert(Varchar(128),ClientConfig.Value))CheckEnabled," & _
          " 'False' As NotifyEnabled," & _
          " (Select (Convert(Varchar(128),tmptable.Value)) From ClientConfig tmptable" & _
          " Where Convert(Varchar(128),tmptable.Hostname)=Convert(Varchar(128),ClientConfig.Hostname)" & _
          " And (Convert(Varchar(128),tmptable.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),tmptable.Parameter))='ServicesCheckSeconds')" & _
          " As CheckSeconds" & _
          " From ClientConfig" & _
          " Left Outer Join LastCheckInfo" & _
          " On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),LastCheckInfo.PluginName))='AssetMgmt.Services'" & _
          " Where Convert(Varchar(128),ClientConfig.Hostname)='" & HostName & "'" _
          & "And (Convert(Varchar(128),ClientConfig.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),ClientConfig.Parameter))='ServicesCheck'" & _
          " Union " & _
          " Select" & _
          " (Convert(Varchar(128),ClientConfig.HostName))HostName," & _
          " 'AssetMgmt.MediumValue' As PluginName," & _
          " LastCheckInfo.Result,LastCheckInfo.LastCheck," & _
          " (Convert(Varchar(128),ClientConfig.Value))CheckEnabled," & _
          " 'False' As NotifyEnabled," & _
          " (Select (Convert(Varchar(128),tmptable.Value)) From ClientConfig tmptable" & _
          " Where Convert(Varchar(128),tmptable.Hostname)=Convert(Varchar(128),ClientConfig.Hostname)" & _
          " And (Convert(Varchar(128),tmptable.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),tmptable.Parameter))='MediumValueCheckSeconds')" & _
          " As CheckSeconds " & _
          " From ClientConfig" & _
          " Left Outer Join LastCheckInfo" & _
          " On (Convert(Varchar(128),LastCheckInfo.Hostname))=(Convert(Varchar(128),ClientConfig.HostName))" & _
          " And (Convert(Varchar(128),LastCheckInfo.PluginName))='AssetMgmt.MediumValue'" & _
          " Where Convert(Varchar(128),ClientConfig.Hostname)='" & HostName & "'" & _
          "And (Convert(Varchar(128),ClientConfig.PlugName))='AssetMgmt'" & _
          " And (Convert(Varchar(128),ClientConfig.Parameter))='MediumValueCheck' "

    ' Host plus plugin name forms the key that identifies each row for the NOT IN paging below.
    UniqueColumns = " convert(varchar(64), HostName) + convert(varchar(64), PluginName) "
    QueryString = "Select Top " & PageSize & " HostName, PluginName, Result, LastCheck, CheckEnabled, NotifyEnabled, CheckSeconds, " & UniqueColumns & " as UniqueColumns From (" & Query & ") As Plugin"

    ' Pages without row numbers. The outer TOP PageSize keeps rows whose key is not among the
    ' first intTopItem keys in the same order. On page 0 the inner query is TOP 0 and excludes
    ' nothing. Rows that share a key are skipped together once any of them falls in the earlier
    ' pages, so the key must be unique per row.
    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    ' The count runs over the unpaged query, so VirtualItemCount covers every row and not just the
    ' current page.
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As Notification"
    dSet = oDB.GetData(SQLQuery, "Plugin")

   Case "tabSoftware"
    Dim Status As String = ""

    ' Hotfixes are left out unless the box is ticked. The filter is part of the inner query, so
    ' both the page and the count follow it.
    If Not chkHotFix.Checked Then
     Status = " AND IsHotFix = 0"
    End If
    SortColumn = CType(ViewState("SoftwareSortColumn"), String)
    eOrderType = CType(ViewState("SoftwareSortOrder"), Integer)
    If SortColumn = "" Then
     ' Software sorts by SWName when no column has been saved.
     SortColumn = " SWName"
    End If
    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    End If
    Order = SortColumn & SortExpression

    intCrntPageIndex = CType(ViewState("SoftwareCurrentPage"), Int16)

    intTopItem = intCrntPageIndex * PageSize

    ' AddedRemoved and IsHotFix are turned into the words Added/Removed and Yes/No inside the
    ' inner query. Sorting on Status or IsHotFix therefore sorts by those words, not by the stored
    ' flags.
    Query = " Select ID, HostName, SWName, Producer, Version, " & _
       " (Case AddedRemoved When 1 Then 'Added' Else 'Removed'" & _
       " End) As Status, (Case IsHotFix When 1 Then 'Yes' Else 'No'" & _
       " End ) As IsHotFix " & _
       " From Software Where HostName='" & HostName & "' " & Status
    ' ID alone is the paging key, so it must be unique among the host's Software rows.
    UniqueColumns = " ID "

    QueryString = "Select Top " & PageSize & " ID, HostName, SWName, Producer, Version, Status, IsHotFix, " & UniqueColumns & " as UniqueColumns From (" & Query & ") As Software"

    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As SoftwareCount"
    dSet = oDB.GetData(SQLQuery, "Software")

   Case "tabHardware"
    SortColumn = CType(ViewState("HardwareSortColumn"), String)
    eOrderType = CType(ViewState("HardwareSortOrder"), Integer)
    If SortColumn = "" Then
     ' Hardware sorts by HWName when no column has been saved, and pages by ID like Software.
     SortColumn = " HWName"
    End If
    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    End If
    Order = SortColumn & SortExpression


    intCrntPageIndex = CType(ViewState("HardwareCurrentPage"), Int16)


    intTopItem = intCrntPageIndex * PageSize

    Query = " Select ID, HostName, HWName, HWInfo, Notes, LastUpdate, " & _
    " (Case AddedRemoved When 1 Then 'Added' Else 'Removed'" & _
    " End) As Status  " & _
    " From Hardware " & _
    " Where HostName='" & HostName & "'"


    UniqueColumns = " ID "

    QueryString = "Select Top " & PageSize & " ID, HostName, HWName, HWInfo, Notes, LastUpdate, Status, " & UniqueColumns & " as UniqueColumns From (" & Query & ") As Hardware"

    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As HardwareCount"
    dSet = oDB.GetData(SQLQuery, "Hardware")

   Case "tabProcesses"
    SortColumn = CType(ViewState("ProcessesSortColumn"), String)
    ' Processes default to MemoryUsage descending, which lists the largest memory users first.
    If ViewState("ProcessesSortOrder") Is Nothing Then ' No sort order Default Desc
     eOrderType = clsBasePage.SortOrder.Desc
    Else
     eOrderType = CType(ViewState("ProcessesSortOrder"), Integer)
    End If


    If SortColumn = "" Then
     SortColumn = " MemoryUsage"
    End If

    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    End If
    Order = SortColumn & SortExpression


    intCrntPageIndex = CType(ViewState("ProcessesCurrentPage"), Int16)


    intTopItem = intCrntPageIndex * PageSize

    ' MemoryUsage is divided by 1024 twice and cast to two decimals. A raw 52428800 becomes 50.00,
    ' and sorting uses this converted value.
    Query = " Select ID, HostName, ProcessName, PageFault, CAST((MemoryUsage/1024)/1024 AS Numeric(18,2)) As MemoryUsage, CPUUsage, ProcessID " & _
    " From Processes" & _
    " Where HostName ='" & HostName & "' "

    UniqueColumns = " ID "

    QueryString = "Select Top " & PageSize & " ID, HostName, ProcessName, PageFault, MemoryUsage, CPUUsage, ProcessID, " & UniqueColumns & " as UniqueColumns From (" & Query & ") As Processes"

    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As ProcessesCount"
    dSet = oDB.GetData(SQLQuery, "Processes")
   Case "tabServices"

    SortColumn = CType(ViewState("ServicesSortColumn"), String)
    eOrderType = CType(ViewState("ServicesSortOrder"), Integer)
    If SortColumn = "" Then
     ' The default order is StartUpType, then ServiceName. A Desc suffix from the saved order
     ' applies only to the last column in this list, ServiceName.
     SortColumn = " StartUpType,ServiceName"
    End If
    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    End If
    Order = SortColumn & SortExpression


    intCrntPageIndex = CType(ViewState("ServicesCurrentPage"), Int16)


    intTopItem = intCrntPageIndex * PageSize

    ' Action is the opposite of the current status: Stop for Running and Start for Stopped. Any
    ' other status yields NULL.
    Query = " Select ID, HostName, ServiceName, Description, Status, StartUpType, " & _
    " (Case Status When 'Stopped' Then 'Start' When 'Running' Then 'Stop'" & _
    " End) As Action " & _
    " From Services Where HostName ='" & HostName & "' "

    UniqueColumns = " ID "

    QueryString = "Select Top " & PageSize & " ID, HostName, ServiceName, Description, Status, StartUpType, Action, " & UniqueColumns & " as UniqueColumns From (" & Query & ") As Services"

    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As ServicesCount"
    dSet = oDB.GetData(SQLQuery, "Services")
   Case "tabNotification"

    SortColumn = CType(ViewState("NotificationSortColumn"), String)
    eOrderType = CType(ViewState("NotificationSortOrder"), Integer)

    If ViewState("SortOrder") Is Nothing Then ' No sort order Default Desc
     eOrderType = clsBasePage.SortOrder.Desc
    End If


    If SortColumn = "" Then
     ' Notifications sort by CheckDate when no column has been saved.
     SortColumn = " CheckDate"
    End If

    If eOrderType = clsBasePage.SortOrder.Desc Then
     SortExpression = " Desc "
    End If
    Order = SortColumn & SortExpression

    intCrntPageIndex = CType(ViewState("NotificationCurrentPage"), Int16)

    intTopItem = intCrntPageIndex * PageSize

    Dim sb As New System.Text.StringBuilder
    ' Notification rows come from every user table whose name starts with Check, found through
    ' SysObjects. One SELECT per table is appended with a trailing UNION, and each row is tagged
    ' with its source table in CheckName. If no such table exists, the query stays empty.
    Dim dt As DataSet = oDB.GetData("Select Name from SysObjects Where Name like 'Check%' And Type='U'", "Plugins")
    Dim dr As DataRow
    For Each dr In dt.Tables(0).Rows()
     sb.Append("Select ID,HostName,Result,MessageString,CheckDate,Recovered, '" & dr("Name").ToString & "' As CheckName " & _
     " From " & dr("Name").ToString & " Where HostName = '" & HostName & "' AND CheckDate>=@CheckDate")
     sb.Append("  UNION   ")
    Next
    Query = sb.ToString()

    ' Only the final UNION left by the loop is removed. For example, 'A UNION B UNION' becomes 'A
    ' UNION B'.
    If Query.IndexOf("UNION") <> -1 Then
     Query = Query.Substring(0, Query.LastIndexOf("UNION")).Trim()
    End If
    ' ID is only unique within one Check table, so the paging key combines ID with the table name
    ' in CheckName.
    UniqueColumns = " convert(varchar(20), ID) + convert(varchar(20), CheckName) "

    QueryString = "Select Top " & PageSize & " ID,HostName,CheckDate, CheckName, MessageString,Result,(Case Recovered When 1 Then 'Yes' Else 'No' End) As Recovered," & UniqueColumns & " as UniqueColumns From (" & Query & ") As Notification"

    SQLQuery = QueryString & " Where " & UniqueColumns & " not In ( Select Top " & intTopItem & UniqueColumns & "From (" & Query & ") As Tmp Order By " & Order & ") Order By " & Order
    SQLQuery &= " ; " & vbTab & "Select Count(*) As TotalRecords From (" & Query & ") As ServicesCount"


    ' The cutoff saved by BindTab just before this call is passed as @CheckDate, which every
    ' branch of the union compares against.
    CheckDate = CType(ViewState("CheckDate"), DateTime)
    dSet = oDB.GetData(SQLQuery, "@CheckDate", CheckDate, "Notification")
  End Select
  ' The unpaged query with its ORDER BY is saved for btnExportToExcel_Click. An export therefore
  ' repeats the full result of the last tab GetData built, not just the page on screen.
  Query = Query & " Order By " & Order
  ViewState("ExportToExcelQuery") = Query
  Return dSet
 End Function

#Region " Chart Handling "

 ''' <summary>
 ''' Draws the four General charts from the DataSet GetData builds for tabGeneral. Each chart reads
 ''' its own table by index.
 ''' </summary>
 Private Sub DrawChart(ByVal dSet As Data.DataSet)
  DrawChartMemory(dSet)
  DrawChartCPU(dSet)
  DrawChartNetwork(dSet)
  DrawChartDisk(dSet)

 End Sub
 ''' <summary>
 ''' The chart is first reset to a not-found title with no items and a hidden legend, and is filled
 ''' only when table 0 has rows. A host without memory data therefore does not keep the previous
 ''' host's slices. Item 0 is Free and item 1 is Used, added in that order before their values are
 ''' set.
 ''' </summary>
 Private Sub DrawChartMemory(ByVal dset As Data.DataSet)
  chrtMemoryUsage.ChartSeriesCollection(0).Items.Clear()
  chrtMemoryUsage.Legend.Visible = False
  chrtMemoryUsage.Title1.Text = " Memory Usage Data Not Found !!"
  If Not dset Is Nothing Then

   If dset.Tables(0).Rows.Count > 0 Then 'First Table (0) Contains Used and Total Memory Utilization
    chrtMemoryUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemFree())
    chrtMemoryUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemUsed())
    chrtMemoryUsage.Legend.Visible = True
    With chrtMemoryUsage.ChartSeriesCollection(0)
     Dim FreeMemory As Double
     ' Free memory is Total minus CurrentRAMUtilization from the first row. Total 4096 with
     ' current 1024 gives a free slice of 3072.
     FreeMemory = Convert.ToDouble(dset.Tables(0).Rows(0).Item("Total") - dset.Tables(0).Rows(0).Item("CurrentRAMUtilization"))

     .Item(0).YValue = FreeMemory
     .Item(0).ItemMap.ToolTip = "Free Memory " & FreeMemory & "/" & dset.Tables(0).Rows(0).Item("Total")

     .Item(1).YValue = CDbl(dset.Tables(0).Rows(0).Item("CurrentRAMUtilization"))
     .Item(1).ItemMap.ToolTip = "Current Utilization " & dset.Tables(0).Rows(0).Item("CurrentRAMUtilization") & "/" & dset.Tables(0).Rows(0).Item("Total")

    End With
    chrtMemoryUsage.Title1.Text = "Memory Usage [" & dset.Tables(0).Rows(0).Item("Total").ToString() & "][MB]"

   End If
  End If
 End Sub
 Private Sub DrawChartCPU(ByVal dset As Data.DataSet)
  chrtCPUUsage.ChartSeriesCollection(0).Items.Clear()
  chrtCPUUsage.Legend.Visible = False
  chrtCPUUsage.Title1.Text = " CPU Usage Data Not Found !!"
  If Not dset Is Nothing Then

   If dset.Tables(1).Rows.Count > 0 Then 'Second Table (1) Contains Cpu Utilization
    chrtCPUUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemFree())
    chrtCPUUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemUsed())
    chrtCPUUsage.Legend.Visible = True

    With chrtCPUUsage.ChartSeriesCollection(0)

     Dim FreeCpuUtilization As Double
     ' CPU usage is treated as a percentage. A CPUUsage of 35 gives a free slice of 65 and a used
     ' slice of 35.
     FreeCpuUtilization = Convert.ToDouble(100 - dset.Tables(1).Rows(0).Item("CPUUsage"))
     .Item(0).YValue = FreeCpuUtilization
     .Item(0).ItemMap.ToolTip = "Free CPU " & FreeCpuUtilization & "/100"

     .Item(1).YValue = CDbl(dset.Tables(1).Rows(0).Item("CPUUsage"))
     .Item(1).ItemMap.ToolTip = "Current CPU Utilization " & dset.Tables(1).Rows(0).Item("CPUUsage") & "/100"

    End With
    chrtCPUUsage.Title1.Text = "CPU Usage"
   End If
  End If
 End Sub
 Private Sub DrawChartNetwork(ByVal dset As Data.DataSet)

  chrtNetworkUsage.ChartSeriesCollection(0).Items.Clear()
  chrtNetworkUsage.Legend.Visible = False
  chrtNetworkUsage.Title1.Text = " Network Usage Data Not Found !!"

  If Not dset Is Nothing Then

   If dset.Tables(2).Rows.Count > 0 Then

    chrtNetworkUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemFree())
    chrtNetworkUsage.ChartSeriesCollection(0).Items.Add(GetSeriesItemUsed())
    chrtNetworkUsage.Legend.Visible = True

    With chrtNetworkUsage.ChartSeriesCollection(0)
     Dim FreeNetwork As Double
     ' Network traffic is also treated as out of 100, and both slices are rounded to whole numbers
     ' through FormatNumber. A traffic value of 12.6 gives Used 13 and Free 87, because 87.4
     ' rounds down.
     FreeNetwork = FormatNumber(Convert.ToDouble(100 - dset.Tables(2).Rows(0).Item("NetworkTraffic")), 0)
     .Item(0).YValue = FreeNetwork
     .Item(0).ItemMap.ToolTip = "Free Network " & FreeNetwork & "/100"

     .Item(1).YValue = FormatNumber(dset.Tables(2).Rows(0).Item("NetworkTraffic"), 0)
     .Item(1).ItemMap.ToolTip = "Current Network Utilization " & dset.Tables(2).Rows(0).Item("NetworkTraffic") & "/100"

    End With
    chrtNetworkUsage.Title1.Text = "Network Usage [Mbps]"

   End If
  End If
 End Sub
 ''' <summary>
 ''' Creates one pie chart per drive row in table 3 at runtime, each in its own table row, because
 ''' the number of drives varies by host. If there is no DataSet or no drive rows, a single
 ''' placeholder chart reports that. The table is cleared first so charts do not pile up across
 ''' binds.
 ''' </summary>
 Private Sub DrawChartDisk(ByVal dset As Data.DataSet)
  Dim blDataNotFound As Boolean = False
  tblDiskUsageChart.Rows.Clear()
  If Not dset Is Nothing Then
   If dset.Tables(3).Rows.Count > 0 Then
    Dim dRow As DataRow

    For Each dRow In dset.Tables(3).Rows()
     Dim rwDiskChart As New TableRow
     Dim CellDiskChart As New TableCell
     Dim cChart As New Telerik.WebControls.RadChart
     SetChartAppearance(cChart)
     ' Sizes are divided by 1024 for the title. A TotalHD of 102400 is shown as 100.
     cChart.Title1.Text = "Disk Usage [Drive " & dRow("ID") & "]" & "[" & CInt(dRow("TotalHD") / 1024) & "] [GB]"
     Dim sFree As Telerik.WebControls.ChartSeries
     sFree = New Telerik.WebControls.ChartSeries
     SetSeriesAppearance(sFree)
     Dim sItemFree As Telerik.WebControls.ChartSeriesItem
     sItemFree = GetSeriesItemFree()
     With sItemFree
      ' Int truncates HDFreeSpace before dividing, and CInt rounds the result. Free space 51300
      ' gives 50.098, shown as 50. Used is TotalHD minus free space, divided the same way.
      .YValue = CInt((Int(dRow("HDFreeSpace")) / 1024))
      .ItemMap.ToolTip = "Free Space"
      .Name = "Free"
     End With

     Dim sItemUsed As Telerik.WebControls.ChartSeriesItem
     sItemUsed = GetSeriesItemUsed()
     With sItemUsed
      .YValue = CInt((Int(dRow("TotalHD") - Int(dRow("HDFreeSpace")))) / 1024)
      .ItemMap.ToolTip = "Used Space"
      .Name = "Used"
     End With

     sFree.Items.Add(sItemFree)
     sFree.Items.Add(sItemUsed)


     cChart.ChartSeriesCollection.Add(sFree)

     CellDiskChart.Controls.Add(cChart)
     CellDiskChart.VerticalAlign = VerticalAlign.Top
     CellDiskChart.Width = "30"
     rwDiskChart.Cells.Add(CellDiskChart)
     tblDiskUsageChart.Rows.Add(rwDiskChart)
    Next
   Else
    blDataNotFound = True
   End If
  Else
   blDataNotFound = True
  End If

  If blDataNotFound Then
   Dim rwDiskChart As New TableRow
   Dim CellDiskChart As New TableCell
   Dim cChart As New Telerik.WebControls.RadChart
   SetChartAppearance(cChart)
   cChart.Title1.Text = " Disk Usage Data Not Found !!"
   cChart.ChartSeriesCollection.Clear()
   cChart.Legend.Visible = False
   CellDiskChart.Controls.Add(cChart)
   CellDiskChart.VerticalAlign = VerticalAlign.Top
   CellDiskChart.Width = "30"
   rwDiskChart.Cells.Add(CellDiskChart)
   tblDiskUsageChart.Rows.Add(rwDiskChart)
  End If
 End Sub
 ''' <summary>
 ''' Gives charts created in DrawChartDisk the same size, margins, colours, legend and title
 ''' styling. The Y axis is hidden, so only the pie and its labels show.
 ''' </summary>
 Private Sub SetChartAppearance(ByRef chrt As Telerik.WebControls.RadChart)
  With chrt
   .Margins.Right = 10
   .Margins.Top = 20
   .Margins.Left = 10
   .Margins.Bottom = 5
   .Gridlines.PenStyle = Telerik.WebControls.ChartGridlinesPenStyle.Solid
   .Gridlines.Color = Drawing.Color.GhostWhite
   .Gridlines.Visible = True
   .Width = 300
   .Height = 175
   .Background.MainColor = System.Drawing.Color.FromArgb(142, 163, 169)
   .Background.SecondColor = System.Drawing.Color.FromArgb(234, 240, 241)
   .Background.FillStyle = Telerik.WebControls.FillStyle.Gradient
   .PlotArea.MainColor = System.Drawing.Color.FromArgb(15, 104, 117)
   .PlotArea.Corners.BottomLeft = Telerik.WebControls.CornerType.Round
   .PlotArea.Corners.TopRight = Telerik.WebControls.CornerType.Round
   .PlotArea.Corners.TopLeft = Telerik.WebControls.CornerType.Round
   .PlotArea.Corners.BottomRight = Telerik.WebControls.CornerType.Round
   .PlotArea.Corners.RoundSize = 15
   .PlotArea.FillStyle = Telerik.WebControls.FillStyle.Gradient
   .PlotArea.SecondColor = System.Drawing.Color.FromArgb(163, 206, 212)
   .Legend.ItemFont = New Drawing.Font("Arial", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point)
   .Legend.ItemColor = Drawing.Color.White
   .Legend.VAlignment = Telerik.WebControls.ChartVAlignment.Center
   .Legend.Background.MainColor = System.Drawing.Color.FromArgb(43, 73, 81)
   .Legend.Background.Corners.BottomLeft = Telerik.WebControls.CornerType.Round
   .Legend.Background.Corners.TopRight = Telerik.WebControls.CornerType.Round
   .Legend.Background.Corners.TopLeft = Telerik.WebControls.CornerType.Round
   .Legend.Background.Corners.BottomRight = Telerik.WebControls.CornerType.Round
   .Legend.Background.FillStyle = Telerik.WebControls.FillStyle.Solid
   .Legend.Background.BorderColor = Drawing.Color.LightGray
   .YAxis.LabelRotationAngle = 0

   '.Y Axis Minimum Value
   .YAxis.MinValue = -60
   '.Y Axis Visible 
   .YAxis.Visible = False
   '.Y Axis  Maximum Items
   .YAxis.MaxItemsCount = 15
   '.Y Axis  Step
   .YAxis.Step = 20
   .Title1.TextColor = Drawing.Color.White
   .Title1.TextFont = New Drawing.Font("Verdana", 9)
   .Title1.VSpacing = 7
   .Title1.VerPadding = 2
   .Title1.Background.MainColor = System.Drawing.Color.FromArgb(43, 73, 81)
   .Title1.Background.Corners.BottomLeft = Telerik.WebControls.CornerType.Round
   .Title1.Background.Corners.TopRight = Telerik.WebControls.CornerType.Round
   .Title1.Background.Corners.TopLeft = Telerik.WebControls.CornerType.Round
   .Title1.Background.Corners.BottomRight = Telerik.WebControls.CornerType.Round
   ' This later assignment replaces the RoundSize of 15 set earlier, so 6 is the value the plot
   ' area keeps.
   .PlotArea.Corners.RoundSize = 6
   .Title1.Background.FillStyle = Telerik.WebControls.FillStyle.Solid
   .Title1.Background.BorderColor = Drawing.Color.LightGray
   .Title1.Background.ImageUrl = "App_Themes/Theme1/Images/DISK24.gif"
   .XAxis.LabelRotationAngle = 0
  End With
 End Sub
 ''' <summary>
 ''' Makes the series a pie whose labels show each slice's Y value.
 ''' </summary>
 Private Sub SetSeriesAppearance(ByRef chrtSeries As Telerik.WebControls.ChartSeries)
  With chrtSeries
   .Type = Telerik.WebControls.ChartSeriesType.Pie
   .DefaultLabel = "#Y"
   .NotOverlapLabels = True
   .Appearance.MainColor = System.Drawing.Color.FromArgb(199, 243, 178)
   .Appearance.SecondColor = System.Drawing.Color.FromArgb(17, 147, 7)
   ' This second MainColor assignment replaces the one above, so DimGray is the colour the series
   ' keeps.
   .Appearance.MainColor = System.Drawing.Color.DimGray
   .LabelAppearance.TextColor = Drawing.Color.WhiteSmoke
   .LabelAppearance.HorPadding = 5
   .LabelAppearance.Distance = -11
   .LabelAppearance.TextFont = New Drawing.Font("Arial", 9)
   .LabelAppearance.Background.MainColor = System.Drawing.Color.FromArgb(125, 64, 64, 64)
   .LabelAppearance.Background.Corners.BottomLeft = Telerik.WebControls.CornerType.Round
   .LabelAppearance.Background.Corners.TopRight = Telerik.WebControls.CornerType.Round
   .LabelAppearance.Background.Corners.TopLeft = Telerik.WebControls.CornerType.Round
   .LabelAppearance.Background.Corners.BottomRight = Telerik.WebControls.CornerType.Round
   .LabelAppearance.Background.Corners.RoundSize = 3
  End With
 End Sub
 ''' <summary>
 ''' Returns a new Free slice on each call, so every chart gets its own item objects. The Used slice
 ''' from GetSeriesItemUsed differs only in its name and second colour.
 ''' </summary>
 Private Function GetSeriesItemFree() As Telerik.WebControls.ChartSeriesItem
  Dim financialReportUsed As New Telerik.WebControls.ChartSeriesItem
  With financialReportUsed
   .Label = "#Y"
   .Name = "Free"
   .MainColor = Drawing.Color.White
   .Appearance.MainColor = Drawing.Color.White
   .Appearance.SecondColor = System.Drawing.Color.FromArgb(17, 147, 7)

   .Appearance.BorderColor = Drawing.Color.DimGray
   .Appearance.GradientFillStyle = Telerik.WebControls.GradientFillStyle.TopRight

  End With
  Return (financialReportUsed)
 End Function
 Private Function GetSeriesItemUsed() As Telerik.WebControls.ChartSeriesItem
  Dim financialReportUsed As New Telerik.WebControls.ChartSeriesItem
  With financialReportUsed
   .Label = "#Y"
   .Name = "Used"
   .MainColor = Drawing.Color.White
   .Appearance.MainColor = Drawing.Color.White
   .Appearance.SecondColor = System.Drawing.Color.FromArgb(0, 166, 235)
   .Appearance.BorderColor = Drawing.Color.DimGray
   .Appearance.GradientFillStyle = Telerik.WebControls.GradientFillStyle.TopRight

  End With
  Return (financialReportUsed)
 End Function

#End Region

#End Region

#Region "Grid Events"

 ''' <summary>
 ''' A tab click rebinds only that tab for the host saved in ViewState. The tab's ID must match a
 ''' case in BindTab and in SetVisibility.
 ''' </summary>
 Protected Sub tabClientInfo_TabClick(ByVal sender As Object, ByVal e As Telerik.WebControls.TabStripEventArgs) Handles tabClientInfo.TabClick
  BindTab(e.Tab.ID, CType(ViewState("HostName"), String))
 End Sub

 'Grid PageIndexChanged
 Protected Sub gvPlugin_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvPlugin.PageIndexChanged
  ' Each pager handler saves the new index under the tab's CurrentPage key and rebinds. GetData or
  ' BorderDiary uses that key to work out how many rows to skip.
  ViewState("PluginCurrentPage") = e.NewPageIndex
  BindTab("tabPlugin", CType(ViewState("HostName"), String))
 End Sub

 Protected Sub gvSoftware_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvSoftware.PageIndexChanged
  ViewState("SoftwareCurrentPage") = e.NewPageIndex
  BindTab("tabSoftware", CType(ViewState("HostName"), String))
 End Sub
 Protected Sub gvHardware_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvHardware.PageIndexChanged
  ViewState("HardwareCurrentPage") = e.NewPageIndex
  BindTab("tabHardware", CType(ViewState("HostName"), String))
 End Sub
 Protected Sub gvProcesses_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvProcesses.PageIndexChanged
  ViewState("ProcessesCurrentPage") = e.NewPageIndex
  BindTab("tabProcesses", CType(ViewState("HostName"), String))
 End Sub
 Protected Sub gvServices_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvServices.PageIndexChanged
  ViewState("ServicesCurrentPage") = e.NewPageIndex
  BindTab("tabServices", CType(ViewState("HostName"), String))
 End Sub
 Protected Sub gvNotification_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvNotification.PageIndexChanged
  ViewState("NotificationCurrentPage") = e.NewPageIndex
  BindTab("tabNotification", CType(ViewState("HostName"), String))
 End Sub
 Protected Sub gvLogBook_PageIndexChanged(ByVal source As Object, ByVal e As Telerik.WebControls.GridPageChangedEventArgs) Handles gvLogBook.PageIndexChanged
  ViewState("LogBookCurrentPage") = e.NewPageIndex
  BindTab("tabLogBook", CType(ViewState("HostName"), String))
 End Sub

 'Grid SortCommand
 Protected Sub gvPlugin_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvPlugin.SortCommand
  ' Column names are compared case-insensitively and without surrounding spaces. Clicking the
  ' column already sorted flips between ascending and descending, and a different column starts
  ' ascending. The page index goes back to 0 because the rows on each page change with the new
  ' order.
  If (Trim(LCase(ViewState("PluginSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("PluginSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("PluginSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("PluginSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("PluginSortColumn") = e.SortExpression
   ViewState("PluginSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("PluginCurrentPage") = 0
  BindTab("tabPlugin", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvSoftware_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvSoftware.SortCommand
  If (Trim(LCase(ViewState("SoftwareSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("SoftwareSortOrder") = SortOrder.Asc) Then
    ViewState("SoftwareSortOrder") = SortOrder.Desc
   Else
    ViewState("SoftwareSortOrder") = SortOrder.Asc
   End If
  Else
   ViewState("SoftwareSortColumn") = e.SortExpression
   ViewState("SoftwareSortOrder") = SortOrder.Asc
  End If
  ViewState("SoftwareCurrentPage") = 0
  BindTab("tabSoftware", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvHardware_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvHardware.SortCommand
  If (Trim(LCase(ViewState("HardwareSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("HardwareSortColumn") = e.SortExpression
   ViewState("HardwareSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("HardwareCurrentPage") = 0
  BindTab("tabHardware", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvProcesses_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvProcesses.SortCommand
  If (Trim(LCase(ViewState("ProcessesSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("ProcessesSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("ProcessesSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("ProcessesSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("ProcessesSortColumn") = e.SortExpression
   ViewState("ProcessesSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("ProcessesCurrentPage") = 0
  BindTab("tabProcesses", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvServices_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvServices.SortCommand
  If (Trim(LCase(ViewState("ServicesSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("ServicesSortColumn") = e.SortExpression
   ViewState("ServicesSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("ServicesCurrentPage") = 0
  BindTab("tabServices", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvNotification_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvNotification.SortCommand
  If (Trim(LCase(ViewState("NotificationSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("NotificationSortColumn") = e.SortExpression
   ViewState("NotificationSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("NotificationCurrentPage") = 0
  BindTab("tabNotification", CType(ViewState("HostName"), String))

 End Sub
 Protected Sub gvLogBook_SortCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridSortCommandEventArgs) Handles gvLogBook.SortCommand
  If (Trim(LCase(ViewState("LogBookSortColumn"))) = LCase(e.SortExpression).Trim()) Then
   If (ViewState("LogBookSortOrder") = clsBasePage.SortOrder.Asc) Then
    ViewState("LogBookSortOrder") = clsBasePage.SortOrder.Desc
   Else
    ViewState("LogBookSortOrder") = clsBasePage.SortOrder.Asc
   End If
  Else
   ViewState("LogBookSortColumn") = e.SortExpression
   ViewState("LogBookSortOrder") = clsBasePage.SortOrder.Asc
  End If
  ViewState("LogBookCurrentPage") = 0
  BindTab("tabLogBook", CType(ViewState("HostName"), String))

 End Sub

 'Grid ItemDataBound
 Protected Sub gvPlugin_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvPlugin.ItemDataBound
  ' Replaces the Result cell, cell 5 of the rendered row, with the status icon for codes 0 to 3.
  ' Any other value, including an empty result for a plugin never checked, shows '-'. The cell
  ' index depends on the grid's column layout, so it must change if columns are added or
  ' reordered.
  If e.Item.ItemType = Telerik.WebControls.GridItemType.AlternatingItem Or e.Item.ItemType = Telerik.WebControls.GridItemType.Item Then
   Dim imgResult As System.Web.UI.HtmlControls.HtmlImage = Nothing
   Dim myItem As Telerik.WebControls.GridDataItem = CType(e.Item, Telerik.WebControls.GridDataItem)
   Dim Result As String = myItem("Result").Text

   Select Case Result
    Case "0"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"

    Case "1"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Warning.gif"
    Case "2"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
    Case "3"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
   End Select
   If Not imgResult Is Nothing Then

    CType(e.Item, TableRow).Cells(5).Text = ""
    CType(e.Item, TableRow).Cells(5).Controls.Add(imgResult)
   Else
    CType(e.Item, TableRow).Cells(5).Text = "-"
   End If

   ' The Configure link opens a popup. AssetMgmt sub-checks share AssetMgmt.aspx, while every
   ' other plugin opens a page under Plugins named after itself. Returning false stops the link's
   ' own postback.
   Dim PluginName As String = myItem("PluginName").Text
   If PluginName <> "" Then
    Dim lnkConfig As LinkButton = e.Item.FindControl("lnkConfigure")
    If PluginName.StartsWith("AssetMgmt") Then
     lnkConfig.Attributes.Add("onClick", "popUpWindow('AddOn/AssetMgmt.aspx?ConfigType=Clients&Group=Clients&Client=" & ViewState("HostName") & "&Pluginname=" & PluginName & "',200,10,600,400);return false;")
    Else
     lnkConfig.Attributes.Add("onClick", "popUpWindow('Plugins/" & PluginName & ".aspx?ConfigType=Clients&Group=Clients&Client=" & ViewState("HostName") & "&Pluginname=" & PluginName & "',200,10,600,400);return false;")
    End If
   End If
  End If
 End Sub

 ''' <summary>
 ''' Uses the same icon mapping for notifications in cell 7. Unlike the plugin grid, a code with no
 ''' icon keeps its original text.
 ''' </summary>
 Protected Sub gvNotification_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.WebControls.GridItemEventArgs) Handles gvNotification.ItemDataBound
  If e.Item.ItemType = Telerik.WebControls.GridItemType.AlternatingItem Or e.Item.ItemType = Telerik.WebControls.GridItemType.Item Then
   Dim imgResult As System.Web.UI.HtmlControls.HtmlImage = Nothing
   Dim myItem As Telerik.WebControls.GridDataItem = CType(e.Item, Telerik.WebControls.GridDataItem)
   Dim Result As String = myItem("Result").Text

   Select Case Result
    Case "0"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"

    Case "1"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Warning.gif"
    Case "2"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Criticle.gif"
    Case "3"
     imgResult = New System.Web.UI.HtmlControls.HtmlImage
     imgResult.Src = "~/App_Themes/Theme1/Images/Recovers.gif"
   End Select

   If Not imgResult Is Nothing Then
    CType(e.Item, TableRow).Cells(7).Text = ""
    CType(e.Item, TableRow).Cells(7).Controls.Add(imgResult)
   End If
  End If
 End Sub

 ' Grid ItemCommand
 Protected Sub gvProcesses_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvProcesses.ItemCommand
  If e.CommandName = "ProcessAction" Then
   ' The process is identified by its ProcessID from the grid's DataKeyValues, so ProcessID must
   ' be one of the grid's data keys. The action is queued for the host saved in ViewState.
   Dim ID As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("ProcessID").ToString()

   Dim HostName As String = ViewState("HostName")
   Dim oActionMan As New ActionManager()
   oActionMan.InsertProcessAction(ID, HostName)
  End If
 End Sub
 Protected Sub gvServices_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvServices.ItemCommand
  If e.CommandName = "ServiceAction" Then
   ' Services are identified by the row ID instead of a process number.
   Dim ID As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable).Item("ID").ToString()
   Dim HostName As String = ViewState("HostName")

   Dim oActionMan As New ActionManager()
   oActionMan.InsertServiceAction(ID, HostName)
  End If
 End Sub

 'Border Diary
 Protected Sub gvLogBook_ItemCommand(ByVal source As Object, ByVal e As Telerik.WebControls.GridCommandEventArgs) Handles gvLogBook.ItemCommand
  ' Delete, Update and PerformInsert are handled here. Every command that reaches this handler
  ' ends by rebinding the LogBook tab.
  Dim strID As String
  Select Case e.CommandName
   Case "Delete"
    Dim item As Telerik.WebControls.GridEditableItem = e.Item
    strID = item("ID").Text
    BorderDiary.Delete(strID)

   Case "Update", "PerformInsert"
    Dim item As Telerik.WebControls.GridEditableItem = e.Item
    Dim manager As Telerik.WebControls.GridEditManager = item.EditManager
    ' On both insert and update, InsertDate is the server's current time and the host comes from
    ' ViewState. Only the Note and User columns are taken from the editors.
    Dim prm_InsertDate As DateTime = Now
    Dim prm_HostName As String = ViewState("HostName")
    Dim prm_Note As String = ""
    Dim prm_User As String = ""
    ' Editable columns are walked one by one. A text editor gives its Text, a template editor is
    ' read from its txtNotes box, and any other editor leaves the value 'unknown'.
    For Each column As Telerik.WebControls.GridColumn In e.Item.OwnerTableView.Columns
     If TypeOf column Is Telerik.WebControls.IGridEditableColumn Then
      Dim editableCol As Telerik.WebControls.IGridEditableColumn = CType(column, Telerik.WebControls.IGridEditableColumn)
      If editableCol.IsEditable Then
       Dim columnEditor As Telerik.WebControls.IGridColumnEditor = manager.GetColumnEditor(editableCol)
       Dim strText As String = columnEditor.ToString
       Dim ColumnValue As String = "unknown"
       If TypeOf columnEditor Is Telerik.WebControls.GridTextColumnEditor Then
        ColumnValue = CType(columnEditor, Telerik.WebControls.GridTextColumnEditor).Text
       End If
       If TypeOf columnEditor Is Telerik.WebControls.GridTemplateColumnEditor Then
        ColumnValue = CType(CType(e.Item, Telerik.WebControls.GridEditableItem).FindControl("txtNotes"), System.Web.UI.WebControls.TextBox).Text.ToString
       End If
       Select Case column.UniqueName

        Case "InsertDate"
         Continue For

        Case "HostName"
         Continue For

        Case "Note"
         prm_Note = ColumnValue.Trim

        Case "User"
         prm_User = ColumnValue.Trim

       End Select
      End If
     End If
    Next
    Try

     If e.CommandName = "Update" Then
      strID = item("ID").Text
      BorderDiary.Update(strID, prm_InsertDate, prm_HostName, prm_Note, prm_User)
     ElseIf e.CommandName = "PerformInsert" Then
      BorderDiary.Insert(prm_InsertDate, prm_HostName, prm_Note, prm_User)
     End If
    Catch ex As Exception
     ' Any exception from BorderDiary cancels the grid command. The exception itself is not shown
     ' to the user.
     e.Canceled = True
    End Try
  End Select
  BindTab("tabLogBook", CType(ViewState("HostName"), String))
 End Sub

 ''' <summary>
 ''' Maps the dropdown index to a cutoff: 0 is one month back, 1 seven days, 2 one day and 3 one
 ''' hour. The span is Now plus the period minus Now, so the month case steps back by the length
 ''' from today to the same day next month, for example 31 days when that stretch has 31. Any other
 ''' index returns the default DateTime value.
 ''' </summary>
 Private Function FilterCondition(ByVal Filter As Int16) As DateTime
  Dim CheckDate As DateTime
  Select Case Filter
   Case 0
    'Last Month
    CheckDate = Now.Subtract(Now.AddMonths(1).Subtract(Now))
   Case 1
    'Last 7 Days
    CheckDate = Now.Subtract(Now.AddDays(7).Subtract(Now))
   Case 2
    'Last Day
    CheckDate = Now.Subtract(Now.AddDays(1).Subtract(Now))
   Case 3
    'Last Hour
    CheckDate = Now.Subtract(Now.AddHours(1).Subtract(Now))
  End Select

  Return CheckDate
 End Function
    ''' <summary>
    ''' Changing the filter goes back to page 0 and rebinds notifications. BindTab then recomputes
    ''' the cutoff from the new selection before querying.
    ''' </summary>
    Protected Sub ddlNotificationFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlNotificationFilter.SelectedIndexChanged
  gvNotification.DataSource = Nothing
  ViewState("SortColumn") = Nothing
  ViewState("SortOrder") = Nothing
  ViewState("NotificationCurrentPage") = 0
  Dim HostName As String = Convert.ToString(ViewState("HostName"))
  BindTab("tabNotification", HostName)
 End Sub

    ''' <summary>
    ''' Ticking or clearing the hotfix box changes how many rows there are, so software paging
    ''' restarts at page 0.
    ''' </summary>
    Protected Sub chkHotFix_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkHotFix.CheckedChanged
  gvSoftware.DataSource = Nothing
  ViewState("SortColumn") = Nothing
  ViewState("SortOrder") = Nothing
  ViewState("SoftwareCurrentPage") = 0
  Dim HostName As String = Convert.ToString(ViewState("HostName"))
  BindTab("tabSoftware", HostName)
 End Sub
 ''' <summary>
 ''' Maps the combo box value to a system command and queues it for the host saved in ViewState. An
 ''' unrecognised value shows an alert and queues nothing. After a successful queue, the combo box
 ''' returns to its first entry.
 ''' </summary>
 Protected Sub btnAddRemoteAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddRemoteAction.Click
  Dim strAction As String
  strAction = RadComboRemoteAction.SelectedValue.ToString().Trim()
  Dim HostName As String = CType(ViewState("HostName"), String)
  Dim oActionMan As New ActionManager()
  Dim systemAction As ActionManager.SystemCommandType
  systemAction = ActionManager.SystemCommandType.Reboot


  Select Case strAction
   Case "LogOff"
    systemAction = ActionManager.SystemCommandType.LogOff
   Case "PowerOff"
    systemAction = ActionManager.SystemCommandType.PowerOff
   Case "Reboot"
    systemAction = ActionManager.SystemCommandType.Reboot
   Case "Shutdown"
    systemAction = ActionManager.SystemCommandType.ShutDown
   Case "Suspend"
    systemAction = ActionManager.SystemCommandType.Suspend
   Case "Hibernate"
    systemAction = ActionManager.SystemCommandType.Hibernate
   Case Else
    PageAjaxManager.Alert("Incorrect Action !!")
    Exit Sub
  End Select
  oActionMan.InsertSystemAction(HostName, ActionManager.ActionType.System, systemAction, "")

  PageAjaxManager.Alert(strAction & " Action Added Successfully !!")

  RadComboRemoteAction.SelectedIndex = 0

 End Sub


 ''' <summary>
 ''' Shows the notification filter only on Notification and the hotfix box only on Software. The
 ''' export button is shown on every listed tab except General.
 ''' </summary>
 Private Sub SetVisibility(ByVal tabID As String)
  Select Case tabID
   Case "tabGeneral"
    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = False
   Case "tabPlugin"

    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
   Case "tabSoftware"

    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = True
    btnExportToExcel.Visible = True
   Case "tabHardware"

    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
   Case "tabProcesses"


    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
   Case "tabServices"

    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
   Case "tabNotification"
    ddlNotificationFilter.Visible = True
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
   Case "tabLogBook"
    ddlNotificationFilter.Visible = False
    chkHotFix.Visible = False
    btnExportToExcel.Visible = True
  End Select
 End Sub

 ''' <summary>
 ''' Rejects a blank location, then saves it for the host shown in lblHostName. The Boolean from
 ''' Client.ChangeLocation decides which alert appears.
 ''' </summary>
 Protected Sub btnClientLocationSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClientLocationSave.Click
  If txtClientLocation.Text.Trim = "" Then
   PageAjaxManager.Alert("Please enter Location")
   Exit Sub
  End If

  If Client.ChangeLocation(lblHostName.Text.Trim(), txtClientLocation.Text.Trim) Then
   PageAjaxManager.Alert("New location saved successfully !!")
  Else
   PageAjaxManager.Alert("Error while saving new location !!")
  End If
 End Sub

 ''' <summary>
 ''' Works like the location save, but for the workgroup text through Client.ChangeGroup.
 ''' </summary>
 Protected Sub btnChangeGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnChangeGroup.Click
  If txtWorkGroup.Text.Trim = "" Then
   PageAjaxManager.Alert("Please enter WorkGroup")
   Exit Sub
  End If

  If Client.ChangeGroup(lblHostName.Text.Trim(), txtWorkGroup.Text.Trim) Then
   PageAjaxManager.Alert("New workgroup saved successfully !!")
  Else
   PageAjaxManager.Alert("Error while saving new workgroup !!")
  End If
 End Sub
 ''' <summary>
 ''' Exports the unpaged query that GetData last saved, so the file holds the full result of the
 ''' last bound tab. LogBook instead exports BorderDiary.SelectAll, which is called with no host
 ''' argument. Nothing is sent when no tab is selected or no query has been saved.
 ''' </summary>
 Protected Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExportToExcel.Click
  Dim Query As String = Nothing
  Dim ds As DataSet = Nothing

  If Not tabClientInfo.SelectedTab Is Nothing Then
   If tabClientInfo.SelectedTab.ID <> "tabLogBook" Then

    Query = Nothing
    Query = CType(ViewState("ExportToExcelQuery"), String)
    If Not Query Is Nothing Then
     ds = oDB.GetData(Query, "Hardware")
    End If
   Else
     ds = BorderDiary.SelectAll()

   End If

  End If

  If Not ds Is Nothing Then
   ' A plain GridView is built in memory only so that ExpExcel can render it to HTML.
   Dim gdvTmp As New GridView
   gdvTmp.DataSource = ds.Tables(0)
   gdvTmp.DataBind()
   ExpExcel(gdvTmp, "ClientData")
  End If
 End Sub

 ''' <summary>
 ''' Exports every ConfigGroup row ordered by group. The result is read by the table name Clients,
 ''' so that name must match the one passed to GetData.
 ''' </summary>
 Protected Sub btnConfigGroupExport_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

  Dim Query As String = Nothing

  Query = "Select HostName, GroupName, OSName, HMClientVersion, OSSerialNo, Location From ConfigGroup Order By GroupName"
  If Not Query Is Nothing Then
   Dim gdvTmp As New GridView

   Dim ds As DataSet = oDB.GetData(Query, "Clients")
   gdvTmp.DataSource = ds.Tables("Clients")
   gdvTmp.DataBind()
   ExpExcel(gdvTmp, "Clients")
  End If
 End Sub
 ''' <summary>
 ''' Replaces the whole response with the rendered control as an .xls attachment. The response is
 ''' cleared first so no page markup comes before it. The control is rendered through late binding
 ''' on Object. Response.End stops the request by raising ThreadAbortException, so nothing after the
 ''' call to ExpExcel runs.
 ''' </summary>
 Sub ExpExcel(ByVal objList As Object, ByVal FileName As String)
  HttpContext.Current.Response.Clear()
  HttpContext.Current.Response.Buffer = True
  'Coding to export file in Excel 1997-2003 (*.xls) format
  HttpContext.Current.Response.ContentType = "application/vnd.ms-excel"
  HttpContext.Current.Response.AddHeader("Content-Disposition", "Attachment;filename=" & FileName & ".xls")
  HttpContext.Current.Response.Charset = ""
  Me.Response.ContentEncoding = System.Text.Encoding.UTF8
  Dim sw As New System.IO.StringWriter()
  Dim hw As New System.Web.UI.HtmlTextWriter(sw)
  objList.Rendercontrol(hw)
  HttpContext.Current.Response.Write(sw.ToString())
  HttpContext.Current.Response.End()
 End Sub
#End Region

#End Region

End Class
