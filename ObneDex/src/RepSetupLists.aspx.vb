''' <summary>
''' Lists every item of each non-system list in report 400 when the page first loads. getdata binds
''' db to a fixed join of List_Names and Lists, then loads the report straight into Rep.Report and
''' shows it only after Prepare succeeds. Page_Load first checks the Open right and redirects users
''' without it to DefaultPage.
''' </summary>
Public Class RepSetupLists
    Inherits BasForm

    Dim formname As String = "RepSetupLists"
    Sub getdata()

        Dim sql As String
        ' Ordering by List_id then Item_id keeps each list's items together and in item order.
        sql = "SELECT " &
        "List_Names.List_id, " &
        "List_Names.Name_a As LName_a, " &
        "List_Names.Name_e As LName_e, " &
        "Lists.Item_id, " &
        "Lists.Name_a, " &
        "Lists.Name_e " &
        "FROM " &
        "List_Names INNER JOIN Lists ON List_Names.List_id = Lists.List_id " &
        "WHERE " &
        "List_Names.Is_System = 0 " &
        "Order By List_Names.List_id, Lists.Item_id;"


        db.ConnectionString = GetConnectionStr()
        db.SelectCommand = sql
        db.DataBind()

        Try
            Rep.ReportResourceString = Nothing
            Dim repname As String
            repname = "400"
            If LoadRep_2(Rep.Report, repname, Nothing, False, IsArabic) Then
                Rep.ReportFile = repname
                If Rep.Report.Prepare() Then
                    Rep.Report.ShowPrepared()
                End If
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
            getdata()
        End If
    End Sub
End Class
