Option Explicit On 


Imports SSFFavorites
Imports System.Text
Imports System.IO


Public Class UsageReport
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ReportDataSet = New System.Data.DataSet
        CType(Me.ReportDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'ReportDataSet
        '
        Me.ReportDataSet.DataSetName = "ReportDataSet"
        Me.ReportDataSet.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.ReportDataSet, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Protected WithEvents Day As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Status As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' InitializeComponent builds a new, empty ReportDataSet with the en-US locale on every
    ''' request, so each postback starts with no report data.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' On first requests without a licence name or password in session, UsageReport.aspx is saved
    ''' as LogonReturnPage and the visitor goes to Logon.aspx. Postbacks are not checked.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("LicenseName") Is Nothing Then
                Session("LogonReturnPage") = "UsageReport.aspx"
                Response.Redirect("Logon.aspx")
            End If
            If Session("LicensePassword") Is Nothing Then
                Session("LogonReturnPage") = "UsageReport.aspx"
                Response.Redirect("Logon.aspx")
            End If
        End If
    End Sub

    Protected WithEvents TotalUsers As System.Web.UI.WebControls.Label
    Protected WithEvents NewUsers As System.Web.UI.WebControls.Label
    Protected WithEvents AverageFavorites As System.Web.UI.WebControls.Label
    Protected WithEvents CallStatsGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ReportDataSet As System.Data.DataSet
    Protected WithEvents WeekStarting As System.Web.UI.WebControls.Label
    Protected WithEvents Calendar As System.Web.UI.WebControls.Calendar

    ''' <summary>
    ''' Fetches the weekly usage XML for the picked date using the session's FavoritesKey and loads
    ''' it into ReportDataSet. It then fills the summary labels from the first WeeklyStats row and
    ''' binds the CallStats grid for the chosen day. Any error is caught and its message put in
    ''' Status.
    ''' </summary>
    Private Sub Calendar_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calendar.SelectionChanged
        Try
            Dim Client As New Report
            Dim xml As String = Client.GetUsageStats(CStr(Session("FavoritesKey")), Calendar.SelectedDate)
            Dim input As New StringReader(xml)
            ' Clear removes any rows already in the set, so the new week is not merged with data
            ' loaded earlier in this request.
            ReportDataSet.Clear()
            ReportDataSet.ReadXml(input)
            Dim output As New StringBuilder
            Dim w As TextWriter = New StringWriter(output)
            ' The loaded data is kept as XML text in ViewState, which travels with the page, so a
            ' later change of day can refilter it without calling the service again.
            ReportDataSet.WriteXml(w)
            ViewState("DataSet") = output.ToString
            WeekStarting.Text = "Service Usage Data for the Week Beginning " & CDate(ReportDataSet.Tables("WeeklyStats").Rows(0).Item("WeekStarting"))
            TotalUsers.Text = "Total Users: " + ReportDataSet.Tables("WeeklyStats").Rows(0).Item("TotalUsers")
            NewUsers.Text = "Users Added This Week: " + ReportDataSet.Tables("WeeklyStats").Rows(0).Item("NewUsers")
            DeletedUsers.Text = "Users Deleted This Week: " + ReportDataSet.Tables("WeeklyStats").Rows(0).Item("DeletedUsers")
            AverageFavorites.Text = "Average Number of Favorites Per User: " + ReportDataSet.Tables("WeeklyStats").Rows(0).Item("AvgFavorites")
            'Generate the calls by date table
            Dim FilterExpression As String
            ' A day value of 7 means no filter, so every CallStats row is shown. Any other value,
            ' for example 2, builds "DailyStats_id = 2" and keeps only the rows with that id. A
            ' non-numeric value makes CDbl throw.
            If CDbl(Day.SelectedItem.Value) = 7 Then
                FilterExpression = Nothing
            Else
                FilterExpression = "DailyStats_id = " & Day.SelectedItem.Value
            End If
            Dim CallsView As New DataView(ReportDataSet.Tables("CallStats"), FilterExpression, Nothing, DataViewRowState.CurrentRows)
            CallStatsGrid.DataSource = CallsView
            CallStatsGrid.DataBind()
        Catch ex As Exception
            Status.Text = Err.Description
        End Try
    End Sub

    Private Sub Day_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Day.SelectedIndexChanged
        Dim FilterExpression As String
        ' Does nothing until a week has been saved to ViewState. It then rebuilds ReportDataSet
        ' from that XML, because the set is empty on every postback, and applies the same day
        ' filter. The summary labels are not refreshed here.
        If Not ViewState("DataSet") Is Nothing Then
            Dim input As New StringReader(CStr(ViewState("DataSet")))
            ReportDataSet.ReadXml(input)
            If CDbl(Day.SelectedItem.Value) = 7 Then
                FilterExpression = Nothing
            Else
                FilterExpression = "DailyStats_id = " & Day.SelectedItem.Value
            End If
            Dim CallView As New DataView(ReportDataSet.Tables("CallStats"), FilterExpression, Nothing, DataViewRowState.CurrentRows)
            CallStatsGrid.DataSource = CallView
            CallStatsGrid.DataBind()

        End If
    End Sub
    Protected WithEvents DeletedUsers As System.Web.UI.WebControls.Label
End Class
