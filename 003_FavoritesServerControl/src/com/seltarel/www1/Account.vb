Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.seltarel.www1

    ''' <summary>
    ''' Sends each bookmark operation to the remote service as a SOAP RPC call over HTTP, offering
    ''' every operation both as a blocking method and as a Begin/End pair for asynchronous use. Each
    ''' method packs its arguments, in declared order, into an object array. It passes that array
    ''' with the operation name to the inherited Invoke or BeginInvoke, which posts the request to
    ''' Url and returns the response values as an array whose first slot holds the Result element.
    ''' The only state an instance holds is Url. The session key travels with every call and must
    ''' first be obtained from the Logon proxy.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="AccountSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/")> _
    Public Class Account
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The endpoint is fixed here, but Url is an ordinary property. A caller can point one
        ''' instance elsewhere after construction and before its first call, and every method on
        ''' that instance then uses the new address.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = "http://favorites-server.example/SSF/Account.asp"
        End Sub

        ''' <summary>
        ''' The SOAPAction value and the request and response namespaces on this attribute are what
        ''' the service matches a request against. Keep them exactly as the service's description
        ''' defines them; the same pattern repeats on every synchronous method below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.MoveFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub MoveFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer)
            ' Invoke looks up this method's serialization metadata by the name passed here, so the
            ' string must match the method's own name. The array order key, Username, FavID,
            ' NewCatID must follow the parameter order, or values are sent under the wrong
            ' elements. A SOAP fault from the service is thrown as an exception from this call.
            Me.Invoke("MoveFavorite", New Object() {key, Username, FavID, NewCatID})
        End Sub

        ''' <summary>
        ''' Starts the same request MoveFavorite sends and returns at once. If a callback is given,
        ''' it runs when the response arrives, and asyncState is available to it through the
        ''' returned IAsyncResult.
        ''' </summary>
        Public Function BeginMoveFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("MoveFavorite", New Object() {key, Username, FavID, NewCatID}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Must receive the IAsyncResult from BeginMoveFavorite. It blocks until the response is
        ''' in, and any fault or transport error from the call is thrown here rather than from the
        ''' Begin method.
        ''' </summary>
        Public Sub EndMoveFavorite(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' The return value is read from the response element named Result, as mapped by the
        ''' attribute on the return type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.GetFavorites", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function GetFavorites(ByVal key As String, ByVal Username As String) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
            ' Invoke returns the response's output values in order. With no ByRef parameters, slot
            ' 0 is the only entry and holds the Result string.
            Dim results() As Object = Me.Invoke("GetFavorites", New Object() {key, Username})
            ' The content and layout of this string are set by the service; this method hands it
            ' back without parsing it.
            Return CType(results(0), String)
        End Function

        Public Function BeginGetFavorites(ByVal key As String, ByVal Username As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFavorites", New Object() {key, Username}, callback, asyncState)
        End Function

        Public Function EndGetFavorites(ByVal asyncResult As System.IAsyncResult) As String
            ' Once the asynchronous call has completed, reads Result from the same slot 0 as the
            ' blocking GetFavorites.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' ParentID is the third argument here but the fifth in AddFavorite, so each method's array
        ''' must follow that method's own parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.AddCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function AddCategory(ByVal key As String, ByVal Username As String, ByVal ParentID As Integer, ByVal FriendlyName As String) As <System.Xml.Serialization.SoapElementAttribute("Result")> Integer
            Dim results() As Object = Me.Invoke("AddCategory", New Object() {key, Username, ParentID, FriendlyName})
            ' The Integer is unboxed from slot 0 of the response values, which holds the Result
            ' element.
            Return CType(results(0), Integer)
        End Function

        Public Function BeginAddCategory(ByVal key As String, ByVal Username As String, ByVal ParentID As Integer, ByVal FriendlyName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AddCategory", New Object() {key, Username, ParentID, FriendlyName}, callback, asyncState)
        End Function

        Public Function EndAddCategory(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Five values travel in the order key, Username, FriendlyName, uri, ParentID. Both
        ''' FriendlyName and uri are strings, so swapping them in the array still passes type
        ''' checks. Each value would then be sent under the other's element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.AddFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function AddFavorite(ByVal key As String, ByVal Username As String, ByVal FriendlyName As String, ByVal uri As String, ByVal ParentID As Integer) As <System.Xml.Serialization.SoapElementAttribute("Result")> Integer
            Dim results() As Object = Me.Invoke("AddFavorite", New Object() {key, Username, FriendlyName, uri, ParentID})
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Carries the same five values as AddFavorite, followed by the callback and state that
        ''' every Begin method takes.
        ''' </summary>
        Public Function BeginAddFavorite(ByVal key As String, ByVal Username As String, ByVal FriendlyName As String, ByVal uri As String, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AddFavorite", New Object() {key, Username, FriendlyName, uri, ParentID}, callback, asyncState)
        End Function

        Public Function EndAddFavorite(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Any fault from the asynchronous add is thrown here; otherwise the Integer comes from
            ' slot 0, as in AddFavorite.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Declared as a Sub, so the array Invoke returns is ignored. Finishing without an
        ''' exception is the only sign of success the caller receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.RenameCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub RenameCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer, ByVal NewName As String)
            Me.Invoke("RenameCategory", New Object() {key, Username, CatID, NewName})
        End Sub

        Public Function BeginRenameCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer, ByVal NewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RenameCategory", New Object() {key, Username, CatID, NewName}, callback, asyncState)
        End Function

        Public Sub EndRenameCategory(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' Same first three arguments as CopyFavoriteInCategory, but the fourth is an Integer
        ''' category rather than a name. The two are separate operations with different SOAPAction
        ''' values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.CopyFavoriteToNewCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function CopyFavoriteToNewCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer) As <System.Xml.Serialization.SoapElementAttribute("Result")> Integer
            Dim results() As Object = Me.Invoke("CopyFavoriteToNewCategory", New Object() {key, Username, FavID, NewCatID})
            Return CType(results(0), Integer)
        End Function

        Public Function BeginCopyFavoriteToNewCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CopyFavoriteToNewCategory", New Object() {key, Username, FavID, NewCatID}, callback, asyncState)
        End Function

        Public Function EndCopyFavoriteToNewCategory(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Here the fourth argument is a String FriendlyName. The call is told apart from
        ''' CopyFavoriteToNewCategory by its operation name and SOAPAction, not by its argument
        ''' types.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.CopyFavoriteInCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Function CopyFavoriteInCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal FriendlyName As String) As <System.Xml.Serialization.SoapElementAttribute("Result")> Integer
            Dim results() As Object = Me.Invoke("CopyFavoriteInCategory", New Object() {key, Username, FavID, FriendlyName})
            Return CType(results(0), Integer)
        End Function

        Public Function BeginCopyFavoriteInCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal FriendlyName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CopyFavoriteInCategory", New Object() {key, Username, FavID, FriendlyName}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Returns the Integer Result of the asynchronous copy, read from slot 0 like the blocking
        ''' version.
        ''' </summary>
        Public Function EndCopyFavoriteInCategory(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Same argument layout as RenameCategory, with FavID in place of CatID. Calling one with
        ''' the other's identifier type is not caught here, because both are plain Integers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.RenameFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub RenameFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewName As String)
            Me.Invoke("RenameFavorite", New Object() {key, Username, FavID, NewName})
        End Sub

        Public Function BeginRenameFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RenameFavorite", New Object() {key, Username, FavID, NewName}, callback, asyncState)
        End Function

        Public Sub EndRenameFavorite(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' Sends only three values. Like the other Sub operations, success is known only by the
        ''' absence of an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub DeleteFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer)
            Me.Invoke("DeleteFavorite", New Object() {key, Username, FavID})
        End Sub

        Public Function BeginDeleteFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFavorite", New Object() {key, Username, FavID}, callback, asyncState)
        End Function

        Public Sub EndDeleteFavorite(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' Mirrors DeleteFavorite with a category identifier. The proxy passes the value through
        ''' without checking it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub DeleteCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer)
            Me.Invoke("DeleteCategory", New Object() {key, Username, CatID})
        End Sub

        Public Function BeginDeleteCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteCategory", New Object() {key, Username, CatID}, callback, asyncState)
        End Function

        Public Sub EndDeleteCategory(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' Sends only the session key and a user name, the same pair that begins every other
        ''' request in this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.AddUser", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub AddUser(ByVal key As String, ByVal Username As String)
            Me.Invoke("AddUser", New Object() {key, Username})
        End Sub

        ''' <summary>
        ''' Starts the AddUser request without waiting. Pair it with EndAddUser to observe failures.
        ''' </summary>
        Public Function BeginAddUser(ByVal key As String, ByVal Username As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AddUser", New Object() {key, Username}, callback, asyncState)
        End Function

        Public Sub EndAddUser(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub

        ''' <summary>
        ''' Takes the same two arguments as AddUser and differs only in operation name and
        ''' SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteUser", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
        Public Sub DeleteUser(ByVal key As String, ByVal Username As String)
            Me.Invoke("DeleteUser", New Object() {key, Username})
        End Sub

        Public Function BeginDeleteUser(ByVal key As String, ByVal Username As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteUser", New Object() {key, Username}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Completes the asynchronous DeleteUser. A fault from the service is thrown here, since
        ''' the Sub has no result to return.
        ''' </summary>
        Public Sub EndDeleteUser(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
    End Class

End Namespace
