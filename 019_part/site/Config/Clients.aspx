<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Clients" Title="PelveNia - Clients" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  // A host of the clients tree sends "tvClients\ngroup\nhost\nlevel".
  function OnNodeClick(node) {
    if (node.Level == 2) window['PageAjaxManager'].AjaxRequest(node.TreeView + '\n' + node.Value + '\n' + node.Text + '\n' + node.Level);
  }
  function popUpWindow(url, left, top, width, height) {
    window.open(url, 'popUpWindow', 'left=' + left + ',top=' + top + ',width=' + width + ',height=' + height + ',resizable=yes,scrollbars=yes');
  }
  function ExpandDetailPane() {
    var pane = document.getElementById('ctl00_ContentPlaceHolder1_BottomPane');
    if (pane) pane.style.display = '';
  }
</script>
<rad:RadAjaxManager ID="PageAjaxManager" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest" />
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadSplitter ID="RadSplitter1" runat="server" Width="100%">
  <rad:RadPane ID="NavigationPane" runat="server" Width="200px">
    <rad:RadPanelbar ID="RadPanelbar1" runat="server">
      <Items>
        <rad:RadPanelItem Text="Clients"><Items><rad:RadPanelItem><ItemTemplate>
          <asp:ImageButton ID="btnConfigGroupExport" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export the clients" ToolTip="Export the clients" OnClick="btnConfigGroupExport_Click" />
          <rad:RadTreeView ID="tvClients" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Clients" /></h3>
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <asp:Panel ID="pnlClientDetailGrid" runat="server">
          <rad:RadGrid ID="gvClientDetails" runat="server" />
        </asp:Panel>
        <asp:Panel ID="pnlClientGeneralInformation" runat="server" Visible="false">
          <asp:Panel ID="Panel1" runat="server">
            <table>
              <tr><td>Host name</td><td><asp:TextBox ID="lblHostName" runat="server" ReadOnly="true" /></td></tr>
              <tr><td>Work group</td><td><asp:TextBox ID="txtWorkGroup" runat="server" />
                <asp:ImageButton ID="btnChangeGroup" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Group.gif" AlternateText="Change group" ToolTip="Change group" /></td></tr>
              <tr><td>Service started</td><td><asp:Label ID="lblHMServiceStartTime" runat="server" /></td></tr>
              <tr><td>Operating system</td><td><asp:Label ID="lblOS" runat="server" /></td></tr>
              <tr><td>Client version</td><td><asp:Label ID="lblClientVersion" runat="server" /></td></tr>
              <tr><td>Remote action</td><td>
                <rad:RadComboBox ID="RadComboRemoteAction" runat="server">
                  <asp:ListItem Text="Select an action" Value="" />
                  <asp:ListItem Text="Log off" Value="LogOff" />
                  <asp:ListItem Text="Power off" Value="PowerOff" />
                  <asp:ListItem Text="Reboot" Value="Reboot" />
                  <asp:ListItem Text="Shut down" Value="Shutdown" />
                  <asp:ListItem Text="Suspend" Value="Suspend" />
                  <asp:ListItem Text="Hibernate" Value="Hibernate" />
                </rad:RadComboBox>
                <asp:Button ID="btnAddRemoteAction" runat="server" Text="Add" /></td></tr>
              <tr><td>Location</td><td><asp:TextBox ID="txtClientLocation" runat="server" />
                <asp:ImageButton ID="btnClientLocationSave" runat="server" ImageUrl="~/App_Themes/Theme1/Images/star.gif" AlternateText="Save location" ToolTip="Save location" /></td></tr>
            </table>
          </asp:Panel>
          <asp:Panel ID="pnlFilter" runat="server">
            <asp:DropDownList ID="ddlNotificationFilter" runat="server" AutoPostBack="true">
              <asp:ListItem Text="Last month" />
              <asp:ListItem Text="Last 7 days" />
              <asp:ListItem Text="Last day" />
              <asp:ListItem Text="Last hour" />
            </asp:DropDownList>
            <asp:CheckBox ID="chkHotFix" runat="server" Text="Show hot fixes" AutoPostBack="true" />
            <asp:ImageButton ID="btnExportToExcel" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export" ToolTip="Export" />
          </asp:Panel>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <rad:RadTabStrip ID="tabClientInfo" runat="server" MultiPageID="multiPageClientInfo">
          <Tabs>
            <rad:Tab ID="tabGeneral" runat="server" Text="General" />
            <rad:Tab ID="tabPlugin" runat="server" Text="Plugins" />
            <rad:Tab ID="tabSoftware" runat="server" Text="Software" />
            <rad:Tab ID="tabHardware" runat="server" Text="Hardware" />
            <rad:Tab ID="tabProcesses" runat="server" Text="Processes" />
            <rad:Tab ID="tabServices" runat="server" Text="Services" />
            <rad:Tab ID="tabNotification" runat="server" Text="Notifications" />
            <rad:Tab ID="tabLogBook" runat="server" Text="Log Book" />
          </Tabs>
        </rad:RadTabStrip>
        <rad:RadMultiPage ID="multiPageClientInfo" runat="server" ActiveViewIndex="0">
          <rad:PageView ID="GeneralPage" runat="server">
            <rad:RadChart ID="chrtMemoryUsage" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Memory" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
            <rad:RadChart ID="chrtCPUUsage" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="CPU" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
            <rad:RadChart ID="chrtNetworkUsage" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Network" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
            <asp:Panel ID="pnlDiskUsageChart" runat="server"><asp:Table ID="tblDiskUsageChart" runat="server" /></asp:Panel>
          </rad:PageView>
          <rad:PageView ID="PluginPage" runat="server">
            <asp:Panel ID="pnlPluginGrid" runat="server">
              <rad:RadGrid ID="gvPlugin" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="PluginName">
                  <Columns>
                    <rad:GridBoundColumn DataField="PluginName" HeaderText="Plugin" SortExpression="PluginName" />
                    <rad:GridBoundColumn DataField="LastCheck" HeaderText="Last check" SortExpression="LastCheck" />
                    <rad:GridBoundColumn DataField="CheckEnabled" HeaderText="Enabled" SortExpression="CheckEnabled" />
                    <rad:GridBoundColumn DataField="NotifyEnabled" HeaderText="Notify" SortExpression="NotifyEnabled" />
                    <rad:GridBoundColumn DataField="CheckSeconds" HeaderText="Interval (s)" SortExpression="CheckSeconds" />
                    <rad:GridBoundColumn DataField="Result" HeaderText="Result" SortExpression="Result" />
                    <rad:GridTemplateColumn UniqueName="Configure"><ItemTemplate><asp:LinkButton ID="lnkConfigure" runat="server" Text="Configure" /></ItemTemplate></rad:GridTemplateColumn>
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="SoftwarePage" runat="server">
            <asp:Panel ID="pnlSoftwareGrid" runat="server">
              <rad:RadGrid ID="gvSoftware" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ID">
                  <Columns>
                    <rad:GridBoundColumn DataField="SWName" HeaderText="Software" SortExpression="SWName" />
                    <rad:GridBoundColumn DataField="Producer" HeaderText="Producer" SortExpression="Producer" />
                    <rad:GridBoundColumn DataField="Version" HeaderText="Version" SortExpression="Version" />
                    <rad:GridBoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="HardwarePage" runat="server">
            <asp:Panel ID="pnlHardwareGrid" runat="server">
              <rad:RadGrid ID="gvHardware" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ID">
                  <Columns>
                    <rad:GridBoundColumn DataField="HWName" HeaderText="Hardware" SortExpression="HWName" />
                    <rad:GridBoundColumn DataField="HWInfo" HeaderText="Information" SortExpression="HWInfo" />
                    <rad:GridBoundColumn DataField="Notes" HeaderText="Notes" SortExpression="Notes" />
                    <rad:GridBoundColumn DataField="LastUpdate" HeaderText="Last update" SortExpression="LastUpdate" />
                    <rad:GridBoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="ProcessesPage" runat="server">
            <asp:Panel ID="pnlProcessesGrid" runat="server">
              <rad:RadGrid ID="gvProcesses" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ProcessID">
                  <Columns>
                    <rad:GridBoundColumn DataField="ProcessName" HeaderText="Process" SortExpression="ProcessName" />
                    <rad:GridBoundColumn DataField="ProcessID" HeaderText="PID" SortExpression="ProcessID" />
                    <rad:GridBoundColumn DataField="PageFault" HeaderText="Page faults" SortExpression="PageFault" />
                    <rad:GridBoundColumn DataField="MemoryUsage" HeaderText="Memory [MB]" SortExpression="MemoryUsage" />
                    <rad:GridBoundColumn DataField="CPUUsage" HeaderText="CPU" SortExpression="CPUUsage" />
                    <rad:GridButtonColumn CommandName="ProcessAction" Text="Stop" UniqueName="ProcessAction" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="ServicesPage" runat="server">
            <asp:Panel ID="pnlServicesGrid" runat="server">
              <rad:RadGrid ID="gvServices" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ID">
                  <Columns>
                    <rad:GridBoundColumn DataField="ServiceName" HeaderText="Service" SortExpression="ServiceName" />
                    <rad:GridBoundColumn DataField="Description" HeaderText="Description" SortExpression="Description" />
                    <rad:GridBoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" />
                    <rad:GridBoundColumn DataField="StartUpType" HeaderText="Start-up" SortExpression="StartUpType" />
                    <rad:GridButtonColumn CommandName="ServiceAction" DataTextField="Action" UniqueName="ServiceAction" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="NotificationPage" runat="server">
            <asp:Panel ID="pnlNotificationGrid" runat="server">
              <rad:RadGrid ID="gvNotification" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ID">
                  <Columns>
                    <rad:GridBoundColumn DataField="ID" HeaderText="ID" Visible="false" />
                    <rad:GridBoundColumn DataField="HostName" HeaderText="Host" Visible="false" />
                    <rad:GridBoundColumn DataField="CheckDate" HeaderText="Date" SortExpression="CheckDate" />
                    <rad:GridBoundColumn DataField="CheckName" HeaderText="Check" SortExpression="CheckName" />
                    <rad:GridBoundColumn DataField="MessageString" HeaderText="Message" SortExpression="MessageString" />
                    <rad:GridBoundColumn DataField="Recovered" HeaderText="Recovered" SortExpression="Recovered" />
                    <rad:GridBoundColumn DataField="UniqueColumns" Visible="false" />
                    <rad:GridBoundColumn DataField="Result" HeaderText="Result" SortExpression="Result" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
          <rad:PageView ID="LogBookPage" runat="server">
            <asp:Panel ID="pnlLogBook" runat="server">
              <rad:RadGrid ID="gvLogBook" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
                <MasterTableView DataKeyNames="ID">
                  <Columns>
                    <rad:GridTemplateColumn UniqueName="InitInsert"><HeaderTemplate><asp:LinkButton ID="lnkAddNote" runat="server" CommandName="InitInsert" Text="Add note" /></HeaderTemplate></rad:GridTemplateColumn>
                    <rad:GridBoundColumn DataField="ID" HeaderText="ID" ReadOnly="true" />
                    <rad:GridBoundColumn DataField="InsertDate" HeaderText="Date" SortExpression="InsertDate" ReadOnly="true" />
                    <rad:GridBoundColumn DataField="HostName" HeaderText="Host" ReadOnly="true" />
                    <rad:GridBoundColumn DataField="Note" HeaderText="Note" SortExpression="Note" />
                    <rad:GridBoundColumn DataField="User" HeaderText="User" SortExpression="User" />
                    <rad:GridEditCommandColumn UniqueName="EditCommand" />
                    <rad:GridButtonColumn CommandName="Delete" Text="Delete" UniqueName="DeleteCommand" />
                  </Columns>
                </MasterTableView>
              </rad:RadGrid>
            </asp:Panel>
          </rad:PageView>
        </rad:RadMultiPage>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
