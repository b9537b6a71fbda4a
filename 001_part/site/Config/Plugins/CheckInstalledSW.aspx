<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckInstalledSW" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckInstalledSW</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <rad:RadAjaxPanel ID="AjaxPanelAddSoftware" runat="server" LoadingPanelID="LoadingPanel1">
    Software that must not be installed<br />
    <asp:TextBox ID="TextBox1" runat="server" />
    <asp:Button ID="Button2" runat="server" Text="Add" CausesValidation="false" /><br />
    <asp:ListBox ID="ListBox1" runat="server" Rows="6" />
    <asp:Button ID="Button3" runat="server" Text="Remove" CausesValidation="false" />
  </rad:RadAjaxPanel>
  <uc1:ucFrequency ID="UcFrequency1" runat="server" />
  <asp:CheckBox ID="chkFilterPatch" runat="server" Text="Leave out patches and updates" /><br />
  <asp:CheckBox ID="chkAutoFix" runat="server" Text="Uninstall listed software (auto fix)" /><br />
  <asp:CheckBox ID="CheckBox1" runat="server" Text="Check enabled" /><br />
  <asp:CheckBox ID="CheckBox2" runat="server" Text="Logging enabled" /><br />
  <asp:CheckBox ID="CheckBox4" runat="server" Text="Notify by e-mail" /><br />
  <asp:CheckBox ID="chkSMSNotify" runat="server" Text="Notify by SMS" /><br />
  <rad:RadAjaxPanel ID="RadAjaxPanel1" runat="server" LoadingPanelID="LoadingPanel1">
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
