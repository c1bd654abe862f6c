' Builds and shows a lateness report from the page's SQL text. The Init handler stores txtSQL's
' text as baseSql before any click. The OK button runs getdata, which resets the caption lists,
' calls BuildCriteria to fill Cri and the date-range caption, and appends Cri as a WHERE clause.
' It then binds the db source and loads the Rep405 FastReport layout into the Rep viewer.
' Page_Load sends users without the "Open" right for this form to the default page.
Partial Public Class RepLate
    Inherits BasForm
    ''' <summary>
    ''' formname is both the permission key checked in Page_Load and the prefix of logged errors.
    ''' </summary>
    Dim formname As String = "RepLate"
    Dim Cri As String
    Dim baseSql As String
    Public VarLisT As GenTypes.TVarRec

    Public Sub BuildCriteria()
        Dim S As String
        Dim d1 As String
        Dim d2 As String


        Cri = ""
        ' d1 and d2 pass the entered dates through their integer form and ConvertDate; they
        ' replace the raw text in the caption only when Setupdata.UseHijri is set.
        d1 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        d2 = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        ' NameLisT and VarLisT are filled in pairs, so "Def" names the caption added next; getdata
        ' must create both lists before this runs.
        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, d1, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, d2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(S)

        ' Period Data
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            ' The date range is assigned directly as the first condition; if either bound is
            ' empty, Cri stays "" and the report is not limited by date.
            Cri = "( [Emp_days].[nDate] Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"
        End If
        ' These three conditions are passed whatever the search fields hold: days with lateness
        ' and some duty time, for employees whose Admin flag is 0.
        T11_AdoDB.Add("Emp_days.Total_late > 0", Cri)
        T11_AdoDB.Add("Emp_days.Total_duty > 0", Cri)
        T11_AdoDB.Add("Employees.Admin= 0", Cri)
        ' firm ID.
        If Search_CRI1.Ch_Firm_ID And Not IsEmpty(Search_CRI1.Firm_ID) Then
            ' Val turns the entered text into a number, and the invariant culture keeps a period
            ' as the decimal separator, so text that is not a number becomes 0.
            T11_AdoDB.Add("[Firms].[Firm_id] =" + Val(Search_CRI1.Firm_ID).ToString(System.Globalization.CultureInfo.InvariantCulture), Cri)
        End If
        ' Group ID.
        If Search_CRI1.Ch_Group_ID And Not IsEmpty(Search_CRI1.Group_ID) Then
            T11_AdoDB.Add("[Employees].[Group_id] =" + Val(Search_CRI1.Group_ID).ToString(System.Globalization.CultureInfo.InvariantCulture), Cri)
        End If
        'Duration_Id
        If Search_CRI1.Ch_dur_ID Then
            ' The duration filter depends only on its check box, not on whether Duration_Id is
            ' empty.
            T11_AdoDB.Add("[Employees].[Dur_id] =" + Val(Search_CRI1.Duration_Id).ToString(System.Globalization.CultureInfo.InvariantCulture), Cri)
        End If
        ' national_ID
        If Search_CRI1.Ch_nationalID And Not IsEmpty(Search_CRI1.national_ID) Then
            T11_AdoDB.Add("[Employees].[National_id] =" + Val(Search_CRI1.national_ID).ToString(System.Globalization.CultureInfo.InvariantCulture), Cri)
        End If
        'EmpId
        If Search_CRI1.Ch_EmpId And Not IsEmpty(Search_CRI1.EmpId_From) Then
            ' Only EmpId_From is tested for empty; an empty EmpId_To becomes 0 through Val, so
            ' From 5 gives "Between 5 And 0".
            T11_AdoDB.Add("Emp_Days.Emp_id Between " + Val(Search_CRI1.EmpId_From).ToString(System.Globalization.CultureInfo.InvariantCulture) + " And " + Val(Search_CRI1.EmpId_To).ToString(System.Globalization.CultureInfo.InvariantCulture), Cri)
        End If
    End Sub
    Public Sub getdata()
        Dim sqlS As String = baseSql


        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)

        BuildCriteria()
        If Cri <> "" Then
            ' The criteria open their own WHERE, so baseSql has to end where a WHERE clause can
            ' follow.
            sqlS += " Where " + Cri
        End If

        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sqlS

        db.DataBind()

        Try
            Dim FName As String = "Rep405"
            Dim report1 As New FastReport.Report()
            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing

            ' The viewer gets the report only when LoadRep_2 returns True.
            If LoadRep_2(report1, FName, VarLisT, False, IsArabic) Then
                Rep.ReportFile = FName
                Rep.Report = report1
                Rep.Report.Show()
            End If
        Catch ex As Exception
            ' Failures while loading or showing the report are logged with the form name, and the
            ' page still renders.
            AddToLog(formname + ":" + ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Init runs before Load and the click handler, so baseSql is set before getdata reads it.
    ''' </summary>
    Private Sub LoadBaseQuery(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        baseSql = txtSQL.Text
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        If Not Page.IsPostBack Then
        End If
    End Sub

    Protected Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        getdata()
    End Sub
End Class
