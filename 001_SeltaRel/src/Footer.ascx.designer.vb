Partial Public Class SeltaRelFooter
End Class
