<%@ Page Inherits="SSFPublic.NewLicense" %>
<html>
<head><title>Request a licence</title></head>
<body>
<form id="Form1" runat="server">
<table>
<tr><td>Licensee name</td><td><asp:TextBox id="LicenseeName" runat="server" /> <asp:RequiredFieldValidator id="LicenseNameValidator" runat="server" ControlToValidate="LicenseeName" ErrorMessage="Required." /></td></tr>
<tr><td>Home page</td><td><asp:TextBox id="Homepage" runat="server" /> <asp:RequiredFieldValidator id="HompageValidator" runat="server" ControlToValidate="Homepage" ErrorMessage="Required." /></td></tr>
<tr><td>Company</td><td><asp:TextBox id="CompanyName" runat="server" /> <asp:RequiredFieldValidator id="CompanyNameValidator" runat="server" ControlToValidate="CompanyName" ErrorMessage="Required." /></td></tr>
<tr><td>Address</td><td><asp:TextBox id="Address1" runat="server" /></td></tr>
<tr><td></td><td><asp:TextBox id="Address2" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox id="City" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox id="State" runat="server" /></td></tr>
<tr><td>Zip</td><td><asp:TextBox id="Zip" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:TextBox id="Country" runat="server" /> <asp:RequiredFieldValidator id="CountryValidator" runat="server" ControlToValidate="Country" ErrorMessage="Required." /></td></tr>
<tr><td>Administrator</td><td><asp:TextBox id="AdministratorName" runat="server" /></td></tr>
<tr><td>Administrator's phone</td><td><asp:TextBox id="AdminPhone" runat="server" /></td></tr>
<tr><td>Administrator's email</td><td><asp:TextBox id="AdminEmail" runat="server" /></td></tr>
<tr><td>Technical contact</td><td><asp:TextBox id="TechName" runat="server" /> <asp:RequiredFieldValidator id="TechContact" runat="server" ControlToValidate="TechName" ErrorMessage="Required." /></td></tr>
<tr><td>Technical contact's phone</td><td><asp:TextBox id="TechPhone" runat="server" /></td></tr>
<tr><td>Technical contact's email</td><td><asp:TextBox id="TechEmail" runat="server" /> <asp:RequiredFieldValidator id="TechEmailValidator" runat="server" ControlToValidate="TechEmail" ErrorMessage="Required." /></td></tr>
</table>
<asp:RadioButtonList id="LicenseAgreementChoice" runat="server">
<asp:ListItem Value="accept">I accept the licence agreement</asp:ListItem>
<asp:ListItem Value="decline" Selected="True">I decline the licence agreement</asp:ListItem>
</asp:RadioButtonList>
<asp:CompareValidator id="LicenseAgreementValidator" runat="server" ControlToValidate="LicenseAgreementChoice" ValueToCompare="accept" Operator="Equal" ErrorMessage="You must accept the licence agreement." />
<p><asp:Button id="Submit" runat="server" Text="Submit" /></p>
<p><asp:Label id="SubmitErrorText" runat="server" ForeColor="Red" /></p>
</form>
</body>
</html>
