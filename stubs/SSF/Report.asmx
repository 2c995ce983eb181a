<%@ WebService Class="SSF.Report" %>
