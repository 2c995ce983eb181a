<%@ Page Inherits="SSFPublic.Logon" %>
<html>
<head><title>Log on</title></head>
<body>
<form id="Form1" runat="server">
<p>Licensee name: <asp:TextBox id="Name" runat="server" />
<asp:RequiredFieldValidator id="NameValidator" runat="server" ControlToValidate="Name" ErrorMessage="Enter your licensee name." /></p>
<p>Password: <input type="password" id="Password" runat="server" />
<asp:RequiredFieldValidator id="PasswordValidator1" runat="server" ControlToValidate="Password" ErrorMessage="Enter your password." /></p>
<asp:Button id="Button1" runat="server" Text="Log on" />
<asp:Label id="ErrorText" runat="server" ForeColor="Red" />
</form>
</body>
</html>
