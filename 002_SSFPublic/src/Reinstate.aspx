<%@ Page Inherits="SSFPublic.Reinstate" %>
<html>
<head><title>Reinstate your licence</title></head>
<body>
<form id="Form1" runat="server">
<asp:Button id="Button1" runat="server" Text="Reinstate" />
<p><asp:Label id="ErrorDescription" runat="server" /></p>
</form>
</body>
</html>
