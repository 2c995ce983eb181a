Option Strict On
Option Explicit On

Partial Public Class SeltaRelBaseMenu

    '''<summary>
    '''SignIn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Public WithEvents SignIn As Global.SeltaRel.SeltaRelSignInBanner

End Class
