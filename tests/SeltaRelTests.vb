' Provides the shared helpers that every page test uses, along with the tests of the favorites
' page itself. NewName and NewUser supply user names, and NewUser also removes the user from the
' favorites service. Service logs the licensee on to get a key and an Account proxy, SignIn and
' LogIn drive the page's left-menu sign-in through a Browser, and IdOf reads IDs back from a
' rendered page. Test parallelization is disabled for the assembly because NewUser hands out the
' same two configured names to tests in every class, and tests running at once would delete each
' other's users.
Imports System.Web.Services.Protocols
Imports FavoritesServerControl.com.seltarel.www
Imports FavoritesServerControl.com.seltarel.www1

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The jobs of the SeltaRel page at http://127.0.0.1:8080/Default.aspx.</summary>
Public Class SeltaRelTests
    Public Const Site As String = "http://127.0.0.1:8080/Default.aspx"
    Public Const Control As String = "FavoritesServerControl1"

    ''' <summary>A user name that no other test uses.</summary>
    Public Shared Function NewName() As String
        ' The N format gives the GUID as 32 hex digits without hyphens, and only the first ten are
        ' kept after the prefix.
        Return "User" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>A user of SeltaRel's web.config, Alice or Bob, whom the favorites service no longer holds.</summary>
    Public Shared Function NewUser(Optional ByVal Name As String = "Alice") As String
        Dim Key As String = Nothing
        Try
            ' Service runs before DeleteUser's arguments are read, so the Key it fills in is the
            ' one passed. The SoapException raised for an absent user, as DeleteUserRemovesTheUser
            ' shows, is ignored, so the call works either way.
            Service(Key).DeleteUser(Key, Name)
        Catch Unknown As SoapException
        End Try
        Return Name
    End Function

    ''' <summary>Posts the sign-in fields with Name and Password, by default Name's own: Name & "Password".</summary>
    Public Shared Function LogIn(ByVal Page As Browser, ByVal Name As String, Optional ByVal Password As String = Nothing) As String
        ' If replaces only Nothing, so an empty Password is posted as empty, which the refused
        ' sign-in cases rely on.
        Return Page.Post("LeftMenu$SignIn$Username", Name, "LeftMenu$SignIn$Password", If(Password, Name & "Password"), "LeftMenu$SignIn$Login", "Login")
    End Function

    ''' <summary>Opens the sign-in fields and logs Name in through the page's left menu.</summary>
    Public Shared Function SignIn(ByVal Page As Browser, ByVal Name As String) As String
        ' A page already loaded is reused, so it must show the sign-in image; the click reveals
        ' the name and password fields that LogIn fills.
        If Page.Page Is Nothing Then Page.Open(Site)
        Page.Click("LeftMenu$SignIn$SignInImage")
        Return LogIn(Page, Name)
    End Function

    ''' <summary>A key for the licensee that SeltaRel's web.config names, and its Account proxy.</summary>
    Public Shared Function Service(ByRef Key As String) As Account
        Dim Logon As New Logon With {.Url = "http://127.0.0.1:8082/SSF/Logon.asmx"}
        ' Every call logs on anew, so each caller gets its own key.
        Key = Logon.Logon("SeltaRel", "SeltaRelPassword")
        Return New Account With {.Url = "http://127.0.0.1:8082/SSF/Account.asmx"}
    End Function

    ''' <summary>The FavID or CatID that the page shows for the named favorite or folder.</summary>
    Public Shared Function IdOf(ByVal Page As String, ByVal Name As String) As String
        ' Favorites are matched by their anchor id and folders by their span id; when neither
        ' matches, the result is an empty string. Name goes into the pattern unescaped.
        Dim Favorite As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Page, "_FavAnchor_(\d+)""[^>]*>" & Name & "<")
        If Favorite.Success Then Return Favorite.Groups(1).Value
        Return Text.RegularExpressions.Regex.Match(Page, "CatSpan(\d+)"">" & Name & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub SignInShowsTheUsersFavoritesAndRefusesEmptyAndBadNamesAndWrongPasswords()
        Dim Page As New Browser
        Page.Open(Site)
        Assert.DoesNotContain("LeftMenu$SignIn$Username", Page.Page)
        Assert.Contains("LeftMenu$SignIn$Username", Page.Click("LeftMenu$SignIn$SignInImage"))
        Dim Key As String = Nothing, Name As String = NewUser()
        ' The refused cases are both fields empty, an unknown name, the right name with no
        ' password, and the right name with the other configured user's password.
        For Each Refused As String() In {({"", ""}), ({"BadUser", ""}), ({Name, ""}), ({Name, "BobPassword"})}
            LogIn(Page, Refused(0), Refused(1))
            Assert.Contains("LeftMenu$SignIn$Username", Page.Page)
            ' A refused attempt must not set the LogonUser cookie.
            Assert.Null(Page.Cookies.GetCookies(Page.Address)("LogonUser"))
        Next

        Dim Account As Account = Service(Key)
        Account.AddUser(Key, Name)
        ' The folder and favorite are stored through the service before sign-in, so the page must
        ' show data it did not create itself.
        Account.AddFavorite(Key, Name, "Held before", "http://example.com/held", Account.AddCategory(Key, Name, 0, "Kept"))
        LogIn(Page, Name)
        For Each Signed As String In {"LogonUser", "FavoritesServerControl_UserID"}
            ' Both cookies must exist, since Value is read from each, and neither may carry the
            ' name as plain text.
            Assert.NotEqual(Name, Page.Cookies.GetCookies(Page.Address)(Signed).Value)
        Next
        Assert.DoesNotContain("LeftMenu$SignIn$Username", Page.Page)
        Assert.Contains("LeftMenu$SignIn$SignOut", Page.Page)
        Assert.Contains(Name & "'s Favorites", Page.Page)
        Assert.Contains(">Kept<", Page.Page)
        Assert.Contains(">Held before<", Page.Page)

        Dim Newcomer As String = NewUser("Bob")
        Assert.Contains(Newcomer & "'s Favorites", SignIn(New Browser, Newcomer))
        ' Signing in a user the service lacked is expected to create that user with the root
        ' category, CatID 0.
        Assert.Contains("<Category><CatID>0</CatID>", Account.GetFavorites(Key, Newcomer))
    End Sub

    <Fact>
    Public Sub SignOutDropsTheListAndTurnsReadOnly()
        Dim Page As New Browser, Name As String = NewUser()
        SignIn(Page, Name)
        Page.PostBack(Control, "OrganizeFavorites")
        Assert.Contains("Show Favorites", Page.Page)
        Page.Click("LeftMenu$SignIn$SignOut")
        Assert.Contains("LeftMenu$SignIn$SignInImage", Page.Page)
        Assert.DoesNotContain("LeftMenu$SignIn$SignOut", Page.Page)
        ' After sign-out no favorites heading and no user name may remain, and a fresh page is
        ' back in the view that offers Organize Favorites.
        Assert.DoesNotContain("Favorites</span>", Page.Page)
        Assert.DoesNotContain(Name, Page.Page)
        Assert.Contains("Organize Favorites", Page.Open(Site))
    End Sub

    <Fact>
    Public Sub AddToFavoritesAddsThePageWithItsWholeAddressOnceAndWaitsForTheSignIn()
        Dim Page As New Browser
        Page.Open(Site)
        ' The postback argument is the command, the favorite's name and its address, joined by
        ' ampersands.
        Page.PostBack(Control, "AddToFavorites&SeltaRel Home&" & Site)
        Assert.Contains("You must first log in before a favorite can be added.", Page.Page)
        Assert.Contains("LeftMenu$SignIn$Username", Page.Page)
        ' Signing in on the refused page is expected to complete the pending add without a second
        ' postback.
        LogIn(Page, NewUser())
        Assert.Contains(">SeltaRel Home<", Page.Page)
        Assert.Contains("href=""" & Site & """", Page.Page)

        ' Adding the same name to the same category must be refused.
        Page.PostBack(Control, "AddToFavorites&SeltaRel Home&" & Site)
        Assert.Contains("There is already a favorite with that name in this category.", Page.Page)

        ' The query holds an ampersand, an apostrophe and a plus, so the address must survive
        ' every layer of escaping.
        Dim Queried As String = Site & "?a=1&b=O'Brien+Jr"
        Page.Open(Queried)
        ' After HTML decoding, the pattern captures the script's single-quoted address literal,
        ' allowing backslash escapes inside it.
        Dim Script As String = Text.RegularExpressions.Regex.Match(Web.HttpUtility.HtmlDecode(Page.Page), "'AddToFavorites&' \+ document\.title \+ '&((?:[^'\\]|\\.)*)'\)").Groups(1).Value
        ' Percent escapes are undone first, then the script's backslash escapes. The name
        ' Queried&Page itself holds an ampersand, and the test expects it shown as Queried Page
        ' with the whole address, query included, as its link.
        Page.PostBack(Control, "AddToFavorites&Queried&Page&" & Text.RegularExpressions.Regex.Unescape(Uri.UnescapeDataString(Script)))
        Assert.Contains("href=""" & Queried & """>Queried Page<", Web.HttpUtility.HtmlDecode(Page.Page))
    End Sub

    <Fact>
    Public Sub OrganizeAndShowFavoritesSwitchEditMode()
        Dim Page As New Browser
        Page.Open(Site)
        ' Organizing without a signed-in user is refused with a message instead of switching
        ' modes.
        Page.PostBack(Control, "OrganizeFavorites")
        Assert.Contains("You must first log in before you can organize your favorites.", Page.Page)
        ' The refused organize request is expected to take effect once the user signs in, leaving
        ' the page in edit mode.
        LogIn(Page, NewUser())
        Assert.Contains("Show Favorites", Page.Page)
        Assert.Contains("addfolder.gif", Page.Page)
        Assert.Contains("StartRenameCat(", Page.Page)

        Page.PostBack(Control, "ShowFavorites")
        Assert.Contains("Organize Favorites", Page.Page)
        Assert.DoesNotContain("addfolder.gif", Page.Page)
    End Sub
End Class
