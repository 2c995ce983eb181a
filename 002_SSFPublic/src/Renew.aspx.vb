Option Strict On
Option Explicit On 
Imports System.Drawing
Imports SSFLicensing


Public Class Renew
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ErrorDescription As System.Web.UI.WebControls.Label

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' On first load only, a session lacking either the licence name or the licence password sends
    ''' the visitor to Logon.aspx after recording Renew.aspx as LogonReturnPage. Postbacks skip both
    ''' tests.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("LicenseName") Is Nothing Then
                Session("LogonReturnPage") = "Renew.aspx"
                Response.Redirect("Logon.aspx")
            End If
            ' This test is reached only when the name test passed, because a one-argument
            ' Response.Redirect ends the current response.
            If Session("LicensePassword") Is Nothing Then
                Session("LogonReturnPage") = "Renew.aspx"
                Response.Redirect("Logon.aspx")
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Errors are not raised here: any failure while building the Licensing client or sending
        ' the renewal request sets Err and execution continues. Err.Number after the call then
        ' separates success, shown as a green notice, from failure, shown as a red notice.
        On Error Resume Next
        Dim Client As New Licensing

        Client.RequestRenewal(CStr(Session("LicenseName")), CStr(Session("LicensePassword")))
        If Err.Number = 0 Then
            ErrorDescription.Text = "Your request to have your license renewed has been submitted.  You will receive email notification when the request has been processed."
            ErrorDescription.ForeColor = Color.Green
        Else
            ErrorDescription.Text = "Could not renew your account."
            ErrorDescription.ForeColor = Color.Red
        End If
    End Sub
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
End Class
