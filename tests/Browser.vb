Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Drives a started site as a browser does: keeps cookies, follows redirects, and posts the last
''' page's form back with its hidden fields and the fields a test gives.
''' </summary>
Public Class Browser
    Public ReadOnly Cookies As New CookieContainer
    Public Page As String
    Public Address As Uri
    Public Status As HttpStatusCode

    Public Function Open(ByVal Url As String) As String
        Return Send(New Uri(Url), Nothing)
    End Function

    ''' <summary>Posts the page's form: its hidden fields, then Fields over them.</summary>
    Public Function Post(ByVal ParamArray Fields() As String) As String
        Dim Values As New Dictionary(Of String, String)
        For Each Hidden As Match In Regex.Matches(Page, "<input[^>]*type=""hidden""[^>]*>")
            Dim Name As Match = Regex.Match(Hidden.Value, "name=""([^""]*)""")
            If Name.Success Then Values(Name.Groups(1).Value) = HttpUtility.HtmlDecode(Regex.Match(Hidden.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For i As Integer = 0 To Fields.Length - 1 Step 2
            Values(Fields(i)) = Fields(i + 1)
        Next
        Dim Body As New StringBuilder
        For Each Field As KeyValuePair(Of String, String) In Values
            Body.Append(HttpUtility.UrlEncode(Field.Key)).Append("="c).Append(HttpUtility.UrlEncode(Field.Value)).Append("&"c)
        Next
        Dim Action As String = HttpUtility.HtmlDecode(Regex.Match(Page, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Send(New Uri(Address, Action), Body.ToString())
    End Function

    ''' <summary>Posts back as __doPostBack(Target, Argument) does.</summary>
    Public Function PostBack(ByVal Target As String, ByVal Argument As String, ByVal ParamArray Fields() As String) As String
        Dim All As New List(Of String) From {"__EVENTTARGET", Target, "__EVENTARGUMENT", Argument}
        All.AddRange(Fields)
        Return Post(All.ToArray())
    End Function

    ''' <summary>Posts a click on an image button at 10,10.</summary>
    Public Function Click(ByVal ImageButton As String) As String
        Return Post(ImageButton & ".x", "10", ImageButton & ".y", "10")
    End Function

    Private Function Send(ByVal Url As Uri, ByVal Body As String) As String
        Dim Request As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
        Request.CookieContainer = Cookies
        ' As a current browser, so that the validators render their client script.
        Request.UserAgent = "Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36"
        Request.Timeout = 120000
        If Body IsNot Nothing Then
            Request.Method = "POST"
            Request.ContentType = "application/x-www-form-urlencoded"
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Body)
            Using Stream As Stream = Request.GetRequestStream()
                Stream.Write(Bytes, 0, Bytes.Length)
            End Using
        End If
        Dim Response As HttpWebResponse
        Try
            Response = CType(Request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Response = CType(ex.Response, HttpWebResponse)
        End Try
        Using Response
            Status = Response.StatusCode
            Address = Response.ResponseUri
            Using Reader As New StreamReader(Response.GetResponseStream())
                Page = Reader.ReadToEnd()
            End Using
        End Using
        Return Page
    End Function
End Class
