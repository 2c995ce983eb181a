' Drives the licensees' public site through a Browser: logging on, requesting, renewing and
' reinstating licenses, the weekly usage and address reports, and the sign-in banner, plus one
' direct test of the report parser. Protected pages are reached through LogOnFor, which expects
' the redirect to the logon page and posts the credentials, after which the site returns to the
' page first asked for. The report pages need a day picked in their calendar, which PickToday
' posts, before Text can read their labels. The activity these reports count is produced by
' signing users into the favorites page with SeltaRelTests' helpers.
Imports System.Text.RegularExpressions

''' <summary>The jobs of the licensees' site at http://127.0.0.1:8081/.</summary>
Public Class SSFPublicTests
    Private Const Site As String = "http://127.0.0.1:8081/"
    Private ReadOnly Page As New Browser

    ''' <summary>Opens Target, which sends the browser to Logon.aspx, and logs SeltaRel on.</summary>
    Private Function LogOnFor(ByVal Target As String) As String
        ' Browser follows redirects, so Address already holds the logon page's address when Open
        ' returns.
        Page.Open(Site & Target)
        Assert.Equal(Site & "Logon.aspx", Page.Address.ToString())
        ' Post keeps the logon form's hidden fields and adds these; the page returned is wherever
        ' the site sends the browser after a successful logon.
        Return Page.Post("Name", "SeltaRel", "Password", "SeltaRelPassword", "Button1", "Log on")
    End Function

    ''' <summary>Picks today in the page's calendar.</summary>
    Private Function PickToday() As String
        ' The calendar's postback argument is the count of days since its fixed base date, so
        ' today's count is the day difference; ten days after the base, the argument would be
        ' "10".
        Return Page.PostBack("Calendar", CStr((Today - #1/1/2000#).Days))
    End Function

    Private Function Text(ByVal Id As String) As String
        ' Yields the span's inner text up to the first tag, or an empty string when no span has
        ' that id, because a failed match's group value is empty. Id goes into the pattern
        ' unescaped.
        Return Regex.Match(Page.Page, "<span id=""" & Id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    <Fact>
    Public Sub LogOnKeepsTheLicenseeAndGoesBack()
        Page.Open(Site & "UsageReport.aspx")
        ' These lines appear only when the validators render their client script, which depends on
        ' the user agent that Browser sends.
        Assert.Contains("NameValidator.controltovalidate = ""Name""", Page.Page)
        Assert.Contains("PasswordValidator1.controltovalidate = ""Password""", Page.Page)
        Assert.Contains("onsubmit=""javascript:return window.WebForm_OnSubmit();""", Page.Page)
        Page.Post("Name", "SeltaRel", "Password", "wrong", "Button1", "Log on")
        Assert.Equal("The licensee name or password is not valid.", Text("ErrorText"))

        ' The page now holding the error posts the right password, and the site must then send the
        ' browser back to the report page first asked for.
        Page.Post("Name", "SeltaRel", "Password", "SeltaRelPassword", "Button1", "Log on")
        Assert.Equal(Site & "UsageReport.aspx", Page.Address.ToString())
        PickToday()
        Assert.Equal("", Text("Status"))
        Assert.StartsWith("Service Usage Data for the Week Beginning", Text("WeekStarting"))
    End Sub

    <Fact>
    Public Sub NewLicenseIsRequestedOnceUnderAName()
        Page.Open(Site & "NewLicense.aspx")
        ' Each validator must be wired to its control in the rendered script, along with the
        ' form's submit hook.
        For Each Wiring As String In {"LicenseNameValidator.controltovalidate = ""LicenseeName""", "HompageValidator.controltovalidate = ""Homepage""",
                                      "CompanyNameValidator.controltovalidate = ""CompanyName""", "CountryValidator.controltovalidate = ""Country""",
                                      "TechContact.controltovalidate = ""TechName""", "TechEmailValidator.controltovalidate = ""TechEmail""",
                                      "LicenseAgreementValidator.valuetocompare = ""accept""", "onsubmit=""javascript:return window.WebForm_OnSubmit();"""}
            Assert.Contains(Wiring, Page.Page)
        Next
        ' A fresh name keeps the first request from clashing with earlier runs; posting the same
        ' fields twice is what triggers the duplicate check.
        Dim Name As String = SeltaRelTests.NewName()
        Dim Fields() As String = {"LicenseeName", Name, "Homepage", "http://example.com", "CompanyName", "Example", "Country", "US",
                                  "TechName", "Tech", "TechEmail", "tech@example.com", "LicenseAgreementChoice", "accept", "Submit", "Submit"}
        Page.Post(Fields)
        Assert.Equal(Site & "LicenseRequestCreated.aspx", Page.Address.ToString())
        ' Reopened so that the second post carries a fresh form's hidden fields instead of the
        ' confirmation page's.
        Page.Open(Site & "NewLicense.aspx")
        Page.Post(Fields)
        Assert.Equal("The licensee name " & Name & " is already licensed or requested.", Text("SubmitErrorText"))
    End Sub

    <Theory>
    <InlineData("Renew", "Your request to have your license renewed has been submitted.")>
    <InlineData("Reinstate", "Your request to be reinstated has been submitted.")>
    Public Sub RenewAndReinstateSubmitTheRequestAfterTheLogOn(ByVal Request As String, ByVal Confirmation As String)
        ' Both pages share the same logon flow, and Request is also the value posted for Button1.
        LogOnFor(Request & ".aspx")
        Assert.Equal(Site & Request & ".aspx", Page.Address.ToString())
        Page.Post("Button1", Request)
        Assert.Contains("<span id=""ErrorDescription"" style=""color:Green;"">" & Confirmation, Page.Page)
    End Sub

    <Fact>
    Public Sub UsageReportShowsTheWeekAndEachDaysCalls()
        ' A separate browser signs in a user just removed from the service, which is expected to
        ' record an AddUser call and a new user today.
        Dim Activity As New Browser
        SeltaRelTests.SignIn(Activity, SeltaRelTests.NewUser())
        LogOnFor("UsageReport.aspx")
        PickToday()
        ' The week starts on Sunday because DayOfWeek counts from Sunday as 0; on a Wednesday (3),
        ' three days are taken off. CStr formats the date in the current culture, which must match
        ' the page's format.
        Assert.Equal("Service Usage Data for the Week Beginning " & CStr(Today.AddDays(-Today.DayOfWeek)), Text("WeekStarting"))
        Assert.Matches("^Users Added This Week: [1-9]", Text("NewUsers"))
        Assert.Matches("^Total Users: [1-9]", Text("TotalUsers"))
        ' Each per-day row holds the call name, a nonzero count and the weekday number.
        Assert.Matches("<td>AddUser</td><td>[1-9]\d*</td><td>" & Today.DayOfWeek & "</td>", Page.Page)

        ' The next weekday, wrapping Saturday (6) round to Sunday (0); that day is expected to
        ' list no AddUser row.
        Dim OtherDay As Integer = (Today.DayOfWeek + 1) Mod 7
        ' Setting __EVENTTARGET to Day makes the post look like a change of the Day list, sent
        ' with its new value.
        Page.Post("__EVENTTARGET", "Day", "Day", CStr(OtherDay))
        Assert.DoesNotContain("<td>AddUser</td>", Page.Page)
        Page.Post("__EVENTTARGET", "Day", "Day", CStr(CInt(Today.DayOfWeek)))
        Assert.Contains("<td>AddUser</td>", Page.Page)
        ' Seven lies outside the weekday numbers 0 to 6, and its view is expected to include the
        ' GetFavorites calls.
        Page.Post("__EVENTTARGET", "Day", "Day", "7")
        Assert.Contains("<td>GetFavorites</td>", Page.Page)
    End Sub

    <Fact>
    Public Sub URIReportCountsTheUsersOfEachAddress()
        Dim Activity As New Browser, Address As String = "http://example.com/" & SeltaRelTests.NewName()
        ' Both configured users are removed from the service first; each then adds the same
        ' address under the name Shared in a fresh browser, so the first user's cookies can't
        ' carry over to the second.
        For Each User As String In {SeltaRelTests.NewUser(), SeltaRelTests.NewUser("Bob")}
            Activity = New Browser
            SeltaRelTests.SignIn(Activity, User)
            Activity.PostBack(SeltaRelTests.Control, "AddToFavorites&Shared&" & Address)
        Next
        ' Activity now holds the second user's browser, so only that user's copy is deleted before
        ' the report is expected to show 1 and then 2 for the address.
        Activity.PostBack(SeltaRelTests.Control, "DeleteFavorite&" & SeltaRelTests.IdOf(Activity.Page, "Shared"))
        LogOnFor("URIReport.aspx")
        PickToday()
        Assert.Equal("URI Report for the Week Beginning " & CStr(Today.AddDays(-Today.DayOfWeek)), Text("WeekBeginning"))
        Assert.Contains("<td>" & Address & "</td><td>1</td><td>2</td>", Page.Page)
    End Sub

    <Fact>
    Public Sub SignInBannerShowsAndHidesItsFieldsAndRefusesWrongPasswords()
        Page.Open(Site & "Default.aspx")
        Assert.DoesNotContain("LeftMenu$Username", Page.Page)
        Assert.Contains("LeftMenu$Username", Page.Click("LeftMenu$SignInImage"))
        For Each Password As String In {"", "SeltaRelPassword"}
            Assert.Contains("LeftMenu$Username", Page.Post("LeftMenu$Username", "SeltaRel", "LeftMenu$Password", Password & "Wrong", "LeftMenu$Login", "Login"))
        Next
        Page.Post("LeftMenu$Username", "SeltaRel", "LeftMenu$Password", "SeltaRelPassword", "LeftMenu$Login", "Login")
        Assert.DoesNotContain("LeftMenu$Username", Page.Page)
        Assert.Contains("LeftMenu$SignOut", Page.Page)
        Page.Click("LeftMenu$SignOut")
        Assert.Contains("LeftMenu$SignInImage", Page.Page)
        Assert.DoesNotContain("LeftMenu$SignOut", Page.Page)
    End Sub

    <Fact>
    Public Sub URIReportParserLoadsAReportAndRefusesMalformedXml()
        Dim Parser As New SSFPublic.URIReportParser
        Parser.Load("<URIReport><FavoritesReport><StartDate>2026-12-13</StartDate><EndDate>2026-12-19</EndDate>" &
                    "<FavoriteStats><FavURI>http://example.com/</FavURI><TotalUsers>2</TotalUsers><NewUsers>1</NewUsers></FavoriteStats>" &
                    "</FavoritesReport></URIReport>")
        ' URIRecords is not public, so the parsed records are read by reflection.
        Dim Records() As SSFPublic.URIReportRecord = CType(GetType(SSFPublic.URIReportParser).GetField("URIRecords", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Parser), SSFPublic.URIReportRecord())
        Assert.Equal({"http://example.com/", "2", "1"}, {Records(0).URI, CStr(Records(0).TotalUsers), CStr(Records(0).NewUsers)})
        ' A document cut off after its opening tags must raise XmlException instead of loading.
        Assert.Throws(Of Xml.XmlException)(Sub() Parser.Load("<URIReport><FavoritesReport>"))
    End Sub
End Class
