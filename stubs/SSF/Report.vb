' Stand-in for the favorites service: Report, a licensee's weekly figures, Sunday to Saturday,
' worked out from what Account recorded. Users and favorites count while added before the week's
' end and not deleted by then.

<WebService(Namespace:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 WebServiceBinding(Name:="ReportSoapBinding", [Namespace]:="http://www.seltarel.com/ssf/2001/11/wsdl/"), _
 SoapRpcService()> _
Public Class Report
    Inherits WebService

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Report.GetUsageStats", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function GetUsageStats(ByVal key As String, ByVal day As Date) As <System.Xml.Serialization.SoapElement("Result")> String
        SyncLock Store.Licensees
            Dim Licensee As Licensee = LicenseeOf(key)
            Dim First As Date = WeekStart(day), Last As Date = First.AddDays(7)
            Dim Users As Integer = 0, Favorites As Integer = 0
            For Each Known As User In Licensee.UserLog
                If Held(Known.Added, Known.Deleted, Last) Then
                    Users += 1
                    Favorites += Known.FavoriteLog.FindAll(Function(f) Held(f.Added, f.Deleted, Last)).Count
                End If
            Next
            Return XmlText(
                Sub(Writer)
                    Writer.WriteStartElement("UsageReport")
                    Writer.WriteStartElement("WeeklyStats")
                    Writer.WriteElementString("WeekStarting", IsoDate(First))
                    Writer.WriteElementString("TotalUsers", CStr(Users))
                    Writer.WriteElementString("NewUsers", CStr(Licensee.UserLog.FindAll(Function(u) u.Added >= First AndAlso u.Added < Last).Count))
                    Writer.WriteElementString("DeletedUsers", CStr(Licensee.UserLog.FindAll(Function(u) u.Deleted >= First AndAlso u.Deleted < Last).Count))
                    Writer.WriteElementString("AvgFavorites", If(Users = 0, 0, Math.Round(Favorites / Users, 2)).ToString(Globalization.CultureInfo.InvariantCulture))
                    Writer.WriteEndElement()
                    For Offset As Integer = 0 To 6
                        Dim Today As String = IsoDate(First.AddDays(Offset))
                        Writer.WriteStartElement("DailyStats")
                        Writer.WriteElementString("Day", Today)
                        For Each Entry As KeyValuePair(Of String, Integer) In Licensee.Calls
                            If Entry.Key.StartsWith(Today & " ") Then
                                Writer.WriteStartElement("CallStats")
                                Writer.WriteElementString("Method", Entry.Key.Substring(Today.Length + 1))
                                Writer.WriteElementString("Calls", CStr(Entry.Value))
                                Writer.WriteEndElement()
                            End If
                        Next
                        Writer.WriteEndElement()
                    Next
                    Writer.WriteEndElement()
                End Sub)
        End SyncLock
    End Function

    <WebMethod(), SoapRpcMethod("http://www.seltarel.com/ssf/2001/11/action/Report.GetURIStats", RequestNamespace:="http://www.seltarel.com/ssf/2001/11/message/", ResponseNamespace:="http://www.seltarel.com/ssf/2001/11/message/")> _
    Public Function GetURIStats(ByVal key As String, ByVal day As Date) As <System.Xml.Serialization.SoapElement("Result")> String
        SyncLock Store.Licensees
            Dim Licensee As Licensee = LicenseeOf(key)
            Dim First As Date = WeekStart(day), Last As Date = First.AddDays(7)
            ' For each address, in the order first seen: the users that hold it, and those that added it this week.
            Dim Holders As New Dictionary(Of String, HashSet(Of User)), Adders As New Dictionary(Of String, HashSet(Of User))
            For Each Known As User In Licensee.UserLog
                For Each Fav As Favorite In Known.FavoriteLog
                    Dim Holds As Boolean = Held(Known.Added, Known.Deleted, Last) AndAlso Held(Fav.Added, Fav.Deleted, Last)
                    Dim AddedNow As Boolean = Fav.Added >= First AndAlso Fav.Added < Last
                    If Holds OrElse AddedNow Then
                        If Not Holders.ContainsKey(Fav.URI) Then
                            Holders(Fav.URI) = New HashSet(Of User)
                            Adders(Fav.URI) = New HashSet(Of User)
                        End If
                        If Holds Then Holders(Fav.URI).Add(Known)
                        If AddedNow Then Adders(Fav.URI).Add(Known)
                    End If
                Next
            Next
            Return XmlText(
                Sub(Writer)
                    Writer.WriteStartElement("URIReport")
                    Writer.WriteStartElement("FavoritesReport")
                    Writer.WriteElementString("StartDate", IsoDate(First))
                    Writer.WriteElementString("EndDate", IsoDate(First.AddDays(6)))
                    For Each Address As String In Holders.Keys
                        Writer.WriteStartElement("FavoriteStats")
                        Writer.WriteElementString("FavURI", Address)
                        Writer.WriteElementString("TotalUsers", CStr(Holders(Address).Count))
                        Writer.WriteElementString("NewUsers", CStr(Adders(Address).Count))
                        Writer.WriteEndElement()
                    Next
                    Writer.WriteEndElement()
                    Writer.WriteEndElement()
                End Sub)
        End SyncLock
    End Function

    ''' <summary>Whether something added at Added and deleted at Deleted is still held just before Last.</summary>
    Private Shared Function Held(ByVal Added As Date, ByVal Deleted As Date, ByVal Last As Date) As Boolean
        Return Added < Last AndAlso Deleted >= Last
    End Function
End Class
