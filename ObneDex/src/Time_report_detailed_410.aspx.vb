Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports EO.Web

''' <summary>
''' Builds a detailed employee time report in two stages. A progress-bar task checks the filter,
''' builds a WHERE clause, fills the placeholders in the base SQL and loads the rows into a
''' DataTable. It then stores that table, the report variables and the template name in session. The
''' preview button reads those session entries, loads the template, binds the table as "db0" and
''' shows the report. The preview depends on the task having run earlier in the same session, and it
''' clears the stored table and variable list afterwards.
''' </summary>
Public Class Time_report_detailed_410
    Inherits BasForm

    ''' <summary>
    ''' Key used for the "Open" permission check and as the prefix of logged error messages.
    ''' </summary>
    Private formname As String = "Rep_Time_Details"
    Private DBconnection As SqlConnection
    Private baseSQL As String

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub

    ''' <summary>
    ''' Overwrites Cri with the date range plus the non-admin condition, then appends one term per
    ''' checked search option through T11_AdoDB.Add. It also adds a "Def" entry to VarLisT
    ''' describing the range.
    ''' </summary>
    Public Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Cri = " "

        ' Both bounds go through T11.DateToInt, so nDate is compared with integers. Equal From and
        ' To values give a one-value range.
        Cri = "( Emp_days.nDate Between " & T11.Asstring(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateFrom))) & " And " & T11.Asstring(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateTo))) & ")"
        T11.AddTo("(Employees.Admin=" & T11.Asstring(FALSE_VALUE) & ")", Cri, True)
        ' These converted strings are only shown when Setupdata.UseHijri is set; otherwise the raw
        ' control text is displayed.
        Dim strDateFrom As String = T11.DateToString(T11.ConvertDate(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateFrom))))
        Dim strDateTo As String = T11.DateToString(T11.ConvertDate(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateTo))))

        ' NameLisT and VarLisT are parallel lists, so every name added must be followed by exactly
        ' one value at the same index.
        VarLisT.NameLisT.Add("Def")

        Dim s As String
        s = T11.BiStr("خلال فتره ", "Date Range") + " (" + T11.IIf(Setupdata.UseHijri, strDateFrom, Date_From_TO1.DateFrom) + ") - (" + T11.IIf(Setupdata.UseHijri, strDateTo, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(s)


        Dim small_cri As String
        If Search_CRI1.Ch_Firm_ID Then
            ' Val keeps only the leading number, so "12abc" yields 12 and "abc" yields 0 in the
            ' condition.
            small_cri = "[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            small_cri = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            small_cri = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id)
            T11_AdoDB.Add(small_cri, Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            small_cri = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            ' This block filters the range on Emp_Days.Emp_id, while the totals criteria later
            ' filter on Employees.Emp_id.
            small_cri = "Emp_Days.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_Religion Then
            small_cri = "Employees.Religion= " & Val(Search_CRI1.Religion_ID)

            T11_AdoDB.Add(small_cri, Cri)
        End If

        If Search_CRI1.Ch_Job Then
            small_cri = "Employees.Job_id = " & Val(Search_CRI1.Job_ID)

            T11_AdoDB.Add(small_cri, Cri)
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A user without the "Open" right gets an error message and is redirected, and Exit Sub
        ' skips the rest of the load.
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If (Not Page.IsPostBack) Then
        End If
    End Sub
    ''' <summary>
    ''' Every check runs even after one fails. The result is False if any check failed, and
    ''' lblStatus keeps the message of the last failing check. For example, empty dates plus an
    ''' empty group shows only the group message.
    ''' </summary>
    Function CheckFilter() As Boolean
        Dim Result As Boolean = True
        If T11.IsEmpty(Date_From_TO1.DateFrom) Or T11.IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = T11.BiMsg("تاريخ الفترة خطأ", "Wrong date")
            Result = False
        End If

        If Search_CRI1.Ch_Group_ID And T11.IsEmpty(Search_CRI1.Group_ID) Then
            lblStatus.Text = T11.BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.")
            Result = False
        End If
        If Search_CRI1.Ch_dur_ID And T11.IsEmpty(Search_CRI1.Duration_Id) Then
            lblStatus.Text = T11.BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.")
            Result = False
        End If
        If Search_CRI1.Ch_EmpId And (T11.IsEmpty(Search_CRI1.EmpId_From) Or T11.IsEmpty(Search_CRI1.EmpId_To)) Then
            lblStatus.Text = T11.BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.")
            Result = False
        End If
        If Search_CRI1.Ch_nationalID And T11.IsEmpty(Search_CRI1.national_ID) Then
            lblStatus.Text = T11.BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.")
            Result = False
        End If
        If Search_CRI1.Ch_Religion And T11.IsEmpty(Search_CRI1.Religion_ID) Then
            lblStatus.Text = T11.BiMsg("الديانة غير صحيحة.", "Incorrect religion.")
            Result = False
        End If
        If Search_CRI1.Ch_Job And T11.IsEmpty(Search_CRI1.Job_ID) Then
            lblStatus.Text = T11.BiMsg("الوظيفة غير صحيحة.", "Incorrect job.")
            Result = False
        End If

        Return Result
    End Function
    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
    End Sub

    ''' <summary>
    ''' Stops silently, apart from the status label, when the filter is invalid. Otherwise it
    ''' normalizes stored data, runs the assembled query, optionally adds totals, and leaves the
    ''' results in session for btnPrev_Click.
    ''' </summary>
    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs)

        If Not CheckFilter() Then
            Exit Sub
        End If

        Dim small_cri As String
        Dim Str, Str1 As String
        Dim SortFields As String = "  Emp_Days.Emp_id ,nDate"
        Dim OldCommand As String
        Dim Cri As String
        Dim Varlist As TVarRec

        OldCommand = baseSQL

        ' Works on the local OldCommand, so baseSQL keeps its placeholders.
        FillTimeandDateParameters(OldCommand)

        Cri = ""
        Varlist = New TVarRec
        Varlist.NameLisT = New List(Of String)
        Varlist.VarLisT = New List(Of String)


        ' These statements change stored data on every run: they delete transactions whose in and
        ' out times are both 0, and set null totals in Emp_Days to 0.
        T11_AdoDB.Exec_S("delete from Emp_Trans where (Time_in=0)and(Time_out=0);")
        T11_AdoDB.Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        T11_AdoDB.Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        T11_AdoDB.Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")


        BuildCriteria(Cri, Varlist)
        ' Narrows the report to days with overtime greater than 0.
        If CShowOverTime.Checked Then
            T11.AddTo("Emp_days.Total_Over>0", Cri, True)
        End If

        If EmployeeLogin Then
            SetEmpCRI(Cri, "Emp_Days")
        End If

        Str = OldCommand

        ' " where " is only prefixed when Cri is not empty. BuildCriteria always sets the date
        ' range, so a where clause is present here.
        Cri = T11.IIf(Cri = "", "", " where " & Cri)
        SortFields = T11.IIf(SortFields = "", "", " Order by  " & SortFields)

        Str = Str & Cri & SortFields


        Dim obj As Emp_Calculations
        obj = New Emp_Calculations

        ' When days without records are requested, @3 becomes "Left " and SetEmptyDays receives
        ' the date range, the checked filters and the progress bar. Unchecked filters are passed
        ' as empty strings. Otherwise @3 becomes "INNER ".
        If CShowNoRecordDay.Checked Then
            lblStatus.Text = ""
            lblStatus.Text = T11.BiMsg("تحميل التقرير", "Loading Report")
            lblStatus.Visible = True


            Str = T11.StringReplace_(Str, "@3", "Left ")

            obj.SetEmptyDays(UserSec.UserData.User_id, T11.DateToInt(T11.StrToDate(Date_From_TO1.DateFrom)), T11.DateToInt(T11.StrToDate(Date_From_TO1.DateTo)), _
                             T11.IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_From, ""), T11.IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_To, ""), T11.IIf(Search_CRI1.Ch_Firm_ID, Search_CRI1.Firm_ID, ""), T11.IIf(Search_CRI1.Ch_dur_ID, Search_CRI1.Duration_Id, ""), _
                             T11.IIf(Search_CRI1.Ch_Group_ID, Search_CRI1.Group_ID, ""), CType(sender, ProgressBar), e)

            lblStatus.Visible = False
        Else
            Str = T11.StringReplace_(Str, "@3", "INNER ")
        End If

        ' When unchecked, @4 to @7 add a Posted = 1 condition for TrMaster, Trb, TrC and TrD. When
        ' checked, the placeholders are removed, so unposted rows stay in the result.
        If Not CShowUncomplete.Checked Then
            Str = T11.StringReplace_(Str, "@4", " and (TrMaster.Posted =1)")
            Str = T11.StringReplace_(Str, "@5", " and (Trb.Posted =1)")
            Str = T11.StringReplace_(Str, "@6", " and (TrC.Posted =1)")
            Str = T11.StringReplace_(Str, "@7", " and (TrD.Posted =1)")

        Else
            Str = T11.StringReplace_(Str, "@4", "")
            Str = T11.StringReplace_(Str, "@5", "")
            Str = T11.StringReplace_(Str, "@6", "")
            Str = T11.StringReplace_(Str, "@7", "")
        End If

        Dim rpfn2 As String
        ' The upper-cased template name is chosen by CExpandTrans and is later passed to LoadRep_2
        ' in btnPrev_Click.
        If CExpandTrans.Checked Then
            rpfn2 = "Rep410-2".ToUpper

        Else
            rpfn2 = "Rep410-1".ToUpper

        End If

        If EmployeeLogin Then
            SetEmpCRI(Cri, "Emp_Days")
        End If

        ' Only the first table of the filled dataset is kept. This table is what gets stored in
        ' session and registered as "db0".
        Dim UserDetailedDS As DataTable = T11_AdoDB.FillDatasetOneTable(Nothing, Str, "db0").Tables(0)

        'CREATE NEW CRI
        Cri = ""
        Str1 = ""
        ' Rebuilt without the date range or the Admin term. This Cri is used only by
        ' FillEmpTotalData, which receives the dates separately.
        If Search_CRI1.Ch_Firm_ID Then
            small_cri = "[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            small_cri = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            small_cri = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id)
            T11_AdoDB.Add(small_cri, Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            small_cri = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            small_cri = "Employees.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_Religion Then
            small_cri = "Employees.Religion= " & Val(Search_CRI1.Religion_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        If Search_CRI1.Ch_Job Then
            small_cri = "Employees.Job_id = " & Val(Search_CRI1.Job_ID)
            T11_AdoDB.Add(small_cri, Cri)
        End If
        ' Receives the detail table before any totals are filled into it.
        obj.initializedsEmp(UserDetailedDS)
        ' "ShowTotal" is always added, as "1" or "0", so the template gets the flag either way.
        If chkReptoals.Checked Then
            Dim strDateFrom As String = T11.DateToString(T11.ConvertDate(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateFrom))))
            Dim strDateTo As String = T11.DateToString(T11.ConvertDate(T11.DateToInt(T11.StrToDate(Date_From_TO1.DateTo))))
            obj.FillEmpTotalData(UserDetailedDS, T11.IIf(Setupdata.UseHijri, strDateFrom, Date_From_TO1.DateFrom), T11.IIf(Setupdata.UseHijri, strDateTo, Date_From_TO1.DateTo), Cri, CType(sender, ProgressBar), e)
            Varlist.NameLisT.Add("ShowTotal")
            Varlist.VarLisT.Add("1")
        Else
            Varlist.NameLisT.Add("ShowTotal")
            Varlist.VarLisT.Add("0")
        End If
        ' These three session keys are the handoff to btnPrev_Click, which reads them under the
        ' same names.
        HttpContext.Current.Session("TimeDetails_db0") = UserDetailedDS

        HttpContext.Current.Session("TimeDetails_VarLisT") = Varlist
        HttpContext.Current.Session("TimeDetails_Rep") = rpfn2

        ' Passing the bar's Maximum reports the task as complete.
        e.UpdateProgress(CType(sender, ProgressBar).Maximum, "The task is done!")
    End Sub

    ''' <summary>
    ''' Echoes "start" or "done" back in e.Data; any other parameter leaves e.Data and Label1
    ''' unchanged.
    ''' </summary>
    Protected Sub CallbackPanel1_Execute(ByVal sender As Object, ByVal e As EO.Web.CallbackEventArgs)
        If e.Parameter = "start" Then
            e.Data = "start"
            Label1.Text = "Performed additional action before RunTask starts!"
        ElseIf e.Parameter = "done" Then
            e.Data = "done"
            Label1.Text = "Performed additional action after RunTask is done!"
        End If
    End Sub

    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
        ' Template name stored by the last run; this key is not cleared at the end of the preview.
        Dim rpfn2 As String = T11.AsstringF(HttpContext.Current.Session("TimeDetails_Rep"))


        Dim USD As DataTable
        Dim VarLisT As TVarRec
        Dim P As FastReport.Report

        Try
            USD = T11.GetSessionVarDatatable("TimeDetails_db0")
            VarLisT = T11.GetSessionVarVarLisT("TimeDetails_VarLisT")
            P = New FastReport.Report
            Rep.Visible = True

            ' The viewer's previous report and resource string are cleared before the new report
            ' is assigned.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing

            ' Data is bound and the report shown only when LoadRep_2 returns True; otherwise
            ' nothing is displayed.
            If T11.LoadRep_2(P, rpfn2, VarLisT, False, T11_AdoDB.IsArabic) Then

                P.RegisterData(USD, "db0")

                Rep.ReportFile = rpfn2
                Rep.Report = P
                If Rep.Report.Prepare Then Rep.Report.ShowPrepared()
            End If
            If DBconnection IsNot Nothing Then DBconnection.Close()

        Catch ex As Exception
            ' Failures are only logged with the form name, and the user sees no message.
            T11.AddToLog(formname & ":" & ex.Message, 0)

        End Try

        ' Cleared whether or not the preview succeeded, so another preview needs a new run of the
        ' progress task.
        HttpContext.Current.Session("TimeDetails_db0") = Nothing
        HttpContext.Current.Session("TimeDetails_VarLisT") = Nothing
    End Sub
End Class
