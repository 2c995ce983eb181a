' Stand-in for the favorites service: what it holds, in memory for as long as it runs, and the
' faults it answers with. Every service locks Store.Licensees while it works.
Imports System.Configuration
Imports System.IO

Public Class Folder
    Public ID As Integer
    Public Name As String
    Public Parent As Folder
    Public Favorites As New List(Of Favorite)
    Public Folders As New List(Of Folder)
End Class

Public Class Favorite
    Public ID As Integer
    Public Name As String
    Public URI As String
    Public Folder As Folder
    Public Added As Date
    Public Deleted As Date = Date.MaxValue
End Class

Public Class User
    Public Name As String
    Public Root As Folder
    ''' <summary>Every favorite the user was given, deleted ones too, for Report.</summary>
    Public FavoriteLog As New List(Of Favorite)
    Public Added As Date
    Public Deleted As Date = Date.MaxValue
End Class

Public Class Licensee
    Public Name As String
    Public Password As String
    Public Users As New Dictionary(Of String, User)
    ''' <summary>Every user the licensee added, deleted ones too, for Report.</summary>
    Public UserLog As New List(Of User)
    ''' <summary>Account calls counted by day and operation, under "yyyy-MM-dd Operation".</summary>
    Public Calls As New Dictionary(Of String, Integer)
End Class

Public Module Store
    Public Const MAX_NAME_LENGTH As Integer = 255
    ''' <summary>The licensees that web.config names, under Licensee:NAME with the password as value.</summary>
    Public ReadOnly Licensees As New Dictionary(Of String, Licensee)
    Public ReadOnly Keys As New Dictionary(Of String, Licensee)
    ''' <summary>Each request Licensing took: its kind, then the fields it was sent.</summary>
    Public ReadOnly Requests As New List(Of String())
    Public NextID As Integer = 1

    Sub New()
        For Each Setting As String In ConfigurationManager.AppSettings.AllKeys
            If Setting.StartsWith("Licensee:") Then
                Dim Name As String = Setting.Substring("Licensee:".Length)
                Licensees(Name) = New Licensee With {.Name = Name, .Password = ConfigurationManager.AppSettings(Setting)}
            End If
        Next
    End Sub

    ''' <summary>The licensee whose name and password these are, or Nothing.</summary>
    Public Function FindLicensee(ByVal LicenseeName As String, ByVal Password As String) As Licensee
        Dim Found As Licensee = Nothing
        If LicenseeName IsNot Nothing AndAlso Licensees.TryGetValue(LicenseeName, Found) AndAlso Found.Password = Password Then Return Found
        Return Nothing
    End Function

    ''' <summary>The licensee that Logon gave this key to; an unknown key gives 1002.</summary>
    Public Function LicenseeOf(ByVal key As String) As Licensee
        Dim Found As Licensee = Nothing
        If key Is Nothing OrElse Not Keys.TryGetValue(key, Found) Then Throw Fault(1002, "The license key is not valid.")
        Return Found
    End Function

    ''' <summary>A refusal: the numeric code in the detail, the message as the fault string.</summary>
    Public Function Fault(ByVal Code As Integer, ByVal Message As String) As SoapException
        Dim Detail As XmlNode = New XmlDocument().CreateNode(XmlNodeType.Element, SoapException.DetailElementName.Name, SoapException.DetailElementName.Namespace)
        Detail.InnerText = CStr(Code)
        Return New SoapException(Message, SoapException.ClientFaultCode, "", Detail)
    End Function

    ''' <summary>What Write writes, as XML text without a declaration.</summary>
    Public Function XmlText(ByVal Write As Action(Of XmlWriter)) As String
        Dim Text As New StringWriter
        Using Writer As XmlWriter = XmlWriter.Create(Text, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            Write(Writer)
        End Using
        Return Text.ToString()
    End Function

    ''' <summary>The Sunday that begins the week holding Day.</summary>
    Public Function WeekStart(ByVal Day As Date) As Date
        Return Day.Date.AddDays(-CInt(Day.DayOfWeek))
    End Function

    Public Function IsoDate(ByVal Day As Date) As String
        Return Day.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
