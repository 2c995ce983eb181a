Partial Public Class SeltaRelBanner
End Class
