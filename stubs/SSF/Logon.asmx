<%-- Stand-in for the favorites service: the Logon service, its code in Logon.vb. --%>
<%@ WebService Class="SSF.Logon" %>
