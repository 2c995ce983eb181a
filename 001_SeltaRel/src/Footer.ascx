<%@ Control Inherits="SeltaRel.SeltaRelFooter" %>
<p>SeltaRel</p>
