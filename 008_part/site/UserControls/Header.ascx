<%@ Control AutoEventWireup="false" Inherits="NewHeader" %>
<div class="header">
  <span class="company"><asp:Literal ID="ltrCompanyName" runat="server" /></span>
  <asp:LinkButton ID="LinkButton1" runat="server" Visible="false" />
  <ul class="tabs" id="hdrTabs">
    <li><a href="javascript:__doPostBack('_tabclick','1')">Home</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','2')">Notification</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','3')">Software</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','4')">Configure</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','5')">Clients</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','6')">Plugins</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','7')">Assets</a></li>
    <li><a href="javascript:__doPostBack('_tabclick','8')">Trouble Tickets</a></li>
  </ul>
  <script type="text/javascript">
    function setTabSel(n) {
      var tabs = document.getElementById('hdrTabs').getElementsByTagName('li');
      for (var i = 0; i < tabs.length; i++) tabs[i].className = (i + 1 == n) ? 'selected' : '';
    }
  </script>
  <asp:Literal ID="ltrjs" runat="server" />
</div>
