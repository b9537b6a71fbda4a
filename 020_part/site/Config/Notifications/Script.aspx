<%@ Page AutoEventWireup="false" Inherits="Notifications_Script" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>Script notification</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <table>
    <tr><td>Script file</td><td><asp:TextBox ID="txtFilePath" runat="server" Columns="50" /> <asp:RequiredFieldValidator ID="ReqFieldValFilePath" runat="server" ControlToValidate="txtFilePath" ErrorMessage="Enter the script file" Display="Dynamic" /></td></tr>
    <tr><td>Arguments</td><td><asp:TextBox ID="txtArguments" runat="server" Columns="50" /></td></tr>
  </table>
  <asp:CheckBox ID="ScriptNotificationEnabled" runat="server" Text="Script notification enabled" /><br />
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
