' Renders a favorites panel for the signed-in user and relays each edit to a remote favorites SOAP
' service through an Account proxy. A licence key is obtained once through a Logon proxy and
' cached in Application state. The user id and the organize/read-only mode live in cookies, and
' the last fetched favorites XML is kept in ViewState so Render can rebuild the category tree.
' Link clicks arrive in RaisePostBackEvent and form posts in LoadPostData; each handled action
' calls a service wrapper and then DataBind re-fetches the list. The wrappers and GetFavorites
' retry after clearing the cached key on fault 1002 and after creating the user on fault 1005.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports FavoritesServerControl.com.seltarel.www
Imports FavoritesServerControl.com.seltarel.www1
Imports System.Xml

''' <summary>
''' ToolboxData is the tag a designer inserts for this control, with {0} replaced by the registered
''' tag prefix.
''' </summary>
<ToolboxData("<{0}:FavoritesServerControl runat=server></{0}:FavoritesServerControl>"), _
DefaultProperty("Text")> _
Public Class FavoritesServerControl
	'SoapException.Details: nothing=0
	'Already Exists Exceptions: starging with 1000
	'Unable to ... Exceptions: starging with 2000

	Inherits WebControl
	Implements IPostBackEventHandler  'to capture the postback from the href to handle down-level clients
	Implements IPostBackDataHandler

	''' <summary>
	''' Filled by GetLicenseKey from the Application cache or a fresh logon, and passed as the first
	''' argument of every Account call; it stays Nothing when the logon fails.
	''' </summary>
	Private LicenseKey As String
	''' <summary>
	''' Created lazily by InitProxy and held only by this control instance, so each request that
	''' needs the service builds its own proxy.
	''' </summary>
	Private AccountProxy As Account
	''' <summary>
	''' Tree of the user's favorites, built by DataBind from a fresh fetch or by Render from the
	''' ViewState XML; Render draws it only when it is not Nothing.
	''' </summary>
	Private RootCategory As Category
	''' <summary>
	''' Message for the current request only, since it is a plain field and not kept in ViewState;
	''' each action wrapper clears it first, and Render shows it in an extra row when it is
	''' non-empty.
	''' </summary>
	Private DisplayStatus As String
	Const NO_FAVORITES = "<font color='red'>Favorites Unavailable</font>"
	''' <summary>
	''' Root-relative folder for the images and client script, shared by ImagePath and
	''' RegisterClientScript.
	''' </summary>
	Const SUPPORTING_FILES_PATH = "/aspnet_client/FavoritesServerControl/1_0_0_0/"

	''' <summary>
	''' Raised when an add or organize action arrives with no user; a host page that handles it and
	''' then sets UserID causes the setter to replay the pending action.
	''' </summary>
	Event CalledWithNoUser()

	''' <summary>
	''' Raw XML from the last GetFavorites, stored under a per-instance ViewState key so postbacks
	''' that do not re-fetch can still render the tree.
	''' </summary>
	Private Property FavoritesListXML() As String
		Get
			Return CType(ViewState(UniqueName("FavoritesListXML")), String)
		End Get
		Set(ByVal Value As String)
			' Nothing and the empty string both remove the entry, so the getter returns Nothing
			' for either, which is the only case Render tests.
			If Value Is Nothing Then
				ViewState.Remove(UniqueName("FavoritesListXML"))
			ElseIf Value = "" Then
				ViewState.Remove(UniqueName("FavoritesListXML"))
			Else
				ViewState(UniqueName("FavoritesListXML")) = Value
			End If
		End Set
	End Property

	<DefaultValue("")> _
	Public Property UserID() As String
		Get
			Try
				' A missing cookie or a value that does not decrypt to a ticket raises an
				' exception here, and every exception makes the id Nothing, i.e. not signed in.
				UserID = System.Web.Security.FormsAuthentication.Decrypt(Page.Request.Cookies("FavoritesServerControl_UserID").Value).Name
			Catch notused As Exception
				UserID = Nothing
			End Try
		End Get
		Set(ByVal NewID As String)
			' Signing out removes the id cookie, forces read-only mode and drops the cached XML.
			If NewID Is Nothing Then
				RemoveCookie("FavoritesServerControl_UserID")
				IsReadOnly = True
				FavoritesListXML = Nothing
			ElseIf NewID = "" Then
				RemoveCookie("FavoritesServerControl_UserID")
				IsReadOnly = True
				FavoritesListXML = Nothing
			Else
				' The ticket is non-persistent with a 30-minute timeout; SetCookie also mirrors it
				' into the request, so UserID already returns the new id for the replayed calls
				' below.
				SetCookie("FavoritesServerControl_UserID", System.Web.Security.FormsAuthentication.Encrypt(New System.Web.Security.FormsAuthenticationTicket(NewID, False, 30)))
				' Replays an add stored by RaisePostBackEvent while no one was signed in, into
				' category id 0, then removes all three pending keys so it runs once.
				If ViewState(UniqueName("PendingAdd")) = True Then
					AddFavorite(CType(ViewState(UniqueName("PendingAddTitle")), String), CType(ViewState(UniqueName("PendingAddUrl")), String), 0)
					ViewState.Remove(UniqueName("PendingAdd"))
					ViewState.Remove(UniqueName("PendingAddTitle"))
					ViewState.Remove(UniqueName("PendingAddUrl"))
				End If
				' A pending organize request only needs edit mode switched on once the user is
				' known.
				If ViewState(UniqueName("PendingOrganizeFavorites")) = True Then
					IsReadOnly = False
					ViewState.Remove(UniqueName("PendingOrganizeFavorites"))
				End If
			End If
			' Runs on both branches: after sign-out DataBind skips the fetch because UserID is
			' empty, after sign-in it loads the user's list.
			DataBind()
		End Set
	End Property
	''' <summary>
	''' Expires the cookie in the browser by sending a copy dated now, and deletes it from the
	''' request so getters later in this request see it gone.
	''' </summary>
	Private Sub RemoveCookie(ByVal Name As String)
		If Not (Page.Request.Cookies(Name) Is Nothing) Then
			Dim Cookie As HttpCookie
			Cookie = New HttpCookie(Name, Page.Request.Cookies(Name).Value)
			Cookie.Path = String.Empty
			Cookie.Expires = Now()
			Page.Response.SetCookie(Cookie)
			Page.Request.Cookies.Remove(Name)
		End If
	End Sub
	''' <summary>
	''' Writes a session cookie and mirrors the value into Request.Cookies, so the UserID,
	''' IsReadOnly and FlipCat reads in the same request see the new value before any round trip.
	''' </summary>
	Private Sub SetCookie(ByVal Name As String, ByVal Value As String)
		Dim Cookie As HttpCookie
		Cookie = New HttpCookie(Name, Value)
		Cookie.Path = String.Empty
		Page.Response.SetCookie(Cookie)
		If Not (Page.Request.Cookies(Name) Is Nothing) Then
			Page.Request.Cookies(Name).Value = Value
		Else
			Page.Request.Cookies.Add(Cookie)
		End If
	End Sub

	''' <summary>
	''' Read-only is the default: only False is ever stored, setting True removes the cookie, and a
	''' missing or unparsable cookie reads as True.
	''' </summary>
	<DefaultValue(True)> _
	Public Property IsReadOnly() As Boolean
		Get
			Try
				If (Page.Request.Cookies("FavoritesServerControl_IsReadOnly") Is Nothing) Then
					IsReadOnly = True
				Else
					IsReadOnly = CBool(Page.Request.Cookies("FavoritesServerControl_IsReadOnly").Value)
				End If
			Catch notused As Exception
				IsReadOnly = True
			End Try
		End Get
		Set(ByVal Value As Boolean)
			If Value = True Then
				RemoveCookie("FavoritesServerControl_IsReadOnly")
			Else
				SetCookie("FavoritesServerControl_IsReadOnly", CStr(Value))
			End If
		End Set
	End Property
	''' <summary>
	''' The next GetLicenseKey call finds no cached key and logs on again.
	''' </summary>
	Private Sub ClearLicenseKey()
		Page.Application.Remove("FavoritesServerControl_LicenseKey")
	End Sub
	Private Function GetLicenseKey() As Boolean
		' The cached key is read without taking the lock; only a miss locks the Application and
		' calls the logon service.
		LicenseKey = CType(Page.Application("FavoritesServerControl_LicenseKey"), String)
		If Not (LicenseKey Is Nothing) Then
			Return True
		End If
		' The lock is held across the remote logon, so other requests that need the Application
		' lock wait for it; both Catch blocks handle the error, so UnLock is then reached.
		Page.Application.Lock()
		Dim Logon As Logon
		Dim LicenseeName As String
		Dim LicenseePassword As String
		Logon = New Logon()
		Logon.Url = ConfigurationSettings.AppSettings("FavoritesServiceLogonServiceUrl")
		Try
			'Get License Key
			LicenseeName = ConfigurationSettings.AppSettings("FavoritesServiceLicenseeName")
			LicenseePassword = ConfigurationSettings.AppSettings("FavoritesServiceLicenseePassword")
			' Licensee name, password and service URL all come from appSettings.
			LicenseKey = Logon.Logon(LicenseeName, LicenseePassword)

			Page.Application("FavoritesServerControl_LicenseKey") = LicenseKey
			GetLicenseKey = True

		Catch soapex As SoapException
			GetLicenseKey = False
			' Faults without a Detail element are logged as non-standard; otherwise the Detail
			' text is the numeric favorites fault code.
			If soapex.Detail Is Nothing Then
				WriteEvent("Logon Failed:" & soapex.ToString() & ":" & soapex.Code.Name & ":Non-Standard Fault", soapex)
			Else
				WriteEvent("Logon Failed:FavoritesFaultCode:" & soapex.Detail.InnerText, soapex)
			End If

		Catch ex As Exception
			GetLicenseKey = False
			WriteEvent("Logon Failed:" & ex.ToString & ":" & ex.Message, ex)
		End Try
		Page.Application.UnLock()
	End Function
	''' <summary>
	''' Logs an exception and, for local requests, shows its description; SOAP faults with codes
	''' from 1001 to 1998 are neither shown nor logged.
	''' </summary>
	Private Sub ReportError(ByRef e As Exception)

		' The type name must match exactly, so only a SoapException itself, not a subclass, is
		' checked for a fault code.
		If e.GetType.FullName = "System.Web.Services.Protocols.SoapException" Then
			Dim ErrorID As Integer = FavoritesError(CType(e, SoapException))
			' The comparisons are strict, so for example 1013 returns silently while 1000 and 1999
			' are still reported.
			If ErrorID > 1000 And ErrorID < 1999 Then
				Exit Sub 'Do not report these errors
			End If
		End If
		' Only requests from the loopback address see the raw description, and it replaces any
		' friendly message a wrapper already set.
		If Page.Request.ServerVariables("REMOTE_ADDR") = "127.0.0.1" Then
			DisplayStatus = Err.Description
		End If
		WriteEvent(Err.Description, e)
	End Sub

	''' <summary>
	''' Creates the Favorites source in the Application log on first use and appends the stack
	''' trace; the exception argument must not be Nothing.
	''' </summary>
	Private Sub WriteEvent(ByVal Message As String, ByVal e As Exception)
		Dim MyLog As EventLog = New EventLog
		If EventLog.SourceExists("Favorites") = False Then
			EventLog.CreateEventSource("Favorites", "Application")
		End If

		MyLog.Source = "Favorites"
		MyLog.Log = "Application"

		'Append the stacktrace in case this event is unexpected
		MyLog.WriteEntry(Message & ":" & e.StackTrace, EventLogEntryType.Error)
		MyLog.Dispose()
	End Sub
	''' <summary>
	''' Turns a fault into its numeric code, e.g. Detail text 1005 gives 1005; a missing Detail or
	''' non-numeric text gives 0, which matches no handled case.
	''' </summary>
	Private Function FavoritesError(e As SoapException) As Integer
		If e.Detail Is Nothing Then
			Return 0
		Else
			If IsNumeric(e.Detail.InnerText) Then
				Return CInt(e.Detail.InnerText)
			Else
				Return 0
			End If
		End If
	End Function
	''' <summary>
	''' Builds the proxy only once per instance and returns False only when building it or reading
	''' its URL throws.
	''' </summary>
	Private Function InitProxy() As Boolean
		Dim ReturnStatus As Boolean = True
		If AccountProxy Is Nothing Then
			Try
				AccountProxy = New Account()
				AccountProxy.Url = ConfigurationSettings.AppSettings("FavoritesServiceAccountServiceUrl")
			Catch notused As Exception
				ReturnStatus = False
			End Try
		End If
		Return ReturnStatus
	End Function
	''' <summary>
	''' Toggles a per-instance, per-category cookie; a missing cookie counts as expanded, so for
	''' category 7 the first click writes False and the next writes True.
	''' </summary>
	Private Sub FlipCat(ByVal FlipCatID As Long)
		Dim CookieName As String = UniqueName("_CatExpanded_" & CStr(FlipCatID))
		Dim CookieValue As Boolean
		CookieValue = True
		If (Page.Request.Cookies(CookieName) Is Nothing) Then
			SetCookie(CookieName, CStr(False))
			Exit Sub
		End If
		CookieValue = CType(Page.Request.Cookies(CookieName).Value, Boolean)
		If CookieValue = True Then
			SetCookie(CookieName, CStr(False))
		Else
			SetCookie(CookieName, CStr(True))
		End If
	End Sub
	''' <summary>
	''' The argument is split on ampersands and its first part chooses the action; any unknown
	''' action does nothing.
	''' </summary>
	Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements System.Web.UI.IPostBackEventHandler.RaisePostBackEvent
		Dim parms() As String
		parms = Split(eventArgument, "&")
		Select Case parms(0)
			Case "FlipCat"
				FlipCat(CType(parms(1), Long))
				Exit Sub
			Case "AddToFavorites"
				'parms(1) is the friendly name for the favorite, there may be multiple
				'  parameters to concatenate
				Dim FriendlyName As String
				Dim i As Long
				FriendlyName = parms(1)
				' The page title is passed raw, so a title containing ampersands arrives in
				' several parts; the parts between the command and the final address are rejoined
				' with spaces, e.g. AddToFavorites&A&B&url gives the name A B.
				If parms.Length > 3 Then
					For i = 2 To parms.Length - 2
						FriendlyName = FriendlyName & " " & parms(CInt(i))
					Next
				End If
				' Render escaped the address so that after the browser's own decoding it arrives
				' URL-encoded once; decoding here restores the original address.
				parms(parms.Length - 1) = HttpUtility.UrlDecode(parms(parms.Length - 1))
				' In Visual Basic a string compared with Nothing is equal when it is Nothing or
				' empty, so both mean not signed in.
				If UserID = Nothing Then
					DisplayStatus = "You must first log in before a favorite can be added."
					' The add is parked in ViewState and completed by the UserID setter once the
					' host page signs the user in.
					ViewState(UniqueName("PendingAdd")) = True
					ViewState(UniqueName("PendingAddTitle")) = FriendlyName
					ViewState(UniqueName("PendingAddUrl")) = parms(parms.Length - 1)
					RaiseEvent CalledWithNoUser()
				Else
					AddFavorite(FriendlyName, parms(parms.Length - 1), 0)
					DataBind()
				End If
				Exit Sub
			Case "OrganizeFavorites"
				' Organizing needs a signed-in user; showing favorites below does not, since it
				' only returns to read-only mode.
				If UserID = Nothing Then  'If not logged in then postpone the action
					DisplayStatus = "You must first log in before you can organize your favorites."
					ViewState(UniqueName("PendingOrganizeFavorites")) = True
					RaiseEvent CalledWithNoUser()
				Else
					IsReadOnly = False
				End If
				Exit Sub
			Case "ShowFavorites"
				IsReadOnly = True
				Exit Sub
			Case "DeleteFavorite"
				DeleteFavorite(CType(parms(1), Long))
				DataBind()
				Exit Sub
			Case "DeleteCategory"
				DeleteCategory(CType(parms(1), Long))
				DataBind()
				Exit Sub
		End Select
	End Sub
	''' <summary>
	''' Prefixing the control's UniqueID keeps ViewState keys and cookies of several instances on
	''' one page apart.
	''' </summary>
	Friend Function UniqueName(ByRef input As String) As String
		Return UniqueID & "_FavoritesServerControl_" & input
	End Function
	''' <summary>
	''' Reads fixed form field names rather than postDataKey; an unknown command returns False
	''' without binding, and a handled one re-binds and returns True, which makes the page call
	''' RaisePostDataChangedEvent.
	''' </summary>
	Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData
		If Not (postCollection("FavoritesServerControlCommand") Is Nothing) Then
			Dim command As String
			command = postCollection("FavoritesServerControlCommand")
			Select Case command
				Case "RenameFavorite"
					RenameFavorite(CLng(postCollection("FavoriteID")), postCollection("NewFavoriteName"))
				Case "RenameCategory"
					RenameCategory(CLng(postCollection("CategoryID")), postCollection("NewCategoryName"))
				Case "AddCategory"
					AddCategory(CLng(postCollection("ParentID")), postCollection("NewFavoritesCategoryName"))
				Case "AddFavorite"
					AddFavorite(postCollection("FriendlyName"), postCollection("FavoritesNewURI"), CLng(postCollection("ParentID")))
				Case "MoveFavorite"
					MoveFavorite(CInt(postCollection("FavID")), CInt(postCollection("CatID")))
				Case "CopyFavorite"
					CopyFavorite(CInt(postCollection("FavID")), CInt(postCollection("CatID")))
				Case Else
					Return False
			End Select
			DataBind()
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' Registers the current UserID with the service; callers must already have created
	''' AccountProxy, and on fault 1002 it clears the key and tries again.
	''' </summary>
	Private Function AddUser() As Boolean
		AddUser = False
		' The result is not checked, so after a failed logon the call below runs with a key of
		' Nothing and its fault goes to the handlers.
		GetLicenseKey()
		Try
			AccountProxy.AddUser(LicenseKey, UserID)
			AddUser = True
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					AddUser = AddUser()
				Case Else
					ReportError(ex)
			End Select
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Function
	Private Function InitKeyAndProxy() As Boolean
		If GetLicenseKey() Then
			If AccountProxy Is Nothing Then
				If InitProxy() Then
					Return True
				End If
			Else
				Return True
			End If
		End If
		Return False
	End Function
	''' <summary>
	''' Fetches the user's list, saves the raw XML into ViewState before parsing and returns the
	''' parsed document, or Nothing when the key, proxy, service call or parse fails.
	''' </summary>
	Private Function GetFavorites() As XmlDocument
		Dim MyDoc As XmlDocument = Nothing
		If InitKeyAndProxy() = False Then
			DisplayStatus = "Favorites are Unavailable"
			Return Nothing
		End If
		Try
			' The XML is saved before parsing, so text that fails to parse still stays in
			' ViewState for Render to load.
			FavoritesListXML = AccountProxy.GetFavorites(LicenseKey, UserID)
			MyDoc = New XmlDocument
			' With no resolver, the parser does not fetch external DTDs or entities named in the
			' service's XML.
			MyDoc.XmlResolver = Nothing
			MyDoc.LoadXml(FavoritesListXML)
		Catch ex As SoapException
			'Check and deal with the fault code
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					Return GetFavorites()
				' A user unknown to the service is created and the fetch retried; if creation
				' fails MyDoc is still Nothing and that is returned.
				Case 1005 'User does not exist
					If AddUser() Then
						Return GetFavorites()
					End If
				Case Else
					ReportError(ex)
			End Select
		Catch ex As Exception
			ReportError(ex)
		End Try
		Return MyDoc
	End Function
	''' <summary>
	''' The action wrappers share one shape: clear the status, get key and proxy, call the service,
	''' then handle faults by code.
	''' </summary>
	Private Sub DeleteFavorite(ByVal FavID As Long)
		DisplayStatus = Nothing
		' The result is ignored; if no proxy exists the service call throws and the general Catch
		' reports it.
		InitKeyAndProxy()
		Try
			AccountProxy.DeleteFavorite(LicenseKey, UserID, CInt(FavID))
		Catch ex As SoapException
			' Codes 1002 and 1005 retry and leave without reporting; a recognised code sets a
			' message and falls through to ReportError, which logs 2008 but stays silent for 1009;
			' other codes leave the status empty and are only reported.
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					DeleteFavorite(FavID)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						DeleteFavorite(FavID)
					End If
					Exit Sub
				Case 1009 'Favorite does not exist
					DisplayStatus = "The indicated Favorite does not exist."
					Exit Select
				Case 2008 'Could not destroy the object
					DisplayStatus = "Could not delete one of the Favorites."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	Private Sub DeleteCategory(ByVal CatID As Long)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.DeleteCategory(LicenseKey, UserID, CInt(CatID))
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					DeleteCategory(CatID)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						DeleteCategory(CatID)
					End If
					Exit Sub
				Case 2008 'Could not destroy one of the Favorites in this category
					DisplayStatus = "Could not delete one of the Favorites."
					Exit Select
				Case 2009 'Could not destroy the category
					DisplayStatus = "Could not delete the Category."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	''' <summary>
	''' Category id 0 comes from the add-link postback; form posts supply their own ParentID.
	''' </summary>
	Private Function AddFavorite(ByVal FriendlyName As String, ByVal URI As String, ByVal CategoryID As Long)
		Dim FavoriteID As Integer

		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			FavoriteID = AccountProxy.AddFavorite(LicenseKey, UserID, FriendlyName, URI, CInt(CategoryID))
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					AddFavorite(FriendlyName, URI, CategoryID)
					Exit Function
				Case 1005 'User does not exist
					If AddUser() Then
						AddFavorite(FriendlyName, URI, CategoryID)
					End If
					Exit Function
				Case 1010 'Friendly name is not at least one character long
					DisplayStatus = "The Friendly Name of the favorite must be at least one character long."
					Exit Select
				Case 1011 'URL not valid
					DisplayStatus = "The URL is not in a valid format."
					Exit Select
				Case 1012 'Category does not exist
					DisplayStatus = "The category for this favorite does not exist."
					Exit Select
				Case 1013 'Favorite already exists
					DisplayStatus = "There is already a favorite with that name in this category."
					Exit Select
				' Select Case never falls through in Visual Basic, so this case behaves like its
				' neighbours without Exit Select.
				Case 1015 'The friendly name is too long
					DisplayStatus = "The friendly name for the favorite is too long."
				Case 2004 'Unable to  add favorite
					DisplayStatus = "The favorite could not be added due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Function
	Private Sub CopyFavorite(ByVal FavID As Long, ByVal CatID As Long)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.CopyFavoriteToNewCategory(LicenseKey, UserID, CInt(FavID), CInt(CatID))
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					CopyFavorite(FavID, CatID)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						CopyFavorite(FavID, CatID)
					End If
					Exit Sub
				Case 1009 'Favorite does not exist
					DisplayStatus = "The favorite does not exist."
					Exit Select
				Case 1012 'Destination category does not exist.
					DisplayStatus = "The destination category does not exist."
					Exit Select
				Case 1013 'Favorites already exists
					DisplayStatus = "There is already a favorite with that name in this parent category."
					Exit Select
				' Copy and move both use code 2013 for a server-side failure.
				Case 2013
					DisplayStatus = "The favorite could not created due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	Private Sub MoveFavorite(ByVal FavID As Long, ByVal CatID As Long)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.MoveFavorite(LicenseKey, UserID, CInt(FavID), CInt(CatID))
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					MoveFavorite(FavID, CatID)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						MoveFavorite(FavID, CatID)
					End If
					Exit Sub
				Case 1009 'Favorite does not exist
					DisplayStatus = "The favorite does not exist."
					Exit Select
				Case 1012 'Destination category does not exist.
					DisplayStatus = "The destination category does not exist."
					Exit Select
				Case 1013 'Favorites already exists
					DisplayStatus = "There is already a favorite with that name in this parent category."
					Exit Select
				Case 2013
					DisplayStatus = "The favorite could not moved due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	Private Sub AddCategory(ByVal ParentID As Long, ByVal CatName As String)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.AddCategory(LicenseKey, UserID, CInt(ParentID), CatName)
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					AddCategory(ParentID, CatName)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						AddCategory(ParentID, CatName)
					End If
					Exit Sub
				Case 1012 'Parent category does not exist
					DisplayStatus = "The Parent Category does not exist."
					Exit Select
				Case 1014 'Category name already exists in the parent category
					DisplayStatus = "There is already a category with that name in this parent category."
					Exit Select
				' As with 1015 above, no Exit Select is needed; the message is set and ReportError
				' follows.
				Case 1016 'Category name cannot be empty string
					DisplayStatus = "The category name cannot be empty"
				Case 1017
					DisplayStatus = "The friendly name for the category is too long."
					Exit Select
				Case 2005 'Could not add category
					DisplayStatus = "The category could not be added due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	Private Sub RenameCategory(ByVal ID As Long, ByVal NewName As String)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.RenameCategory(LicenseKey, UserID, CInt(ID), NewName)
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					RenameCategory(ID, NewName)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						RenameCategory(ID, NewName)
					End If
					Exit Sub
				Case 1012 'Category does not exist
					DisplayStatus = "The Category does not exist."
					Exit Select
				Case 1014 'Category name already exists in the parent category
					DisplayStatus = "There is already a category with that name in this parent category."
					Exit Select
				Case 1016 'Category name cannot be empty string
					DisplayStatus = "The category name cannot be empty"
				Case 1017
					DisplayStatus = "The friendly name for the category is too long."
					Exit Select
				Case 2012
					DisplayStatus = "The category could not be renamed due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	Private Sub RenameFavorite(ByVal ID As Long, ByVal NewName As String)
		DisplayStatus = Nothing
		InitKeyAndProxy()
		Try
			AccountProxy.RenameFavorite(LicenseKey, UserID, CInt(ID), NewName)
		Catch ex As SoapException
			Select Case FavoritesError(ex)
				Case 1002 'Invalid License key.
					ClearLicenseKey()
					RenameFavorite(ID, NewName)
					Exit Sub
				Case 1005 'User does not exist
					If AddUser() Then
						RenameFavorite(ID, NewName)
					End If
					Exit Sub
				Case 1009 'Favorite does not exist
					DisplayStatus = "The Favorite does not exist."
					Exit Select
				Case 1010 'Friendly name must have at least one character
					DisplayStatus = "The friendly name for the favorite must have at least one character."
					Exit Select
				Case 1013 'Favorite name already exists in the category
					DisplayStatus = "There is already a favorite with that name in this category."
					Exit Select
				Case 1015 'Friendly name is too long
					DisplayStatus = "The frielndly name for the favorite is too long."
					Exit Select
				Case 2004 'Could not rename favorite
					DisplayStatus = "The favorite could not be renamed due to a failure on the server."
					Exit Select
			End Select
			ReportError(ex)
		Catch ex As Exception
			ReportError(ex)
		End Try
	End Sub
	''' <summary>
	''' Drops the alpha byte and left-pads the hex to six digits, e.g. Color.Navy gives 80, padded
	''' to #000080.
	''' </summary>
	Public Function RGBtoHTMLColor(ByVal Color As System.Drawing.Color) As String
		'#RRGGBB - returns string
		Dim HTMLString As String
		' Hex gives no leading zeros, hence the padding loop below.
		HTMLString = Hex(Color.ToArgb() And &HFFFFFF)
		While HTMLString.Length < 6
			HTMLString = "0" & HTMLString
		End While
		HTMLString = "#" & HTMLString
		Return HTMLString
	End Function

	''' <summary>
	''' Draws an outer bordered table whose single cell holds an inner table with a title row, an
	''' add link, an organize/show toggle, an optional status row and then the category tree.
	''' </summary>
	Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
		'determine the background and border colors
		Dim sborder As String
		Dim sbackground As String

		If Me.BorderColor.Equals(System.Drawing.Color.Empty) Then
			sborder = "#6699cc"
		Else
			sborder = RGBtoHTMLColor(Me.BorderColor)
		End If

		' Resolved colours are kept as #RRGGBB strings in Friend fields for other code in the
		' assembly; the background one is set further down, before the second row.
		Me._BorderColor = sborder

		'begin rendering
		writer.AddAttribute(HtmlTextWriterAttribute.Border, "2")
		writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
		writer.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0")
		writer.AddAttribute(HtmlTextWriterAttribute.Bordercolor, sborder)
		writer.AddAttribute(HtmlTextWriterAttribute.Align, "right")
		writer.RenderBeginTag(HtmlTextWriterTag.Table)
		writer.AddAttribute(HtmlTextWriterAttribute.Valign, "middle")
		writer.RenderBeginTag(HtmlTextWriterTag.Tr)
		writer.AddAttribute(HtmlTextWriterAttribute.Align, "left")
		writer.AddAttribute(HtmlTextWriterAttribute.Valign, "middle")
		writer.RenderBeginTag(HtmlTextWriterTag.Td)

		'insert table
		writer.AddAttribute(HtmlTextWriterAttribute.Width, "100%")
		writer.AddAttribute(HtmlTextWriterAttribute.Border, "0")
		writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
		writer.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0")
		writer.RenderBeginTag(HtmlTextWriterTag.Table)


		writer.RenderBeginTag(HtmlTextWriterTag.Tr)
		writer.AddAttribute(HtmlTextWriterAttribute.Valign, "top")
		writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, sborder)
		writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
		writer.AddStyleAttribute(HtmlTextWriterStyle.Color, "white")
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontFamily, "Verdana, Arial, Helvetica, sans-serif")
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontSize, "xsmall")
		writer.RenderBeginTag(HtmlTextWriterTag.Td)
		writer.AddAttribute(HtmlTextWriterAttribute.Src, ImagePath("doc_window.jpg"))
		writer.AddAttribute(HtmlTextWriterAttribute.Width, "37")
		writer.AddAttribute(HtmlTextWriterAttribute.Height, "19")
		writer.AddAttribute("hspace", "5")
		writer.RenderBeginTag(HtmlTextWriterTag.Img)
		writer.RenderEndTag()
		If UserID <> Nothing AndAlso UserID <> "" Then
			' Names ending in s, in either case, get only an apostrophe, e.g. James' Favorites but
			' Ann's Favorites.
			If UCase(Right(UserID, 1)) = "S" Then
				writer.Write(HttpUtility.HtmlEncode(UserID) & "' Favorites")
			Else
				writer.Write(HttpUtility.HtmlEncode(UserID) & "'s Favorites")
			End If
		End If
		writer.RenderEndTag()
		writer.RenderEndTag()

		'second row
		writer.RenderBeginTag(HtmlTextWriterTag.Tr)
		If Me.BackColor.Equals(System.Drawing.Color.Empty) Then
			sbackground = "#f1f1f1"
		Else
			sbackground = RGBtoHTMLColor(Me.BackColor)
		End If
		Me._BackColor = sbackground
		writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, sbackground)
		writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
		writer.AddAttribute(HtmlTextWriterAttribute.Valign, "middle")
		writer.RenderBeginTag(HtmlTextWriterTag.Td)
		writer.AddAttribute(HtmlTextWriterAttribute.Src, ImagePath("addfavorites.jpg"))
		writer.AddAttribute(HtmlTextWriterAttribute.Width, "16")
		writer.AddAttribute(HtmlTextWriterAttribute.Height, "16")
		writer.AddAttribute("vspace", "5")
		writer.AddAttribute("hspace", "10")
		writer.RenderBeginTag(HtmlTextWriterTag.Img)
		writer.RenderEndTag()
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontFamily, "Verdana, Arial, Helvetica, sans-serif")
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontSize, "xsmall")

		Try
			'Add postback to trigger javascript in the client files to add me, i.e., document.title to the favorites list.
			'The address is URL-encoded so that its own & do not split the arguments, its % escaped once more because the browser
			'  percent-decodes a javascript: link before running it, then escaped for the script string.
			writer.AddAttribute(HtmlTextWriterAttribute.Href, "javascript:__doPostBack('" & Me.UniqueID & "', 'AddToFavorites&' + document.title + '&" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(Page.Request.Url.AbsoluteUri).Replace("%", "%25")) & "')")
		Catch
			'Must be a down-level client
			writer.AddAttribute(HtmlTextWriterAttribute.Href, "http://msdn.microsoft.com")
		End Try
		writer.RenderBeginTag(HtmlTextWriterTag.A)
		writer.Write("Add To Favorites")
		writer.RenderEndTag()
		writer.RenderEndTag()
		writer.RenderEndTag()

		writer.RenderBeginTag(HtmlTextWriterTag.Tr)
		writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, sbackground)
		writer.AddAttribute(HtmlTextWriterAttribute.Valign, "middle")
		writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
		writer.RenderBeginTag(HtmlTextWriterTag.Td)
		' Read-only mode offers the organize link, which posts OrganizeFavorites; edit mode offers
		' the show link, which posts ShowFavorites.
		If Me.IsReadOnly Then
			writer.AddAttribute(HtmlTextWriterAttribute.Src, ImagePath("organizefavorites.jpg"))
		Else
			writer.AddAttribute(HtmlTextWriterAttribute.Src, ImagePath("showfavorites.jpg"))
		End If
		writer.AddAttribute(HtmlTextWriterAttribute.Width, "16")
		writer.AddAttribute(HtmlTextWriterAttribute.Height, "16")
		writer.AddAttribute("vspace", "5")
		writer.AddAttribute("hspace", "10")
		writer.RenderBeginTag(HtmlTextWriterTag.Img)
		writer.RenderEndTag()
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontFamily, "Verdana, Arial, Helvetica, sans-serif")
		writer.AddStyleAttribute(HtmlTextWriterStyle.FontSize, "xsmall")
		If Me.IsReadOnly Then
			writer.AddAttribute(HtmlTextWriterAttribute.Href, "javascript:" & Page.GetPostBackEventReference(Me, "OrganizeFavorites"))
		Else
			writer.AddAttribute(HtmlTextWriterAttribute.Href, "javascript:" & Page.GetPostBackEventReference(Me, "ShowFavorites"))
		End If
		writer.RenderBeginTag(HtmlTextWriterTag.A)
		If Me.IsReadOnly Then
			writer.Write("Organize Favorites")
		Else
			writer.Write("Show Favorites")
		End If
		writer.RenderEndTag()
		writer.RenderEndTag()
		writer.RenderEndTag()

		' Shown only when an action, fetch or error in this request set a message.
		If Not (DisplayStatus Is Nothing) AndAlso DisplayStatus <> String.Empty Then
			writer.RenderBeginTag(HtmlTextWriterTag.Tr)
			writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
			writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, "#c0c0c0")
			writer.RenderBeginTag(HtmlTextWriterTag.Td)
			writer.Write(DisplayStatus)
			writer.RenderEndTag()
			writer.RenderEndTag()
		End If

		' When the ViewState XML exists, the tree is rebuilt from it and replaces any tree
		' DataBind built; on a postback with no action it is the only source.
		If UserID <> Nothing AndAlso UserID <> "" Then
			If Not (FavoritesListXML Is Nothing) Then
				Dim LocalDoc As XmlDocument
				LocalDoc = New XmlDocument
				LocalDoc.XmlResolver = Nothing
				LocalDoc.LoadXml(FavoritesListXML)
				If Not LocalDoc Is Nothing Then
					RootCategory = New Category(LocalDoc.DocumentElement, 0, Me)
				End If
			End If
			If Not RootCategory Is Nothing Then
				RootCategory.Render(writer, Me, IsReadOnly)
			End If
		End If

		'render the end td, tr and table tag
		writer.RenderEndTag()
		writer.RenderEndTag()
		writer.RenderEndTag()
		writer.RenderEndTag()

	End Sub

	''' <summary>
	''' Raises DataBinding, clears child ViewState and, for a signed-in user, fetches a fresh list;
	''' it is called on first load, after sign-in and after each handled action, each time making a
	''' service call.
	''' </summary>
	Public Overrides Sub DataBind()
		MyBase.OnDataBinding(EventArgs.Empty)

		'Perform the core databinding logic
		If HasChildViewState Then
			ClearChildViewState()
		End If

		' With no user nothing is fetched, so RootCategory and the XML keep whatever they held
		' before.
		If UserID <> Nothing AndAlso UserID <> "" Then
			Dim MyDoc As XmlDocument
			MyDoc = GetFavorites()
			If Not MyDoc Is Nothing Then
				RootCategory = New Category(MyDoc.DocumentElement, 0, Me)
			End If
		End If

		' Starts ViewState tracking if it has not begun, so the XML stored during this call is
		' saved with the page.
		If Not IsTrackingViewState Then
			TrackViewState()
		End If
	End Sub

	''' <summary>
	''' Builds a root-relative image URL, e.g. doc_window.jpg becomes
	''' /aspnet_client/FavoritesServerControl/1_0_0_0/images/doc_window.jpg.
	''' </summary>
	Friend Function ImagePath(ByVal ImageFile As String) As String
		'Note:  Copy all pages to the root of your web site.
		Return SUPPORTING_FILES_PATH & "images/" & ImageFile
	End Function
	''' <summary>
	''' Required by the interface; LoadPostData has already carried out the command.
	''' </summary>
	Public Sub RaisePostDataChangedEvent() Implements System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent
		'Do nothing
	End Sub
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		' Fetches only on the first request for a signed-in user; postbacks rely on the action
		' handlers or on the ViewState XML.
		If Page.IsPostBack = False AndAlso UserID <> Nothing AndAlso UserID <> "" Then DataBind()
	End Sub

	Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
		MyBase.OnPreRender(e)
		RegisterClientScript()
	End Sub
	''' <summary>
	''' The shared key registers the script once per page however many instances there are; the
	''' block also emits the inputHolder span.
	''' </summary>
	Private Sub RegisterClientScript()
		If Not Page.IsClientScriptBlockRegistered(_ClientScriptKey) Then
			Page.RegisterClientScriptBlock(_ClientScriptKey, "<span id='inputHolder'></span><script language=""javascript"" src=""" & SUPPORTING_FILES_PATH & "script/FavoritesServerControl.js""></script>")
		End If
	End Sub
	'The name of the key used to consistently reference the client script block
	Private Const _ClientScriptKey As String = "FavoritesServerControlClientScript"

	'Private export to use for color defaults
	Friend _BackColor As String 'made internal for secure access by the code behind for API methods
	''' <summary>
	''' Both colour fields stay Nothing until Render has run for this instance.
	''' </summary>
	Friend _BorderColor As String 'made internal for secure access by the code behind for API methods
End Class
