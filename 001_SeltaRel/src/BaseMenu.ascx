<%@ Control Inherits="SeltaRel.SeltaRelBaseMenu" %>
<%@ Register TagPrefix="sr" TagName="SignInBanner" Src="SignInBanner.ascx" %>
<sr:SignInBanner id="SignIn" runat="server" />
