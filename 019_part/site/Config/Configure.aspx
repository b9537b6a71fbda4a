<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="Configure" Title="PelveNia - Configure" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  // A click on a tree node sends "tree\nvalue\ntext\nlevel"; the clients tree answers for hosts only.
  function OnNodeClick(node) {
    if (node.Level == 0 || (node.TreeView == 'tvClients' && node.Level < 2)) return;
    window['RadAjaxManager1'].AjaxRequest(node.TreeView + '\n' + node.Value + '\n' + node.Text + '\n' + node.Level);
  }
</script>
<rad:RadAjaxManager ID="RadAjaxManager1" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest" />
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadSplitter ID="RadSplitter1" runat="server" Width="100%">
  <rad:RadPane ID="navigationPane" runat="server" Width="200px">
    <rad:RadPanelbar ID="RadPanelbar1" runat="server">
      <Items>
        <rad:RadPanelItem Text="Clients"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvClients" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Configuration"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvConfiguration" runat="server" AfterClientClick="OnNodeClick" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="Radsplitbar1" runat="server" />
  <rad:RadPane ID="RadPane1" runat="server" Width="200px">
    <rad:RadPanelbar ID="RadPanelbar2" runat="server">
      <Items>
        <rad:RadPanelItem Text="General"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvGeneral" runat="server" AfterClientClick="OnNodeClick">
            <Nodes><rad:RadTreeNode Text="General" Value="General" Expanded="true"><Nodes>
              <rad:RadTreeNode Text="Notification Rule" Value="NotificationRule" />
            </Nodes></rad:RadTreeNode></Nodes>
          </rad:RadTreeView>
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Plugins"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvPlugins" runat="server" AfterClientClick="OnNodeClick">
            <Nodes><rad:RadTreeNode Text="Plugins" Value="Plugins" Expanded="true"><Nodes>
                    <rad:RadTreeNode Text="CheckAdminGroup" Value="CheckAdminGroup" />
                    <rad:RadTreeNode Text="CheckCPU" Value="CheckCPU" />
                    <rad:RadTreeNode Text="CheckDisk" Value="CheckDisk" />
                    <rad:RadTreeNode Text="CheckEvent" Value="CheckEvent" />
                    <rad:RadTreeNode Text="CheckFolderChanges" Value="CheckFolderChanges" />
                    <rad:RadTreeNode Text="CheckFTP" Value="CheckFTP" />
                    <rad:RadTreeNode Text="CheckHttp" Value="CheckHttp" />
                    <rad:RadTreeNode Text="CheckIMAP4" Value="CheckIMAP4" />
                    <rad:RadTreeNode Text="CheckInstalledSW" Value="CheckInstalledSW" />
                    <rad:RadTreeNode Text="CheckMemory" Value="CheckMemory" />
                    <rad:RadTreeNode Text="CheckMSSQL" Value="CheckMSSQL" />
                    <rad:RadTreeNode Text="CheckMySQL" Value="CheckMySQL" />
                    <rad:RadTreeNode Text="CheckNetwork" Value="CheckNetwork" />
                    <rad:RadTreeNode Text="CheckNTBackup" Value="CheckNTBackup" />
                    <rad:RadTreeNode Text="CheckNumOfProcesses" Value="CheckNumOfProcesses" />
                    <rad:RadTreeNode Text="CheckOracle" Value="CheckOracle" />
                    <rad:RadTreeNode Text="CheckPageFaults" Value="CheckPageFaults" />
                    <rad:RadTreeNode Text="CheckPing" Value="CheckPing" />
                    <rad:RadTreeNode Text="CheckPOP3" Value="CheckPOP3" />
                    <rad:RadTreeNode Text="CheckSchedTasks" Value="CheckSchedTasks" />
                    <rad:RadTreeNode Text="CheckScript" Value="CheckScript" />
                    <rad:RadTreeNode Text="CheckServices" Value="CheckServices" />
                    <rad:RadTreeNode Text="CheckSMTP" Value="CheckSMTP" />
                    <rad:RadTreeNode Text="CheckSQLSec" Value="CheckSQLSec" />
            </Nodes></rad:RadTreeNode></Nodes>
          </rad:RadTreeView>
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Notifications"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvNotification" runat="server" AfterClientClick="OnNodeClick">
            <Nodes><rad:RadTreeNode Text="Notifications" Value="Notifications" Expanded="true"><Nodes>
              <rad:RadTreeNode Text="E-Mail" Value="Email" />
              <rad:RadTreeNode Text="SMS" Value="SMS" />
              <rad:RadTreeNode Text="NET SEND" Value="NETSEND" />
              <rad:RadTreeNode Text="Script" Value="Script" />
            </Nodes></rad:RadTreeNode></Nodes>
          </rad:RadTreeView>
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
        <rad:RadPanelItem Text="Add-Ons"><Items><rad:RadPanelItem><ItemTemplate>
          <rad:RadTreeView ID="tvAddOn" runat="server" AfterClientClick="OnNodeClick">
            <Nodes><rad:RadTreeNode Text="Add-Ons" Value="AddOn" Expanded="true"><Nodes>
              <rad:RadTreeNode Text="VNC" Value="VNC" />
              <rad:RadTreeNode Text="Asset Management" Value="AssetMGMT" />
              <rad:RadTreeNode Text="Import Configuration" Value="ImportConfiguration" />
            </Nodes></rad:RadTreeNode></Nodes>
          </rad:RadTreeView>
        </ItemTemplate></rad:RadPanelItem></Items></rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="Radsplitbar2" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <rad:RadSplitter ID="RadSplitter2" runat="server" Orientation="Horizontal" Width="100%">
      <rad:RadPane ID="DetailPane" runat="server">
        <asp:Panel ID="pnlConfiguration" runat="server">
          <div id="divClientInformation" runat="server">
            Client: <asp:Label ID="lblClientName" runat="server" /><br />
            Group: <asp:TextBox ID="txtGroupName" runat="server" />
            <asp:ImageButton ID="btnChangeGroup" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Group.gif" AlternateText="Change group" ToolTip="Change group" />
          </div>
          <div id="divConfigInfomation" runat="server">
            Configuration: <asp:Label ID="lblConfigName" runat="server" />
            <asp:ImageButton ID="btnAssignTo" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Config.gif" AlternateText="Assign to all" ToolTip="Assign to all" /><br />
            Name: <asp:TextBox ID="txtConfigName" runat="server" />
            <asp:ImageButton ID="btnSaveConfiguration" runat="server" ImageUrl="~/App_Themes/Theme1/Images/star.gif" AlternateText="Save" ToolTip="Save" />
            <asp:ImageButton ID="btnDeleteConfiguration" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Criticle.gif" AlternateText="Delete" ToolTip="Delete" />
          </div>
        </asp:Panel>
      </rad:RadPane>
      <rad:RadPane ID="RadPane2" runat="server">
        <rad:RadSplitter ID="RadSplitter3" runat="server" Width="100%">
          <rad:RadPane ID="PluginPane" runat="server" Width="100%" Height="600px" />
        </rad:RadSplitter>
      </rad:RadPane>
    </rad:RadSplitter>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
