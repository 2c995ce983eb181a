Option Strict On
Option Explicit On 

Imports SSFFavorites
Imports SSFLicensing

Public Class Logon
    Inherits System.Web.UI.Page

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

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim favoritesLogon As SSFFavorites.Logon
        favoritesLogon = New SSFFavorites.Logon

        Dim ReturnedKey As String
        ReturnedKey = favoritesLogon.Logon(Name.Text, Password.Value)

        If Err.Number <> 0 Then
            ErrorText.Text = Err.Description
            Exit Sub
        End If

        ' Store the key in Session state
        Session("LicenseName") = Name.Text
        Session("LicensePassword") = Password.Value
        Session("FavoritesKey") = ReturnedKey
        Dim NavigateUrl As String = CType(Session("LogonReturnPage"), String)
        If NavigateUrl Is Nothing Then NavigateUrl = "Default.aspx"
        Session.Remove("LogonReturnPage")
        'Without ending the response: under On Error Resume Next its thread abort stays pending on Mono
        Response.Redirect(NavigateUrl, False)
    End Sub
End Class
