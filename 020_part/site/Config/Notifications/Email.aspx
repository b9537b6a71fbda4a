<%@ Page AutoEventWireup="false" Inherits="Notifications_Email" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>E-mail notification</title>
<script type="text/javascript">
function OnChange(box) {
  document.getElementById('SMTPUsername').disabled = !box.checked;
  document.getElementById('SMTPPassword').disabled = !box.checked;
}
</script>
</head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <table>
    <tr><td>Sender address</td><td><asp:TextBox ID="TxtFrom" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValFrom" runat="server" ControlToValidate="TxtFrom" ErrorMessage="Enter the sender address" Display="Dynamic" /></td></tr>
    <tr><td>Sender name</td><td><asp:TextBox ID="TxtFromName" runat="server" /></td></tr>
    <tr><td>Receiver address</td><td><asp:TextBox ID="TxtTo" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValReceiver" runat="server" ControlToValidate="TxtTo" ErrorMessage="Enter the receiver address" Display="Dynamic" /></td></tr>
    <tr><td>SMTP server</td><td><asp:TextBox ID="TxtSMTPServer" runat="server" /> <asp:RequiredFieldValidator ID="ReqFieldValSMTPServer" runat="server" ControlToValidate="TxtSMTPServer" ErrorMessage="Enter the SMTP server" Display="Dynamic" /></td></tr>
    <tr><td></td><td><asp:CheckBox ID="SMTPAuthentication" runat="server" Text="Server needs authentication" /></td></tr>
    <tr><td>User name</td><td><asp:TextBox ID="SMTPUsername" runat="server" /></td></tr>
    <tr><td>Password</td><td><asp:TextBox ID="SMTPPassword" runat="server" TextMode="Password" /></td></tr>
  </table>
  <asp:CheckBox ID="EMailNotificationEnabled" runat="server" Text="E-mail notification enabled" /><br />
  <rad:RadAjaxPanel ID="AjaxPanelSave" runat="server" LoadingPanelID="LoadingPanel1">
    <asp:Button ID="Button1" runat="server" Text="Test" CausesValidation="false" />
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnAssignTo" runat="server" Text="Assign To" CausesValidation="false" />
    <asp:Label ID="statusLabel" runat="server" />
  </rad:RadAjaxPanel>
  <input type="hidden" id="hdnConfigType" runat="server" />
  <input type="hidden" id="hdnConfigName" runat="server" />
  <input type="hidden" id="txtHostName" runat="server" />
  <rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image2" runat="server" AlternateText="Loading..." /></rad:AjaxLoadingPanel>
</form>
</body>
</html>
