<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckScript" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckScript</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <table>
    <tr><td>Alias</td><td><asp:TextBox ID="TxtAlias" runat="server" /></td></tr>
    <tr><td>Script file</td><td><asp:TextBox ID="txtScriptFilePath" runat="server" Columns="50" /> <asp:RequiredFieldValidator ID="reqFieldValScriptFilePath" runat="server" ControlToValidate="txtScriptFilePath" ErrorMessage="Enter the script file" Display="Dynamic" /></td></tr>
    <tr><td></td><td><asp:Label ID="lbl1" runat="server" Text="The script's exit code gives the status: 0 OK, 1 warning, 2 error." /></td></tr>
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
