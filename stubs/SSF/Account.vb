' Stand-in for the favorites service: Account, each licensee's users with their folders and
' favorites. Every call is counted by operation and day for Report.
Imports System.Runtime.CompilerServices

<WebService(Namespace:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 WebServiceBinding(Name:="AccountSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 SoapRpcService()> _
Public Class Account
    Inherits WebService

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.AddUser", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub AddUser(ByVal key As String, ByVal Username As String)
        SyncLock Store.Licensees
            Dim Licensee As Licensee = Counted(key, "AddUser")
            If String.IsNullOrEmpty(Username) Then Throw Fault(1005, "The user name cannot be empty.")
            If Licensee.Users.ContainsKey(Username) Then Throw Fault(1006, "The user " & Username & " already exists.")
            Dim NewUser As New User With {.Name = Username, .Root = New Folder With {.ID = 0, .Name = "Favorites"}, .Added = Now}
            Licensee.Users.Add(Username, NewUser)
            Licensee.UserLog.Add(NewUser)
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteUser", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub DeleteUser(ByVal key As String, ByVal Username As String)
        SyncLock Store.Licensees
            Dim Found As User = Open(key, Username)
            Found.Deleted = Now
            LicenseeOf(key).Users.Remove(Username)
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.GetFavorites", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function GetFavorites(ByVal key As String, ByVal Username As String) As <System.Xml.Serialization.SoapElement("Result")> String
        SyncLock Store.Licensees
            Dim Root As Folder = Open(key, Username).Root
            Return XmlText(Sub(Writer) WriteFolder(Writer, Root))
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.AddCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function AddCategory(ByVal key As String, ByVal Username As String, ByVal ParentID As Integer, ByVal FriendlyName As String) As <System.Xml.Serialization.SoapElement("Result")> Integer
        SyncLock Store.Licensees
            Dim Parent As Folder = FindFolder(Open(key, Username), ParentID)
            CheckFolderName(Parent, FriendlyName, Nothing)
            Dim NewFolder As New Folder With {.ID = NextID, .Name = FriendlyName, .Parent = Parent}
            NextID += 1
            Parent.Folders.Add(NewFolder)
            Return NewFolder.ID
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.AddFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function AddFavorite(ByVal key As String, ByVal Username As String, ByVal FriendlyName As String, ByVal uri As String, ByVal ParentID As Integer) As <System.Xml.Serialization.SoapElement("Result")> Integer
        SyncLock Store.Licensees
            Dim Owner As User = Open(key, Username)
            Dim Parent As Folder = FindFolder(Owner, ParentID)
            CheckFavoriteName(Parent, FriendlyName, Nothing)
            Dim Address As Uri = Nothing
            If Not System.Uri.TryCreate(uri, UriKind.Absolute, Address) Then Throw Fault(1011, "The address is not a valid absolute URL.")
            Return NewFavorite(Owner, Parent, FriendlyName, uri)
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.RenameCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub RenameCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer, ByVal NewName As String)
        SyncLock Store.Licensees
            Dim Found As Folder = FindFolder(Open(key, Username), CatID)
            CheckFolderName(Found.Parent, NewName, Found)
            Found.Name = NewName
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.RenameFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub RenameFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewName As String)
        SyncLock Store.Licensees
            Dim Found As Favorite = FindFavorite(Open(key, Username), FavID)
            CheckFavoriteName(Found.Folder, NewName, Found)
            Found.Name = NewName
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.MoveFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub MoveFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer)
        SyncLock Store.Licensees
            Dim Owner As User = Open(key, Username)
            Dim Found As Favorite = FindFavorite(Owner, FavID)
            Dim Destination As Folder = FindFolder(Owner, NewCatID)
            CheckFavoriteName(Destination, Found.Name, Found)
            Found.Folder.Favorites.Remove(Found)
            Destination.Favorites.Add(Found)
            Found.Folder = Destination
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.CopyFavoriteToNewCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function CopyFavoriteToNewCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal NewCatID As Integer) As <System.Xml.Serialization.SoapElement("Result")> Integer
        SyncLock Store.Licensees
            Dim Owner As User = Open(key, Username)
            Dim Found As Favorite = FindFavorite(Owner, FavID)
            Dim Destination As Folder = FindFolder(Owner, NewCatID)
            CheckFavoriteName(Destination, Found.Name, Nothing)
            Return NewFavorite(Owner, Destination, Found.Name, Found.URI)
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.CopyFavoriteInCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function CopyFavoriteInCategory(ByVal key As String, ByVal Username As String, ByVal FavID As Integer, ByVal FriendlyName As String) As <System.Xml.Serialization.SoapElement("Result")> Integer
        SyncLock Store.Licensees
            Dim Owner As User = Open(key, Username)
            Dim Found As Favorite = FindFavorite(Owner, FavID)
            CheckFavoriteName(Found.Folder, FriendlyName, Nothing)
            Return NewFavorite(Owner, Found.Folder, FriendlyName, Found.URI)
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteFavorite", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub DeleteFavorite(ByVal key As String, ByVal Username As String, ByVal FavID As Integer)
        SyncLock Store.Licensees
            Dim Found As Favorite = FindFavorite(Open(key, Username), FavID)
            Found.Folder.Favorites.Remove(Found)
            Found.Deleted = Now
        End SyncLock
    End Sub

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Account.DeleteCategory", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Sub DeleteCategory(ByVal key As String, ByVal Username As String, ByVal CatID As Integer)
        SyncLock Store.Licensees
            Dim Found As Folder = FindFolder(Open(key, Username), CatID)
            If Found.Parent Is Nothing Then Throw Fault(2009, "The root folder cannot be deleted.")
            For Each Below As Folder In FoldersIn(Found)
                For Each Fav As Favorite In Below.Favorites
                    Fav.Deleted = Now
                Next
            Next
            Found.Parent.Folders.Remove(Found)
        End SyncLock
    End Sub

    ''' <summary>Counts the call for its licensee, by day and operation, and returns the licensee.</summary>
    Private Function Counted(ByVal key As String, ByVal Operation As String) As Licensee
        Dim Licensee As Licensee = LicenseeOf(key)
        Dim Entry As String = IsoDate(Now) & " " & Operation
        Dim Calls As Integer = 0
        Licensee.Calls.TryGetValue(Entry, Calls)
        Licensee.Calls(Entry) = Calls + 1
        Return Licensee
    End Function

    ''' <summary>Counts the call and returns the licensee's user; a user it doesn't have gives 1005.</summary>
    Private Function Open(ByVal key As String, ByVal Username As String, <CallerMemberName()> Optional ByVal Operation As String = "") As User
        Dim Found As User = Nothing
        If Username Is Nothing OrElse Not Counted(key, Operation).Users.TryGetValue(Username, Found) Then
            Throw Fault(1005, "The user " & Username & " does not exist.")
        End If
        Return Found
    End Function

    Private Shared Iterator Function FoldersIn(ByVal Top As Folder) As IEnumerable(Of Folder)
        Yield Top
        For Each Child As Folder In Top.Folders
            For Each Below As Folder In FoldersIn(Child)
                Yield Below
            Next
        Next
    End Function

    Private Shared Function FindFolder(ByVal Owner As User, ByVal CatID As Integer) As Folder
        For Each Found As Folder In FoldersIn(Owner.Root)
            If Found.ID = CatID Then Return Found
        Next
        Throw Fault(1012, "The folder does not exist.")
    End Function

    Private Shared Function FindFavorite(ByVal Owner As User, ByVal FavID As Integer) As Favorite
        For Each Below As Folder In FoldersIn(Owner.Root)
            For Each Found As Favorite In Below.Favorites
                If Found.ID = FavID Then Return Found
            Next
        Next
        Throw Fault(1009, "The favorite does not exist.")
    End Function

    ''' <summary>Refuses an empty or too long name, or one that another favorite in Parent has.</summary>
    Private Shared Sub CheckFavoriteName(ByVal Parent As Folder, ByVal Name As String, ByVal Renamed As Favorite)
        If String.IsNullOrEmpty(Name) Then Throw Fault(1010, "The favorite name cannot be empty.")
        If Name.Length > MAX_NAME_LENGTH Then Throw Fault(1015, "The favorite name is too long.")
        If Parent.Favorites.Exists(Function(f) f.Name = Name AndAlso f IsNot Renamed) Then
            Throw Fault(1013, "A favorite named " & Name & " is already in that folder.")
        End If
    End Sub

    ''' <summary>Refuses an empty or too long name, or one that another folder in Parent has.</summary>
    Private Shared Sub CheckFolderName(ByVal Parent As Folder, ByVal Name As String, ByVal Renamed As Folder)
        If String.IsNullOrEmpty(Name) Then Throw Fault(1016, "The folder name cannot be empty.")
        If Name.Length > MAX_NAME_LENGTH Then Throw Fault(1017, "The folder name is too long.")
        If Parent IsNot Nothing AndAlso Parent.Folders.Exists(Function(f) f.Name = Name AndAlso f IsNot Renamed) Then
            Throw Fault(1014, "A folder named " & Name & " is already in that folder.")
        End If
    End Sub

    Private Shared Function NewFavorite(ByVal Owner As User, ByVal Parent As Folder, ByVal Name As String, ByVal Address As String) As Integer
        Dim Added As New Favorite With {.ID = NextID, .Name = Name, .URI = Address, .Folder = Parent, .Added = Now}
        NextID += 1
        Parent.Favorites.Add(Added)
        Owner.FavoriteLog.Add(Added)
        Return Added.ID
    End Function

    ''' <summary>The folder as Category.New reads it: CatID, CatName, its favorites, then its folders.</summary>
    Private Shared Sub WriteFolder(ByVal Writer As XmlWriter, ByVal Shown As Folder)
        Writer.WriteStartElement("Category")
        Writer.WriteElementString("CatID", CStr(Shown.ID))
        Writer.WriteElementString("CatName", Shown.Name)
        For Each Fav As Favorite In Shown.Favorites
            Writer.WriteStartElement("Favorite")
            Writer.WriteElementString("FavID", CStr(Fav.ID))
            Writer.WriteElementString("FavName", Fav.Name)
            Writer.WriteElementString("FavURI", Fav.URI)
            Writer.WriteEndElement()
        Next
        For Each Child As Folder In Shown.Folders
            WriteFolder(Writer, Child)
        Next
        Writer.WriteEndElement()
    End Sub
End Class
