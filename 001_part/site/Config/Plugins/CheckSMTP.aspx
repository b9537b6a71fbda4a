<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckSMTP" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckSMTP</title>
<script type="text/javascript">
function OnChange(box) {
  document.getElementById('txtSMTPusername').disabled = !box.checked;
  document.getElementById('txtSMTPPassword').disabled = !box.checked;
}
</script>
</head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <table>
    <tr><td>SMTP server</td><td><asp:TextBox ID="txtSmtpServer" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValSMTPServer" runat="server" ControlToValidate="txtSmtpServer" ErrorMessage="Enter the SMTP server" Display="Dynamic" /></td></tr>
    <tr><td>E-mail from</td><td><asp:TextBox ID="txtEmailFrom" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValEmailFrom" runat="server" ControlToValidate="txtEmailFrom" ErrorMessage="Enter the sender" Display="Dynamic" /></td></tr>
    <tr><td>E-mail to</td><td><asp:TextBox ID="txtEmailTo" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValEmailTo" runat="server" ControlToValidate="txtEmailTo" ErrorMessage="Enter the recipient" Display="Dynamic" /></td></tr>
    <tr><td></td><td><asp:CheckBox ID="CheckBox3" runat="server" Text="Server needs authentication" /></td></tr>
    <tr><td>User name</td><td><asp:TextBox ID="txtSMTPusername" runat="server" /></td></tr>
    <tr><td>Password</td><td><asp:TextBox ID="txtSMTPPassword" runat="server" TextMode="Password" /></td></tr>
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
