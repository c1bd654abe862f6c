Imports AjaxControlToolkit
Imports System.Data.SqlClient
Imports System.Management
Imports System.Web.UI.WebControls

''' <summary>
''' Page that filters the SQL held in txtSQL by a date range and optional employee criteria, then
''' shows the rows through the Rep420 report.
''' </summary>
Public Class RepEmpVac
    Inherits BasForm
    Dim formname As String = "RepEmpVac"

    ''' <summary>
    ''' Cri holds the condition text built by BuildCriteria; it is reset on each call, placed after
    ''' Where, and also passed to the report as the Cri parameter.
    ''' </summary>
    Dim Cri As String
    Dim BaseSQL As String
    ''' <summary>
    ''' Holds caption names and values for LoadRep_2; getdata gives it fresh lists before
    ''' BuildCriteria adds to them, so BuildCriteria must not run on its own first.
    ''' </summary>
    Public VarLisT As GenTypes.TVarRec

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The base query is read from txtSQL at Init, so each getdata starts from this text rather
        ' than from a string already extended with Where.
        BaseSQL = txtSQL.Text
    End Sub

    Sub BuildCriteria()
        Cri = ""
        ' These converted strings feed only the caption when Setupdata.UseHijri is set; the SQL
        ' filter below converts the raw input with DateToInt instead.
        Dim DateFrom As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim DateTo As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        VarLisT.NameLisT.Add("Def")
        ' Caption stored under the name Def, for example Date Range (from) - (to); IIf evaluates
        ' both branches, so both conversions above always run.
        Dim varstr As String = BiStr("خلال فتره ", "Date Range") + " (" + _
                               IIf(Setupdata.UseHijri, DateFrom, Date_From_TO1.DateFrom) + ") - (" + _
                               IIf(Setupdata.UseHijri, DateTo, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(varstr)

        ' The nDate filter applies only when both dates are filled; if either is empty, no date
        ' condition is added.
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            Cri = "( [nDate] Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & _
                  Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"
        End If

        Dim Str As String
        ' Each checked option hands one condition to Add with Cri; Val turns the entered text into
        ' a number, so Val("5") gives [Firms].[Firm_id] =5 and non-numeric text gives 0.
        If Search_CRI1.Ch_Firm_ID Then
            Str = "[Firms].[Firm_id] =" & Val(Search_CRI1.Firm_ID)
            Add(Str, Cri)
        End If

        If Search_CRI1.Ch_Group_ID Then
            Str = "[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID)
            Add(Str, Cri)
        End If

        If Search_CRI1.Ch_dur_ID Then
            Str = "[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id)
            Add(Str, Cri)
        End If

        If Search_CRI1.Ch_nationalID Then
            Str = "[Employees].[National_id] =" & Val(Search_CRI1.national_ID)
            Add(Str, Cri)
        End If

        If Search_CRI1.Ch_EmpId Then
            ' The employee range includes both ends, as SQL Between does.
            Str = "Employees.Emp_id" & " Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To)
            Add(Str, Cri)
        End If

    End Sub

    Public Sub getdata()
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        Dim sqlcomm As String = BaseSQL
        BuildCriteria()

        ' With no criteria, the base query runs without a Where clause.
        If Cri <> "" Then
            sqlcomm = sqlcomm & " Where " & Cri
        End If

        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sqlcomm
        db.DataBind()

        ' Any failure while loading or showing the report is only logged with the form name and is
        ' not shown to the user.
        Try
            Dim MasterReportFileName As String = "Rep420"
            Dim MasterReport As New FastReport.Report
            Me.Rep.ReportDataSources = "db"

            Rep.Visible = True
            Rep.ReportResourceString = Nothing

            ' The report is attached, given its parameters and shown only when LoadRep_2 returns
            ' True.
            If LoadRep_2(MasterReport, MasterReportFileName, VarLisT, False, IsArabic()) Then
                Rep.ReportFile = MasterReportFileName
                Rep.Report = MasterReport
                Rep.Report.SetParameterValue("Cri", Cri)
                Rep.Report.SetParameterValue("Date1", Date_From_TO1.DateFrom)
                Rep.Report.SetParameterValue("Date2", Date_From_TO1.DateTo)
                Rep.Report.Show()
            End If

        Catch e As Exception
            AddToLog(formname & ":" & e.Message, 0)
        End Try
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Users without the Open permission for this form are redirected to DefaultPage.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not Page.IsPostBack Then
        End If
    End Sub

    ''' <summary>
    ''' The report is built only on this click and never on the first load.
    ''' </summary>
    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        getdata()
    End Sub
End Class
