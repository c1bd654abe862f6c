' Builds a filtered query over employee transactions and renders the result as FastReport report
' Rep413. Page_Init copies the base SQL from txtSQL before anything else runs. Each OK click calls
' getdata, which resets the report variable lists, lets BuildCriteria assemble the WHERE text and
' its named parameters on db, binds db and then loads the report with those variables and the two
' dates. Page_Load redirects users who lack the "Open" right on this form.
Imports System.Data.sqlClient
Public Class RepCompleteTrans
    Inherits BasForm
    Private formname As String = "RepCompleteTrans"
    Private Cri As String
    Private baseQuery As String

    Public VarLisT As GenTypes.TVarRec

    ''' <summary>
    ''' Expects getdata to have created both lists in VarLisT first, because it adds to them without
    ''' creating them.
    ''' </summary>
    Public Sub BuildCriteria()

        ' Cri is cleared on every call so that conditions from an earlier click are not carried
        ' into this query.
        Cri = ""
        Dim Ds As String
        Dim De As String
        ' Ds and De are the range ends passed through DateToInt, ConvertDate and DateToString;
        ' they appear in the caption only when Setupdata.UseHijri is set, and otherwise the picker
        ' text is shown as typed.
        Ds = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        De = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))
        ' NameLisT and VarLisT are parallel lists: the name "Def" and the caption string share an
        ' index, and LoadRep_2 receives them as a pair.
        VarLisT.NameLisT.Add("Def")
        Dim dStr As String = BiStr("خلال فتره ", "Date Range") +
           " (" + IIf(Setupdata.UseHijri, Ds, Date_From_TO1.DateFrom) + ") - (" +
           IIf(Setupdata.UseHijri, De, Date_From_TO1.DateTo) + ")"

        VarLisT.VarLisT.Add(dStr)

        ' The date condition is added only when both ends are filled, and Between makes it
        ' inclusive at both ends, comparing Trans_date with DateToInt values.
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            Cri = "( " + "[Emp_Trans].[Trans_date] Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " +
            Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"
        End If
        Dim str As String
        ' Each ticked option in Search_CRI1 adds one condition and its named parameter to db, and
        ' Add merges the condition into Cri.
        If Search_CRI1.Ch_Firm_ID Then
            str = "[Firms].[Firm_id] = @Firm_id"
            db.SelectParameters.Add("Firm_id", CStr(Search_CRI1.Firm_ID))
            Add(str, Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            str = "[Employees].[Group_id] = @Group_id"
            db.SelectParameters.Add("Group_id", CStr(Search_CRI1.Group_ID))
            Add(str, Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            str = "[Employees].[Dur_id] = @Dur_id"
            db.SelectParameters.Add("Dur_id", CStr(Search_CRI1.Duration_Id))
            Add(str, Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            str = "[Employees].[National_id] = @National_id"
            db.SelectParameters.Add("National_id", CStr(Search_CRI1.national_ID))
            Add(str, Cri)
        End If
        If Search_CRI1.Ch_EmpId Then
            ' Inclusive employee id range: with bounds 10 and 20, ids 10 and 20 both match.
            str = "Employees.Emp_id Between @EmpId_From And @EmpId_To"
            db.SelectParameters.Add("EmpId_From", CStr(Search_CRI1.EmpId_From))
            db.SelectParameters.Add("EmpId_To", CStr(Search_CRI1.EmpId_To))
            Add(str, Cri)
        End If
    End Sub

    Public Sub getdata()
        ' New lists on every run keep captions from earlier clicks out of the report.
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        BuildCriteria()
        Dim Str As String
        Str = baseQuery
        ' With no dates and no options ticked, Cri stays empty and baseQuery runs without a WHERE
        ' clause.
        If Cri <> "" Then Str = Str + " Where " + Cri

        db.ConnectionString = GetConnectionStr()

        db.SelectCommand = Str

        ' The query runs here, before the report is loaded, so the "db" data source already holds
        ' rows when the report reads it.
        db.DataBind()

        Dim Rep1 As FastReport.Report
        Dim repName As String

        Try
            repName = "Rep413"
            Rep1 = New FastReport.Report
            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            Dim LisT As GenTypes.TVarRec = Me.VarLisT
            ' The report is attached and shown only when LoadRep_2 returns True; otherwise the
            ' viewer is left without a report.
            If LoadRep_2(Rep1, repName, LisT, False, IsArabic) Then
                Rep.ReportFile = repName
                Rep.Report = Rep1
                ' Date1 and Date2 get the raw picker text, not the Hijri-converted strings used in
                ' the caption.
                Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)
                Rep.Report.SetParameterValue("Date2", Date_From_TO1.DateTo)

                Rep.Report.Show()
            End If
        Catch ex As Exception
            ' Errors are logged with the form name and not rethrown, so the user sees no report
            ' and no error.
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Read at Init so baseQuery is set before any click handler builds on it.
        baseQuery = txtSQL.Text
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
