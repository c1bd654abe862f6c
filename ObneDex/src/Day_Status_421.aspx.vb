Imports System.Data.SqlClient
Imports EO.Web
Imports FastReport

Public Class Day_Status_421
    Inherits ObneDex.BasForm
    Public db As DataTable
    Public VarLisT As TVarRec
    ''' <summary>
    ''' Name under which the page's "Open" right is checked in Page_Load, and the prefix for entries
    ''' logged when the report preview fails.
    ''' </summary>
    Public formname As String = "Rep_Day_Status"

    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Captured once per request in Page_Init and copied in ProgressBar1_RunTask, which appends the
    ''' WHERE and ORDER BY clauses to the copy.
    ''' </summary>
    Dim baseSQL As String

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub

    ''' <summary>
    ''' Fills Cri with the WHERE conditions and adds the report's "Def" caption to VarLisT. The
    ''' date-range condition is always set, so Cri is never empty afterwards. The other conditions
    ''' are added only for the Search_CRI1 filters whose check flag is on. VarLisT.NameLisT and
    ''' VarLisT.VarLisT must already be created, as ProgressBar1_RunTask does, or the Add calls
    ''' throw.
    ''' </summary>
    Public Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Dim s2 As String

        Cri = " "
        ' Replaces the single space set above. Dates are compared as the integers DateToInt gives
        ' for nDate, and Between includes both end days.
        Cri = "( Emp_days.nDate Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"

        AddTo("(Employees.Admin=" + Asstring(FALSE_VALUE) + ")", Cri, True)

        Dim s As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim se As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        ' NameLisT and VarLisT are parallel lists, so each name added here must be followed by
        ' exactly one value at the same index.
        VarLisT.NameLisT.Add("Def")
        ' With UseHijri the caption shows the converted date strings s and se; otherwise it shows
        ' the text as the user entered it.
        s2 = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, s, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, se, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(s2)

        Dim ss As String

        If Search_CRI1.Ch_Firm_ID Then
            ss = "[Employees].[Firm_id]" + " =" + QuotedStr(Search_CRI1.Firm_ID)
            Add(ss, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            ss = "[Employees].[Group_id]" + " =" + QuotedStr(Search_CRI1.Group_ID)
            Add(ss, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            ss = "[Employees].[Dur_id]" + " =" + QuotedStr(Search_CRI1.Duration_Id)
            Add(ss, Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            ss = "[Employees].[National_id]" + " =" + QuotedStr(Search_CRI1.national_ID)
            Add(ss, Cri)
        End If

        If Search_CRI1.Ch_EmpId Then
            ' Compares quoted values with an inclusive Between, so both EmpId_From and EmpId_To
            ' are part of the range.
            ss = "Emp_days.Emp_id" + " Between " + QuotedStr(Search_CRI1.EmpId_From) + " And " + QuotedStr(Search_CRI1.EmpId_To)
            Add(ss, Cri)
        End If
        If Search_CRI1.Ch_Religion Then
            ss = "Employees.Religion" + "= " + QuotedStr(Search_CRI1.Religion_ID)
            Add(ss, Cri)
        End If
        If Search_CRI1.Ch_Job Then
            ss = "Employees.Job_id" + " = " + QuotedStr(Search_CRI1.Job_ID)
            Add(ss, Cri)
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(formname, "Open")=False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        If Page.IsPostBack Then
        Else
        End If
    End Sub

    ''' <summary>
    ''' Runs every check instead of stopping at the first failure. Each failure overwrites
    ''' lblStatus, so only the last failing check's message is shown. The result is False when any
    ''' check failed.
    ''' </summary>
    Function CheckFilter() As Boolean
        Dim rValue As Boolean = True
        If (IsEmpty(Date_From_TO1.DateFrom))Or(IsEmpty(Date_From_TO1.DateTo)) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")
            rValue = False
        End If
        If (Search_CRI1.Ch_Group_ID = True)And(IsEmpty(Search_CRI1.Group_ID)) Then
            lblStatus.Text = BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.")
            rValue = False

        End If
        If (Search_CRI1.Ch_dur_ID = True)And(IsEmpty(Search_CRI1.Duration_Id)) Then
            lblStatus.Text = BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.")
            rValue = False
        End If
        If (Search_CRI1.Ch_EmpId = True)And(IsEmpty(Search_CRI1.EmpId_From) Or IsEmpty(Search_CRI1.EmpId_To)) Then
            lblStatus.Text = BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.")
            rValue = False
        End If
        If (Search_CRI1.Ch_nationalID = True)And(IsEmpty(Search_CRI1.national_ID)) Then
            lblStatus.Text = BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.")
            rValue = False
        End If
        If (Search_CRI1.Ch_Religion = True)And(IsEmpty(Search_CRI1.Religion_ID)) Then
            lblStatus.Text = BiMsg("الديانة غير صحيحة.", "Incorrect religion.")
            rValue = False
        End If
        If (Search_CRI1.Ch_Job = True)And(IsEmpty(Search_CRI1.Job_ID)) Then
            lblStatus.Text = BiMsg("الوظيفة غير صحيحة.", "Incorrect job.")
            rValue = False
        End If

        Return rValue
    End Function

    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs)
        Dim Cri As String
        Dim Emp_Calc As Emp_Calculations

        ' Leaves without updating the progress bar, so a rejected filter ends the task with only
        ' lblStatus set.
        If CheckFilter=False Then
            Exit Sub
        End If

        Dim OrdeR_BY, sql2 As String
        OrdeR_BY = "  Emp_days.nDate,Emp_days.Emp_id"

        Dim sql As String = (baseSQL)
        FillTimeandDateParameters(sql)
        Cri = ""
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)

        ' Runs on every report run before the query: it removes transactions whose times are both
        ' zero and turns null day totals into zero, so the report reads numeric totals.
        Exec_S("delete from Emp_Trans where (Time_in=0)and(Time_out=0);")
        Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")

        BuildCriteria(Cri, VarLisT)
        If EmployeeLogin Then
            SetEmpCRI(Cri, "Emp_Days")
        End If
        sql2 = sql
        ' Example result: baseSQL + " where (Emp_days.nDate Between A And B) ..." + " Order by
        ' Emp_days.nDate,Emp_days.Emp_id".
        Cri = IIf(Cri = "", "", " where " + Cri)
        OrdeR_BY = IIf((OrdeR_BY = ""), "", " Order by  " + OrdeR_BY)
        sql2 = sql2 + Cri + OrdeR_BY
        Emp_Calc = New Emp_Calculations()

        lblStatus.Text = ""
        lblStatus.Text = BiMsg("تحميل التقرير", "Loading Report")
        lblStatus.Visible = True
        ' Runs before the query is filled, so the rows it sets up for the range are included. It
        ' receives only the employee-range, firm, schedule and group filters, with "" for each
        ' unchecked one. It also gets the progress bar and its event args.
        Emp_Calc.SetEmptyDays(UserSec.UserData.User_id, _
                   DateToInt(StrToDate(Date_From_TO1.DateFrom)), _
                   DateToInt(StrToDate(Date_From_TO1.DateTo)), _
                   IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_From, ""), _
                   IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_To, ""), _
                    IIf(Search_CRI1.Ch_Firm_ID, Search_CRI1.Firm_ID, ""), _
                    IIf(Search_CRI1.Ch_dur_ID, Search_CRI1.Duration_Id, ""), _
                   IIf(Search_CRI1.Ch_Group_ID, Search_CRI1.Group_ID, ""), CType(sender, EO.Web.ProgressBar), e)

        lblStatus.Visible = False
        db = FillDatasetOneTable(Nothing, sql2, "db").Tables(0)
        ' The data and captions are handed over through Session because btnPrevRep_Click runs in a
        ' later request. The two keys must match the ones read there.
        HttpContext.Current.Session("DayStatus_db") = db
        HttpContext.Current.Session("DayStatus_VarLisT") = VarLisT

        ' Puts the bar at its Maximum so the client sees the task as finished.
        e.UpdateProgress(CType(sender, EO.Web.ProgressBar).Maximum, "The task is done!")

        btnPrevRep.Visible = True
    End Sub

    ''' <summary>
    ''' Echoes "start" or "done" back in e.Data. Any other parameter leaves e.Data and Label1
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

    Protected Sub btnPrevRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevRep.Click
        Dim RepName As String = "Rep421".ToUpper

        Try

            Dim RepX As New Report
            db = GetSessionVarDatatable("DayStatus_db")
            VarLisT = GetSessionVarVarLisT("DayStatus_VarLisT")
            Rep.Visible = True

            ' Clears the previously shown report before a new one is loaded.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing
            Dim Landsc As Boolean = False
            ' The table is registered under "db" and the report is shown only when LoadRep_2
            ' returns True. ShowPrepared runs only when Prepare succeeds.
            If LoadRep_2(RepX, RepName, VarLisT, Landsc, IsArabic) Then
                RepX.RegisterData(db, "db")


                Rep.ReportFile = RepName
                Rep.Report = RepX
                If Rep.Report.Prepare Then
                    Rep.Report.ShowPrepared()
                End If
            End If
        Catch ex As Exception
            AddToLog(formname + ":" + ex.Message, 0)
        End Try
        ' The session data is dropped whether or not the preview worked, and the button is hidden.
        ' A new RunTask is needed before the next preview.
        HttpContext.Current.Session("DayStatus_db") = Nothing
        HttpContext.Current.Session("DayStatus_VarLisT") = Nothing
        btnPrevRep.Visible = False
    End Sub
End Class
