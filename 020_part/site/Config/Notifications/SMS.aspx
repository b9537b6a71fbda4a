<%@ Page AutoEventWireup="false" Inherits="Notifications_SMS" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>SMS notification</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <table>
    <tr><td>Receiver number</td><td><asp:TextBox ID="SMSNotificationReceiver" runat="server" /></td></tr>
    <tr><td>Gateway user name</td><td><asp:TextBox ID="SMSNotificationUserName" runat="server" /></td></tr>
    <tr><td>Gateway password</td><td><asp:TextBox ID="SMSNotificationPassword" runat="server" TextMode="Password" /></td></tr>
    <tr><td>Gateway API ID</td><td><asp:TextBox ID="SMSNotificationAPIID" runat="server" /></td></tr>
  </table>
  <asp:CheckBox ID="SMSNotificationEnabled" runat="server" Text="SMS notification enabled" /><br />
  <rad:RadAjaxPanel ID="AjaxPanelSave" runat="server" LoadingPanelID="LoadingPanel1">
    <asp:Button ID="btnTestSMS" runat="server" Text="Test" CausesValidation="false" />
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
