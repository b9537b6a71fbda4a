<%@ Control AutoEventWireup="false" Inherits="UserControls_ucFrequency" %>
<script type="text/javascript">
function SetFrequency(seconds) {
  var boxes = document.getElementsByTagName('input');
  for (var i = 0; i < boxes.length; i++)
    if (/CheckTime$/.test(boxes[i].id)) boxes[i].value = seconds;
}
</script>
<table>
  <tr><td>Check every</td><td>
    <asp:RadioButton ID="Radio10minutes" runat="server" GroupName="Frequency" Text="10 minutes" /><br />
    <asp:RadioButton ID="Radio30minutes" runat="server" GroupName="Frequency" Text="30 minutes" /><br />
    <asp:RadioButton ID="Radio1hour" runat="server" GroupName="Frequency" Text="1 hour" /><br />
    <asp:RadioButton ID="Radio2hours" runat="server" GroupName="Frequency" Text="2 hours" /><br />
    <asp:RadioButton ID="Radio6hours" runat="server" GroupName="Frequency" Text="6 hours" /><br />
    <asp:RadioButton ID="Radio1day" runat="server" GroupName="Frequency" Text="1 day" /><br />
    <asp:RadioButton ID="RadioCustomSeconds" runat="server" GroupName="Frequency" Text="Custom (seconds)" />
    <asp:TextBox ID="CheckTime" runat="server" Columns="8" />
    <asp:RequiredFieldValidator ID="reqValCheckTime" runat="server" ControlToValidate="CheckTime" ErrorMessage="Enter the check interval" Display="Dynamic" />
    <asp:RangeValidator ID="rangeValCheckTime" runat="server" ControlToValidate="CheckTime" Type="Integer" MinimumValue="1" MaximumValue="2147483647" ErrorMessage="Enter a whole number of seconds" Display="Dynamic" />
  </td></tr>
</table>
