Imports System.Data.SqlClient
Imports System.Web
Imports FastReport
Public Class Time_summary_Detailed_428
    Inherits BasForm
    Dim formname As String = "Rep_Time_Summary_Details"
    Dim DBconnection As SqlConnection
    Dim baseSQL As String
    ''' <summary>
    ''' Builds the SQL WHERE text in Cri and the report parameters in VarLisT from the date range
    ''' and the Search_CRI1 filters. Each filter is added only when its checkbox flag is set. The
    ''' caller runs CheckFilter first, so a checked filter is expected to have a value.
    ''' </summary>
    Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Dim Desc, D1, D2 As String
        Dim Value As String

        Cri = " " 'Get criteria of data
        ' Cri is overwritten here, so the blank assigned above never reaches the query. Both ends
        ' are converted to the integer form stored in Emp_days.nDate, and Between includes both
        ' ends.
        Cri = "( Emp_days.nDate Between " + AsString(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + AsString(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"

        ' Leaves out employees whose Admin column holds FALSE_VALUE's opposite, so only rows with
        ' Admin equal to FALSE_VALUE reach the report.
        AddTo("(Employees.Admin=" & AsString(FALSE_VALUE) & ")", Cri, True)
        'Get Report parameters for printing
        D1 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        D2 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        ' NameLisT and VarLisT are parallel lists. "Def" at a given index names the description
        ' added at the same index below, and the report file reads it under that name.
        VarLisT.NameLisT.Add("Def")
        ' When Setupdata.UseHijri is set, the text uses D1 and D2, which were run through
        ' ConvertDate. Otherwise it shows the date strings exactly as the user typed them.
        Desc = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, D1, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, D2, Date_From_TO1.DateTo) + ")"

        VarLisT.VarLisT.Add(Desc)

        If Search_CRI1.Ch_Firm_ID Then
            ' Str(Val(...)) turns the control text into a number before it enters the SQL. Text
            ' that is not numeric becomes 0, and Str adds a leading space to positive numbers, so
            ' a value of 5 becomes "=  5".
            Value = "[Employees].[Firm_id] =" + Str(Val(Search_CRI1.Firm_ID))
            Add(Value, Cri)
        End If

        If Search_CRI1.Ch_Group_ID Then
            Value = "[Employees].[Group_id] =" + Str(Val(Search_CRI1.Group_ID))
            Add(Value, Cri)
        End If

        If Search_CRI1.Ch_dur_ID Then
            Value = "[Employees].[Dur_id] =" + Str(Val(Search_CRI1.Duration_Id))
            Add(Value, Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            Value = "[Employees].[National_id] =" + Str(Val(Search_CRI1.national_ID))
            Add(Value, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            ' Filters on Emp_Days rather than Employees, and the range includes both ends. A From
            ' value larger than the To value matches no rows.
            Value = "Emp_Days.Emp_id Between " + Str(Val(Search_CRI1.EmpId_From)) + " And " + Str(Val(Search_CRI1.EmpId_To))
            Add(Value, Cri)
        End If

        If Search_CRI1.Ch_Religion Then
            Value = "Employees.Religion= " + Str(Val(Search_CRI1.Religion_ID))
            Add(Value, Cri)
        End If

        If Search_CRI1.Ch_Job Then
            Value = "Employees.Job_id = " + Str(Val(Search_CRI1.Job_ID))
            Add(Value, Cri)
        End If

    End Sub

    ''' <summary>
    ''' Stops any user without the "Open" right on formname. It raises the error, then redirects to
    ''' the default page before any report control is used.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Return
        End If
        If Not Page.IsPostBack Then
        End If
    End Sub

    ''' <summary>
    ''' Returns False if any checked filter has no value or either date is empty. Every failing
    ''' check overwrites lblStatus, so only the last failing message is shown, though all checks
    ''' still run.
    ''' </summary>
    Public Function CheckFilter() As Boolean
        CheckFilter = True
        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")

            CheckFilter = False
        End If

        If Search_CRI1.Ch_Firm_ID And IsEmpty(Search_CRI1.Firm_ID) Then
            lblStatus.Text = BiMsg("القسم غير صحيح.", "Incorrect department.")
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


    End Function
    Protected Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
    End Sub
    ''' <summary>
    ''' Defines the column layout of the summary table. GenerateDataset fills it, and the report
    ''' binds to it as "db0". A Nothing table is created first, which is why the parameter is ByRef.
    ''' Day_1 to Day_31 hold one mark per day of the month. Emp_id, Date_ and ScheduleID together
    ''' identify a row.
    ''' </summary>
    Public Sub initSummaryRepDb(ByRef DsEmpList As DataTable)
        If DsEmpList Is Nothing Then
            DsEmpList = New DataTable()

        End If

        AddCalulatedField(DsEmpList, "Emp_id", "System.Double")
        AddCalulatedField(DsEmpList, "EmpName", "System.String")
        AddCalulatedField(DsEmpList, "ScheduleID", "System.Int32")
        AddCalulatedField(DsEmpList, "scheduleName", "System.String")
        AddCalulatedField(DsEmpList, "ScheduleName_a", "System.String")
        AddCalulatedField(DsEmpList, "DepName", "System.String")
        AddCalulatedField(DsEmpList, "DepName_a", "System.String")
        AddCalulatedField(DsEmpList, "Date_", "System.Int32")
        AddCalulatedField(DsEmpList, "Day_1", "System.String")
        AddCalulatedField(DsEmpList, "Day_2", "System.String")
        AddCalulatedField(DsEmpList, "Day_3", "System.String")
        AddCalulatedField(DsEmpList, "Day_4", "System.String")
        AddCalulatedField(DsEmpList, "Day_5", "System.String")
        AddCalulatedField(DsEmpList, "Day_6", "System.String")
        AddCalulatedField(DsEmpList, "Day_7", "System.String")
        AddCalulatedField(DsEmpList, "Day_8", "System.String")
        AddCalulatedField(DsEmpList, "Day_9", "System.String")
        AddCalulatedField(DsEmpList, "Day_10", "System.String")
        AddCalulatedField(DsEmpList, "Day_11", "System.String")
        AddCalulatedField(DsEmpList, "Day_12", "System.String")
        AddCalulatedField(DsEmpList, "Day_13", "System.String")
        AddCalulatedField(DsEmpList, "Day_14", "System.String")
        AddCalulatedField(DsEmpList, "Day_15", "System.String")
        AddCalulatedField(DsEmpList, "Day_16", "System.String")
        AddCalulatedField(DsEmpList, "Day_17", "System.String")
        AddCalulatedField(DsEmpList, "Day_18", "System.String")
        AddCalulatedField(DsEmpList, "Day_19", "System.String")
        AddCalulatedField(DsEmpList, "Day_20", "System.String")
        AddCalulatedField(DsEmpList, "Day_21", "System.String")
        AddCalulatedField(DsEmpList, "Day_22", "System.String")
        AddCalulatedField(DsEmpList, "Day_23", "System.String")
        AddCalulatedField(DsEmpList, "Day_24", "System.String")
        AddCalulatedField(DsEmpList, "Day_25", "System.String")
        AddCalulatedField(DsEmpList, "Day_26", "System.String")
        AddCalulatedField(DsEmpList, "Day_27", "System.String")
        AddCalulatedField(DsEmpList, "Day_28", "System.String")
        AddCalulatedField(DsEmpList, "Day_29", "System.String")
        AddCalulatedField(DsEmpList, "Day_30", "System.String")
        AddCalulatedField(DsEmpList, "Day_31", "System.String")
        AddCalulatedField(DsEmpList, "AbsentDays", "System.Int32")
        AddCalulatedField(DsEmpList, "netDays", "System.Int32")
        AddCalulatedField(DsEmpList, "TotalDuty", "System.Int32")
        AddCalulatedField(DsEmpList, "TotalOver", "System.Int32")
        AddCalulatedField(DsEmpList, "TotalLate", "System.Int32")

        AddCalulatedField(DsEmpList, "vactionDays", "System.Int32")
        AddCalulatedField(DsEmpList, "holidaydays", "System.Int32")
        AddCalulatedField(DsEmpList, "EmpNameA", "System.String")
        AddCalulatedField(DsEmpList, "DeptId", "System.Int32")
    End Sub

    ''' <summary>
    ''' Collapses the per-day rows of db1 into one row per employee, period and schedule. It writes
    ''' a mark into that row's Day_n column and adds up the counters. The rows are expected in the
    ''' sort order set by the caller, but LocateDtTable finds the existing row whatever the order.
    ''' The progress bar advances by one per input row, and db1 is disposed before the new table is
    ''' returned.
    ''' </summary>
    Public Function GenerateDataset(ByVal db1 As DataTable, ByVal DateFrom As Integer, ByVal dateto As Integer, ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs) As DataTable
        Dim DBFilter As System.Data.DataTable
        Dim db1Row As System.Data.DataRow
        Dim Db2Row As System.Data.DataRow
        Dim RowList As System.Data.DataRow()
        Dim DateTimeFrom As Integer
        Dim TimeColumnNo As Integer
        Dim NewRec As Boolean
        Dim Days As Integer

        Dim cntr As Integer = 0

        NewRec = False

        ' Days is calculated here but plays no part in the loop below.
        Days = DaysBetweeni(DateFrom, dateto)

        e.UpdateProgress(0, "Running...")

        DBFilter = New DataTable()

        initSummaryRepDb(DBFilter)

        db1Row = Nothing
        RowList = Nothing
        Db2Row = Nothing
        For Each db1Row In db1.Rows
            cntr = cntr + 1
            ' Splits the integer nDate as digits. Characters 1–6 become the period key stored in
            ' Date_, and characters 7–8 become the day column. For example, 12345607 gives Date_
            ' 123456 and TimeColumnNo 7, which is written into Day_7.
            DateTimeFrom = StrToInt(Copy(IntToStr(CType(db1Row("ndate"), Integer)), 1, 6))
            TimeColumnNo = StrToInt(Copy(IntToStr(CType(db1Row("ndate"), Integer)), 7, 2))

            ' Searches by the same three keys that make up a row's identity. When a match is
            ' found, that existing row is updated in place. Otherwise a new row is built and
            ' filled with the name, department and schedule fields from this first input row.
            If LocateDtTable(DBFilter, "Emp_ID;Date_;ScheduleID", New Object() {AscurrencyF(db1Row("Emp_id")), DateTimeFrom, AsIntegerF(db1Row("Dur_ID"))}, RowList) Then
                Db2Row = RowList(0)
                NewRec = False
            Else
                NewRec = True
                Db2Row = DBFilter.NewRow()
                Db2Row("Emp_ID") = AscurrencyF(db1Row("Emp_id"))
                Db2Row("EmpName") = db1Row("Name_e")
                Db2Row("EmpNameA") = db1Row("Name_a")
                Db2Row("ScheduleID") = AsIntegerF(db1Row("Dur_ID"))
                Db2Row("scheduleName") = db1Row("DurNameE")
                Db2Row("DeptId") = AsIntegerF(db1Row("Firm_id"))
                Db2Row("DepName") = db1Row("FirmNameE")
                Db2Row("ScheduleName_a") = db1Row("DurNamea")
                Db2Row("DepName_a") = db1Row("FirmNameA")
                Db2Row("Date_") = DateTimeFrom
                ' The counters start at 0 so the AsIntegerF additions below always begin from a
                ' number. TotalOver is not given a starting value here.
                Db2Row("TotalDuty") = 0
                Db2Row("TotalLate") = 0
                Db2Row("AbsentDays") = 0
                Db2Row("netDays") = 0
                Db2Row("vactionDays") = 0
                Db2Row("holidaydays") = 0
            End If

            ' Marks the day as present when Total_duty is positive and as absent otherwise. The
            ' vacation and holiday branches below can then replace the mark.
            Db2Row("Day_" + IntToStr(TimeColumnNo)) = IIf(AsIntegerF(db1Row("Total_duty")) > 0, BiMsg("حـ", "P"), BiMsg("غـ", "A"))

            ' The branches are checked in order, and only the first true flag counts. Is_Vac sets
            ' the V mark without adding to vactionDays. ISEMpVac adds to vactionDays and ISHoliday
            ' adds to holidaydays. Only a day with none of the flags adds to netDays, AbsentDays,
            ' TotalDuty and TotalLate. For example, a day with Total_duty 0 and no flags adds 1 to
            ' AbsentDays.
            If db1Row("Is_Vac") Then
                Db2Row("Day_" + IntToStr(TimeColumnNo)) = BiMsg("جـ", "V")
            ElseIf db1Row("ISEMpVac") Then
                Db2Row("vactionDays") = AsIntegerF(Db2Row("vactionDays")) + 1
                Db2Row("Day_" + IntToStr(TimeColumnNo)) = BiMsg("جـ", "V")
            ElseIf db1Row("ISHoliday") Then
                Db2Row("Day_" + IntToStr(TimeColumnNo)) = BiMsg("جـ", "V")
                Db2Row("holidaydays") = AsIntegerF(Db2Row("holidaydays")) + 1
            Else
                Db2Row("netDays") = AsIntegerF(Db2Row("netDays")) + IIf(AsIntegerF(db1Row("Total_duty")) > 0, 1, 0)
                Db2Row("AbsentDays") = AsIntegerF(Db2Row("AbsentDays")) + IIf(AsIntegerF(db1Row("Total_duty")) > 0, 0, 1)
                Db2Row("TotalDuty") = AsIntegerF(Db2Row("TotalDuty")) + AsIntegerF(db1Row("Total_duty"))
                Db2Row("TotalLate") = AsIntegerF(Db2Row("TotalLate")) + AsIntegerF(db1Row("Total_late"))
            End If

            ' The row is added only after its fields are set, and only once. Adding a row that
            ' already belongs to DBFilter would throw.
            If NewRec Then
                DBFilter.Rows.Add(Db2Row)
            End If

            e.UpdateProgress(cntr, "Running...")
        Next


        e.UpdateProgress(sender.Maximum, "The task is done!")
        db1.Dispose()

        Return DBFilter
    End Function

    ''' <summary>
    ''' Runs the whole report build inside the progress-bar task. The steps are: validate the
    ''' filters, prepare the data, build the query, fill and collapse the data, and store the result
    ''' in Session for btnPrev_Click. Nothing is stored when CheckFilter fails.
    ''' </summary>
    Protected Sub ProgressBar1_RunTask(ByVal sender As Object, ByVal e As EO.Web.ProgressTaskEventArgs) Handles ProgressBar2.RunTask

        If Not CheckFilter() Then
            Exit Sub
        End If


        Dim SortFields As String
        Dim SQL, ReportQuery, Cri, ReportFile As String

        SortFields = " Emp_Days.Dur_id,Emp_Days.Emp_id,nDate"
        ' baseSQL comes from txtSQL_Init, so the page markup supplies the SELECT. The @3 to @7
        ' placeholders in it are replaced below.
        SQL = baseSQL
        FillTimeandDateParameters(SQL)

        Cri = ""
        Dim VarLisT As TVarRec
        VarLisT = New TVarRec
        VarLisT.NameLisT = New List(Of String)()
        VarLisT.VarLisT = New List(Of String)()

        ' These statements run before the query. They delete transactions where both times are 0
        ' and turn null totals into 0, so the Total_duty and Total_late values read later are
        ' numeric.
        Exec_S("delete from Emp_Trans where (Time_in=0)and(Time_out=0);")
        Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")
        BuildCriteria(Cri, VarLisT)
        If EmployeeLogin Then SetEmpCRI(Cri, "Emp_Days")

        ReportQuery = SQL
        ' The criteria and the sort are attached only when they are not empty. Both get their own
        ' leading keyword and space.
        Cri = IIf(Cri = "", "", " where " + Cri)
        SortFields = IIf(SortFields = "", "", " Order by  " + SortFields)
        ReportQuery = ReportQuery + Cri + SortFields

        Dim CalEmpLeavAndTr As Emp_Calculations
        CalEmpLeavAndTr = New Emp_Calculations()
        lblStatus.Text = ""
        lblStatus.Text = BiMsg("تحميل التقرير", "Loading Report")
        lblStatus.Visible = True
        ' The @3 placeholder becomes "Left ". The @4 to @7 placeholders each become a Posted = 1
        ' condition on a different aliased table.
        ReportQuery = StringReplace_(ReportQuery, "@3", "Left ")
        ' Called before the report query runs, using the same date range. Each optional filter is
        ' passed as an empty string when its checkbox is off. It shares the progress bar and the
        ' task arguments.
        CalEmpLeavAndTr.SetEmptyDays(UserSec.UserData.User_id, DateToInt(StrToDate(Date_From_TO1.DateFrom)),
                               DateToInt(StrToDate(Date_From_TO1.DateTo)), IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_From, ""), IIf(Search_CRI1.Ch_EmpId, Search_CRI1.EmpId_To, ""), IIf(Search_CRI1.Ch_Firm_ID, Search_CRI1.Firm_ID, ""), IIf(Search_CRI1.Ch_dur_ID, Search_CRI1.Duration_Id, ""), IIf(Search_CRI1.Ch_Group_ID, Search_CRI1.Group_ID, ""), CType(sender, EO.Web.ProgressBar), e)

        lblStatus.Visible = False
        ReportQuery = StringReplace_(ReportQuery, "@4", " and (TrMaster.Posted =1)")
        ReportQuery = StringReplace_(ReportQuery, "@5", " and (Trb.Posted =1)")
        ReportQuery = StringReplace_(ReportQuery, "@6", " and (TrC.Posted =1)")
        ReportQuery = StringReplace_(ReportQuery, "@7", " and (TrD.Posted =1)")

        ReportFile = "Rep428".ToUpper()

        ' This second call changes Cri only after Cri has already been added to ReportQuery, so it
        ' does not change the query that runs.
        If EmployeeLogin Then SetEmpCRI(Cri, "Emp_Days")
        Dim DsEmpList As DataTable

        ' The query result is read as table 0 and then replaced by the collapsed summary table.
        ' GenerateDataset disposes the raw table it was given.
        DsEmpList = FillDatasetOneTable(Nothing, ReportQuery, "db0").Tables(0)
        DsEmpList = GenerateDataset(DsEmpList, DateToInt(StrToDate(Date_From_TO1.DateFrom)), DateToInt(StrToDate(Date_From_TO1.DateTo)), CType(sender, EO.Web.ProgressBar), e)

        ' The Session keys must match the ones btnPrev_Click reads and clears. They carry the data
        ' between the progress task and the later preview postback.
        HttpContext.Current.Session("TimeSummaryDetails_db0") = DsEmpList
        HttpContext.Current.Session("TimeSummaryDetails_VarLisT") = VarLisT
        e.UpdateProgress(CType(sender, EO.Web.ProgressBar).Maximum, "The task is done!")

    End Sub

    ''' <summary>
    ''' Echoes "start" or "done" back to the client in e.Data and updates Label1. Any other
    ''' parameter is ignored.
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


    Private Sub txtSQL_Init(sender As Object, e As EventArgs) Handles txtSQL.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub

    Protected Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles txtSQL.TextChanged

    End Sub

    ''' <summary>
    ''' Shows the report built by the last run of ProgressBar1_RunTask. The table is bound as "db0"
    ''' and the parameters go into LoadRep_2. Any exception is only logged with formname. Both
    ''' Session entries are cleared afterwards, so each run can be previewed once.
    ''' </summary>
    Protected Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        Dim DsEmpList As DataTable
        Dim ReportFile As String
        Dim VarLisT As TVarRec

        ReportFile = "Rep428".ToUpper()
        Dim r As Report
        Try
            DsEmpList = GetSessionVarDatatable("TimeSummaryDetails_db0")
            VarLisT = GetSessionVarVarLisT("TimeSummaryDetails_VarLisT")
            r = New Report

            Rep.Visible = True
            ' Clears the viewer's previous report before loading, so a failed load leaves nothing
            ' old on display.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing
            If LoadRep_2(r, ReportFile, VarLisT, False, IsArabic()) Then
                r.RegisterData(DsEmpList, "db0")
                Rep.ReportFile = ReportFile
                Rep.Report = r

                ' The report is shown only when Prepare succeeds. When it fails, nothing is
                ' displayed and no message is set.
                If Rep.Report.Prepare() Then
                    Rep.Report.ShowPrepared()
                End If
            End If
            ' DBconnection is never assigned in the code shown, so this close only runs if
            ' something else sets it.
            If DBconnection IsNot Nothing Then
                DBconnection.Close()
            End If

        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
        HttpContext.Current.Session("TimeSummaryDetails_db0") = Nothing
        HttpContext.Current.Session("TimeSummaryDetails_VarLisT") = Nothing
    End Sub
End Class
