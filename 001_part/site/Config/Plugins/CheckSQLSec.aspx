<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckSQLSec" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckSQLSec</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <table>
    <tr><td>Alert when the SQL statements per second exceed</td><td><asp:TextBox ID="TextBox2" runat="server" Columns="5" /> <asp:RequiredFieldValidator ID="RequiredField" runat="server" ControlToValidate="TextBox2" ErrorMessage="Enter the threshold" Display="Dynamic" /> <asp:RangeValidator ID="rangeValInteger" runat="server" ControlToValidate="TextBox2" Type="Integer" MinimumValue="1" MaximumValue="500" ErrorMessage="Enter a value from 1 to 500" Display="Dynamic" /></td></tr>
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
