Option Strict On
Option Explicit On 

Imports SSFLicensing

Public Class NewLicense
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

    Private Sub Submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Submit.Click
        On Error Resume Next
        Dim license As New SSFLicensing.Licensing

        license.RequestLicense(Trim(LicenseeName.Text), _
                                Trim(Homepage.Text), _
                                Trim(CompanyName.Text), _
                                Trim(Address1.Text), _
                                Trim(Address2.Text), _
                                Trim(City.Text), _
                                Trim(State.Text), _
                                Trim(Zip.Text), _
                                Trim(Country.Text), _
                                Trim(AdministratorName.Text), _
                                Trim(AdminPhone.Text), _
                                Trim(AdminEmail.Text), _
                                Trim(TechName.Text), _
                                Trim(TechPhone.Text), _
                                Trim(TechEmail.Text))

        If Err.Number <> 0 Then
            SubmitErrorText.Text = Err.Description
        Else
            'Without ending the response: under On Error Resume Next its thread abort stays pending on Mono
            Response.Redirect("LicenseRequestCreated.aspx", False)
        End If
    End Sub

End Class
