<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Assets" Title="PelveNia - Assets" %>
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
    <rad:AjaxSetting AjaxControlID="gvAssets"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlGridView" LoadingPanelID="LoadingPanel1" /><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="chartAssets"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlGridView" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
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
        <rad:RadPanelItem Text="Hardware"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvHardware" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Additional Asset"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvAdditionalAssets" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Assets" /></h3>
    <a href="javascript:DrawChart()">Chart</a>
    <asp:ImageButton ID="btnExportToExcel" runat="server" ImageUrl="~/App_Themes/Theme1/Images/printer.png" AlternateText="Export" ToolTip="Export" />
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <asp:Panel ID="pnlGridView" runat="server">
          <rad:RadGrid ID="gvAssets" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
            <MasterTableView DataKeyNames="ID">
              <Columns>
                <rad:GridButtonColumn CommandName="Details" Text="Details" UniqueName="Details" />
                <rad:GridBoundColumn DataField="ID" HeaderText="ID" Visible="false" />
                <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" />
                <rad:GridBoundColumn DataField="HWName" HeaderText="Hardware" SortExpression="HWName" />
                <rad:GridBoundColumn DataField="HWInfo" HeaderText="Information" SortExpression="HWInfo" />
              </Columns>
            </MasterTableView>
          </rad:RadGrid>
          <rad:RadGrid ID="gvAdditionalAssets" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
            <MasterTableView DataKeyNames="ID">
              <Columns>
                <rad:GridButtonColumn CommandName="Details" Text="Details" UniqueName="Details" />
                <rad:GridBoundColumn DataField="ID" HeaderText="ID" ReadOnly="true" />
                <rad:GridTemplateColumn UniqueName="Name" HeaderText="Name" SortExpression="Name">
                  <ItemTemplate><asp:Label ID="lblName" runat="server" Text='<%# Eval("Name") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtName" runat="server" Text='<%# Eval("Name") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridTemplateColumn UniqueName="Category" HeaderText="Category" SortExpression="Category">
                  <ItemTemplate><asp:Label ID="lblCategory" runat="server" Text='<%# Eval("Category") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtCategory" runat="server" Text='<%# Eval("Category") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridTemplateColumn UniqueName="Producer" HeaderText="Producer" SortExpression="Producer">
                  <ItemTemplate><asp:Label ID="lblProducer" runat="server" Text='<%# Eval("Producer") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtProducer" runat="server" Text='<%# Eval("Producer") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridTemplateColumn UniqueName="Location" HeaderText="Location" SortExpression="Location">
                  <ItemTemplate><asp:Label ID="lblLocation" runat="server" Text='<%# Eval("Location") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtLocation" runat="server" Text='<%# Eval("Location") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridTemplateColumn UniqueName="Notes" HeaderText="Notes" SortExpression="Notes">
                  <ItemTemplate><asp:Label ID="lblNotes" runat="server" Text='<%# Eval("Notes") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtNotes" runat="server" Text='<%# Eval("Notes") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridBoundColumn DataField="InsertDate" HeaderText="Added" SortExpression="InsertDate" ReadOnly="true" />
                <rad:GridTemplateColumn UniqueName="IsRemoved" HeaderText="Removed" SortExpression="IsRemoved">
                  <ItemTemplate><asp:CheckBox ID="chkRemoved" runat="server" AutoPostBack="true" OnCheckedChanged="chkRemoved_CheckChanged" /><asp:HiddenField ID="hdnchkRemoved" runat="server" Value='<%# Eval("IsRemoved") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:CheckBox ID="chkEditRemoved" runat="server" Checked='<%# Convert.ToBoolean(Eval("IsRemoved")) %>' /><asp:CheckBox ID="chkRemoved" runat="server" Visible="false" /><asp:HiddenField ID="hdnchkRemoved" runat="server" Value='<%# Eval("IsRemoved") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridEditCommandColumn UniqueName="EditCommand" />
                <rad:GridButtonColumn CommandName="Delete" Text="Delete" UniqueName="DeleteCommand" />
              </Columns>
            </MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
        <asp:Panel ID="pnlChart" runat="server">
          <rad:RadChart ID="chartAssets" runat="server"><ChartSeriesCollection><rad:ChartSeries Name="Hardware" Type="Pie" /></ChartSeriesCollection></rad:RadChart>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <asp:Panel ID="pnlDetails" runat="server"><asp:DetailsView ID="dvAssets" runat="server" /></asp:Panel>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
