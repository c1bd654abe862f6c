''' <summary>
''' Shows report Rep401 over the query held in txtSQL, with no filters and an empty variable list,
''' when the page first loads. getdata binds db to that text and loads the report into a new
''' FastReport.Report before handing it to Rep. Page_Load checks the Open right first and redirects
''' users without it to DefaultPage.
''' </summary>
Public Class Repschedules
    Inherits BasForm

    Dim formname As String = "Repschedules"
    Sub getdata()

        Dim sql As String
        ' A fresh TVarRec with empty lists is passed, so the report gets no label entries.
        Dim VarLisT As TVarRec
        VarLisT = New TVarRec
        VarLisT.NameLisT = New List(Of String)
        VarLisT.VarLisT = New List(Of String)

        sql = txtSQL.Text

        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sql
        db.DataBind()

        Try
            Dim repname As String
            repname = "Rep401"
            Dim v2 As New FastReport.Report

            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            If LoadRep_2(v2, repname, VarLisT, False, IsArabic) Then
                Rep.ReportFile = repname
                Rep.Report = v2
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
        db.ConnectionString = GetConnectionStr()
        If Not Page.IsPostBack Then
            getdata()
        End If
    End Sub
End Class
