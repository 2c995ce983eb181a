' Calls the Account service proxy directly for operations that no page test reaches, each test
' working on a user freshly added under a new name. Failures come back as SoapExceptions whose
' detail holds a numeric code, which Code extracts.
Imports System.Web.Services.Protocols
Imports FavoritesServerControl.com.seltarel.www1

''' <summary>
''' The control's Account proxy calls that no page makes: CopyFavoriteInCategory, DeleteUser and
''' the Begin/End pair, against the favorites service at http://127.0.0.1:8082/SSF/.
''' </summary>
Public Class ServiceTests
    Private ReadOnly Key As String
    ''' <summary>
    ''' Initializers run in declaration order inside the constructor, so Service fills the ReadOnly
    ''' Key before Name is made and AddUser runs.
    ''' </summary>
    Private ReadOnly Account As Account = SeltaRelTests.Service(Key)
    Private ReadOnly Name As String = SeltaRelTests.NewName()

    Public Sub New()
        Account.AddUser(Key, Name)
    End Sub

    Private Function Code(ByVal Refused As Action) As Integer
        ' Fails the test unless Refused throws a SoapException, then parses the detail's text as
        ' the error code; a detail that isn't numeric would throw on conversion.
        Return CInt(Assert.Throws(Of SoapException)(Refused).Detail.InnerText)
    End Function

    <Fact>
    Public Sub CopyFavoriteInCategoryCopiesUnderANewName()
        Dim Original As Integer = Account.AddFavorite(Key, Name, "First", "http://example.com/first", 0)
        Dim Copy As Integer = Account.CopyFavoriteInCategory(Key, Name, Original, "Second")
        Assert.NotEqual(Original, Copy)
        Assert.Contains("<Favorite><FavID>" & Copy & "</FavID><FavName>Second</FavName><FavURI>http://example.com/first</FavURI></Favorite>", Account.GetFavorites(Key, Name))
        ' Copying again under the same name is refused with code 1013.
        Assert.Equal(1013, Code(Sub() Account.CopyFavoriteInCategory(Key, Name, Original, "Second")))
    End Sub

    <Fact>
    Public Sub DeleteUserRemovesTheUser()
        Account.DeleteUser(Key, Name)
        ' Once the user is deleted, both reading and deleting that user are refused with 1005.
        Assert.Equal(1005, Code(Sub() Account.GetFavorites(Key, Name)))
        Assert.Equal(1005, Code(Sub() Account.DeleteUser(Key, Name)))
    End Sub

    <Fact>
    Public Sub BeginAndEndAddCategoryReturnTheNewFolder()
        ' No callback or state is given; EndAddCategory waits for the call to finish and returns
        ' the new CatID.
        Dim Folder As Integer = Account.EndAddCategory(Account.BeginAddCategory(Key, Name, 0, "Later", Nothing, Nothing))
        Assert.Contains("<Category><CatID>" & Folder & "</CatID><CatName>Later</CatName></Category>", Account.GetFavorites(Key, Name))
    End Sub
End Class
