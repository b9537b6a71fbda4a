<%@ Page AutoEventWireup="false" Inherits="AssignConfiguration" %>
<%@ Register TagPrefix="rad" Namespace="Telerik.WebControls" Assembly="Telerik.WebControls" %>
<html>
<head><title>Assign configuration</title></head>
<body>
<form id="form1" runat="server">
  <h3>Assign the configuration to the ticked clients</h3>
  <rad:RadTreeView ID="tvclients" runat="server" CheckBoxes="true" />
  <rad:RadAjaxPanel ID="AjaxPanelSave" runat="server" LoadingPanelID="LoadingPanel1">
    <asp:Button ID="btnAssign" runat="server" Text="Assign" />
    <asp:Label ID="statusLabel" runat="server" />
  </rad:RadAjaxPanel>
  <rad:AjaxLoadingPanel ID="LoadingPanel1" runat="server"><asp:Image ID="Image2" runat="server" AlternateText="Loading..." /></rad:AjaxLoadingPanel>
</form>
</body>
</html>
