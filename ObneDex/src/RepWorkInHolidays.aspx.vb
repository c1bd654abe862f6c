Imports System.Management
Public Class RepWorkInHolidays
    Inherits BasForm

    Dim formname As String = "RepWorkInHolidays"
    ''' <summary>
    ''' Holds the SQL WHERE text, which BuildCriteria rebuilds from an empty string each time it
    ''' runs so conditions never carry over between clicks.
    ''' </summary>
    Dim Cri As String
    ''' <summary>
    ''' Two lists of names and values that go to LoadRep_2. The lists line up by index, so each name
    ''' added to NameLisT must be followed by its value in VarLisT.
    ''' </summary>
    Public VarLisT As GenTypes.TVarRec
    Sub BuildCriteria()

        Dim S As String
        Cri = ""
        ' Parameters from an earlier click are cleared first, so re-adding @Firm_id and the others
        ' does not duplicate them.
        db.SelectParameters.Clear()
        ' The Hijri forms of the dates are used only in the caption text. The SQL filter below
        ' always uses the integer from DateToInt.
        Dim _DatefromH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim _DateToH As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(SetupDATA.UseHijri, _DatefromH, Date_From_TO1.DateFrom) _
            + ") - (" + IIf(SetupDATA.UseHijri, _DateToH, Date_From_TO1.DateTo) + ")"

        VarLisT.VarLisT.Add(S)
        ' The date filter is added only when both ends are filled in. The bounds go into the SQL
        ' as integer literals, not as parameters.
        If (Not IsEmpty(Date_From_TO1.DateFrom)) And (Not IsEmpty(Date_From_TO1.DateTo)) Then
            Me.Cri = "( [Emp_days].[nDate] Between " & _
            ((Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom)))) & _
            " And " & (Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"))
        End If

        ' Each Add call joins one condition into Cri. Together these keep non-admin employee days
        ' that have overtime but zero duty.
        Add("Emp_days.Total_over > 0", Me.Cri)
        Add("Emp_days.Total_duty = 0", Me.Cri)
        Add("Employees.Admin= 0", Me.Cri)

        '----------------------
        If Search_CRI1.Ch_Firm_ID And (Not IsEmpty(Search_CRI1.Firm_ID)) Then
            Add("[Firms].[Firm_id] = @Firm_id", Me.Cri)
            db.SelectParameters.Add("Firm_id", Convert.ToString(Search_CRI1.Firm_ID))
        End If
        If Search_CRI1.Ch_Group_ID And (Not IsEmpty(Search_CRI1.Group_ID)) Then
            Add("[Employees].[Group_id] = @Group_id", Me.Cri)
            db.SelectParameters.Add("Group_id", Convert.ToString(Search_CRI1.Group_ID))
        End If

        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] = @Dur_id", Me.Cri)
            db.SelectParameters.Add("Dur_id", Convert.ToString(Search_CRI1.Duration_Id))
        End If

        If Search_CRI1.Ch_nationalID And (Not IsEmpty(Search_CRI1.national_ID)) Then
            Add("[Employees].[National_id] = @National_id", Me.Cri)
            db.SelectParameters.Add("National_id", Convert.ToString(Search_CRI1.national_ID))
        End If

        If Search_CRI1.Ch_EmpId And (Not IsEmpty(Search_CRI1.EmpId_From)) Then
            Add("Emp_Days.Emp_id Between @EmpId_From And @EmpId_To", Me.Cri)
            db.SelectParameters.Add("EmpId_From", Convert.ToString(Search_CRI1.EmpId_From))
            db.SelectParameters.Add("EmpId_To", Convert.ToString(Search_CRI1.EmpId_To))
        End If

    End Sub
    Sub getdata()
        ' Fresh lists are created here because BuildCriteria appends to VarLisT and does not
        ' create it.
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        ' The base query comes from ViewState. Page_Load stored it there from txtSQL on the first
        ' request.
        Dim SqlQry As String = Convert.ToString(ViewState("SqlQry"))
        BuildCriteria()

        ' " Where " is appended only when at least one condition was built.
        If Cri <> "" Then SqlQry = SqlQry & " Where " & Cri
        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = SqlQry
        db.DataBind()

        Try
            Dim reportname As String = "Rep407"
            Dim newRep As New FastReport.Report
            ' The report looks up its data by the name "db", which is the data source configured
            ' just above.
            Me.Rep.ReportDataSources = "db"
            Me.Rep.Visible = True
            Me.Rep.ReportResourceString = Nothing
            If LoadRep_2(newRep, reportname, VarLisT, False, CInt(IsArabic())) Then
                Me.Rep.ReportFile = reportname
                Me.Rep.Report = newRep
                ' Date1 always receives the date as typed, even when the caption shows Hijri
                ' dates.
                Me.Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)
                Me.Rep.Report.Show()
            End If
        Catch ex As Exception
            ' Errors are only written to the log, so the page just shows no report.
            AddToLog(Me.formname & ":" & ex.Message, 0)
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Users without the "Open" right for this form are redirected, and the rest of the load is
        ' skipped.
        If Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "Open") Then
            Me.RaiseError(BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Response.Redirect(GlobalModule.DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        If Not Page.IsPostBack Then
            ViewState("SqlQry") = txtSQL.Text
        End If

    End Sub

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        getdata()
    End Sub


End Class
