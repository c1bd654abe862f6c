Imports AjaxControlToolkit
Imports System.Data.SqlClient
Imports System.Management
Imports System.Web.UI.WebControls

''' <summary>
''' Page listing employee transaction rows from the txtSQL query that match fixed conditions,
''' optionally limited by date, shown through report Rep424.
''' </summary>
Public Class RepIncorrectTrans
    Inherits BasForm
    Dim formname As String = "RepIncorrectTrans"


    Dim Cri As String
    Dim BaseSQL As String
    Public VarLisT As GenTypes.TVarRec

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        BaseSQL = txtSQL.Text
    End Sub

    ''' <summary>
    ''' The two fixed conditions are always added first, so results keep only rows with Posted = 0
    ''' where Check_in differs from Check_out, and only employees whose Admin is 0.
    ''' </summary>
    Sub BuildCriteria()
        Cri = ""
        Dim DateFrom As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateFrom))))
        Dim DateTo As String = DateToString(ConvertDate(DateToInt(StrToDate(Date_From_TO1.DateTo))))

        VarLisT.NameLisT.Add("Def")
        Dim varstr As String = BiStr("خلال فتره ", "Date Range") + " (" + _
                               IIf(Setupdata.UseHijri, DateFrom, Date_From_TO1.DateFrom) + ") - (" + _
                               IIf(Setupdata.UseHijri, DateTo, Date_From_TO1.DateTo) + ")"
        VarLisT.VarLisT.Add(varstr)

        Add(" (Emp_Trans.Posted=0) And (Check_in<>Check_out) ", Cri)
        Add(" (Employees.Admin=0) ", Cri)

        ' The Trans_Date filter is added only when both ends of the range are filled.
        If Not IsEmpty(Date_From_TO1.DateFrom) And Not IsEmpty(Date_From_TO1.DateTo) Then
            Add("( [Trans_Date] Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & _
                  Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")", Cri)
        End If
    End Sub

    Public Sub getdata()
        ' Fresh lists are created on each run because BuildCriteria adds the Def caption to them,
        ' so they must exist before it is called.
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        Dim sqlcomm As String = BaseSQL
        BuildCriteria()
        If Cri <> "" Then
            sqlcomm = sqlcomm & " Where " & Cri
        End If
        ' Order By is appended after any Where, sorting by employee, then Dur_id, date and
        ' Trans_id, so each employee's transactions come in sequence.
        sqlcomm = sqlcomm & " Order By Emp_Trans.Emp_id,Emp_Trans.Dur_id,Emp_Trans.Trans_Date,Emp_Trans.Trans_id "
        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sqlcomm
        db.DataBind()

        Try
            Dim MasterReportFileName As String = "Rep424"
            Dim MasterReport As New FastReport.Report
            Me.Rep.ReportDataSources = "db"

            Rep.Visible = True
            Rep.ReportResourceString = Nothing

            If LoadRep_2(MasterReport, MasterReportFileName, VarLisT, False, IsArabic()) Then
                Rep.ReportFile = MasterReportFileName
                Rep.Report = MasterReport
                ' The raw date inputs go to the report as Date1 and Date2; unlike the vacation
                ' report, Cri is not passed as a parameter.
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
    ''' The report is built only when the OK button is clicked.
    ''' </summary>
    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnok.Click
        getdata()
    End Sub

End Class
