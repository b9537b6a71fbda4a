<%@ Page AutoEventWireup="false" Inherits="GetConfiguration" %>
<form id="form1" runat="server"></form>
