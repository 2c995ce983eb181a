<%@ WebService Class="SSF.Account" %>
