' Shows every row of the Firms table as report Rep400 when the page first loads, passing the
' report empty variable lists. Access is checked on each load under the key stored in formname.
Imports System.Data.sqlClient
Imports System.Data.SqlTypes

Public Class RepDepartments
    Inherits BasForm
    ''' <summary>
    ''' This key, not the class name, is what the permission check and the log entries use.
    ''' </summary>
    Private formname As String = "RepDep_Tree"

    Public Sub getdata()
        Dim VarLisT As GenTypes.TVarRec
        VarLisT = New GenTypes.TVarRec
        ' Both lists stay empty, so Rep400 receives no caption variables.
        VarLisT.NameLisT = New List(Of String)

        VarLisT.VarLisT = New List(Of String)

        Dim Str As String
        Str = "SELECT * FROM Firms"

        db.ConnectionString = GetConnectionStr()

        ' Fixed query with no filter, so every firm is returned.
        db.SelectCommand = Str

        db.DataBind()

        Dim Rep1 As FastReport.Report
        Dim repName As String

        Try
            repName = "Rep400"
            Rep1 = New FastReport.Report
            Rep.ReportDataSources = "db"
            Rep.Visible = True
            Rep.ReportResourceString = Nothing
            Dim LisT As GenTypes.TVarRec = VarLisT
            If LoadRep_2(Rep1, repName, LisT, False, IsArabic) Then
                Rep.ReportFile = repName
                Rep.Report = Rep1

                Rep.Report.Show()
            End If
        Catch ex As Exception
            ' A failed report load is only logged under "RepDep_Tree".
            AddToLog(formname & ":" & ex.Message, 0)
        End Try

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not Page.IsPostBack Then

            ' Runs only on the first request; postbacks leave the report as it is.
            getdata()
        End If
    End Sub
End Class
