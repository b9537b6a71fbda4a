<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckHttp" %>
<%@ Register TagPrefix="uc1" TagName="ucFrequency" Src="~/UserControls/ucFrequency.ascx" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckHttp</title>
<style type="text/css">.ListItemRed { color: red; } .ListItemBlue { color: blue; }</style>
</head>
<body>
<form id="form1" runat="server">
  <rad:RadAjaxManager ID="PluginAjaxManager" runat="server" />
  <div id="divProxyConfig" runat="server">
    <asp:Label ID="lbl1" runat="server" Text="Proxy used for the checks" /><br />
    <asp:RadioButton ID="RB_None" runat="server" GroupName="Proxy" Text="None" /><br />
    <asp:RadioButton ID="RB_BrowserSettings" runat="server" GroupName="Proxy" Text="Browser settings" /><br />
    <asp:RadioButton ID="RB_Manually" runat="server" GroupName="Proxy" Text="Manually" AutoPostBack="true" />
    <asp:Panel ID="pnlProxyManualSetting" runat="server">
      Address <asp:TextBox ID="txtAddress" runat="server" /> Port <asp:TextBox ID="txtPort" runat="server" Columns="6" /><br />
      <asp:CheckBox ID="chkbox_auth" runat="server" Text="Proxy needs authentication" AutoPostBack="true" /><br />
      User name <asp:TextBox ID="txtUsername" runat="server" /> Password <asp:TextBox ID="txtPassword" runat="server" /><br />
    </asp:Panel>
    <asp:Button ID="btnProxySettingSave" runat="server" Text="OK" CausesValidation="false" />
    <asp:Label ID="Label1" runat="server" />
  </div>
  <div id="divHTTPConfig" runat="server">
    <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
    <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
    <uc1:ucFrequency ID="UcFrequency1" runat="server" />
    URLs to check (red: disabled)<br />
    <asp:ListBox ID="ListBoxUrls" runat="server" Rows="8" Width="400px" /><br />
    <asp:ImageButton ID="btnEnable" runat="server" AlternateText="Enable" CausesValidation="false" />
    <asp:ImageButton ID="btnDisable" runat="server" AlternateText="Disable" CausesValidation="false" />
    <asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit" CausesValidation="false" />
    <asp:ImageButton ID="btnRemove" runat="server" AlternateText="Remove" CausesValidation="false" />
    <asp:ImageButton ID="btnBrowse" runat="server" AlternateText="Browse" CausesValidation="false" /><br />
    <div id="divInsertURL" runat="server">
      <asp:Panel ID="pnlInsertURL" runat="server">
        <asp:Label ID="Labelhttp" runat="server" Text="http://" /><asp:TextBox ID="URLTextBox" runat="server" Columns="40" />
        Port <asp:DropDownList ID="DropDownPort" runat="server" />
        <asp:CheckBox ID="CBStatus" runat="server" Text="Enabled" Checked="true" />
        <asp:Button ID="btnInsert" runat="server" Text="Insert" CausesValidation="false" />
      </asp:Panel>
    </div>
    <asp:Button ID="btnAdd" runat="server" Text="Add URL" CausesValidation="false" />
    <asp:Button ID="btnEnableAll" runat="server" Text="Enable all" CausesValidation="false" />
    <asp:Button ID="btnDisableAll" runat="server" Text="Disable all" CausesValidation="false" />
    <asp:Button ID="btnRemoveAll" runat="server" Text="Remove all" CausesValidation="false" /><br />
    <asp:CheckBox ID="CheckBox1" runat="server" Text="Check enabled" /><br />
    <asp:CheckBox ID="CheckBox2" runat="server" Text="Logging enabled" /><br />
    <asp:CheckBox ID="CheckBox4" runat="server" Text="Notify by e-mail" /><br />
    <asp:CheckBox ID="chkSMSNotify" runat="server" Text="Notify by SMS" /><br />
    <asp:Button ID="btn_proxy" runat="server" Text="Proxy..." CausesValidation="false" />
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnAssignTo" runat="server" Text="Assign To" CausesValidation="false" />
    <asp:Label ID="statusLabel" runat="server" />
  </div>
  <input type="hidden" id="hdnConfigType" runat="server" />
  <input type="hidden" id="hdnConfigName" runat="server" />
  <rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image2" runat="server" AlternateText="Loading..." /></rad:AjaxLoadingPanel>
</form>
</body>
</html>
