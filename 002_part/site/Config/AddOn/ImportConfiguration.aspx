<%@ Page AutoEventWireup="false" Inherits="AddOn_ImportConfiguration" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>Import configuration</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" Text="Import configuration" /></h3>
  <asp:CheckBox ID="chkImportConfig" runat="server" Text="Import the configuration from the server" /><br />
  Check every <asp:TextBox ID="txtCheckMinutes" runat="server" Columns="5" /> minutes
  <asp:RequiredFieldValidator ID="ReqFieldValCheckMinutes" runat="server" ControlToValidate="txtCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" />
  <asp:RangeValidator ID="rangeValCheckMinutes" runat="server" ControlToValidate="txtCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /><br />
  Configuration name: <asp:TextBox ID="txtConfigurationName" runat="server" /><br />
  <asp:CheckBox ID="chkForceImportAtStartup" runat="server" Text="Import at every start" /><br />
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
