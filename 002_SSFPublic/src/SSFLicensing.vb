' Forwards each licensing call unchanged to the endpoint whose address appSettings gives when the
' proxy is built. None of the three calls returns a value, so the caller knows a call succeeded
' only when Invoke returns without throwing. RequestLicense sends fifteen registration fields.
' RequestRenewal and RequestReinstatement each send a licensee name and a password, and they
' differ only in operation name and SOAP action.
Imports System.Configuration
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Global.SSFLicensing

    ''' <summary>
    ''' Sends licence requests, renewals and reinstatements to the favorites service as SOAP RPC
    ''' calls. A refusal is thrown as a SoapException.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="LicensingSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/")> _
    Public Class Licensing
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = ConfigurationSettings.AppSettings("FavoritesServiceLicensingServiceUrl")
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestLicense", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub RequestLicense(ByVal LicenseeName As String, ByVal Homepage As String, ByVal CompanyName As String, ByVal Address1 As String, ByVal Address2 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String, ByVal AdministratorName As String, ByVal AdminPhone As String, ByVal AdminEmail As String, ByVal TechName As String, ByVal TechPhone As String, ByVal TechEmail As String)
            ' Invoke matches this array to the method's parameters by position, so the array must
            ' list them in exactly the order of the parameter list. If two entries were swapped,
            ' City would go out in the State element, for example. No field is checked before it
            ' is sent, so an empty name or address reaches the service as it is.
            Me.Invoke("RequestLicense", New Object() {LicenseeName, Homepage, CompanyName, Address1, Address2, City, State, Zip, Country, AdministratorName, AdminPhone, AdminEmail, TechName, TechPhone, TechEmail})
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestRenewal", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub RequestRenewal(ByVal LicenseeName As String, ByVal Password As String)
            Me.Invoke("RequestRenewal", New Object() {LicenseeName, Password})
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Licensing.RequestReinstatement", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub RequestReinstatement(ByVal LicenseeName As String, ByVal Password As String)
            ' Sends the same two values as RequestRenewal. Only the operation name and the SOAP
            ' action tell the service which request this is.
            Me.Invoke("RequestReinstatement", New Object() {LicenseeName, Password})
        End Sub
    End Class

End Namespace
