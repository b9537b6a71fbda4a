<%@ Page AutoEventWireup="false" MasterPageFile="~/MasterPage.master" Inherits="SiteConfiguration" Title="PelveNia - Site Configuration" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
  function byId(id) { return document.getElementById(id); }
  function field(name) { var f = document.forms[0].elements; for (var i = 0; i < f.length; i++) if (f[i].name && f[i].name.match(new RegExp('\\$' + name + '$'))) return f[i]; return null; }
  // Registration: the key buttons need a company name and e-mail, Submit also both keys.
  function EnableDisableControl() {
    var company = field('txtCompanyName'), mail = field('txtEmail'), k1 = field('txtKey1'), k2 = field('txtKey2');
    if (!company) return;
    var filled = company.value != '' && mail.value != '';
    field('btnGetKeys').disabled = !filled;
    field('btnGetKey2').disabled = !(filled && k1.value != '');
    field('btnSubmitRegistration').disabled = !(filled && k1.value != '' && k2.value != '');
  }
  // Database: user name and password are used with SQL Server authentication only.
  function OnSelectedIndexChanged(combo) {
    var sql = combo.selectedIndex == 1;
    field('txtDatabaseUserName').disabled = !sql;
    field('txtDatabasePassword').disabled = !sql;
  }
  // Proxy: user name and password are used when the proxy asks for them.
  function OnCheckedChange(box) {
    field('txtProxyUserName').disabled = !box.checked;
    field('txtProxyPassword').disabled = !box.checked;
  }
  function OnSiteConfigClick(node) {
    if (node.Level > 0) window['SiteConfigAjaxManager'].AjaxRequest('tvSiteConfiguration\n' + node.Value);
  }
</script>
<rad:RadAjaxManager ID="SiteConfigAjaxManager" runat="server" ClientIDMode="Static" OnAjaxRequest="AjaxManager1_AjaxRequest" />
<rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image1" runat="server" ImageUrl="~/App_Themes/Theme1/Images/Loading.gif" /></rad:AjaxLoadingPanel>
<rad:RadSplitter ID="RadSplitter1" runat="server" Width="100%">
  <rad:RadPane ID="NavigationPane" runat="server" Width="200px">
    <rad:RadPanelbar ID="RadPanelbar1" runat="server">
      <Items>
        <rad:RadPanelItem Text="Site Configuration">
          <ItemTemplate>
            <rad:RadTreeView ID="tvSiteConfiguration" runat="server" AfterClientClick="OnSiteConfigClick">
              <Nodes>
                <rad:RadTreeNode Text="Site Configuration" Value="SiteConfiguration">
                  <Nodes>
                    <rad:RadTreeNode Text="Database" Value="Database" />
                    <rad:RadTreeNode Text="Registration" Value="Registration" />
                    <rad:RadTreeNode Text="Remove Client" Value="RemoveClient" />
                    <rad:RadTreeNode Text="Proxy Setting" Value="ProxySetting" />
                  </Nodes>
                </rad:RadTreeNode>
              </Nodes>
            </rad:RadTreeView>
          </ItemTemplate>
        </rad:RadPanelItem>
      </Items>
    </rad:RadPanelbar>
  </rad:RadPane>
  <rad:RadSplitBar ID="RadSplitBar1" runat="server" />
  <rad:RadPane ID="contentPane" runat="server">
    <asp:Panel ID="pnlContent" runat="server">
      <h3><asp:Label ID="lblName" runat="server" /></h3>
      <asp:Label ID="ltrStatus" runat="server" /><br />
      <asp:MultiView ID="multiViewSiteConfiguration" runat="server">
        <asp:View ID="viewDatabase" runat="server">
          <table>
            <tr><td>Server name</td><td><asp:TextBox ID="txtServerName" runat="server" /></td></tr>
            <tr><td>Database name</td><td><asp:TextBox ID="txtDatabaseName" runat="server" /></td></tr>
            <tr><td>Authentication</td><td><asp:DropDownList ID="cmbAuthentication" runat="server">
              <asp:ListItem Text="Windows Authentication" Value="0" />
              <asp:ListItem Text="SQL Server Authentication" Value="1" />
            </asp:DropDownList></td></tr>
            <tr><td>User name</td><td><asp:TextBox ID="txtDatabaseUserName" runat="server" /></td></tr>
            <tr><td>Password</td><td><asp:TextBox ID="txtDatabasePassword" runat="server" TextMode="Password" /></td></tr>
          </table>
          <asp:Button ID="btnTestDatabaseConnection" runat="server" Text="Test Connection" />
          <asp:Button ID="btnSaveDatabaseConfiguration" runat="server" Text="Save" />
          <asp:Button ID="btnCreateDatabase" runat="server" Text="Create Database" Visible="false" />
        </asp:View>
        <asp:View ID="viewRegistration" runat="server">
          <table>
            <tr><td>Company name</td><td><asp:TextBox ID="txtCompanyName" runat="server" />
              <asp:RequiredFieldValidator ID="reqCompanyName" runat="server" ControlToValidate="txtCompanyName" ErrorMessage="*" ValidationGroup="Registration" /></td></tr>
            <tr><td>E-mail</td><td><asp:TextBox ID="txtEmail" runat="server" />
              <asp:RequiredFieldValidator ID="reqEmail" runat="server" ControlToValidate="txtEmail" ErrorMessage="*" ValidationGroup="Registration" />
              <asp:RegularExpressionValidator ID="regEmail" runat="server" ControlToValidate="txtEmail" ErrorMessage="Invalid e-mail" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ValidationGroup="Registration" /></td></tr>
            <tr><td>Key 1</td><td><asp:TextBox ID="txtKey1" runat="server" /></td></tr>
            <tr><td>Key 2</td><td><asp:TextBox ID="txtKey2" runat="server" /></td></tr>
          </table>
          <asp:CheckBox ID="chkEULA" runat="server" Text="I agree to the licence agreement (EULA)" /><br />
          <asp:Button ID="btnGetKeys" runat="server" Text="Get Keys" ValidationGroup="Registration" />
          <asp:Button ID="btnGetKey2" runat="server" Text="Get Key 2" ValidationGroup="Registration" />
          <asp:Button ID="btnSubmitRegistration" runat="server" Text="Submit" ValidationGroup="Registration" />
        </asp:View>
        <asp:View ID="viewRemoveClient" runat="server">
          <asp:Panel ID="pnlRemoveClientTreeView" runat="server">
            <rad:RadTreeView ID="tvclients" runat="server" CheckBoxes="true" ImagesBaseDir="~/App_Themes/Theme1/Images/" />
          </asp:Panel>
          <asp:Button ID="btnRemoveClient" runat="server" Text="Remove" />
        </asp:View>
        <asp:View ID="viewProxyParameters" runat="server">
          <table>
            <tr><td>Proxy server</td><td><asp:TextBox ID="txtProxyServer" runat="server" /></td></tr>
            <tr><td>Proxy port</td><td><asp:TextBox ID="txtProxyPort" runat="server" />
              <asp:RegularExpressionValidator ID="RegExValNumericProxyPort" runat="server" ControlToValidate="txtProxyPort" ErrorMessage="Numbers only" ValidationExpression="\d*" /></td></tr>
            <tr><td colspan="2"><asp:CheckBox ID="chkProxyAuthenticated" runat="server" Text="The proxy needs a user name and password" /></td></tr>
            <tr><td>User name</td><td><asp:TextBox ID="txtProxyUserName" runat="server" /></td></tr>
            <tr><td>Password</td><td><asp:TextBox ID="txtProxyPassword" runat="server" TextMode="Password" /></td></tr>
          </table>
          <asp:Button ID="btnSaveProxySettings" runat="server" Text="Save" />
        </asp:View>
      </asp:MultiView>
    </asp:Panel>
  </rad:RadPane>
</rad:RadSplitter>
</asp:Content>
