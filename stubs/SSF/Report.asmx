<%-- Stand-in for the favorites service: the Report service, its code in Report.vb. --%>
<%@ WebService Class="SSF.Report" %>
