<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Plugins" Title="PelveNia - Plugins" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  // A tree node sends "tree\nvalue\ntext\nlevel"; the chart link sends "DrawChart\nwidth\nheight".
  function OnNodeClick(node) {
    if (node.Level > 0) window['PageAjaxManager'].AjaxRequest(node.TreeView + '\n' + node.Value + '\n' + node.Text + '\n' + node.Level);
  }
  function DrawChart() {
    window['PageAjaxManager'].AjaxRequest('DrawChart\n700\n400');
  }
</script>
<rad:RadAjaxManager ID="PageAjaxManager" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest">
  <AjaxSettings>
    <rad:AjaxSetting AjaxControlID="PageAjaxManager"><UpdatedControls><rad:AjaxUpdatedControl ControlID="contentPane" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="gvPlugins"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="chartPlugins"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
  </AjaxSettings>
</rad:RadAjaxManager>
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadSplitter ID="RadSplitter1" runat="server" Width="100%">
  <rad:RadPane ID="NavigationPane" runat="server" Width="220px">
    <rad:RadPanelbar ID="RadPanelbar1" runat="server">
      <Items>
        <rad:RadPanelItem Text="Plugins"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvPlugins" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Plugins" /></h3>
    <a href="javascript:DrawChart()">Chart</a>
    <asp:ImageButton ID="btnExportToExcel" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export" ToolTip="Export" Visible="false" />
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <rad:RadGrid ID="gvPlugins" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
          <MasterTableView DataKeyNames="HostName">
            <Columns>
              <rad:GridButtonColumn CommandName="Notification" Text="Notifications" UniqueName="Notification" />
              <rad:GridButtonColumn CommandName="Configure" Text="Configure" UniqueName="Configure" />
              <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
              <rad:GridBoundColumn DataField="OSName" HeaderText="Operating system" SortExpression="OSName" />
              <rad:GridBoundColumn DataField="LastCheck" HeaderText="Last check" SortExpression="LastCheck" />
              <rad:GridBoundColumn DataField="CheckSeconds" HeaderText="Interval (s)" SortExpression="CheckSeconds" />
              <rad:GridBoundColumn DataField="CheckEnabled" HeaderText="Enabled" SortExpression="CheckEnabled" />
              <rad:GridBoundColumn DataField="Result" HeaderText="Result" SortExpression="Result" />
              <rad:GridBoundColumn DataField="NotifyEnabled" HeaderText="Notify" SortExpression="NotifyEnabled" />
            </Columns>
          </MasterTableView>
        </rad:RadGrid>
        <asp:Panel ID="pnlChart" runat="server">
          <rad:RadChart ID="chartPlugins" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Hosts" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <asp:Panel ID="pnlDetails" runat="server">
          <h4><asp:Label ID="lblNotificationHostname" runat="server" /></h4>
          <asp:Panel ID="pnlNotification" runat="server">
            <rad:RadGrid ID="gvPluginNotification" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
              <MasterTableView DataKeyNames="ID">
                <Columns>
                  <rad:GridBoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" />
                  <rad:GridBoundColumn DataField="Hostname" HeaderText="Host" SortExpression="Hostname" />
                  <rad:GridBoundColumn DataField="CheckDate" HeaderText="Date" SortExpression="CheckDate" />
                  <rad:GridBoundColumn DataField="Description" HeaderText="Message" SortExpression="Description" />
                  <rad:GridBoundColumn DataField="Recovered" HeaderText="Recovered" SortExpression="Recovered" />
                  <rad:GridBoundColumn DataField="Result" HeaderText="Result" SortExpression="Result" />
                </Columns>
              </MasterTableView>
            </rad:RadGrid>
          </asp:Panel>
          <asp:Panel ID="pnlConfigure" runat="server">
            <rad:RadSplitter ID="SplitterConfigure" runat="server" Width="100%">
              <rad:RadPane ID="paneConfigure" runat="server" Width="100%" Height="500px" />
            </rad:RadSplitter>
          </asp:Panel>
        </asp:Panel>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
