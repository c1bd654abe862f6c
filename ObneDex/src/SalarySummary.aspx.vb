Imports System.Data.SqlClient
Public Class Salary_summary_422
    Inherits BasForm
    Dim formname As String = "Rep_Salary_summary"
    Dim DBconnection As SqlConnection

    ''' <summary>
    ''' Builds the filter and the caption list through ByRef arguments. Each chosen filter value is
    ''' passed through Val and written into the SQL as a literal. For example, an employee range of
    ''' "5" to "20" becomes "Employees.Emp_id Between 5 And 20", and a non-numeric entry becomes 0.
    ''' </summary>
    Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As GenTypes.TVarRec)
        Cri = " "
        ' Cri is seeded with the admin exclusion before any optional filter, so it is never empty.
        AddTo("(Employees.Admin=" & Asstring(FALSE_VALUE) & ")", Cri, True)
        Dim S As String
        Dim _DatefromH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim _DateToH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(SetupDATA.UseHijri, _DatefromH, Date_From_TO1.DateFrom) _
            + ") - (" + IIf(SetupDATA.UseHijri, _DateToH, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(S)

        ' CheckFilter has no firm check, so an empty firm id reaches this line and Val turns it
        ' into 0.
        If Search_CRI1.Ch_Firm_ID Then
            Add("[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID), Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Add("[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID), Cri)
        End If

        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id), Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            Add("[Employees].[National_id] =" & Val(Search_CRI1.national_ID), Cri)
        End If

        If Search_CRI1.Ch_EmpId Then
            Add("Employees.Emp_id Between " & Val(Search_CRI1.EmpId_From) _
            & " And " & Val(Search_CRI1.EmpId_To), Cri)
        End If

        If Search_CRI1.Ch_Religion Then
            Add("Employees.Religion= " & Val(Search_CRI1.Religion_ID), Cri)
        End If

        If Search_CRI1.Ch_Job Then
            Add("Employees.Job_id = " & Val(Search_CRI1.Job_ID), Cri)

        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "Open") Then
            Me.RaiseError(BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Response.Redirect(GlobalModule.DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not Page.IsPostBack Then


        End If

    End Sub

    ''' <summary>
    ''' Runs every check instead of stopping at the first failure. Any failed check returns False,
    ''' and lblStatus keeps the message of the last one that failed.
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

    End Function 'CheckFilter

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

    End Sub


    ''' <summary>
    ''' Runs the report calculation behind ProgressBar2. The steps are: validate the filters, build
    ''' the criteria, compute the employee totals into a DataTable, then store the table and the
    ''' captions in Session for btnPrev_Click.
    ''' </summary>
    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs) Handles ProgressBar2.RunTask
        If Not CheckFilter() Then
            Exit Sub
        End If

        Dim sqlQry As String = ""
        Dim Cri As String = ""
        Dim VarLisT As GenTypes.TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        BuildCriteria(Cri, VarLisT)


        ' For employee logins, SetEmpCRI is given Cri to change before the query runs.
        If GlobalModule.EmployeeLogin Then
            GlobalModule.SetEmpCRI(Cri, "Employees")
        End If


        Dim Emp_Calculations As Emp_Calculations = New Emp_Calculations
        lblStatus.Text = ""
        lblStatus.Text = BiMsg("تحميل التقرير", "Loading Report")
        lblStatus.Visible = True

        Dim _DatefromH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim _DateToH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        ' DB0 starts as Nothing. initializedsEmp must be called before FillEmpTotalData fills it.
        Dim DB0 As DataTable = Nothing
        Emp_Calculations.initializedsEmp(DB0)
        ' The dates are passed in Hijri form when UseHijri is set, otherwise as entered. The
        ' progress bar and the event args are passed so the fill can report progress.
        Emp_Calculations.FillEmpTotalData(DB0, IIf(SetupDATA.UseHijri, _DatefromH, Date_From_TO1.DateFrom), IIf(SetupDATA.UseHijri, _DateToH, Date_From_TO1.DateTo), Cri, DirectCast(sender, EO.Web.ProgressBar), e)
        lblStatus.Visible = False
        ' These Session keys are the only link to btnPrev_Click. A preview finds data only after
        ' this task has finished in the same session.
        System.Web.HttpContext.Current.Session("Salary_summary_db0") = DB0
        System.Web.HttpContext.Current.Session("Salary_summary_VarLisT") = VarLisT


        ' Setting progress to Maximum marks the task as complete on the client.
        e.UpdateProgress(DirectCast(sender, EO.Web.ProgressBar).Maximum, "The task is done!")


    End Sub

    Protected Sub CallbackPanel1_Execute(ByVal sender As Object, ByVal e As EO.Web.CallbackEventArgs)

        ' Echoes "start" or "done" back to the client as the callback data.
        If e.Parameter = "start" Then
            e.Data = "start"

            Label1.Text = "Performed additional action before RunTask starts!"
        ElseIf e.Parameter = "done" Then
            e.Data = "done"

            Label1.Text = "Performed additional action after RunTask is done!"
        End If

    End Sub

    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Dim reportname As String = "Rep422".ToUpper

        Try
            ' Reads the table and captions that ProgressBar1_RunTask stored in Session.
            Dim DT As DataTable = GetSessionVarDatatable("Salary_summary_db0")
            Dim VARLIST As GenTypes.TVarRec = GetSessionVarVarLisT("Salary_summary_VarLisT")

            Dim newRep As New FastReport.Report
            Me.Rep.Visible = True
            Me.Rep.ReportResourceString = Nothing
            Me.Rep.Report = Nothing
            If LoadRep_2(newRep, reportname, VARLIST, False, CInt(IsArabic())) Then
                ' The table is registered under "db" before Prepare, so the report's data source
                ' can bind to it.
                newRep.RegisterData(DT, "db")
                Me.Rep.ReportFile = reportname
                Me.Rep.Report = newRep
                ' ShowPrepared runs only when Prepare succeeds.
                If Me.Rep.Report.Prepare Then
                    Me.Rep.Report.ShowPrepared()
                End If

            End If
            If DBconnection IsNot Nothing Then DBconnection.Close()

        Catch ex As Exception
            AddToLog(Me.formname & ":" & ex.Message, 0)
        End Try
        ' Session is cleared after every preview, including failed ones, so showing the report
        ' again requires running the task again.
        System.Web.HttpContext.Current.Session("Salary_summary_db0") = Nothing
        System.Web.HttpContext.Current.Session("Salary_summary_VarLisT") = Nothing
    End Sub
End Class
