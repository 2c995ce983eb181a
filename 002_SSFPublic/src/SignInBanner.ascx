<%@ Control Inherits="SSFPublic.SeltaRelSignInBanner" %>
<asp:ImageButton id="SignInImage" runat="server" ImageUrl="images/signin.gif" Width="80" Height="20" AlternateText="Sign In" />
<asp:ImageButton id="SignOut" runat="server" ImageUrl="images/signout.gif" Width="80" Height="20" AlternateText="Sign Out" Visible="False" />
<asp:Label id="UsernameLabel" runat="server" Text="Name:" Visible="False" />
<asp:TextBox id="Username" runat="server" Visible="False" />
<asp:Label id="PasswordLabel" runat="server" Text="Password:" Visible="False" />
<input type="password" id="Password" runat="server" visible="false" />
<asp:Button id="Login" runat="server" Text="Login" Visible="False" />
