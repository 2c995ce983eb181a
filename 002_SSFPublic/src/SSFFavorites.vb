' Gives the site client proxies for the favorites service's Logon and Report endpoints, each of
' which reads its address from appSettings in its constructor. Logon only changes where the proxy
' from FavoritesServerControl points. Report is declared here, and each of its methods makes one
' SOAP RPC call that sends a key string and a date and returns a single string.
Imports System.Configuration
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Global.SSFFavorites

    ''' <summary>
    ''' The favorites service's Logon proxy of FavoritesServerControl, pointed at the Url that the
    ''' site's web.config names.
    ''' </summary>
    Public Class Logon
        Inherits Global.FavoritesServerControl.com.seltarel.www.Logon

        Public Sub New()
            MyBase.New()
            ' Replaces the address set by the base constructor. If the setting is missing,
            ' AppSettings gives Nothing and the proxy is left with no address to call.
            Me.Url = ConfigurationSettings.AppSettings("FavoritesServiceLogonServiceUrl")
        End Sub
    End Class

    ''' <summary>
    ''' Asks the favorites service for a licensee's weekly reports as SOAP RPC calls; each returns
    ''' the report as XML text.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReportSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/")> _
    Public Class Report
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = ConfigurationSettings.AppSettings("FavoritesServiceReportServiceUrl")
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Report.GetUsageStats", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function GetUsageStats(ByVal key As String, ByVal day As Date) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
            ' Invoke takes the SOAP action and namespaces from this method's attribute and matches
            ' the array to the parameters by position, so key must stay first. The response values
            ' come back as an array, and the first item is the report text.
            Dim results() As Object = Me.Invoke("GetUsageStats", New Object() {key, day})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Report.GetURIStats", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function GetURIStats(ByVal key As String, ByVal day As Date) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
            Dim results() As Object = Me.Invoke("GetURIStats", New Object() {key, day})
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
