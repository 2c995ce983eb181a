<%@ Application Inherits="SeltaRel.Global" %>
