' Finds employees who clocked in late today and shows them as report Rep418 on the first page
' load. getdata adds to the base SQL from txtSQL a WHERE clause that compares each of today's
' Trans_id = 1 rows with the start time and allowance in Times_b, and it passes today's date as
' the caption.
Imports System.Data.sqlClient

Public Class RepDailyStartDayLate
    Inherits BasForm
    Private formname As String = "RepDailyStartDayLate"
    Private baseQuery As String

    Public Sub getdata()
        Dim VarLisT As GenTypes.TVarRec
        VarLisT = New GenTypes.TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        Dim Str As String
        Str = baseQuery

        VarLisT.NameLisT.Add("DateName")
        ' The caption follows the same rule as in the absence report: the raw DateToInt value
        ' under Hijri, otherwise the DateToWords text.
        Dim DStr As String = IIf(Setupdata.UseHijri, DateToInt(Now()), DateToWords(DateToInt(Now())))
        VarLisT.VarLisT.Add(DStr)
        ' Shifts with nStart_1 = 0 are skipped. A row counts as late only when Time_in - nStart_1
        ' is strictly greater than Late_1: with nStart_1 480 and Late_1 15, Time_in 500 gives 20
        ' and is listed, while 495 gives 15 and is not.
        Dim cri As String = "(Emp_Trans.Trans_date =" + IntToStr(DateToInt(Now())) + " ) And (Emp_Trans.Trans_id=1) and ([Times_b].[nStart_1] >0) and ([Emp_Trans].[Time_in] -[Times_b].[nStart_1] >[Times_b].[Late_1] )"

        db.ConnectionString = GetConnectionStr()

        db.SelectCommand = Str + " Where " + cri

        db.DataBind()

            Dim Rep1 As FastReport.Report
            Dim repName As String

            Try
                repName = "Rep418"
                Rep1 = New FastReport.Report
                Rep.ReportDataSources = "db"
                Rep.Visible = True
                Rep.ReportResourceString = Nothing
                Dim LisT As GenTypes.TVarRec = VarLisT
                If LoadRep_2(Rep1, repName, LisT, False, IsArabic) Then
                    Rep.ReportFile = repName
                    Rep.Report = Rep1
                    Rep.Report.Show()
                End If
            Catch ex As Exception
                ' Exceptions while loading or showing the report are logged and not rethrown.
                AddToLog(formname & ":" & ex.Message, 0)
            End Try
        End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        baseQuery = txtSQL.Text
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        db.ConnectionString = GetConnectionStr()
        If Not Page.IsPostBack Then
            ' The report is built only on the first request, not on postbacks.
            getdata()
        End If
    End Sub
End Class
