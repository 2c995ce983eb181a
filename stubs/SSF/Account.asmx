<%-- Stand-in for the favorites service: the Account service, its code in Account.vb. --%>
<%@ WebService Class="SSF.Account" %>
