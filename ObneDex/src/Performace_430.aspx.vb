Imports System.Web
Imports System.Web.UI.WebControls

Public Class Performace_430
    Inherits BasForm

    ''' <summary>
    ''' Page name used both as the permission key in Page_Load and as the prefix of log entries in
    ''' btnPrev_Click.
    ''' </summary>
    Dim formname As String = "Rep_Performace"
    Dim DBconnection As SqlClient.SqlConnection
    ''' <summary>
    ''' Filled once per request in Init and read by ProgressBar1_RunTask as the start of the report
    ''' query, before the Where, Group by and Order by parts are appended.
    ''' </summary>
    Dim baseSQL As String

    Protected Sub Performace_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub

    ''' <summary>
    ''' Adds one condition to Cri through Add for each filter the user ticked, and adds a single
    ''' name "Def" to VarLisT with the matching date-range caption, so the two lists stay the same
    ''' length.
    ''' </summary>
    Public Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As GenTypes.TVarRec)
        Dim hmsg As String
        ' The converted dates are shown only when Setupdata.UseHijri is set; otherwise the caption
        ' uses the control's raw text.
        Dim FDate As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim tDate As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        VarLisT.NameLisT.Add("Def")
        hmsg = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, FDate, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, tDate, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(hmsg)

        Dim tmp As String

        'Section
        If Search_CRI1.Ch_Firm_ID Then
            ' Val turns the control text into a number, so "12abc" gives 12 and "" or "abc" gives
            ' 0, which becomes the literal in the condition.
            tmp = "[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID)
            Add(tmp, Cri)
        End If

        If Search_CRI1.Ch_Group_ID Then
            tmp = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID)
            Add(tmp, Cri)
        End If

        'Duration
        If Search_CRI1.Ch_dur_ID Then
            tmp = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id)
            Add(tmp, Cri)
        End If

        'nationallty
        If Search_CRI1.Ch_nationalID Then
            tmp = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID)
            Add(tmp, Cri)
        End If

        ' from , to
        If Search_CRI1.Ch_EmpId Then
            ' Between includes both ends, so From 5 and To 10 keeps ids 5 to 10; if From is above
            ' To, no rows match.
            tmp = "Employees.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To)
            Add(tmp, Cri)
        End If

        If Search_CRI1.Ch_Religion Then
            tmp = "Employees.Religion= " & Val(Search_CRI1.Religion_ID)
            Add(tmp, Cri)
        End If

        If Search_CRI1.Ch_Job Then
            tmp = "Employees.Job_id = " & Val(Search_CRI1.Job_ID)
            Add(tmp, Cri)
        End If

    End Sub

    ''' <summary>
    ''' Every request, postbacks included, is checked for the "Open" right before anything else
    ''' runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            If Not IsPostBack Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs every check instead of stopping at the first failure, so lblStatus ends up with the
    ''' message of the last failing rule; for example, empty dates plus an empty group shows the
    ''' group message, and the result is False.
    ''' </summary>
    Function CheckFilter() As Boolean
        CheckFilter = True
        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")
            CheckFilter = False
        End If
        If Search_CRI1.Ch_Group_ID And IsEmpty(Search_CRI1.Group_ID) Then
            lblStatus.Text = BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_dur_ID And IsEmpty(Search_CRI1.Duration_Id) Then
            lblStatus.Text = BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.")
            CheckFilter = False
        End If


        ' An employee range needs both ends filled; one empty end fails the check.
        If Search_CRI1.Ch_EmpId And (IsEmpty(Search_CRI1.EmpId_From) Or IsEmpty(Search_CRI1.EmpId_To)) Then
            lblStatus.Text = BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_nationalID And IsEmpty(Search_CRI1.national_ID) Then
            lblStatus.Text = BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Religion And IsEmpty(Search_CRI1.Religion_ID) Then
            lblStatus.Text = BiMsg("الديانة غير صحيحة.", "Incorrect religion.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Job And IsEmpty(Search_CRI1.Job_ID) Then
            lblStatus.Text = BiMsg("الوظيفة غير صحيحة.", "Incorrect job.")
            CheckFilter = False
        End If

    End Function

    Protected Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

    End Sub

    ''' <summary>
    ''' Order matters: validate, build the employee filters, copy them to datafrom, add the date
    ''' range, zero the nulls, assemble and run the query, then compute totals and hand the results
    ''' to btnPrev_Click through the session.
    ''' </summary>
    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs) Handles ProgressBar2.RunTask
        If Not CheckFilter() Then : Exit Sub : End If


        Dim CRI As String
        Dim datafrom As String
        Dim Selected As String = " (Sum(Emp_days.Total_duty+Emp_days.Total_Over))  desc    "
        Dim SQL As String

        CRI = ""
        Dim VarLisT As New GenTypes.TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        BuildCriteria(CRI, VarLisT)
        ' Applied before the copy to datafrom, so the employee restriction reaches both the query
        ' and FillEmpTotalData.
        If EmployeeLogin Then SetEmpCRI(CRI, "Employees")

        ' Holds the filters without the date range, for FillEmpTotalData.
        datafrom = CRI
        AddTo("( nDate Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")", CRI, True)

        ' In SQL a null plus a number is null, so a day with duty 8 and a null overtime would add
        ' nothing to the sum; these updates set nulls to 0 across the whole Emp_Days table.
        Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")

        ' Where is added only when at least one condition exists.
        CRI = IIf(CRI = "", "", " Where " & CRI)
        ' Selected is set above, so the Order by on total duty plus overtime is always appended.
        Selected = IIf(Selected = "", "", " Order by  " & Selected)

        SQL = baseSQL
        ' @2 is replaced before FillTimeandDateParameters runs on the text.
        SQL = StringReplace_(SQL, "@2", "0")
        FillTimeandDateParameters(SQL) ' Fill Date
        ' The having clause drops employees whose summed duty and overtime is zero.
        SQL = SQL & CRI & " Group by  Emp_days.Emp_id,Employees.Name_e,Employees.Name_a    having (Sum(Emp_days.Total_duty+Emp_days.Total_Over)) >0 " & Selected

        Dim DataInfo As New Emp_Calculations
        lblStatus.Text = "" : lblStatus.Text = BiMsg("تحميل التقرير", "Loading Report") : lblStatus.Visible = True

        Dim DateFrom_ As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim DateTO_ As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))


        'Load employee Attandace Data 
        Dim Data As DataTable = Nothing
        Data = FillDatasetOneTable(Nothing, SQL, "db").Tables(0)
        DataInfo.initializedsEmp(Data)
        Dim progress As EO.Web.ProgressBar = CType(sender, EO.Web.ProgressBar)
        ' The progress bar and event args are passed so FillEmpTotalData can report progress while
        ' it works on Data.
        DataInfo.FillEmpTotalData(Data, IIf(Setupdata.UseHijri, DateFrom_, Date_From_TO1.DateFrom), IIf(Setupdata.UseHijri, DateTO_, Date_From_TO1.DateTo), datafrom, progress, e)

        lblStatus.Visible = False
        ' These keys are read and then cleared by btnPrev_Click.
        HttpContext.Current.Session("Salary_summary_db0") = Data
        HttpContext.Current.Session("Salary_summary_VarLisT") = VarLisT
        HttpContext.Current.Session("btnPrevV") = True
        ' Setting the value to Maximum marks the task as finished on the bar.
        e.UpdateProgress(CType(sender, EO.Web.ProgressBar).Maximum, "The task is done!")
    End Sub

    ''' <summary>
    ''' Echoes "start" or "done" back in e.Data; any other parameter leaves e.Data and Label1
    ''' unchanged. The method has no Handles clause.
    ''' </summary>
    Protected Sub CallbackPanel1_Execute(ByVal sender As Object, ByVal e As EO.Web.CallbackEventArgs)
        If e.Parameter = "start" Then
            e.Data = "start"
            Me.Label1.Text = "Performed additional action before RunTask starts!"
        ElseIf e.Parameter = "done" Then
            e.Data = "done"
            Me.Label1.Text = "Performed additional action after RunTask is done!"
        End If
    End Sub


    Protected Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        Dim rName As String

        ' The report name is "REP422" after ToUpper.
        rName = "Rep422".ToUpper
        Try
            'Load employee Attandace Data 

            Dim Data As DataTable = GetSessionVarDatatable("Salary_summary_db0")
            Dim VarLisT As GenTypes.TVarRec = GetSessionVarVarLisT("Salary_summary_VarLisT")
            Dim rp As New FastReport.Report

            Rep.Visible = True
            ' The viewer is reset first so a failed load does not leave an earlier report on
            ' screen.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing
            ' Data is registered under "db" only when LoadRep_2 succeeds, and the report is shown
            ' only if Prepare returns True.
            If LoadRep_2(rp, rName, VarLisT, False, IsArabic()) Then
                rp.RegisterData(Data, "db")
                Rep.ReportFile = rName
                Rep.Report = rp
                If Rep.Report.Prepare() Then
                    Rep.Report.ShowPrepared()
                End If
            End If
            If DBconnection IsNot Nothing Then DBconnection.Close()

        Catch ex As Exception
            ' Any failure is logged with the page name prefix and reported on lblStatus instead of
            ' being raised.
            AddToLog(formname & ":" + ex.Message, 0)
            lblStatus.Text = BiMsg("تعذر عرض التقرير", "Unable to show the report") : lblStatus.Visible = True
        End Try

        ' The session data is cleared whether or not the report was shown, so a further preview
        ' needs the task to run again.
        HttpContext.Current.Session("Salary_summary_db0") = Nothing
        HttpContext.Current.Session("Salary_summary_VarLisT") = Nothing
        HttpContext.Current.Session("btnPrevV") = False

    End Sub

End Class
