Option Strict On
Option Explicit On 
Imports System.Xml
''' <summary>
''' Holds the date range and the per-address records taken from a favorites report in XML form.
''' </summary>
Public Class URIReportParser
    Dim StartDate As Date
    Dim EndDate As Date
    Dim URIRecords() As URIReportRecord

    ''' <summary>
    ''' Parses Input as XML, reads StartDate and EndDate under FavoritesReport, then walks every
    ''' FavoriteStats node and reads FavURI, TotalUsers and NewUsers into a new record kept in URIRecords.
    ''' Malformed XML makes LoadXml throw, and CDate and CLng throw on text they cannot convert.
    ''' </summary>
    Sub Load(ByVal Input As String)
        Dim Doc As New Xml.XmlDocument
        Dim Node As Xml.XmlNode
        Dim NewRecord As URIReportRecord

        Doc.LoadXml(Input)

        StartDate = CDate(Doc.DocumentElement.SelectSingleNode("FavoritesReport/StartDate").InnerText)
        EndDate = CDate(Doc.DocumentElement.SelectSingleNode("FavoritesReport/EndDate").InnerText)

        Dim Nodes As Xml.XmlNodeList = Doc.DocumentElement.SelectNodes("FavoritesReport/FavoriteStats")
        For Each Node In Nodes
            NewRecord = New URIReportRecord
            NewRecord.URI = Node.SelectSingleNode("FavURI").InnerText
            NewRecord.TotalUsers = CLng(Node.SelectSingleNode("TotalUsers").InnerText)
            NewRecord.NewUsers = CLng(Node.SelectSingleNode("NewUsers").InnerText)
            If URIRecords Is Nothing Then
                ReDim URIRecords(0)
            Else
                ReDim Preserve URIRecords(URIRecords.Length)
            End If
            URIRecords(URIRecords.Length - 1) = NewRecord
        Next
    End Sub
End Class

Public Class URIReportRecord
    Public URI As String
    Public TotalUsers As Long
    Public NewUsers As Long
End Class
