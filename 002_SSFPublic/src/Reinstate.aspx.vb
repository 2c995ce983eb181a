Option Strict On
Option Explicit On 
Imports System.Drawing
Imports SSFLicensing

Public Class Reinstate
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
    ''' Checks run only on the first request, so a postback such as the button click is not checked
    ''' again. A missing licence name or password stores this page's name in session under
    ''' LogonReturnPage and redirects to Logon.aspx.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("LicenseName") Is Nothing Then
                Session("LogonReturnPage") = "Reinstate.aspx"
                Response.Redirect("Logon.aspx")
            End If
            ' Response.Redirect with one argument ends the response, so this second check runs
            ' only when the name was present.
            If Session("LicensePassword") Is Nothing Then
                Session("LogonReturnPage") = "Reinstate.aspx"
                Response.Redirect("Logon.aspx")
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With On Error Resume Next, a failure in creating the client or in sending the request is
        ' not thrown. It leaves a non-zero Err.Number, and that alone decides which message is
        ' shown below.
        On Error Resume Next
        Dim Client As New Licensing

        Client.RequestReinstatement(CStr(Session("LicenseName")), CStr(Session("LicensePassword")))
        If Err.Number = 0 Then
            ErrorDescription.Text = "Your request to be reinstated has been submitted.  You will receive email when your request has been processed."
            ErrorDescription.ForeColor = Color.Green
        Else
            ErrorDescription.Text = "Could not reinstate your account."
            ErrorDescription.ForeColor = Color.Red
        End If
    End Sub

    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
End Class
