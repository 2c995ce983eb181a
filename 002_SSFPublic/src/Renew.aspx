<%@ Page Inherits="SSFPublic.Renew" %>
<html>
<head><title>Renew your licence</title></head>
<body>
<form id="Form1" runat="server">
<asp:Button id="Button1" runat="server" Text="Renew" />
<p><asp:Label id="ErrorDescription" runat="server" /></p>
</form>
</body>
</html>
