<%@ Page Inherits="SSFPublic.LicenseRequestCreated" %>
<html>
<head><title>Licence requested</title></head>
<body>
<p>Your licence request was received. You will receive email when it has been processed.</p>
<p><a href="Default.aspx">Back</a></p>
</body>
</html>
