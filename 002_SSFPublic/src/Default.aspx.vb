Imports SSFFavorites


Public Class _Default
    Inherits System.Web.UI.Page
    Protected WithEvents LeftMenu As SeltaRelSignInBanner

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Private Sub LeftMenu_LogonCompleted(ByVal Username As String) Handles LeftMenu.LogonCompleted
    End Sub

    Private Sub LeftMenu_LogoffCompleted() Handles LeftMenu.LogoffCompleted
    End Sub
End Class
