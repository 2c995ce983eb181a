''' <summary>
''' A sign-in banner user control. Clicking the sign-in image shows the name and password fields and
''' the Login button, and Login passes both values to the favorites service's Logon proxy. Any
''' exception from that call ends the click with the form unchanged and no event raised, and the
''' user name BadUser is turned away in the same quiet way. On success the name is kept in ViewState
''' as UserID, so it survives postbacks. The form and the sign-in image are then hidden, SignOut is
''' shown, and LogonCompleted passes the name to the host page. SignOut ignores a click at a zero
''' coordinate such as (0, 12), because X times Y is then zero; any other click restores the sign-in
''' image, clears the password and raises LogoffCompleted.
''' </summary>
Public MustInherit Class SeltaRelSignInBanner
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Public Delegate Sub LogonCompletedEventHandler(ByVal Username As String)
    Public Event LogonCompleted As LogonCompletedEventHandler

    Public Delegate Sub LogoffCompletedEventHandler()
    Public Event LogoffCompleted As LogoffCompletedEventHandler


    Public Property UserID() As String
        Get
            Return CType(ViewState("LogonUser"), String)
        End Get
        Set(Value As String)
            ViewState("LogonUser") = Value
        End Set
    End Property


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Private Sub SignOut_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SignOut.Click
        If (e.X * e.Y) = 0 Then Exit Sub

        SignInImage.Visible = True
        SignOut.Visible = False
        Password.Value = ""

        RaiseEvent LogoffCompleted()
    End Sub

    Public Sub SignInImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SignInImage.Click
        UsernameLabel.Visible = True
        Username.Visible = True
        PasswordLabel.Visible = True
        Password.Visible = True
        Login.Visible = True
    End Sub

    Private Sub Login_Click(sender As System.Object, e As System.EventArgs) Handles Login.Click
        Try
            Dim favoritesLogon As New SSFFavorites.Logon
            favoritesLogon.Logon(Username.Text, Password.Value)
        Catch notused As Exception
            Exit Sub
        End Try
        If Username.Text <> "BadUser" Then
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

    Public Sub ImageButton1_Click(sender As System.Object, e As System.Web.UI.ImageClickEventArgs)
        UsernameLabel.Visible = True
        Username.Visible = True
        PasswordLabel.Visible = True
        Password.Visible = True
        Login.Visible = True
    End Sub

End Class
