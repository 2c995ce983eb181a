Imports System.Net
Imports System.Web.Services.Protocols
Imports FavoritesServerControl.com.seltarel.www1

''' <summary>
''' The favorites service stand-in at http://127.0.0.1:8082/SSF/, called through the control's
''' Account proxy, and the host that serves the three sites.
''' </summary>
Public Class ServiceTests
    Private ReadOnly Key As String
    Private ReadOnly Account As Account = SeltaRelTests.Service(Key)
    Private ReadOnly Name As String = SeltaRelTests.NewName()

    Public Sub New()
        Account.AddUser(Key, Name)
    End Sub

    Private Function Code(ByVal Refused As Action) As Integer
        Return CInt(Assert.Throws(Of SoapException)(Refused).Detail.InnerText)
    End Function

    <Fact>
    Public Sub HostServesEachSiteWithItsOwn404()
        For Each Missing As String In {"http://127.0.0.1:8080/Missing.aspx", "http://127.0.0.1:8081/Missing.aspx", "http://127.0.0.1:8082/SSF/Missing.asmx"}
            Dim Page As New Browser
            Page.Open(Missing)
            Assert.Equal(HttpStatusCode.NotFound, Page.Status)
        Next
    End Sub

    <Fact>
    Public Sub CopyFavoriteInCategoryCopiesUnderANewName()
        Dim Original As Integer = Account.AddFavorite(Key, Name, "First", "http://example.com/first", 0)
        Dim Copy As Integer = Account.CopyFavoriteInCategory(Key, Name, Original, "Second")
        Assert.NotEqual(Original, Copy)
        Assert.Contains("<Favorite><FavID>" & Copy & "</FavID><FavName>Second</FavName><FavURI>http://example.com/first</FavURI></Favorite>", Account.GetFavorites(Key, Name))
        Assert.Equal(1013, Code(Sub() Account.CopyFavoriteInCategory(Key, Name, Original, "Second")))
    End Sub

    <Fact>
    Public Sub DeleteUserRemovesTheUser()
        Account.DeleteUser(Key, Name)
        Assert.Equal(1005, Code(Sub() Account.GetFavorites(Key, Name)))
        Assert.Equal(1005, Code(Sub() Account.DeleteUser(Key, Name)))
    End Sub

    <Fact>
    Public Sub BeginAndEndAddCategoryReturnTheNewFolder()
        Dim Folder As Integer = Account.EndAddCategory(Account.BeginAddCategory(Key, Name, 0, "Later", Nothing, Nothing))
        Assert.Contains("<Category><CatID>" & Folder & "</CatID><CatName>Later</CatName></Category>", Account.GetFavorites(Key, Name))
    End Sub

    <Fact>
    Public Sub RefusalsCarryTheirCodes()
        Dim Folder As Integer = Account.AddCategory(Key, Name, 0, "Folder")
        Dim Favorite As Integer = Account.AddFavorite(Key, Name, "Favorite", "http://example.com/", 0)
        Assert.Equal(1002, Code(Sub() Account.GetFavorites("no such key", Name)))
        Assert.Equal(1005, Code(Sub() Account.AddFavorite(Key, "NoSuchUser", "Name", "http://example.com/", 0)))
        Assert.Equal(1009, Code(Sub() Account.DeleteFavorite(Key, Name, Favorite + 1000)))
        Assert.Equal(1010, Code(Sub() Account.RenameFavorite(Key, Name, Favorite, "")))
        Assert.Equal(1011, Code(Sub() Account.AddFavorite(Key, Name, "Other", "example.com", 0)))
        Assert.Equal(1012, Code(Sub() Account.MoveFavorite(Key, Name, Favorite, Folder + 1000)))
        Assert.Equal(1013, Code(Sub() Account.AddFavorite(Key, Name, "Favorite", "http://example.com/", 0)))
        Assert.Equal(1014, Code(Sub() Account.AddCategory(Key, Name, 0, "Folder")))
        Assert.Equal(1015, Code(Sub() Account.AddFavorite(Key, Name, New String("x"c, 256), "http://example.com/", 0)))
        Assert.Equal(1016, Code(Sub() Account.RenameCategory(Key, Name, Folder, "")))
        Assert.Equal(1017, Code(Sub() Account.AddCategory(Key, Name, 0, New String("x"c, 256))))
        Assert.Equal(2009, Code(Sub() Account.DeleteCategory(Key, Name, 0)))
    End Sub
End Class
