Imports T11boss, T11_AdoDB, GenTypes
Imports System.Data
Imports System.Data.OleDb
Imports norvenia.T11_Schema

''' <summary>
''' Builds and shows a filtered employee-transaction report on a web page. On Init the report query
''' is taken from txtSQL. The preview button then checks the filter controls with CheckFilter, turns
''' them into a criteria string and caption list with BuildCriteria, and appends that string to the
''' query as a where clause. The result is registered as data source "db1" in a FastReport report
''' loaded as "Rep416", which is prepared and shown in the Rep viewer. Page_Load first turns away
''' users who lack the "Open" right for this form.
''' </summary>
Public Class Control_system_416
    Inherits BasForm
    ''' <summary>
    ''' Used as the key for permission checks and as the prefix for log entries.
    ''' </summary>
    Dim formname As String = "Rep_Control_system"
    Dim DBconnection As SqlClient.SqlConnection
    Private ReportSQL As String

    Protected Sub Control_system_416_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The report query is the one declared with the page; posted values are applied only after Init.
        ReportSQL = txtSQL.Text
    End Sub

    ''' <summary>
    ''' Cri is rebuilt from scratch, so any value passed in is discarded, and VarLisT receives the
    ''' report caption entries.
    ''' </summary>
    Public Sub BuildCriteria(ByRef Cri As String, ByRef VarLisT As TVarRec)

        Cri = " "
        ' Both bounds go through DateToInt, so transaction dates are compared as integers, with
        ' both ends included by Between.
        Cri = "( Emp_Trans.Trans_date Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"
        AddTo("(Employees.Admin=0)", Cri, True)

        Dim Def As String
        Dim date1 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim date2 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        ' The name "Def" and its caption text are added as a pair, the name first and then the
        ' value.
        VarLisT.NameLisT.Add("Def")

        ' With UseHijri the caption shows the converted dates; otherwise it shows the raw text
        ' from the date control.
        Def = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, date1, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, date2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(Def)
        Dim strCri As String
        ' Each checked filter adds one more condition through Add. Val takes the leading digits of
        ' the entered text, so "12abc" gives 12 and non-numeric text gives 0.
        If Search_CRI1.Ch_Firm_ID Then
            strCri = "[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID)
            Add(strCri, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            strCri = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID)
            Add(strCri, Cri)
        End If

        If Search_CRI1.Ch_dur_ID Then
            strCri = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id)
            Add(strCri, Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            strCri = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID)
            Add(strCri, Cri)
        End If


        If Search_CRI1.Ch_EmpId Then
            ' For example, From "5" and To "20" give "Emp_Trans.Emp_id Between 5 And 20".
            strCri = "Emp_Trans.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To)
            Add(strCri, Cri)
        End If
        If Search_CRI1.Ch_Religion Then
            strCri = "Employees.Religion= " & Val(Search_CRI1.Religion_ID)
            Add(strCri, Cri)
        End If
        If Search_CRI1.Ch_Job Then
            strCri = "Employees.Job_id = " & Val(Search_CRI1.Job_ID)
            Add(strCri, Cri)
        End If


    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A user without the "Open" right gets an error message and is redirected to the default
        ' page.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else

            If Not Page.IsPostBack Then

            End If
        End If

    End Sub


    ''' <summary>
    ''' Every check runs even after an earlier one fails, so the result is False if any check failed
    ''' and lblStatus keeps the message of the last failing check.
    ''' </summary>
    Function CheckFilter() As Boolean
        CheckFilter = True

        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            lblStatus.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Group_ID And (IsEmpty(Search_CRI1.Group_ID)) Then
            lblStatus.Text = BiMsg("مجموعة الموظفين غير صحيحة.", "Incorrect employee group.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_dur_ID And (IsEmpty(Search_CRI1.Duration_Id)) Then
            lblStatus.Text = BiMsg("مجموعة أوقات العمل غير صحيحة.", "Incorrect schedule.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_EmpId And (IsEmpty(Search_CRI1.EmpId_From) Or IsEmpty(Search_CRI1.EmpId_To)) Then
            lblStatus.Text = BiMsg("مجال أرقام الموظفين غير صحيحة.", "Incorrect employee numbers range.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_nationalID And (IsEmpty(Search_CRI1.national_ID)) Then
            lblStatus.Text = BiMsg("الجنسية غير صحيحة.", "Incorrect nationallty.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Religion And (IsEmpty(Search_CRI1.Religion_ID)) Then
            lblStatus.Text = BiMsg("الديانة غير صحيحة.", "Incorrect religion.")
            CheckFilter = False
        End If

        If Search_CRI1.Ch_Job And (IsEmpty(Search_CRI1.Job_ID)) Then
            lblStatus.Text = BiMsg("الوظيفة غير صحيحة.", "Incorrect job.")
            CheckFilter = False
        End If

    End Function


    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrev.Click

        If Not CheckFilter() Then Exit Sub

        Dim orderby As String, repfilename As String, Cri As String
        Dim VarLisT As TVarRec
        Dim rep2 As FastReport.Report
        Dim ok As Boolean
        Dim MyTable As DataTable
        Dim SQLstring As String
        Dim MSG As String
        Dim SQL As String
        orderby = ""

        SQL = ReportSQL

        ' Both lists are created here because BuildCriteria adds to them without creating them.
        Cri = "" : VarLisT = New TVarRec : VarLisT.NameLisT = New List(Of String) : VarLisT.VarLisT = New List(Of String)
        BuildCriteria(Cri, VarLisT)
        ' This is applied to the base query before the where clause is appended.
        FillTimeandDateParameters(SQL)

        ' For employee logins, SetEmpCRI adds its own condition to Cri.
        If GlobalModule.EmployeeLogin Then SetEmpCRI(Cri, "Emp_Days")
        SQLstring = SQL
        ' BuildCriteria always starts Cri with the date range, so the where clause is added.
        Cri = IIf(Cri = "", "", " where " & Cri)
        orderby = IIf(orderby = "", "", " Order by  " & orderby)
        SQLstring &= Cri & orderby

        ' The query runs before the Try, so a failure here is not caught by the handler below.
        MyTable = FillDatasetOneTable(Nothing, SQLstring, "db1").Tables(0)

        Try
            repfilename = "Rep416"
            rep2 = New FastReport.Report


            ' The viewer is cleared first, so a failed load does not leave the previous report on
            ' screen.
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            Rep.Report = Nothing

            ok = LoadRep_2(rep2, repfilename, VarLisT, False, IsArabic)

            If ok Then

                ' The table is registered under "db1", the same name given to the query result.
                rep2.RegisterData(MyTable, "db1")
                Rep.ReportFile = repfilename
                Rep.Report = rep2
                ok = Rep.Report.Prepare
                If ok Then Rep.Report.ShowPrepared()

            End If
            ' A false result from either loading or preparing ends here with the status message.
            If Not ok Then lblStatus.Text = BiMsg("تعذر إعداد التقرير.", "Unable to prepare the report.")


            If DBconnection IsNot Nothing Then DBconnection.Close()

        Catch ex As Exception
            ' Exceptions are logged with the form name and reported with the same message as a
            ' failed preparation.
            AddToLog(formname & ":" & ex.Message, 0)
            lblStatus.Text = BiMsg("تعذر إعداد التقرير.", "Unable to prepare the report.")
        End Try
    End Sub

End Class
