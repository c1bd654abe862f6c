''' <summary>
''' Shows FastReport layout Rep429 of Emp_ACTrans rows when OK is clicked. Page_Init captures the
''' base query from txtSQL, and getdata resets the caption lists, appends the WHERE text from
''' BuildCriteria and an ORDER BY, binds the db data source and shows the report with the date range
''' as parameters. BuildCriteria writes the date range into the text as integers and every other
''' filter as a named parameter on db.SelectParameters, so placeholders and parameters are created
''' together.
''' </summary>
Public Class RepBrowseACTrans
    Inherits BasForm
    Dim formname As String = "RepBrowseACTrans"
    Public VarLisT As TVarRec
    Dim Cri As String
    ''' <summary>
    ''' Set in Page_Init on each request, before any click handler reads it.
    ''' </summary>
    Dim baseSQL As String
    ''' <summary>
    ''' Expects VarLisT's lists to exist already; getdata creates them first.
    ''' </summary>
    Public Sub BuildCriteria()
        Cri = ""
        Dim S As String
        Dim strd1 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim strd2 As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        VarLisT.NameLisT.Add("Def")
        S = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, strd1, Date_From_TO1.DateFrom) _
                      + ") - (" + IIf(Setupdata.UseHijri, strd2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(S)


        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            ' Filters on both dates only when both are filled in; Between includes transactions on
            ' both end days.
            Cri = "( Trans_Date Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"
        End If

        ' Clearing first keeps parameter names from being added twice across calls.
        db.SelectParameters.Clear()
        Dim Cr As String
        If Search_CRI1.Ch_Firm_ID Then
            ' Each @name placeholder needs a parameter of the same name, added here as Int64.
            Cr = "[Employees].[Firm_id] = @Firm_id"
            db.SelectParameters.Add("Firm_id", TypeCode.Int64, Search_CRI1.Firm_ID)
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Cr = "[Employees].[Group_id] = @Group_id"
            db.SelectParameters.Add("Group_id", TypeCode.Int64, Search_CRI1.Group_ID)
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Cr = "[Employees].[Dur_id] = @Dur_id"
            db.SelectParameters.Add("Dur_id", TypeCode.Int64, Search_CRI1.Duration_Id)
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            Cr = "[Employees].[National_id] = @National_id"
            db.SelectParameters.Add("National_id", TypeCode.Int64, Search_CRI1.national_ID)
            Add(Cr, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            Cr = "Emp_ACTrans.Emp_id Between @EmpId_From And @EmpId_To"
            db.SelectParameters.Add("EmpId_From", TypeCode.Int64, Search_CRI1.EmpId_From)
            db.SelectParameters.Add("EmpId_To", TypeCode.Int64, Search_CRI1.EmpId_To)
            Add(Cr, Cri)
        End If
    End Sub
    Sub getdata()

        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        Dim sql As String = baseSQL
        BuildCriteria()
        ' With no dates and no filters, Cri stays empty and no WHERE clause is appended.
        If Not Cri = "" Then
            sql += " Where " + Cri
        End If
        ' Groups rows by employee and orders each employee's transactions by time.
        sql += " Order By Employees.Emp_id, Emp_ACTrans.TransTime "

        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sql
        db.DataBind()

        Try
            Dim RepName As String = "Rep429"
            Dim R As New FastReport.Report
            ' The report draws its data from the data source control named "db".
            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            If LoadRep_2(R, RepName, VarLisT, False, IsArabic) Then
                Rep.ReportFile = RepName
                Rep.Report = R
                ' Date1 and Date2 receive the raw entered text, not the integer form used in the
                ' query.
                Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)
                Rep.Report.SetParameterValue("Date2", Date_From_TO1.DateTo)
                Rep.Report.Show()

            End If
        Catch ex As Exception
            ' Failures are logged and swallowed; the page simply shows no report.
            AddToLog(formname + ":" + ex.Message, 0)
        End Try
    End Sub
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Users without "Open" permission are redirected to DefaultPage before anything else runs.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not Page.IsPostBack Then

        End If
    End Sub

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        getdata()
    End Sub
End Class
