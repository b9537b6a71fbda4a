<%@ Page AutoEventWireup="false" Inherits="AddOn_VNC" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>VNC</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" Text="VNC" /></h3>
  VNC server password: <asp:TextBox ID="txtVNCPassword" runat="server" TextMode="Password" />
  <asp:RequiredFieldValidator ID="ReqFieldVal" runat="server" ControlToValidate="txtVNCPassword" ErrorMessage="Enter the VNC password" Display="Dynamic" /><br />
  <asp:CheckBox ID="chkStartupVNC" runat="server" Text="Start the VNC server when the agent starts" /><br />
  <asp:Button ID="btnStartVNCServer" runat="server" Text="Start VNC server" CausesValidation="false" />
  <asp:Button ID="btnStopVNCServer" runat="server" Text="Stop VNC server" CausesValidation="false" /><br />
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
