<%@ Page Inherits="SSFPublic.UsageReport" %>
<html>
<head><title>Usage report</title></head>
<body>
<form id="Form1" runat="server">
<asp:Calendar id="Calendar" runat="server" />
<p>Calls on <asp:DropDownList id="Day" runat="server" AutoPostBack="True">
<asp:ListItem Value="0">Sunday</asp:ListItem>
<asp:ListItem Value="1">Monday</asp:ListItem>
<asp:ListItem Value="2">Tuesday</asp:ListItem>
<asp:ListItem Value="3">Wednesday</asp:ListItem>
<asp:ListItem Value="4">Thursday</asp:ListItem>
<asp:ListItem Value="5">Friday</asp:ListItem>
<asp:ListItem Value="6">Saturday</asp:ListItem>
<asp:ListItem Value="7" Selected="True">The whole week</asp:ListItem>
</asp:DropDownList></p>
<p><asp:Label id="WeekStarting" runat="server" /></p>
<p><asp:Label id="TotalUsers" runat="server" /></p>
<p><asp:Label id="NewUsers" runat="server" /></p>
<p><asp:Label id="DeletedUsers" runat="server" /></p>
<p><asp:Label id="AverageFavorites" runat="server" /></p>
<asp:DataGrid id="CallStatsGrid" runat="server" />
<p><asp:Label id="Status" runat="server" ForeColor="Red" /></p>
</form>
</body>
</html>
