Option Strict On
Option Explicit On 

Imports SSFFavorites
Imports System.IO


Public Class URIReport
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ReportDetail As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Status As System.Web.UI.WebControls.Label
    Protected WithEvents WeekBeginning As System.Web.UI.WebControls.Label

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only the first request is checked. Without a licence name or password in session,
    ''' URIReport.aspx is saved as LogonReturnPage and the visitor is redirected to Logon.aspx; the
    ''' calendar postback is not checked.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("LicenseName") Is Nothing Then
                Session("LogonReturnPage") = "URIReport.aspx"
                Response.Redirect("Logon.aspx")
            End If
            If Session("LicensePassword") Is Nothing Then
                Session("LogonReturnPage") = "URIReport.aspx"
                Response.Redirect("Logon.aspx")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fetches the per-address statistics for the picked date as XML from the Report client, keyed
    ''' by the session's FavoritesKey, and shows them. Any failure in the fetch, the parse or the
    ''' binding is caught, and its message is shown in Status.
    ''' </summary>
    Private Sub Calendar_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calendar.SelectionChanged
        Try
            Dim Client As New Report
            Dim XML As String = Client.GetURIStats(CStr(Session("FavoritesKey")), Calendar.SelectedDate)
            Dim Input As New StringReader(XML)
            Dim ReportData As New DataSet
            ' ReadXml infers one table per repeating element, so the FavoritesReport and
            ' FavoriteStats tables used below exist only if the returned XML has those elements.
            ReportData.ReadXml(Input)

            WeekBeginning.Text = "URI Report for the Week Beginning " & CDate(ReportData.Tables("FavoritesReport").Rows(0).Item("StartDate"))

            ReportDetail.DataSource = ReportData.Tables("FavoriteStats")
            ReportDetail.DataBind()
        Catch ex As Exception
            Status.Text = Err.Description
        End Try
    End Sub

    Protected WithEvents Calendar As System.Web.UI.WebControls.Calendar
End Class
