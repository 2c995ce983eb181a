Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.seltarel.www

    ''' <summary>
    ''' Signs a licensee in by sending a name and password as a SOAP RPC call, and returns the
    ''' service's Result string, which the Account proxy's methods take as their key argument. It
    ''' offers a blocking call and a Begin/End pair, both routed through the inherited Invoke
    ''' methods, and holds no state beyond Url.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="LogonSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/")> _
    Public Class Logon
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' This endpoint uses HTTPS, unlike the Account proxy's address. It can be replaced
            ' through Url before the first call.
            Me.Url = "https://favorites-server.example/SSF/Logon.asp"
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Logon.Logon", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function Logon(ByVal LicenseeName As String, ByVal Password As String) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
            Dim results() As Object = Me.Invoke("Logon", New Object() {LicenseeName, Password})
            ' Slot 0 of the response values holds the Result string. A fault from the service is
            ' thrown from Invoke before this line runs.
            Return CType(results(0), String)
        End Function

        Public Function BeginLogon(ByVal LicenseeName As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Logon", New Object() {LicenseeName, Password}, callback, asyncState)
        End Function

        Public Function EndLogon(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any fault from the asynchronous logon is thrown here; otherwise this returns the
            ' same key string.
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
