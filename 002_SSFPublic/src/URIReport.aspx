<%@ Page Inherits="SSFPublic.URIReport" %>
<html>
<head><title>URI report</title></head>
<body>
<form id="Form1" runat="server">
<asp:Calendar id="Calendar" runat="server" />
<p><asp:Label id="WeekBeginning" runat="server" /></p>
<asp:DataGrid id="ReportDetail" runat="server" />
<p><asp:Label id="Status" runat="server" ForeColor="Red" /></p>
</form>
</body>
</html>
