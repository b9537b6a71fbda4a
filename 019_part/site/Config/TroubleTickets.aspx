<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Config_TroubleTickets" Title="PelveNia - Trouble Tickets" %>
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
    <rad:AjaxSetting AjaxControlID="gvTroubleTicket"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlTroubleTicketGrid" LoadingPanelID="LoadingPanel1" /><rad:AjaxUpdatedControl ControlID="pnlDetails" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
    <rad:AjaxSetting AjaxControlID="RadPanelbar1"><UpdatedControls><rad:AjaxUpdatedControl ControlID="pnlTroubleTicketGrid" LoadingPanelID="LoadingPanel1" /></UpdatedControls></rad:AjaxSetting>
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
        <rad:RadPanelItem Text="Status"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvStatus" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <h3><asp:Label ID="lblName" runat="server" Text="Trouble Tickets" /></h3>
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="topPane" runat="server">
        <asp:Panel ID="pnlTroubleTicketGrid" runat="server">
          <rad:RadGrid ID="gvTroubleTicket" runat="server" AllowPaging="true" AllowSorting="true" AutoGenerateColumns="false">
            <MasterTableView DataKeyNames="ID,HostName">
              <Columns>
                <rad:GridButtonColumn CommandName="Details" Text="Details" UniqueName="Details" />
                <rad:GridBoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" ReadOnly="true" />
                <rad:GridBoundColumn DataField="HostName" HeaderText="Host" SortExpression="HostName" ReadOnly="true" />
                <rad:GridBoundColumn DataField="DateStart" HeaderText="Opened" SortExpression="DateStart" ReadOnly="true" />
                <rad:GridTemplateColumn UniqueName="Status" HeaderText="Status" SortExpression="Status">
                  <ItemTemplate><img id="imgStatus" runat="server" alt="" /><input type="hidden" id="hdnStatus" runat="server" value='<%# Eval("Status") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:DropDownList ID="ddlStatus" runat="server" DataSource='<%# GetTroubleTicketStatus() %>' /><img id="imgStatus" runat="server" alt="" /><input type="hidden" id="hdnStatus" runat="server" value='<%# Eval("Status") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridTemplateColumn UniqueName="Note" HeaderText="Notes" SortExpression="Note">
                  <ItemTemplate><asp:Label ID="lblNote" runat="server" Text='<%# Eval("Note") %>' /></ItemTemplate>
                  <EditItemTemplate><asp:TextBox ID="txtNotes" runat="server" TextMode="MultiLine" Text='<%# Eval("Note") %>' /></EditItemTemplate>
                </rad:GridTemplateColumn>
                <rad:GridBoundColumn DataField="DateFinish" HeaderText="Finished" SortExpression="DateFinish" ReadOnly="true" />
                <rad:GridEditCommandColumn UniqueName="EditCommand" />
              </Columns>
            </MasterTableView>
          </rad:RadGrid>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadSplitBar ID="RadSplitbar2" runat="server" />
      <rad:RadPane ID="BottomPane" runat="server">
        <asp:Panel ID="pnlDetails" runat="server"><asp:DetailsView ID="dvTroubleTickets" runat="server" /></asp:Panel>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
