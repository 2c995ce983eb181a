<%@ WebService Class="SSF.Logon" %>
