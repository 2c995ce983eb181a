<%@ Page Inherits="SSFPublic._Default" %>
<%@ Register TagPrefix="ssf" TagName="SignInBanner" Src="SignInBanner.ascx" %>
<%@ Register TagPrefix="ssf" TagName="Footer" Src="Footer.ascx" %>
<html>
<head><title>Licensees</title></head>
<body>
<form id="Form1" runat="server">
<ssf:SignInBanner id="LeftMenu" runat="server" />
<ul>
<li><a href="Logon.aspx">Log on</a></li>
<li><a href="NewLicense.aspx">Request a licence</a></li>
<li><a href="Renew.aspx">Renew your licence</a></li>
<li><a href="Reinstate.aspx">Reinstate your licence</a></li>
<li><a href="UsageReport.aspx">Usage report</a></li>
<li><a href="URIReport.aspx">URI report</a></li>
</ul>
<ssf:Footer id="Footer" runat="server" />
</form>
</body>
</html>
