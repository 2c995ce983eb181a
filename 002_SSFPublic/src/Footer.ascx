<%@ Control Inherits="SSFPublic.SeltaRelFooter" %>
<p>SeltaRel licensees</p>
