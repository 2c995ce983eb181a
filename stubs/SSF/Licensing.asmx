<%-- Stand-in for the favorites service: the Licensing service, its code in Licensing.vb. --%>
<%@ WebService Class="SSF.Licensing" %>
