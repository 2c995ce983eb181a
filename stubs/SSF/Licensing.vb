' Stand-in for the favorites service: Licensing, which stores licence, renewal and reinstatement requests.
<WebService(Namespace:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 WebServiceBinding(Name:="LicensingSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 SoapRpcService()> _
Public Class Licensing
    Inherits WebService

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestLicense", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub RequestLicense(ByVal LicenseeName As String, ByVal Homepage As String, ByVal CompanyName As String, ByVal Address1 As String, ByVal Address2 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String, ByVal AdministratorName As String, ByVal AdminPhone As String, ByVal AdminEmail As String, ByVal TechName As String, ByVal TechPhone As String, ByVal TechEmail As String)
        SyncLock Store.Licensees
            If String.IsNullOrEmpty(LicenseeName) Then Throw Fault(1018, "The licensee name cannot be empty.")
            If Licensees.ContainsKey(LicenseeName) OrElse Requests.Exists(Function(r) r(0) = "License" AndAlso r(1) = LicenseeName) Then
                Throw Fault(1019, "The licensee name " & LicenseeName & " is already licensed or requested.")
            End If
            Requests.Add(New String() {"License", LicenseeName, Homepage, CompanyName, Address1, Address2, City, State, Zip, Country, AdministratorName, AdminPhone, AdminEmail, TechName, TechPhone, TechEmail})
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestRenewal", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub RequestRenewal(ByVal LicenseeName As String, ByVal Password As String)
        Request("Renewal", LicenseeName, Password)
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestReinstatement", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub RequestReinstatement(ByVal LicenseeName As String, ByVal Password As String)
        Request("Reinstatement", LicenseeName, Password)
    End Sub

    Private Sub Request(ByVal Kind As String, ByVal LicenseeName As String, ByVal Password As String)
        SyncLock Store.Licensees
            If FindLicensee(LicenseeName, Password) Is Nothing Then Throw Fault(1001, "The licensee name or password is not valid.")
            Requests.Add(New String() {Kind, LicenseeName})
        End SyncLock
    End Sub
End Class
