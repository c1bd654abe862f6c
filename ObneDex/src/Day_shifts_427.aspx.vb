' Builds and shows the day-shift attendance report for a date range, with optional employee
' filters and a choice of shifts. Page_Init keeps the query template from txtSQL, and
' btnPrev_Click checks the filters with CheckFilter and then calls BuildCriteria for the WHERE
' clause and the report caption. It then fills the shift placeholders in the template, adds the
' shift conditions and loads the result into the report "Rep427" as data source "db". The shared
' fields BaseSQL and formname link the handlers, and Page_Load blocks the page unless the user has
' the "Open" permission.
Imports InTimeClient
Public Class Day_shifts_427
    Inherits BasForm

    Protected WithEvents Localize1 As Global.System.Web.UI.WebControls.Localize
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Date_From_TO1 As Global.ObneDex.Date_From_TO
    Protected WithEvents Search_CRI1 As Global.ObneDex.Search_CRI
    Protected WithEvents txtSQL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cFirstShift As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cSecondShift As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cThirdShift As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cForthShift As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cShowSelectOnly As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblStatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnPrev As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Rep As Global.FastReport.Web.WebReport

    ''' <summary>
    ''' Used both as the permission key in Page_Load and as the prefix of log entries written when
    ''' the report fails.
    ''' </summary>
    Dim formname As String = "Rep_Day_shifts"
    Dim DBconnection As SqlClient.SqlConnection
    Private BaseSQL As String = ""

    ''' <summary>
    ''' Copies the template during Init, so BaseSQL is filled before any Load or click handler reads
    ''' it.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        BaseSQL = txtSQL.Text
    End Sub
    ''' <summary>
    ''' Fills Cri with the WHERE conditions and adds one name/value pair to VarLisT. NameLisT and
    ''' VarLisT are parallel lists, so "Def" and its caption share an index.
    ''' </summary>
    Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)
        Dim S As String
        Dim DF As String, DT As String
        Cri = " "
        ' Both dates are turned into the integer day form held in Emp_days.nDate, so Between
        ' compares numbers and includes both end days.
        Cri = "( Emp_days.nDate Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"
        AddTo("(Employees.Admin=" & Asstring(FALSE_VALUE) & ")", Cri, True)
        ' DF and DT are converted back to display strings and used in the caption only when
        ' Setupdata.UseHijri is set; otherwise the raw text from the date control is shown.
        DF = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        DT = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, DF, Date_From_TO1.DateFrom) _
                + ") - (" + IIf(Setupdata.UseHijri, DT, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(S)

        ' Each optional filter is added only when its check flag is set. Val turns the typed text
        ' into a number before it is joined into the SQL, so text without digits becomes 0.
        If Search_CRI1.Ch_Firm_ID Then
            Dim ss As String = "[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID) : T11_AdoDB.Add(ss, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Dim ss As String = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID) : T11_AdoDB.Add(ss, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Dim ss As String = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id) : T11_AdoDB.Add(ss, Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            Dim ss As String = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID) : T11_AdoDB.Add(ss, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            ' Gives an inclusive employee-number range from EmpId_From to EmpId_To.
            Dim ss As String = "Emp_days.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To) : T11_AdoDB.Add(ss, Cri)
        End If
        If (Search_CRI1.Ch_Religion) Then
            Dim ss As String = "Employees.Religion= " & Val(Search_CRI1.Religion_ID)
            T11_AdoDB.Add(ss, Cri)
        End If
        If (Search_CRI1.Ch_Job) Then
            Dim ss As String = "Employees.Job_id = " & Val(Search_CRI1.Job_ID)
            T11_AdoDB.Add(ss, Cri)
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the check fails, the user sees the error and is sent to DefaultPage, so the report
        ' controls are never used.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        ElseIf Page.IsPostBack = False Then
        End If
    End Sub


    ''' <summary>
    ''' Runs every check instead of stopping at the first failure, so lblStatus ends up showing the
    ''' message of the last failed check, while the result is False if any check failed.
    ''' </summary>
    Public Function CheckFilter() As Boolean
        Dim Result As Boolean = True
        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date") : Result = False
        End If
        If Search_CRI1.Ch_Group_ID And IsEmpty(Search_CRI1.Group_ID) Then
            lblStatus.Text = BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.") : Result = False
        End If
        If Search_CRI1.Ch_dur_ID And IsEmpty(Search_CRI1.Duration_Id) Then
            lblStatus.Text = BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.") : Result = False
        End If
        If Search_CRI1.Ch_EmpId And (IsEmpty(Search_CRI1.EmpId_From) Or IsEmpty(Search_CRI1.EmpId_To)) Then
            lblStatus.Text = BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.") : Result = False
        End If
        If Search_CRI1.Ch_nationalID And IsEmpty(Search_CRI1.national_ID) Then
            lblStatus.Text = BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.") : Result = False
        End If

        If Search_CRI1.Ch_Religion And IsEmpty(Search_CRI1.Religion_ID) Then
            lblStatus.Text = BiMsg("الديانة غير صحيحة.", "Incorrect religion.") : Result = False
        End If

        If Search_CRI1.Ch_Job And IsEmpty(Search_CRI1.Job_ID) Then
            lblStatus.Text = BiMsg("الوظيفة غير صحيحة.", "Incorrect job.") : Result = False
        End If

        Return Result
    End Function

    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
        ' Stops before any database change when the filters are invalid.
        If Not CheckFilter() Then Exit Sub

        Dim Rpt As FastReport.Report

        Dim SQL_Order As String = "  Emp_days.nDate,Emp_days.Emp_id"
        Dim SQL As String = BaseSQL
        Dim CRI As String = ""
        Dim VarLisT As New TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        ' These statements change stored data each time the report runs: transactions with zero in
        ' and zero out times are deleted, and null daily totals are set to 0 before the report
        ' reads them.
        Exec_S("delete from Emp_Trans where (Time_in=0)and(Time_out=0);")
        Exec_S("Update Emp_Days set Total_Duty=0 where Total_Duty Is Null;")
        Exec_S("Update Emp_Days set Total_Late=0 where Total_Late Is Null;")
        Exec_S("Update Emp_Days set Total_Over=0 where Total_Over Is Null;")

        BuildCriteria(CRI, VarLisT)
        FillTimeandDateParameters(SQL)
        If EmployeeLogin Then
            SetEmpCRI(CRI, "Emp_Days")
        End If
        Dim SQL2 As String = SQL
        Dim EC As Emp_Calculations = New Emp_Calculations
        ' In select-only mode each checked shift gets its own number and its own condition added
        ' directly to CRI. The placeholders of unchecked shifts get the value 5.
        If cShowSelectOnly.Checked Then

            If cFirstShift.Checked Then
                SQL2 = StringReplace_(SQL2, "@3", "1") ''First Shift.
                AddTo("(TrMaster.Time_in>0)or(TrMaster.Time_out>0)", CRI, True)
            End If
            If cSecondShift.Checked Then
                SQL2 = StringReplace_(SQL2, "@4", "2") ''Second shift.
                AddTo("(Trb.Time_in>0)or(Trb.Time_out>0)", CRI, True)
            End If
            If cThirdShift.Checked Then
                SQL2 = StringReplace_(SQL2, "@5", "3") ''Third shift.
                AddTo("(Trc.Time_in>0)or(Trc.Time_out>0)", CRI, True)
            End If
            If cForthShift.Checked Then
                SQL2 = StringReplace_(SQL2, "@6", "4") ''Forth shift.
                AddTo("(Trd.Time_in>0)or(Trd.Time_out>0)", CRI, True)
            End If

            ' Only placeholders not replaced above are left to match here. For example, with the
            ' first and third shifts checked, @3 becomes 1 and @5 becomes 3, while @4 and @6
            ' become 5.
            SQL2 = StringReplace_(SQL2, "@3", "5") ''First Shift.
            SQL2 = StringReplace_(SQL2, "@4", "5") ''Second shift.
            SQL2 = StringReplace_(SQL2, "@5", "5") ''Third shift.
            SQL2 = StringReplace_(SQL2, "@6", "5") ''Forth shift.
        Else
            ' Without select-only, all four shifts keep their numbers 1 to 4.
            SQL2 = StringReplace_(SQL2, "@3", "1") ''First Shift.
            SQL2 = StringReplace_(SQL2, "@4", "2") ''Second shift.
            SQL2 = StringReplace_(SQL2, "@5", "3") ''Third shift.
            SQL2 = StringReplace_(SQL2, "@6", "4") ''Forth shift.

            ' The checked shifts' conditions are first gathered in S with AddTo's False mode, and
            ' S is then added to CRI as one part, unlike the select-only branch.
            Dim S As String = ""
            If cFirstShift.Checked Then
                AddTo("(TrMaster.Time_in>0)or(TrMaster.Time_out>0)", S, False)
            End If
            If cSecondShift.Checked Then
                AddTo("(Trb.Time_in>0)or(Trb.Time_out>0)", S, False)
            End If
            If cThirdShift.Checked Then
                AddTo("(Trc.Time_in>0)or(Trc.Time_out>0)", S, False)
            End If
            If cForthShift.Checked Then
                AddTo("(Trd.Time_in>0)or(Trd.Time_out>0)", S, False)
            End If
            AddTo(S, CRI, True)
        End If
        If EmployeeLogin Then
            SetEmpCRI(CRI, "Emp_Days")
        End If

        ' The where clause and the fixed ordering by date and then employee are appended only
        ' after all criteria are complete.
        CRI = IIf(CRI = "", "", " where " & CRI)
        SQL_Order = IIf(SQL_Order = "", "", " Order by  " & SQL_Order)
        SQL2 += CRI + SQL_Order
        ' The table is named "db", the same name under which it is registered with the report
        ' below.
        Dim DT As DataTable = FillDatasetOneTable(Nothing, SQL2, "db").Tables(0)
        Try

            Dim RepCode As String = "Rep427"
            Rpt = New FastReport.Report
            Rep.Visible = True
            ' Clears any report left on the WebReport control from an earlier click before the new
            ' one is attached.
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing

            ' The report is shown only when LoadRep_2 reports success. VarLisT passes the
            ' date-range caption, and IsArabic chooses the language argument.
            If LoadRep_2(Rpt, RepCode, VarLisT, False, CInt(IsArabic())) Then
                Rpt.RegisterData(DT, "db")
                Rep.ReportFile = RepCode
                Rep.Report = Rpt
                ' ShowPrepared runs only after Prepare succeeds.
                If Rep.Report.Prepare Then
                    Rep.Report.ShowPrepared()
                End If
            End If
            If DBconnection IsNot Nothing Then
                DBconnection.Close()
            End If

        Catch ex As Exception
            ' Exceptions from loading or preparing the report are logged with the form name and
            ' are not shown to the user.
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub
End Class
