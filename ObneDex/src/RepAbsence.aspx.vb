''' <summary>
''' Builds an employee absence report over two requests. A progress-bar task checks the filters,
''' computes absence data into a table and stores that table and the caption lists in session. The
''' preview button then reads them back, loads one of two FastReport layouts, registers the table as
''' "db1", shows the report and clears the session entries. BuildCriteria produces both the caption
''' for the date range and the employee condition text that GenData receives. The preview button is
''' made visible when the task ends and hidden again after each preview.
''' </summary>
Public Class RepAbsence
    Inherits BasForm

    Dim formname As String = "RepAbsence"
    ''' <summary>
    ''' Parallel name and value lists of report captions: created fresh in RunTask, stored in
    ''' session, and read back in btnPrevRep_Click.
    ''' </summary>
    Public VarLisT As TVarRec
    Dim Cri As String
    Dim S As String
    ''' <summary>
    ''' Both parameters are ByRef, so the caller's string (Txt in RunTask) receives the conditions.
    ''' Each ID goes through Val then Str, so text that is not a number becomes 0. For example,
    ''' Firm_ID "12" yields "[Employees].[Firm_id] = 12", because Str puts a leading space before a
    ''' positive number.
    ''' </summary>
    Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Cri = " "
        Dim S As String
        ' These converted strings are shown only when Setupdata.UseHijri is set; otherwise the
        ' caption uses the raw DateFrom and DateTo text.
        Dim strd1 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim strd2 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        ' Names and values are matched by index, so every Add to NameLisT needs a matching Add to
        ' VarLisT.
        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, strd1, Date_From_TO1.DateFrom) _
                      + ") - (" + IIf(Setupdata.UseHijri, strd2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(S)

        Dim Cr As String
        If Search_CRI1.Ch_Firm_ID Then
            Cr = "[Employees].[Firm_id] =" + Str(Val(Search_CRI1.Firm_ID))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Cr = "[Employees].[Group_id] =" + Str(Val(Search_CRI1.Group_ID))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Cr = "[Employees].[Dur_id] =" + Str(Val(Search_CRI1.Duration_Id))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            Cr = "[Employees].[National_id] =" + Str(Val(Search_CRI1.national_ID))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            ' Between is inclusive: From 100 and To 200 covers employees 100 through 200.
            Cr = "Employees.Emp_id Between " + Str(Val(Search_CRI1.EmpId_From)) + " And " + Str(Val(Search_CRI1.EmpId_To))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_Religion Then
            Cr = "Employees.Religion= " + Str(Val(Search_CRI1.Religion_ID))
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_Job Then
            Cr = "Employees.Job_id = " + Str(Val(Search_CRI1.Job_ID))
            Add(Cr, Cri)
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Users without "Open" permission on this form are sent to DefaultPage, and Exit Sub skips
        ' the rest of the handler.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not Page.IsPostBack Then

        End If

    End Sub

    ''' <summary>
    ''' Every check runs instead of stopping at the first failure, so lblStatus ends up with the
    ''' message from the last failing check, and the result is False if any check failed.
    ''' </summary>
    Public Function CheckFilter() As Boolean

        CheckFilter = True

        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", _
                                 "Wrong date")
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
        ' The employee range needs both ends filled in.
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



    ''' <summary>
    ''' Runs as the EO.Web ProgressBar task. If the filters fail, it exits without a final progress
    ''' update and without touching session.
    ''' </summary>
    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs)
        If Not CheckFilter() Then
            Exit Sub
        End If

        Dim Cri As String = " ", Txt As String = ""
        Dim db1 As New Data.DataTable
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        ' Txt begins as " " from BuildCriteria, which is why GenData receives Trim(Txt).
        BuildCriteria(Txt, VarLisT)
        If EmployeeLogin Then SetEmpCRI(Txt, "Emp_Days")

        Dim Days As New Emp_Calculations
        Dim absenceRecord As Employee_Absence_Record

        ' Gets the same date range as integers. Each unticked filter is passed as an empty string,
        ' and the progress bar and event args are passed so the call can report progress.
        Days.SetEmptyDays(UserSec.UserData.User_id, DateToInt(StrToDate(Date_From_TO1.DateFrom)), _
                       DateToInt(StrToDate(Date_From_TO1.DateTo)), _
           IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_From, ""), IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_To, ""), _
           IIf(Search_CRI1.Ch_Firm_ID, Search_CRI1.Firm_ID, ""), IIf(Search_CRI1.Ch_dur_ID, Search_CRI1.Duration_Id, ""), _
           IIf(Search_CRI1.Ch_Group_ID, Search_CRI1.Group_ID, ""), CType(sender, EO.Web.ProgressBar), e)

        absenceRecord = New Employee_Absence_Record
        ' The summary flag is set before GenData so the generated data follows the checkbox state
        ' at run time.
        absenceRecord.IsSumaryRep = cbSumaryReport.Checked
        absenceRecord.GenData(Trim(Txt), DateToInt(StrToDate(Date_From_TO1.DateFrom)), DateToInt(StrToDate(Date_From_TO1.DateTo)), CType(sender, EO.Web.ProgressBar), e)
        absenceRecord.FillEmpDb(db1, CType(sender, EO.Web.ProgressBar), e)

        ' Preview happens in a later request, so the table and captions are handed over through
        ' session.
        System.Web.HttpContext.Current.Session("Absence_db1") = db1
        System.Web.HttpContext.Current.Session("Absence_VarLisT") = VarLisT

        btnPrevRep.Visible = True
        ' Sets the bar to its Maximum so the client sees the task as finished.
        e.UpdateProgress(CType(sender, EO.Web.ProgressBar).Maximum, "The task is done!")
        Exit Sub

    End Sub

    Protected Sub CallbackPanel1_Execute(ByVal sender As Object, ByVal e As EO.Web.CallbackEventArgs)
        ' Echoes "start" or "done" back through e.Data and updates Label1; any other parameter
        ' changes neither.
        If e.Parameter = "start" Then
            e.Data = "start"
            Label1.Text = "Performed additional action before RunTask starts!"
        ElseIf e.Parameter = "done" Then
            e.Data = "done"
            Label1.Text = "Performed additional action after RunTask is done!"
        End If
    End Sub

    Protected Sub btnPrevRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevRep.Click

        ' The checkbox is read again here, so its state at preview time chooses between Rep404 and
        ' Rep415.
        Dim RepName As String = "Rep404"
        If cbSumaryReport.Checked Then
            RepName = "Rep415"
        End If
        Try
            Dim R As New FastReport.Report
            Dim dt As Data.DataTable = GetSessionVarDatatable("Absence_db1")
            VarLisT = GetSessionVarVarLisT("Absence_VarLisT")

            Rep.Visible = True
            ' Clears any report left from an earlier preview before loading the new one.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing
            ' The table is registered and the report prepared only when LoadRep_2 returns True.
            If LoadRep_2(R, RepName, VarLisT, False, IsArabic) Then
                R.RegisterData(dt, "db1")
                Rep.ReportFile = RepName
                Rep.Report = R
                If Rep.Report.Prepare Then
                    Rep.Report.ShowPrepared()
                End If
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown, so the session cleanup below still runs.
            AddToLog(formname + ":" + ex.Message, 0)
        End Try

        ' Session data is used once: previewing again requires running the task again.
        System.Web.HttpContext.Current.Session("Absence_db1") = Nothing
        System.Web.HttpContext.Current.Session("Absence_VarLisT") = Nothing

        btnPrevRep.Visible = False

    End Sub

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

    End Sub

End Class
