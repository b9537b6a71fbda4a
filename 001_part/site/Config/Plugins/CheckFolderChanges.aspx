<%@ Page AutoEventWireup="false" Inherits="Plugins_CheckFolderChanges" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>CheckFolderChanges</title></head>
<body>
<form id="form1" runat="server">
  <rad:RadAjaxManager ID="PluginAjaxManager" runat="server" />
  <h3><asp:Image ID="Image1" runat="server" Visible="false" /> <asp:Label ID="PluginName" runat="server" /></h3>
  <div id="DivHostName" runat="server">Host name: <asp:TextBox ID="txtHostName" runat="server" ReadOnly="true" /></div>
  <rad:RadTabStrip ID="tabConfigure" runat="server" MultiPageID="multiPageConfigure">
    <Tabs>
      <rad:Tab ID="tabSelectFolders" runat="server" Text="Folders" />
      <rad:Tab ID="tabFilePatterns" runat="server" Text="File patterns" />
      <rad:Tab ID="TrackedChanges" runat="server" Text="Tracked changes" />
    </Tabs>
  </rad:RadTabStrip>
  <rad:RadMultiPage ID="multiPageConfigure" runat="server" SelectedIndex="0">
    <rad:PageView ID="SelectFoldersPage" runat="server">
      <asp:TextBox ID="TextBox1" runat="server" Columns="50" />
      <asp:Button ID="btnAdd" runat="server" Text="Add" CausesValidation="false" /><br />
      <asp:ListBox ID="lstFolders" runat="server" Rows="6" />
      <asp:Button ID="btnRemove" runat="server" Text="Remove" CausesValidation="false" /><br />
      <asp:CheckBox ID="chkIncludeSubFolders" runat="server" Text="Include subfolders" />
    </rad:PageView>
    <rad:PageView ID="FilePatternsPage" runat="server">
      <asp:TextBox ID="TextBox2" runat="server" />
      <asp:Button ID="btnAddPattern" runat="server" Text="Add" CausesValidation="false" /><br />
      <asp:ListBox ID="lstPattern" runat="server" Rows="6" />
      <asp:Button ID="btnRemovePattern" runat="server" Text="Remove" CausesValidation="false" />
      <asp:Button ID="btnRemoveAll" runat="server" Text="Remove all" CausesValidation="false" />
    </rad:PageView>
    <rad:PageView ID="TrackedChangesPage" runat="server">
      <asp:CheckBox ID="chkAttributes" runat="server" Text="Attributes" /><br />
      <asp:CheckBox ID="chkCreationTime" runat="server" Text="Creation time" /><br />
      <asp:CheckBox ID="chkFolderName" runat="server" Text="Folder name" /><br />
      <asp:CheckBox ID="chkFileName" runat="server" Text="File name" /><br />
      <asp:CheckBox ID="chkLastAccess" runat="server" Text="Last access" /><br />
      <asp:CheckBox ID="chkLastWrite" runat="server" Text="Last write" /><br />
      <asp:CheckBox ID="chkSecuritySettings" runat="server" Text="Security settings" /><br />
      <asp:CheckBox ID="chkSize" runat="server" Text="Size" />
    </rad:PageView>
  </rad:RadMultiPage>
  <asp:CheckBox ID="chkEnabled" runat="server" Text="Check enabled" /><br />
  <asp:CheckBox ID="chkLoggingEnabled" runat="server" Text="Logging enabled" /><br />
  <asp:CheckBox ID="CheckBox4" runat="server" Text="Notify by e-mail" /><br />
  <asp:CheckBox ID="chkSMSNotify" runat="server" Text="Notify by SMS" /><br />
  <asp:Button ID="btnSave" runat="server" Text="Save" />
  <asp:Button ID="btnAssignTo" runat="server" Text="Assign To" CausesValidation="false" />
  <asp:Label ID="statusLabel" runat="server" />
  <input type="hidden" id="hdnConfigType" runat="server" />
  <input type="hidden" id="hdnConfigName" runat="server" />
  <rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image2" runat="server" AlternateText="Loading..." /></rad:AjaxLoadingPanel>
</form>
</body>
</html>
