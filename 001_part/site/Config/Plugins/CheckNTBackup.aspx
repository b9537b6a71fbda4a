<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckNTBackup" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckNTBackup</title></head>
<body>
<form id="form1" runat="server">
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  Backup log folder: <asp:TextBox ID="txtLogPath" runat="server" Columns="60" />
  <rad:RadAjaxPanel ID="AjaxPanelAddAdmin" runat="server" LoadingPanelID="LoadingPanel1">
    Text to look for in the log<br />
    <asp:TextBox ID="txtSearch" runat="server" />
    <asp:Button ID="btnAdd" runat="server" Text="Add" CausesValidation="false" /><br />
    <asp:ListBox ID="ListBox1" runat="server" Rows="6" />
    <asp:Button ID="btnRemove" runat="server" Text="Remove" CausesValidation="false" />
  </rad:RadAjaxPanel>
  Check daily at <asp:DropDownList ID="ComboBox1" runat="server" /> : <asp:DropDownList ID="ComboBox2" runat="server" /><br />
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
