<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Home" Title="PelveNia - Home" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  // The docks are filled once the page knows the screen size (AjaxManager1_AjaxRequest: "Resolution\nwidth\nheight").
  window.onload = function () {
    var sent = document.getElementById('hdnScreenSent');
    if (sent.value != '') return;
    sent.value = '1';
    window['myAjaxManager'].AjaxRequest('Resolution\n' + screen.width + '\n' + screen.height);
  };
</script>
<input type="hidden" id="hdnScreenSent" runat="server" ClientIDMode="Static" />
<rad:RadAjaxManager ID="myAjaxManager" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest" />
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadDockingManager ID="DocManager1" runat="server" />
<table style="width:100%"><tr><td style="vertical-align:top;width:50%">
  <asp:Panel ID="Panel1" runat="server">
    <rad:RadDockingZone ID="RadDockingZone1" runat="server">
      <rad:RadDockableObject ID="RadDockNotifications" runat="server" Title="Notifications"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Notification" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Notification" OnClick="btnGraph_Click" />

        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvNotification" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvNotification_PageIndexChanged" OnSortCommand="gvNotification_SortCommand">
            <MasterTableView DataKeyNames="HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="PluginName" HeaderText="Plugin" SortExpression="PluginName" />
              <rad:GridBoundColumn DataField="Minutes" HeaderText="Minutes" SortExpression="Minutes" />
              <rad:GridBoundColumn DataField="LastCheck" HeaderText="Last check" SortExpression="LastCheck" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartNotification" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Critical" Type="Bar" /><rad:ChartSeries Name="Warning" Type="Bar" /><rad:ChartSeries Name="Information" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockStatistics" runat="server" Title="Statistics"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Statistics" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Statistics" OnClick="btnGraph_Click" />
        <rad:RadComboBox ID="RadComboStatistics" runat="server" AutoPostBack="true" OnSelectedIndexChanged="RadComboStatistics_SelectedIndexChanged">
          <asp:ListItem Text="CPU" Value="CPU" /><asp:ListItem Text="Network" Value="NETWORK" /><asp:ListItem Text="RAM" Value="RAM" /><asp:ListItem Text="Disk" Value="DISK" />
        </rad:RadComboBox>
        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvStatistics" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="true" OnPageIndexChanged="gvStatistics_PageIndexChanged" OnSortCommand="gvStatistics_SortCommand" OnColumnCreated="gvStatistics_ColumnCreated">
            <MasterTableView DataKeyNames=""><Columns>

            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartStatistics" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Statistics" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockSoftware" runat="server" Title="Software"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Software" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Software" OnClick="btnGraph_Click" />
        <asp:TextBox ID="txtSoftwareSearch" runat="server" /><asp:ImageButton ID="btnSoftwareSearch" runat="server" ImageUrl="~/App_Themes/Theme1/Images/search.gif" AlternateText="Search" OnClick="btnSoftwareSearch_Click" />
        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvSoftware" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvSoftware_PageIndexChanged" OnSortCommand="gvSoftware_SortCommand">
            <MasterTableView DataKeyNames="HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="SWName" HeaderText="Software" SortExpression="SWName" />
              <rad:GridBoundColumn DataField="LastUpdate" HeaderText="Last update" SortExpression="LastUpdate" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartSoftware" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Software" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockPlugins" runat="server" Title="Plugins"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Plugins" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Plugins" OnClick="btnGraph_Click" />

        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvPlugins" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvPlugins_PageIndexChanged" OnSortCommand="gvPlugins_SortCommand">
            <MasterTableView DataKeyNames="HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="PluginName" HeaderText="Plugin" SortExpression="PluginName" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartPlugins" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Plugins" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
    </rad:RadDockingZone>
  </asp:Panel>
</td><td style="vertical-align:top;width:50%">
  <asp:Panel ID="Panel2" runat="server">
    <rad:RadDockingZone ID="RadDockingZone2" runat="server">
      <rad:RadDockableObject ID="RadDockServices" runat="server" Title="Stopped services"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Services" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Services" OnClick="btnGraph_Click" />

        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvServices" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvServices_PageIndexChanged" OnSortCommand="gvServices_SortCommand" OnItemCommand="gvServices_ItemCommand">
            <MasterTableView DataKeyNames="ID,HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="ServiceName" HeaderText="Service" SortExpression="ServiceName" />
              <rad:GridBoundColumn DataField="LastCheck" HeaderText="Last check" SortExpression="LastCheck" />
              <rad:GridButtonColumn CommandName="ServiceAction" Text="Start" UniqueName="ServiceAction" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartServices" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Services" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockProcesses" runat="server" Title="Processes"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Process" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Process" OnClick="btnGraph_Click" />
        <rad:RadComboBox ID="RadComboProcess" runat="server" AutoPostBack="true" OnSelectedIndexChanged="RadComboProcess_SelectedIndexChanged">
          <asp:ListItem Text="CPU usage" Value="CPUUsage" /><asp:ListItem Text="Memory usage" Value="MemoryUsage" />
        </rad:RadComboBox>
        <asp:TextBox ID="txtProcessSearch" runat="server" /><asp:ImageButton ID="btnProcessSearch" runat="server" ImageUrl="~/App_Themes/Theme1/Images/search.gif" AlternateText="Search" OnClick="btnProcessSearch_Click" />
        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvProcess" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvProcess_PageIndexChanged" OnSortCommand="gvProcess_SortCommand" OnItemCommand="gvProcess_ItemCommand">
            <MasterTableView DataKeyNames="ProcessID,HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="ProcessName" HeaderText="Process" SortExpression="ProcessName" />
              <rad:GridBoundColumn DataField="Value" HeaderText="Value" SortExpression="Value" />
              <rad:GridButtonColumn CommandName="ProcessAction" Text="Stop" UniqueName="ProcessAction" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartProcess" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Process" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockHardware" runat="server" Title="Hardware"><ContentTemplate>
        <asp:ImageButton ID="btnGrid" runat="server" ImageUrl="~/App_Themes/Theme1/Images/view.ico" AlternateText="Grid" ToolTip="Show as grid" CommandArgument="Hardware" OnClick="btnGrid_Click" />
        <asp:ImageButton ID="btnGraph" runat="server" ImageUrl="~/App_Themes/Theme1/Images/blue.gif" AlternateText="Chart" ToolTip="Show as chart" CommandArgument="Hardware" OnClick="btnGraph_Click" />
        <asp:TextBox ID="txtHardwareSearch" runat="server" /><asp:ImageButton ID="btnHardwareSearch" runat="server" ImageUrl="~/App_Themes/Theme1/Images/search.gif" AlternateText="Search" OnClick="btnHardwareSearch_Click" />
        <asp:Panel ID="pnlGrid" runat="server" ScrollBars="Auto">
          <rad:RadGrid ID="gvHardware" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false" OnPageIndexChanged="gvHardware_PageIndexChanged" OnSortCommand="gvHardware_SortCommand">
            <MasterTableView DataKeyNames="HostName"><Columns>
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="HWname" HeaderText="Hardware" SortExpression="HWname" />
              <rad:GridBoundColumn DataField="HWInfo" HeaderText="Information" SortExpression="HWInfo" />
              <rad:GridBoundColumn DataField="LastUpdate" HeaderText="Last update" SortExpression="LastUpdate" />
            </Columns></MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <rad:RadChart ID="chartHardware" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Hardware" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
      </ContentTemplate></rad:RadDockableObject>
      <rad:RadDockableObject ID="RadDockConfigure" runat="server" Title="Configure"><ContentTemplate>
        <div id="divMultipage" runat="server">
          <rad:RadTabStrip ID="tabConfigure" runat="server" MultiPageID="multiPageConfigure" OnTabClick="tabConfigure_Click">
            <Tabs>
              <rad:Tab ID="tabGeneral" runat="server" Text="Settings" />
              <rad:Tab ID="tabMaintenance" runat="server" Text="Maintenance" />
              <rad:Tab ID="tabActions" runat="server" Text="Actions" />
            </Tabs>
          </rad:RadTabStrip>
          <rad:RadMultiPage ID="multiPageConfigure" runat="server" ActiveViewIndex="0">
            <rad:PageView ID="pvGeneral" runat="server">
              <table>
                <tr><td>Company name</td><td><asp:TextBox ID="txtCompanyName" runat="server" /></td></tr>
                <tr><td>Page size</td><td><asp:TextBox ID="txtPageSize" runat="server" /></td></tr>
                <tr><td>Home page size</td><td><asp:TextBox ID="txtHomepagePageSize" runat="server" /></td></tr>
                <tr><td>Show records</td><td><rad:RadComboBox ID="RadComboConfigure" runat="server">
                  <asp:ListItem Text="Last month" /><asp:ListItem Text="Last week" /><asp:ListItem Text="Last day" /><asp:ListItem Text="Last hour" />
                </rad:RadComboBox></td></tr>
                <tr><td>Home page layout</td><td><rad:RadComboBox ID="cmbLayOut" runat="server">
                  <asp:ListItem Text="Chart" /><asp:ListItem Text="Grid" />
                </rad:RadComboBox></td></tr>
                <tr><td>Server name</td><td><asp:TextBox ID="txtServerName" runat="server" /></td></tr>
                <tr><td>Database name</td><td><asp:TextBox ID="txtDatabaseName" runat="server" /></td></tr>
                <tr><td>Authentication</td><td><rad:RadComboBox ID="cmbAuthentication" runat="server">
                  <asp:ListItem Text="Windows Authentication" /><asp:ListItem Text="SQL Server Authentication" />
                </rad:RadComboBox></td></tr>
                <tr><td>User name</td><td><asp:TextBox ID="txtDBUsername" runat="server" /></td></tr>
                <tr><td>Password</td><td><asp:TextBox ID="txtDBPassword" runat="server" TextMode="Password" /></td></tr>
              </table>
              <asp:Button ID="btnSave" runat="server" Text="Save" OnClick="btnSave_Click" />
              <asp:Label ID="lblStatus" runat="server" />
            </rad:PageView>
            <rad:PageView ID="pvMaintenance" runat="server">
              <rad:RadGrid ID="gvMaintenanceGrid" runat="server" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="CheckName"><Columns>
                  <rad:GridTemplateColumn UniqueName="Delete"><ItemTemplate><asp:CheckBox ID="chkDelete" runat="server" /></ItemTemplate></rad:GridTemplateColumn>
                  <rad:GridBoundColumn DataField="CheckName" HeaderText="Check" />
                  <rad:GridBoundColumn DataField="TotalRecords" HeaderText="Records" />
                </Columns></MasterTableView>
              </rad:RadGrid>
              Delete the records older than <rad:RadDatePicker ID="dtPicker1" runat="server" />
              <asp:Button ID="btnDelete" runat="server" Text="Delete" OnClick="btnDelete_Click" />
            </rad:PageView>
            <rad:PageView ID="pvActions" runat="server">
              <rad:RadGrid ID="gvAction" runat="server" AllowPaging="true" AllowSorting="true" OnPageIndexChanged="gvAction_PageIndexChanged" OnSortCommand="gvAction_SortCommand" />
            </rad:PageView>
          </rad:RadMultiPage>
        </div>
      </ContentTemplate></rad:RadDockableObject>
    </rad:RadDockingZone>
  </asp:Panel>
</td></tr></table>
</asp:Content>
