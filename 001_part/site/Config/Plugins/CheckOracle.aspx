<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckOracle" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckOracle</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <table>
    <tr><td>Database server</td><td><asp:TextBox ID="txtDBServername" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValServerName" runat="server" ControlToValidate="txtDBServername" ErrorMessage="Enter the server name" Display="Dynamic" /></td></tr>
    <tr><td>User name</td><td><asp:TextBox ID="txtUserName" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValDBUsername" runat="server" ControlToValidate="txtUserName" ErrorMessage="Enter the user name" Display="Dynamic" /></td></tr>
    <tr><td>Password</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /> <asp:RequiredFieldValidator ID="ReqFieldValDBPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="Enter the password" Display="Dynamic" /></td></tr>
  </table>
  <uc1:ucFrequency ID="UcFrequency1" runat="server" />
  <asp:CheckBox ID="CheckBox1" runat="server" Text="Check enabled" /><br />
  <asp:CheckBox ID="CheckBox2" runat="server" Text="Logging enabled" /><br />
  <asp:CheckBox ID="CheckBox4" runat="server" Text="Notify by e-mail" /><br />
  <asp:CheckBox ID="chkSMSNotify" runat="server" Text="Notify by SMS" /><br />
  <rad:RadAjaxPanel ID="AjaxPanelSave" runat="server" LoadingPanelID="LoadingPanel1">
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
