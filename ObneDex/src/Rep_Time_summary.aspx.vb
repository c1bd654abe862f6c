Imports System
Imports System.Math
Imports System.Data.SqlClient
Public Class Rep_Time_summary
    Inherits BasForm

    ''' <summary>
    ''' Key passed to the permission check in Page_Load and used as the prefix of log entries
    ''' written by getdata.
    ''' </summary>
    Dim formname As String = "Rep_Time_summary"
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' SQL select text copied from txtSQL at Init; getdata appends the WHERE and GROUP BY/ORDER BY
    ''' parts to it.
    ''' </summary>
    Private baseSelect As String = ""

    Public Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Dim Fr, Tt, H As String
        Cri = " "
        db.SelectParameters.Clear()

        ' Replaces the blank value set above. Both dates go through DateToInt, so nDate is
        ' compared as an integer and both ends of Between are included.
        Cri = "( nDate Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"

        AddTo("(Employees.Admin=" & Asstring(FALSE_VALUE) & ")", Cri, True)

        Fr = DateToString(DateToInt(StrToDate(Date_From_TO1.DateFrom)))
        Tt = DateToString(DateToInt(StrToDate(Date_From_TO1.DateTo)))
        ' NameLisT and VarLisT are filled in step, so the name "Def" pairs with the caption text H
        ' at the same index.
        VarLisT.NameLisT.Add("Def")
        ' With Hijri in use, the caption shows the converted strings Fr and Tt; otherwise it shows
        ' the dates as entered.
        H = BiStr("خلال فتره ", "Date Range") & " (" & IIf(Setupdata.UseHijri, Fr, Date_From_TO1.DateFrom) & _
                ") - (" & IIf(Setupdata.UseHijri, Tt, Date_From_TO1.DateTo) & ")"
        VarLisT.VarLisT.Add(H)
        If Search_CRI1.Ch_Firm_ID Then
            Add("[Employees].[Firm_id] = @Firm_id", Cri)
            db.SelectParameters.Add("Firm_id", CStr(Search_CRI1.Firm_ID))
        End If

        If Search_CRI1.Ch_Group_ID Then
            Add("[Employees].[Group_id] = @Group_id", Cri)
            db.SelectParameters.Add("Group_id", CStr(Search_CRI1.Group_ID))
        End If


        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] = @Dur_id", Cri)
            db.SelectParameters.Add("Dur_id", CStr(Search_CRI1.Duration_Id))
        End If


        If Search_CRI1.Ch_nationalID Then
            Add("[Employees].[National_id] = @National_id", Cri)
            db.SelectParameters.Add("National_id", CStr(Search_CRI1.national_ID))
        End If


        ' Takes an inclusive employee-id range that needs two parameters, EmpId_From and EmpId_To.
        If Search_CRI1.Ch_EmpId Then
            Add("Employees.Emp_id Between @EmpId_From And @EmpId_To", Cri)
            db.SelectParameters.Add("EmpId_From", CStr(Search_CRI1.EmpId_From))
            db.SelectParameters.Add("EmpId_To", CStr(Search_CRI1.EmpId_To))
        End If

        If Search_CRI1.Ch_Religion Then
            Add("Employees.Religion= @Religion", Cri)
            db.SelectParameters.Add("Religion", CStr(Search_CRI1.Religion_ID))
        End If


        If Search_CRI1.Ch_Job Then
            Add("Employees.Job_id = @Job_id", Cri)
            db.SelectParameters.Add("Job_id", CStr(Search_CRI1.Job_ID))
        End If

    End Sub

    ''' <summary>
    ''' Builds the final SQL, binds it to db and fills a FastReport report from it. The order
    ''' matters: NULL totals are zeroed, criteria are built, the employee restriction is added, and
    ''' only then is the "where" prefix added.
    ''' </summary>
    Public Sub getdata()
        Dim s11 As String
        Dim GroupBy As String = " GROUP BY Employees.Firm_id, [Firms].[Name_a] , [Firms].[Name_e] , Employees.Emp_id,Employees.Badge,Employees.Name_a, Employees.Name_e," & _
                          "Employees.National_id,LNational.Name_a,LNational.Name_e,Employees.Iqama_id ORDER BY Employees.Firm_id,Employees.Emp_id"
        Dim strsql As String = baseSelect
        Dim Criteria As String = ""
        Dim VrL As New TVarRec
        VrL.NameLisT = New System.Collections.Generic.List(Of String)
        VrL.VarLisT = New System.Collections.Generic.List(Of String)

        ' Sets NULL duty, late and over totals to 0 so the report reads numbers rather than NULLs.
        Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")


        BuildCriteria(Criteria, VrL)
        Dim RepName As String
        ' The checkbox chooses which report template, Rep409_1 or Rep409, is loaded.
        If cDepSummary.Checked Then
            RepName = "Rep409_1"
        Else
            RepName = "Rep409"
        End If
        Dim LL As Boolean


        ' Runs after BuildCriteria so SetEmpCRI works on the criteria already built for the
        ' Emp_Days table.
        If EmployeeLogin Then
            SetEmpCRI(Criteria, "Emp_Days")
        End If
        ' BuildCriteria always sets the date clause, so this normally produces " where (nDate
        ' Between ...)".
        Criteria = IIf(Criteria = "", "", " where " & Criteria)
        GroupBy = IIf(GroupBy = "", "", GroupBy)
        s11 = strsql
        ' GroupBy also holds the ORDER BY, so it has to be appended after the criteria.
        s11 = s11 & Criteria & GroupBy
        Try
            db.SelectCommand = s11

            db.DataBind()

            Dim Rep2 As New FastReport.Report

            ' Rep is the page's report control bound to the "db" data source, while Rep2 is the
            ' in-memory report that gets loaded and prepared.
            Rep.ReportDataSources = "db"
            Rep.Visible = True

            Rep.ReportResourceString = Nothing


            ' Loads template RepName with the variables from BuildCriteria; the False result stops
            ' the report from being shown.
            LL = LoadRep_2(Rep2, RepName, VrL, False, IsArabic())


            If LL Then
                Rep.ReportFile = RepName

                Rep.Report = Rep2

                ' ShowPrepared is called only when Prepare succeeds.
                LL = Rep2.Prepare()


                If LL Then Rep2.ShowPrepared()
            End If
            If DBconnection IsNot Nothing Then DBconnection.Close()

        Catch ex As Exception
            ' Errors are written to the log with the form name and are not shown to the user or
            ' rethrown.
            AddToLog(formname & ":" & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Init runs before postback events, so baseSelect is already set when btnOk_Click calls
    ''' getdata.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        baseSelect = txtSQL.Text
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Users without "Open" permission get an error and are redirected to the default page.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            ' Set on every request, postbacks included, because db must have its connection string
            ' before getdata binds it.
            db.ConnectionString = GetConnectionStr()
            If Not Me.Page.IsPostBack Then


            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs every check without stopping early, so Label7 shows the last failing message and the
    ''' result is False if any check failed.
    ''' </summary>
    Function CheckFilter() As Boolean
        CheckFilter = True
        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            Label7.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Group_ID And IsEmpty(Search_CRI1.Group_ID) = True Then
            Label7.Text = BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_dur_ID And IsEmpty(Search_CRI1.Duration_Id) = True Then
            Label7.Text = BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_EmpId And IsEmpty(Search_CRI1.EmpId_From) Then
            Label7.Text = BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_nationalID And IsEmpty(Search_CRI1.national_ID) Then
            Label7.Text = BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Religion And IsEmpty(Search_CRI1.Religion_ID) Then
            Label7.Text = BiMsg("الديانة غير صحيحة.", "Incorrect religion.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Job And IsEmpty(Search_CRI1.Job_ID) Then
            Label7.Text = BiMsg("الوظيفة غير صحيحة.", "Incorrect job.")
            CheckFilter = False
        End If
    End Function

    ''' <summary>
    ''' The report is built only when the filter checks pass.
    ''' </summary>
    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim OkFilter As Boolean

        OkFilter = CheckFilter()
        If Not OkFilter Then Exit Sub
        getdata()

    End Sub

    Protected Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSQL.TextChanged

    End Sub
End Class
