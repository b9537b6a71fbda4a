<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckEvent" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckEvent</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <rad:RadAjaxPanel ID="AjaxPanelAddEvent" runat="server" LoadingPanelID="LoadingPanel1">
    <asp:Panel ID="Panel1" runat="server">
      <asp:TreeView ID="TreeView2" runat="server" ShowCheckBoxes="All" ShowLines="true" />
    </asp:Panel>
    <asp:DropDownList ID="DropDownFilter" runat="server" />
    <asp:TextBox ID="TextBox1" runat="server" />
    <asp:Button ID="btnAdd" runat="server" Text="Add" CausesValidation="false" />
    <asp:Button ID="btnRemove" runat="server" Text="Remove ticked" CausesValidation="false" />
  </rad:RadAjaxPanel>
  <asp:RadioButton ID="RadioButton46" runat="server" GroupName="Logic" Text="Report the events that match (inclusion)" /><br />
  <asp:RadioButton ID="RadioButton47" runat="server" GroupName="Logic" Text="Report the events that do not match (exclusion)" /><br />
  <asp:CheckBox ID="CheckBox1" runat="server" Text="Check enabled" /><br />
  <asp:CheckBox ID="CheckBox2" runat="server" Text="Logging enabled" /><br />
  <asp:CheckBox ID="CheckBox4" runat="server" Text="Notify by e-mail" /><br />
  <asp:CheckBox ID="chkSMSNotify" runat="server" Text="Notify by SMS" /><br />
  <asp:CheckBox ID="CheckBox3" runat="server" Text="Manual recovery" /><br />
  <rad:RadAjaxPanel ID="RadAjaxPanel1" runat="server" LoadingPanelID="LoadingPanel1">
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnAssignTo" runat="server" Text="Assign To" CausesValidation="false" />
    <asp:Label ID="statusLabel" runat="server" />
  </rad:RadAjaxPanel>
  <input type="hidden" id="hdnConfigType" runat="server" />
  <input type="hidden" id="hdnConfigName" runat="server" />
  <rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image2" runat="server" AlternateText="Loading..." /></rad:AjaxLoadingPanel>
</form>
</body>
</html>
