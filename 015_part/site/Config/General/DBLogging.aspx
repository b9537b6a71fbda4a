<%@ Page AutoEventWireup="false" Inherits="DBLogging" %>
<html>
<head><title>Database logging</title></head>
<body>
<form id="form1" runat="server">
  <h3>Database logging</h3>
</form>
</body>
</html>
