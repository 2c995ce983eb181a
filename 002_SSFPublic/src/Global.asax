<%@ Application Inherits="SSFPublic.Global" %>
