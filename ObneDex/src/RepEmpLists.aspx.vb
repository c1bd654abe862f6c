Imports T11
Imports T11.Arabic
Public Class RepEmpLists
    Inherits BasForm

    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Search_CRI1 As Global.ObneDex.Search_CRI
    Protected WithEvents btnOk As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtSQL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents db As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Rep As Global.FastReport.Web.WebReport

    ''' <summary>
    ''' Used as the permission key in Page_Load and as the log prefix in getdata.
    ''' </summary>
    Dim formname As String = ("RepSetupLists")
    Dim Cri As String
    Dim baseSQL As String


    Public Sub BuildCriteria()

        Cri = ""
        ' Each filter depends only on its checkbox. Val turns an empty or non-numeric value into
        ' 0, so a checked empty firm gives "[Firms].[Firm_id] =0".
        If Search_CRI1.Ch_Firm_ID Then
            Add("[Firms].[Firm_id] =" & Val(Search_CRI1.Firm_ID), Cri)
        End If
        If Search_CRI1.Ch_Group_ID Then
            Add("[Employees].[Group_id] =" & Val(Search_CRI1.Group_ID), Cri)
        End If
        If Search_CRI1.Ch_dur_ID Then
            Add("[Employees].[Dur_id] =" & Val(Search_CRI1.Duration_Id), Cri)
        End If
        If Search_CRI1.Ch_nationalID Then
            Add("[Employees].[National_id] =" & Val(Search_CRI1.national_ID), Cri)
        End If

        If Search_CRI1.Ch_EmpId Then
            ' Both bounds pass through Val: From "5" with To "" gives "Between 5 And 0".
            Add("Employees.Emp_id Between " & Val(Search_CRI1.EmpId_From) & " And " & Val(Search_CRI1.EmpId_To), Cri)
        End If

    End Sub

    Public Sub getdata()

        Dim SQl As String
        ' A local record with empty lists; no names or values are added to it before LoadRep_2
        ' receives it.
        Dim VarLisT As New TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)
        SQl = baseSQL
        BuildCriteria()
        ' With no filter chosen, baseSQL runs unchanged.
        If Cri <> "" Then
            SQl = SQl & " Where " & Cri
        End If
        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = SQl
        db.DataBind()
        Try
            'Declare a variable for report name
            Dim Rep1 As String = "Rep402"
            Dim Rep As New FastReport.Report
            Me.Rep.ReportDataSources = "db"
            Me.Rep.Visible = True
            Me.Rep.ReportResourceString = Nothing
            ' The report is attached and shown only when LoadRep_2 returns True.
            If LoadRep_2(Rep, Rep1, VarLisT, , IsArabic) Then
                Me.Rep.ReportFile = Rep1
                Me.Rep.Report = Rep
                ' The report receives the same condition text used in the query, or "" when no
                ' filter was chosen.
                Me.Rep.Report.SetParameterValue("Cri", Cri)
                Me.Rep.Report.Show()
            End If
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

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

    Private Sub txtSQL_Init(sender As Object, e As EventArgs) Handles txtSQL.Init
        ' The base query comes from the page markup; posted values are not used.
        baseSQL = txtSQL.Text
    End Sub


End Class
