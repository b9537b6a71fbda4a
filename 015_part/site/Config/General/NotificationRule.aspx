<%@ Page AutoEventWireup="false" Inherits="General_NotificationRule" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>Notification rules</title>
<script type="text/javascript">
function OnChange(state) {
  document.getElementById('ComboBox1').disabled = (state == 'Disable');
}
</script>
</head>
<body>
<form id="form1" runat="server">
  <h3><asp:Label ID="PluginName" runat="server" Text="Notification rules" /></h3>
  <asp:RadioButton ID="RadioButton43" runat="server" GroupName="Rule" Text="Notify on every failed check" /><br />
  <asp:RadioButton ID="RadioButton44" runat="server" GroupName="Rule" Text="Notify once until the check recovers" /><br />
  <asp:RadioButton ID="RadioButton45" runat="server" GroupName="Rule" Text="Notify again after" />
  <asp:DropDownList ID="ComboBox1" runat="server">
    <asp:ListItem>1 Hour</asp:ListItem>
    <asp:ListItem>2 Hour</asp:ListItem>
    <asp:ListItem>3 Hour</asp:ListItem>
    <asp:ListItem>6 Hour</asp:ListItem>
    <asp:ListItem>12 Hour</asp:ListItem>
    <asp:ListItem>18 Hour</asp:ListItem>
    <asp:ListItem>24 Hour</asp:ListItem>
  </asp:DropDownList><br />
  Log notifications to file: <asp:TextBox ID="LogFileNotification" runat="server" Columns="50" /><br />
  <rad:RadAjaxPanel ID="AjaxPanelSave" runat="server" LoadingPanelID="LoadingPanel1">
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
