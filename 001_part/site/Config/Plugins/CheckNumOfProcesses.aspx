<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckNumOfProcesses" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckNumOfProcesses</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <table>
    <tr><td>Error threshold (processes)</td><td><asp:TextBox ID="txtErrthreshold" runat="server" Columns="8" /> <asp:RequiredFieldValidator ID="reqValError" runat="server" ControlToValidate="txtErrthreshold" ErrorMessage="Enter the error threshold" Display="Dynamic" /> <asp:RegularExpressionValidator ID="RegExValNumericError" runat="server" ControlToValidate="txtErrthreshold" ValidationExpression="^\d+(\.\d+)?$" ErrorMessage="Numbers only" Display="Dynamic" /></td></tr>
    <tr><td>Warning threshold (processes)</td><td><asp:TextBox ID="txtWarningthreshold" runat="server" Columns="8" /> <asp:RequiredFieldValidator ID="RequiredFieldWarning" runat="server" ControlToValidate="txtWarningthreshold" ErrorMessage="Enter the warning threshold" Display="Dynamic" /> <asp:RegularExpressionValidator ID="RegularExpressionWarning" runat="server" ControlToValidate="txtWarningthreshold" ValidationExpression="^\d+(\.\d+)?$" ErrorMessage="Numbers only" Display="Dynamic" /> <asp:CompareValidator ID="compVal" runat="server" ControlToValidate="txtWarningthreshold" ControlToCompare="txtErrthreshold" Operator="LessThanEqual" Type="Double" ErrorMessage="The warning threshold must not exceed the error threshold" Display="Dynamic" /></td></tr>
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
