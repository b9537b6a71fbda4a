<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Software" Title="PelveNia - Software" %>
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
    <rad:AjaxSetting AjaxControlID="gvSoftware"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlSoftwareGrid" LoadingPanelID="LoadingPanel1" /><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="chartSoftware"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlSoftwareGrid" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
  </AjaxSettings>
</rad:RadAjaxManager>
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadSplitter ID="RadSplitter1" runat="server" Width="100%">
  <rad:RadPane ID="NavigationPane" runat="server" Width="220px">
    <rad:RadPanelbar ID="RadPanelbar1" runat="server">
      <Items>
        <rad:RadPanelItem Text="Clients"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvClients" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Software"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvSoftware" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Software" /></h3>
    <a href="javascript:DrawChart()">Chart</a>
    <asp:CheckBox ID="chkHotFix" runat="server" Text="Show hot fixes" AutoPostBack="true" />
    <asp:ImageButton ID="btnExportToExcel" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export" ToolTip="Export" />
    <input type="hidden" id="hdnUpDown" runat="server" />
    <div>
      Name <asp:TextBox ID="txtSoftwareName" runat="server" />
      Producer <asp:TextBox ID="txtSoftwareProducer" runat="server" />
      Version <asp:TextBox ID="txtSoftwareVersion" runat="server" />
      <asp:CheckBox ID="chkFilterHost" runat="server" Text="Only the chosen client" />
      <asp:Button ID="btnSearch" runat="server" Text="Search" />
    </div>
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <asp:Panel ID="pnlSoftwareGrid" runat="server">
          <rad:RadGrid ID="gvSoftware" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
            <MasterTableView DataKeyNames="ID">
              <Columns>
                <rad:GridButtonColumn CommandName="Details" Text="Details" UniqueName="Details" />
                <rad:GridBoundColumn DataField="ID" HeaderText="ID" Visible="false" />
                <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
                <rad:GridBoundColumn DataField="SWName" HeaderText="Software" SortExpression="SWName" />
                <rad:GridBoundColumn DataField="Producer" HeaderText="Producer" SortExpression="Producer" />
                <rad:GridBoundColumn DataField="Version" HeaderText="Version" SortExpression="Version" />
              </Columns>
            </MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <asp:Panel ID="pnlChart" runat="server">
          <rad:RadChart ID="chartSoftware" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Hosts" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <asp:Panel ID="pnlDetails" runat="server"><asp:DetailsView ID="dvSoftware" runat="server" /></asp:Panel>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
