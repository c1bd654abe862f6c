Imports AjaxControlToolkit
Imports System.Data.SqlClient
Imports System.Management
Imports System.Web.UI.WebControls

Public Class RepHolidays
    Inherits BasForm
    Dim formname As String = "RepHolidays"

    ''' <summary>
    ''' Builds the report from a fixed query with no filters, ordered by Vac_id, and passes empty
    ''' name and value lists to LoadRep_2.
    ''' </summary>
    Public Sub getdata()
        Dim VarLisT As New GenTypes.TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        Dim sqlcomm As String = "Select * From Table_01 Order By Vac_id"
        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sqlcomm
        db.DataBind()

        Try
            Dim MasterReportFileName As String = "Rep411"
            Dim MasterReport As New FastReport.Report
            Me.Rep.ReportDataSources = "db"

            Rep.Visible = True
            Rep.ReportResourceString = Nothing

            If LoadRep_2(MasterReport, MasterReportFileName, VarLisT, False, IsArabic()) Then
                Rep.ReportFile = MasterReportFileName
                Rep.Report = MasterReport
                Rep.Report.Show()
            End If

        Catch ex As Exception
            ' Report errors are only logged, prefixed with the form name.
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub

    ''' <summary>
    ''' After the permission check, the report is built on the first request only, and postbacks do
    ''' not rebuild it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' The connection string is set on every request, including postbacks, even though getdata
        ' sets it again.
        db.ConnectionString = GetConnectionStr()
        If Not Page.IsPostBack Then
            getdata()
        End If
    End Sub

End Class
