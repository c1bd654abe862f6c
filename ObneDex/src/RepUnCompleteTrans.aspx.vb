Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class RepUnCompleteTrans
    Inherits BasForm

    Dim formname As String = "RepUnCompleteTrans"
    Dim DBconnection As SqlConnection
    Dim Cri As String
    Dim SqlText As String
    Public VarLisT As TVarRec

    ''' <summary>
    ''' The base select comes from txtSQL on each request; getdata adds the Where clause to this
    ''' copy.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        SqlText = txtSQL.Text
    End Sub

    ''' <summary>
    ''' Composes Cri and the matching db select parameters from the date range and the Search_CRI1
    ''' choices, and adds the date-range label to VarLisT; getdata must create the VarLisT lists
    ''' before calling this.
    ''' </summary>
    Public Sub BuildCriteria()
        Cri = ""
        Dim Str As String

        Dim d1 As String = ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))).DateToString
        Dim d2 As String = ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))).DateToString


        VarLisT.NameLisT.Add("Def")
        ' The label uses the Hijri dates d1 and d2 when Setupdata.UseHijri is set, and the typed
        ' dates otherwise.
        Str = BiStr("خلال فتره ", "Date Range") + " (" + IIf(Setupdata.UseHijri, d1, Date_From_TO1.DateFrom) + ") - (" + IIf(Setupdata.UseHijri, d2, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(Str)


        ' If either date is empty no date filter is set; otherwise Emp_Trans.Trans_date is matched
        ' against the integer forms from DateToInt, with both ends included by Between.
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            Cri = "( [Emp_Trans].[Trans_date] Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) + ")"
        End If
        ' Each chosen filter adds an @name placeholder through Add and a select parameter of the
        ' same name; the names must match for the value to reach the query.
        If Search_CRI1.Ch_Firm_ID Then
            Add("[Firms].[Firm_id] = @Firm_ID", Cri)
            db.SelectParameters.Add("Firm_ID", Search_CRI1.Firm_ID)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Add("[Employees].[Group_id] = @Group_ID", Cri)
            db.SelectParameters.Add("Group_ID", Search_CRI1.Group_ID)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] = @Dur_ID", Cri)
            db.SelectParameters.Add("Dur_ID", Search_CRI1.Duration_Id)
        End If
        If Search_CRI1.Ch_nationalID Then
            Add("[Employees].[National_id] = @National_ID", Cri)
            db.SelectParameters.Add("National_ID", Search_CRI1.national_ID)
        End If
        If Search_CRI1.Ch_EmpId Then
            Add("Employees.Emp_id Between @EmpId_From And @EmpId_To", Cri)
            db.SelectParameters.Add("EmpId_From", Search_CRI1.EmpId_From)
            db.SelectParameters.Add("EmpId_To", Search_CRI1.EmpId_To)
        End If

    End Sub
    Sub getdata()
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        ' No fixed conditions are added here, so with no dates and no filters chosen Cri stays
        ' empty and the base query runs without a Where clause.
        BuildCriteria()


        Dim sql As String
        sql = SqlText
        If Cri <> "" Then
            sql = sql & " Where " & Cri
        End If

        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sql
        db.DataBind()

        ' Only report loading is guarded: a failure is logged under the form name, while errors
        ' from the query binding above are not caught here.
        Try
            Dim repname As String
            repname = "Rep403"
            Dim v2 As New FastReport.Report

            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            If LoadRep_2(v2, repname, VarLisT, False, IsArabic) Then
                Rep.ReportFile = repname
                Rep.Report = v2
                ' Date1 and Date2 receive the dates as typed, not the Hijri forms used in the
                ' label.
                Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)
                Rep.Report.SetParameterValue("Date2", Date_From_TO1.DateTo)
                Rep.Report.Show()
            End If
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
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
