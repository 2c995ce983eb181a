' Exercises the favorites control's edit mode end to end. Each test gets a fresh instance whose
' constructor stores one folder holding one favorite through the Account service, signs that user
' in through a Browser and switches the page to edit mode. Tests then post the fields the client
' script would send, through Command or Browser.PostBack, and check both the rendered page and the
' service's own XML tree, read by Favorites. Because Name comes from NewUser, which removes the
' user from the service first, each instance starts from an empty account.
Imports FavoritesServerControl.com.seltarel.www1

''' <summary>
''' A signed-in user's folders and favorites on the SeltaRel page, in edit mode: the tests of the
''' client script's actions post the fields that the script posts.
''' </summary>
Public Class EditModeTests
    Private ReadOnly Page As New Browser
    ''' <summary>
    ''' Initialized before the constructor body runs, so the user is already absent from the service
    ''' when AddUser is called.
    ''' </summary>
    Private ReadOnly Name As String = SeltaRelTests.NewUser()
    Private ReadOnly Account As Account
    Private ReadOnly Key As String
    Private ReadOnly Box As Integer
    Private ReadOnly Inside As Integer

    ''' <summary>A user holding the folder Box with the favorite Inside, signed in and in edit mode.</summary>
    Public Sub New()
        ' Service fills Key through its ByRef parameter, and every later service call in this
        ' class passes that Key.
        Account = SeltaRelTests.Service(Key)
        Account.AddUser(Key, Name)
        ' Parent 0 puts Box at the top level, the same root that the move and copy tests target
        ' with CatID 0.
        Box = Account.AddCategory(Key, Name, 0, "Box")
        Inside = Account.AddFavorite(Key, Name, "Inside", "http://example.com/inside", Box)
        SeltaRelTests.SignIn(Page, Name)
        ' Every test relies on this postback: the page stays in edit mode, so the add, rename and
        ' delete script hooks are rendered.
        Page.PostBack(SeltaRelTests.Control, "OrganizeFavorites")
    End Sub

    ''' <summary>Posts what the script posts: the command's fields and a field named after the control.</summary>
    Private Function Command(ByVal ParamArray Fields() As String) As String
        ' The command's pairs come first and the empty control-named pair last. Post lays them
        ' over the form's hidden fields, so a pair here wins over a hidden field of the same name.
        Dim All As New List(Of String)(Fields)
        All.AddRange({SeltaRelTests.Control, ""})
        Return Page.Post(All.ToArray())
    End Function

    Private Function Favorites() As Xml.XmlDocument
        Dim Tree As New Xml.XmlDocument
        ' Reads the stored state straight from the service, so these assertions don't depend on
        ' what the page chose to render.
        Tree.LoadXml(Account.GetFavorites(Key, Name))
        Return Tree
    End Function

    <Fact>
    Public Sub AddCategoryAddsAFolderUnderTheFolder()
        ' The folder's add link must be wired to StartNewCat with the folder's client id, its
        ' CatID and the control id; the apostrophes appear HTML-encoded as &#39; inside the
        ' attribute.
        Assert.Contains("StartNewCat(&#39;FavoritesServerControl1_FavoritesServerControl__ExCat_" & Box & "&#39;, &#39;" & Box & "&#39;, &#39;FavoritesServerControl1&#39;)", Page.Page)
        Command("FavoritesServerControlCommand", "AddCategory", "ParentID", CStr(Box), "NewFavoritesCategoryName", "Inner")
        Assert.Contains(">Inner<", Page.Page)
        Assert.NotNull(Favorites().SelectSingleNode("/Category/Category[CatName='Box']/Category[CatName='Inner']"))

        ' Repeating the same name under the same parent must be refused with the duplicate-name
        ' message.
        Command("FavoritesServerControlCommand", "AddCategory", "ParentID", CStr(Box), "NewFavoritesCategoryName", "Inner")
        Assert.Contains("There is already a category with that name in this parent category.", Page.Page)
    End Sub

    <Fact>
    Public Sub AddFavoriteAddsItsNameAndAddressToTheFolder()
        Command("FavoritesServerControlCommand", "AddFavorite", "ParentID", CStr(Box), "FriendlyName", "News", "FavoritesNewURI", "http://example.com/news")
        Assert.Contains("href=""http://example.com/news"">News<", Page.Page)
        Assert.NotNull(Favorites().SelectSingleNode("/Category/Category[CatName='Box']/Favorite[FavName='News' and FavURI='http://example.com/news']"))

        ' An address that isn't a valid URL must be refused, and the favorite must not be
        ' rendered.
        Command("FavoritesServerControlCommand", "AddFavorite", "ParentID", CStr(Box), "FriendlyName", "Broken", "FavoritesNewURI", "not a url")
        Assert.Contains("The URL is not in a valid format.", Page.Page)
        Assert.DoesNotContain(">Broken<", Page.Page)
    End Sub

    <Fact>
    Public Sub RenameCategoryRenamesTheFolder()
        Command("FavoritesServerControlCommand", "RenameCategory", "CategoryID", CStr(Box), "NewCategoryName", "Crate")
        Assert.Contains(">Crate<", Page.Page)
        Assert.DoesNotContain(">Box<", Page.Page)
    End Sub

    <Fact>
    Public Sub RenameFavoriteRenamesTheFavorite()
        Command("FavoritesServerControlCommand", "RenameFavorite", "FavoriteID", CStr(Inside), "NewFavoriteName", "Within")
        Assert.Contains(">Within<", Page.Page)
        Assert.DoesNotContain(">Inside<", Page.Page)
    End Sub

    <Fact>
    Public Sub MoveFavoriteMovesItToTheFolder()
        ' CatID 0 is the root, so once the only favorite has moved there, no folder may hold any
        ' favorite.
        Command("FavoritesServerControlCommand", "MoveFavorite", "FavID", CStr(Inside), "CatID", "0")
        Dim Tree As Xml.XmlDocument = Favorites()
        Assert.NotNull(Tree.SelectSingleNode("/Category/Favorite[FavID='" & Inside & "']"))
        Assert.Null(Tree.SelectSingleNode("/Category/Category/Favorite"))
    End Sub

    <Fact>
    Public Sub CopyFavoriteLeavesACopyInTheFolder()
        Command("FavoritesServerControlCommand", "CopyFavorite", "FavID", CStr(Inside), "CatID", "0")
        Dim Tree As Xml.XmlDocument = Favorites()
        ' The copy is found at the root by name with an ID that differs from the original's, while
        ' the original stays in Box, so the page shows the name twice.
        Assert.NotNull(Tree.SelectSingleNode("/Category/Favorite[FavName='Inside' and FavID!='" & Inside & "']"))
        Assert.NotNull(Tree.SelectSingleNode("/Category/Category/Favorite[FavID='" & Inside & "']"))
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Page.Page, ">Inside<").Count)
    End Sub

    <Fact>
    Public Sub FlipCatCollapsesAndExpandsAFolder()
        ' The postback argument is the command, an ampersand and the CatID; for folder 5 it would
        ' be FlipCat&5.
        Page.PostBack(SeltaRelTests.Control, "FlipCat&" & Box)
        Assert.DoesNotContain(">Inside<", Page.Page)
        ' The collapsed state is kept in a cookie named from the control id and the CatID; the
        ' fresh GET below shows it still applies on a new request.
        Assert.Equal("False", Page.Cookies.GetCookies(Page.Address)(SeltaRelTests.Control & "_FavoritesServerControl__CatExpanded_" & Box).Value)
        Assert.DoesNotContain(">Inside<", Page.Open(SeltaRelTests.Site))
        Page.PostBack(SeltaRelTests.Control, "FlipCat&" & Box)
        Assert.Contains(">Inside<", Page.Page)
    End Sub

    <Fact>
    Public Sub DeleteFavoriteAndDeleteCategoryRemoveThem()
        Account.AddFavorite(Key, Name, "Loose", "http://example.com/loose", 0)
        ' Loose was stored through the service, behind the page's back, so the page is reloaded
        ' before IdOf can find its FavID.
        Page.Open(SeltaRelTests.Site)
        Page.PostBack(SeltaRelTests.Control, "DeleteFavorite&" & SeltaRelTests.IdOf(Page.Page, "Loose"))
        Assert.DoesNotContain(">Loose<", Page.Page)
        Assert.Contains(">Inside<", Page.Page)
        ' Deleting the folder is expected to take Inside with it, both on the page and in the
        ' service.
        Page.PostBack(SeltaRelTests.Control, "DeleteCategory&" & Box)
        Assert.DoesNotContain(">Box<", Page.Page)
        Assert.DoesNotContain(">Inside<", Page.Page)
        Assert.DoesNotContain("Inside", Account.GetFavorites(Key, Name))
    End Sub
End Class
