' Stand-in for the favorites service: Logon, which gives a licensee the key that every other call takes.
<WebService(Namespace:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 WebServiceBinding(Name:="LogonSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 SoapRpcService()> _
Public Class Logon
    Inherits WebService

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Logon.Logon", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function Logon(ByVal LicenseeName As String, ByVal Password As String) As <System.Xml.Serialization.SoapElement("Result")> String
        SyncLock Store.Licensees
            Dim Found As Licensee = FindLicensee(LicenseeName, Password)
            If Found Is Nothing Then Throw Fault(1001, "The licensee name or password is not valid.")
            Dim Key As String = Guid.NewGuid().ToString("N")
            Keys(Key) = Found
            Return Key
        End SyncLock
    End Function
End Class
