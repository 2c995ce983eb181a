<%@ WebService Class="SSF.Licensing" %>
