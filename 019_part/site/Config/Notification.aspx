<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="TestPage" Title="PelveNia - Notification" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  // A tree node sends "tree\nvalue\ntext\nlevel"; the chart link sends "DrawChart\nwidth\nheight".
  function OnNodeClick(node) {
    if (node.Level > 0 || node.TreeView == 'tvSearch') window['PageAjaxManager'].AjaxRequest(node.TreeView + '\n' + node.Value + '\n' + node.Text + '\n' + node.Level);
  }
  function DrawChart() {
    window['PageAjaxManager'].AjaxRequest('DrawChart\n700\n400');
  }
</script>
<rad:RadAjaxManager ID="PageAjaxManager" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest">
  <AjaxSettings>
    <rad:AjaxSetting AjaxControlID="PageAjaxManager"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlNotificationGrid" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="gvNotification"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlNotificationGrid" LoadingPanelID="LoadingPanel1" /><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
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
        <rad:RadPanelItem Text="Notifications"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvNotification" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Plugins"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvPlugins" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Search"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvSearch" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Notifications" /></h3>
    <asp:DropDownList ID="ddlFilter" runat="server" AutoPostBack="true">
      <asp:ListItem Text="Last month" /><asp:ListItem Text="Last week" /><asp:ListItem Text="Last day" /><asp:ListItem Text="Last hour" />
    </asp:DropDownList>
    <asp:CheckBox ID="chkHeaderRecovered" runat="server" Text="Show recovered" AutoPostBack="true" />
    <a href="javascript:DrawChart()">Chart</a>
    <asp:ImageButton ID="btnExportToExcel" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export" ToolTip="Export" />
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <asp:Panel ID="pnlSearch" runat="server">
          <div id="divSearch" runat="server">
            Last <asp:TextBox ID="txtDate" runat="server" Columns="4" />
            <asp:DropDownList ID="ddlSelect" runat="server">
              <asp:ListItem Value="Minutes" /><asp:ListItem Value="Hours" /><asp:ListItem Value="Days" />
            </asp:DropDownList>
            Type <asp:DropDownList ID="ddlType" runat="server">
              <asp:ListItem Value="All" /><asp:ListItem Value="Info" /><asp:ListItem Value="Warning" /><asp:ListItem Value="Critical" />
            </asp:DropDownList>
            Recovered <asp:DropDownList ID="ddlRecovered" runat="server">
              <asp:ListItem Value="All" /><asp:ListItem Value="Yes" /><asp:ListItem Value="No" />
            </asp:DropDownList>
            Plugin <asp:DropDownList ID="ddlPlugins" runat="server" AutoPostBack="true" />
            <asp:Panel ID="pnlAdvanceSearch" runat="server">
              <div id="divAdvanceSearch" runat="server" visible="false">
                <asp:Label ID="lblAdvSearchText" runat="server" />
                <asp:TextBox ID="txtAdvSearchvalue" runat="server" />
                <asp:DropDownList ID="ddlAdvanceSearchValue" runat="server" />
              </div>
            </asp:Panel>
            From <asp:DropDownList ID="ddlTimeFrom" runat="server" /> to <asp:DropDownList ID="ddlTimeTo" runat="server" />
            <asp:Button ID="btnSearch" runat="server" Text="Search" /><br />
            Save as <asp:TextBox ID="TextBox1" runat="server" />
            <asp:Button ID="btnSaveSearch" runat="server" Text="Save search" />
          </div>
        </asp:Panel>
        <asp:Panel ID="pnlNotificationGrid" runat="server">
          <rad:RadGrid ID="gvNotification" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
            <MasterTableView DataKeyNames="ID">
              <Columns>
                <rad:GridButtonColumn CommandName="Details" Text="Details" UniqueName="Details" />
                <rad:GridBoundColumn DataField="ID" HeaderText="ID" Visible="false" />
                <rad:GridBoundColumn DataField="CheckName" HeaderText="Check" SortExpression="CheckName" />
                <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
                <rad:GridBoundColumn DataField="CheckDate" HeaderText="Date" SortExpression="CheckDate" />
                <rad:GridBoundColumn DataField="MessageString" HeaderText="Message" SortExpression="MessageString" />
                <rad:GridBoundColumn DataField="RecoveredDate" HeaderText="Recovered on" SortExpression="RecoveredDate" />
                <rad:GridTemplateColumn UniqueName="Recovered" HeaderText="Recovered">
                  <ItemTemplate><asp:CheckBox ID="chkRecoved" runat="server" AutoPostBack="true" OnCheckedChanged="chkRecoved_CheckChanged" /><asp:HiddenField ID="hdnCheckRecoved" runat="server" Value='<%# String.Concat(Eval("Recovered"), Environment.NewLine, Eval("ID"), Environment.NewLine, Eval("CheckName"), Environment.NewLine, Eval("HostName")) %>' /></ItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridBoundColumn DataField="Result" HeaderText="Result" SortExpression="Result" />
              </Columns>
            </MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <asp:Panel ID="pnlChart" runat="server">
          <rad:RadChart ID="chrtNotification" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Critical" Type="Bar" /><rad:ChartSeries Name="Warning" Type="Bar" /><rad:ChartSeries Name="Information" Type="Bar" /></ChartSeriesCollection></rad:RadChart>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <asp:Panel ID="pnlDetails" runat="server"><asp:DetailsView ID="dvNotification" runat="server" /></asp:Panel>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
