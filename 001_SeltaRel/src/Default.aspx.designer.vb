Option Strict On
Option Explicit On


Partial Public Class _Default

    '''<summary>
    '''FavoritesServerControl1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FavoritesServerControl1 As Global.FavoritesServerControl.FavoritesServerControl

    '''<summary>
    '''LeftMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LeftMenu As Global.SeltaRel.SeltaRelBaseMenu

End Class
