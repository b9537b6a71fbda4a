<%@ Page AutoEventWireup="false" Inherits="AddOn_AssetMgmt" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>Asset management</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" Text="Asset management" /></h3>
  <table>
    <tr><td><asp:CheckBox ID="chkHardware" runat="server" Text="Hardware" /></td><td>every <asp:TextBox ID="txtHardwareCheckMinutes" runat="server" Columns="5" /> minutes <asp:RequiredFieldValidator ID="reqValHardware" runat="server" ControlToValidate="txtHardwareCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" /> <asp:RangeValidator ID="rangeValHardware" runat="server" ControlToValidate="txtHardwareCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /></td></tr>
    <tr><td><asp:CheckBox ID="chkSoftware" runat="server" Text="Software" /></td><td>every <asp:TextBox ID="txtSoftwareCheckMinutes" runat="server" Columns="5" /> minutes <asp:RequiredFieldValidator ID="RequiredFieldValidatorSoftware" runat="server" ControlToValidate="txtSoftwareCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" /> <asp:RangeValidator ID="RangeValidatorSoftware" runat="server" ControlToValidate="txtSoftwareCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /></td></tr>
    <tr><td><asp:CheckBox ID="chkProcesses" runat="server" Text="Processes" /></td><td>every <asp:TextBox ID="txtProcessesCheckMinutes" runat="server" Columns="5" /> minutes <asp:RequiredFieldValidator ID="RequiredFieldValidatorProcesses" runat="server" ControlToValidate="txtProcessesCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" /> <asp:RangeValidator ID="RangeValidatorProcesses" runat="server" ControlToValidate="txtProcessesCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /></td></tr>
    <tr><td><asp:CheckBox ID="chkServices" runat="server" Text="Services" /></td><td>every <asp:TextBox ID="txtServicesCheckMinutes" runat="server" Columns="5" /> minutes <asp:RequiredFieldValidator ID="RequiredFieldValidatorServices" runat="server" ControlToValidate="txtServicesCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" /> <asp:RangeValidator ID="RangeValidatorServices" runat="server" ControlToValidate="txtServicesCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /></td></tr>
    <tr><td><asp:CheckBox ID="chkMediumValue" runat="server" Text="Utilisation (medium values)" /></td><td>every <asp:TextBox ID="txtMdValCheckMinutes" runat="server" Columns="5" /> minutes <asp:RequiredFieldValidator ID="RequiredFieldValidatorMediumValue" runat="server" ControlToValidate="txtMdValCheckMinutes" ErrorMessage="Enter the minutes" Display="Dynamic" /> <asp:RangeValidator ID="RangeValidatorMediumValue" runat="server" ControlToValidate="txtMdValCheckMinutes" Type="Double" MinimumValue="1" MaximumValue="100000" ErrorMessage="Enter a number of minutes" Display="Dynamic" /></td></tr>
  </table>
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
