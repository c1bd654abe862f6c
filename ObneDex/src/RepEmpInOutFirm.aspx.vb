Imports T11
Imports T11.Arabic
Imports T11.Boxes

''' <summary>
''' Each report request flows from btnOk_Click to getdata, which resets VarLisT, has BuildCriteria
''' fill Cri, S and VarLisT, then binds db and loads report Rep408.
''' </summary>
Public Class RepEmpInOutFirm
    Inherits BasForm

    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Date_From_TO1 As Global.ObneDex.Date_From_TO
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFromTime As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtToTime As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Search_CRI1 As Global.ObneDex.Search_CRI
    Protected WithEvents btnOk As Global.System.Web.UI.WebControls.Button
    Protected WithEvents rblInOut As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents db As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents txtSQL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Rep As Global.FastReport.Web.WebReport

    Dim formname As String = ("RepEmpInOutFirm")
    Dim Cri, S As String
    ''' <summary>
    ''' Assigned from the markup text of txtSQL in txtSQL_Init on every request, before any click
    ''' handler reads it in getdata.
    ''' </summary>
    Dim baseSQL As String

    ''' <summary>
    ''' BuildCriteria adds to its lists without creating them, so getdata must assign fresh NameLisT
    ''' and VarLisT lists first.
    ''' </summary>
    Public VarLisT As TVarRec

    Public Sub BuildCriteria()
        Dim D1, D2 As String
        Cri = ""

        ' S selects In or NOT In for the date subquery. Index 1 gives "(Emp_id NOT In (Select
        ' ...))": employees with no Emp_Trans row in the range. Index 0, or no selection, keeps
        ' "In".
        If rblInOut.SelectedIndex = 0 Then
            S = " "
        ElseIf rblInOut.SelectedIndex = 1 Then
            S = " NOT "
        Else
            S = " "
        End If

        ' D1 and D2 are used only for the range caption when Setupdata.UseHijri is set; otherwise
        ' the caption shows the entered strings.
        D1 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        D2 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        Dim RangeText As String
        ' Names and values are added in matching order, so "Def" pairs with RangeText at the same
        ' index.
        VarLisT.NameLisT.Add("Def")
        RangeText = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, D1, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, D2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(RangeText)
        ' Without both dates no date condition is built, so the In/Out choice then does not affect
        ' the rows.
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then

            ' Both ends are inclusive and compared as the integers produced by DateToInt.
            Cri = "(Emp_id" + S + "In (Select Emp_id From Emp_Trans Where (Trans_date >=" & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " ) And (Trans_date <= " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")))"

        End If
        If Search_CRI1.Ch_Firm_ID And Not T11.IsEmpty(Search_CRI1.Firm_ID) Then
            ' Add is relied on to fold each condition into Cri, since getdata only reads Cri
            ' afterwards.
            Add("[Employees].[Firm_id] =" & Val(Search_CRI1.Firm_ID), Cri)
        End If

        If Search_CRI1.Ch_Group_ID And Not T11.IsEmpty(Search_CRI1.Group_ID) Then
            Add("[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID), Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id), Cri)
        End If
        If Search_CRI1.Ch_nationalID And Not T11.IsEmpty(Search_CRI1.national_ID) Then
            Add("[Employees].[National_id] =" & Val(Search_CRI1.national_ID), Cri)
        End If

        ' A From value that does not parse as Long adds no filter. If only To fails, the range is
        ' open-ended: From "10" with To "" gives "Employees.Emp_id >= 10".
        If Search_CRI1.Ch_EmpId And Not T11.IsEmpty(Search_CRI1.EmpId_From) Then
            Dim EmpFrom, EmpTo As Long
            If Long.TryParse(Search_CRI1.EmpId_From, EmpFrom) Then
                If Long.TryParse(Search_CRI1.EmpId_To, EmpTo) Then
                    Add("Employees.Emp_id Between " & EmpFrom & " And " & EmpTo, Cri)
                Else
                    Add("Employees.Emp_id >= " & EmpFrom, Cri)
                End If
            End If
        End If

    End Sub

    Public Sub getdata()
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        ' baseSQL is followed directly by " Where " and Cri, so it must be a query that can take a
        ' WHERE clause at its end.
        Dim SQl As String = baseSQL
        BuildCriteria()
        If Cri <> "" Then
            SQl = SQl & " Where " & Cri
        End If
        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = SQl
        ' The data source is configured before the report, whose data source is named "db", is
        ' loaded.
        db.DataBind()
        Try
            'Declare a variable for report name
            Dim Rep1 As String = "Rep408"
            Dim Rep As New FastReport.Report
            Me.Rep.ReportDataSources = "db"
            Me.Rep.Visible = True
            Me.Rep.ReportResourceString = Nothing
            ' The report is attached to the web control and shown only when LoadRep_2 returns
            ' True; otherwise nothing is displayed.
            If LoadRep_2(Rep, Rep1, VarLisT, , IsArabic) Then
                Me.Rep.ReportFile = Rep1
                Me.Rep.Report = Rep
                ' Selections other than 0 or 1 leave RepTitle as loaded.
                If rblInOut.SelectedIndex = 0 Then Me.Rep.Report.SetParameterValue("RepTitle", BiMsg("الموظفين داخل المنشأة", "Emps. Inside firm"))
                If rblInOut.SelectedIndex = 1 Then Me.Rep.Report.SetParameterValue("RepTitle", BiMsg("الموظفين خارج المنشأة", "Emps. outside firm"))
                Me.Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)

                ' The time boxes only feed report parameters and take no part in the SQL filter.
                Me.Rep.Report.SetParameterValue("FromTime", txtFromTime.Text)
                Me.Rep.Report.SetParameterValue("ToTime", TxtToTime.Text)


                Me.Rep.Report.Show()
            End If
        Catch ex As Exception
            ' Failures while loading or showing the report are only logged, with formname as
            ' prefix.
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' formname is the key checked for the "Open" permission; without it the user is redirected
        ' to DefaultPage.
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            If Not Page.IsPostBack Then
            End If
        End If
    End Sub


    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        getdata()
    End Sub

    Protected Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles txtSQL.TextChanged

    End Sub

    Private Sub txtSQL_Init(sender As Object, e As EventArgs) Handles txtSQL.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub
End Class
