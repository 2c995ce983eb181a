<%@ Page Inherits="SeltaRel._Default" %>
<%@ Register TagPrefix="fav" Namespace="FavoritesServerControl" Assembly="FavoritesServerControl" %>
<%@ Register TagPrefix="sr" TagName="Banner" Src="Banner.ascx" %>
<%@ Register TagPrefix="sr" TagName="BaseMenu" Src="BaseMenu.ascx" %>
<%@ Register TagPrefix="sr" TagName="Footer" Src="Footer.ascx" %>
<html>
<head><title>SeltaRel Home</title></head>
<body>
<form id="Form1" runat="server">
<sr:Banner id="Banner" runat="server" />
<table width="100%">
<tr>
<td valign="top"><sr:BaseMenu id="LeftMenu" runat="server" /></td>
<td valign="top"><fav:FavoritesServerControl id="FavoritesServerControl1" runat="server" /></td>
</tr>
</table>
<sr:Footer id="Footer" runat="server" />
</form>
</body>
</html>
