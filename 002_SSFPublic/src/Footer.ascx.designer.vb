Option Strict On
Option Explicit On 


Partial Public Class SeltaRelFooter
End Class
