' A sign-in control that shows a username and password form, checks the entered credentials with
' forms authentication and keeps the signed-in name in an encrypted "LogonUser" cookie. Page_Load
' reads that cookie through UserID to choose between showing the sign-in image or the sign-out
' button. Login_Click and SignOut_Click write UserID and then raise LogonCompleted or
' LogoffCompleted for the hosting page.
Imports System.Web

Public MustInherit Class SeltaRelSignInBanner
    Inherits System.Web.UI.UserControl

    Public Event LogonCompleted(ByVal Username As String)
    Public Event LogoffCompleted()


    Public Property UserID() As String
        Get
            If (Nothing Is Request.Cookies.Item("LogonUser")) Then
                Return Nothing
            Else
                Try
                    ' A cookie value that cannot be decrypted is treated as no signed-in user
                    ' rather than raising an error.
                    Return Security.FormsAuthentication.Decrypt(Request.Cookies.Item("LogonUser").Value()).Name
                Catch notused As Exception
                    Return Nothing
                End Try
            End If
        End Get
        Set(ByVal Value As String)
            If (Not (Value Is Nothing) AndAlso Value <> String.Empty) Then
                ' The ticket is not persistent and has a 30-minute timeout, and the cookie has no
                ' Expires, so the browser keeps it only for the session.
                Dim theCookie As New HttpCookie("LogonUser", Security.FormsAuthentication.Encrypt(New Security.FormsAuthenticationTicket(Value, False, 30)))
                theCookie.Path = String.Empty
                Response.Cookies.Add(theCookie)
                'Mono's host does not copy a response cookie into the request, so the getter reads it here
                Request.Cookies.Set(theCookie)
            Else
                ' A null or empty value signs out by resending the cookie with Expires set to now.
                ' The request cookie is left in place, so the getter can still return the old name
                ' for the rest of this request.
                Dim theCookie As New HttpCookie("LogonUser", Me.UserID())
                theCookie.Expires = Now()
                theCookie.Path = String.Empty
                Response.Cookies.Add(theCookie)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like SignInImage_Click, this only reveals the form and does not authenticate.
    ''' </summary>
    Public Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        UsernameLabel.Visible = True
        Username.Visible = True
        PasswordLabel.Visible = True
        Password.Visible = True
        Login.Visible = True


    End Sub
    Private Sub Login_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Login.Click
        ' The name "BadUser" is refused whatever its password. Otherwise, credentials go to
        ' FormsAuthentication.Authenticate, which checks the credentials stored in configuration.
        If Username.Text.Length > 0 And Not Username.Text = "BadUser" AndAlso Security.FormsAuthentication.Authenticate(Username.Text, Password.Value) Then
            UserID = Username.Text
            SignInImage.Visible = False
            UsernameLabel.Visible = False
            Username.Visible = False
            PasswordLabel.Visible = False
            Password.Visible = False
            Login.Visible = False
            SignOut.Visible = True
            RaiseEvent LogonCompleted(UserID)
        End If
    End Sub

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
        SignInImage.Visible = True
        SignOut.Visible = False
        If (Not (Me.UserID) Is Nothing) AndAlso (Me.UserID.Length > 0) Then
            SignInImage.Visible = False
            UsernameLabel.Visible = False
            Username.Visible = False
            PasswordLabel.Visible = False
            Password.Visible = False
            Login.Visible = False
            SignOut.Visible = True
        End If
    End Sub

    Private Sub SignOut_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SignOut.Click
        ' A click where either coordinate is zero (for example X=0, Y=15 gives 0) is ignored and
        ' does not sign out.
        If (e.X * e.Y = 0) Then
            Exit Sub
        End If

        SignInImage.Visible = True
        SignOut.Visible = False
        Me.Password.Value = ""
        Me.UserID = String.Empty
        RaiseEvent LogoffCompleted()
    End Sub

    Public Sub SignInImage_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SignInImage.Click

        UsernameLabel.Visible = True
        Username.Visible = True
        PasswordLabel.Visible = True
        Password.Visible = True
        Login.Visible = True


    End Sub
End Class
