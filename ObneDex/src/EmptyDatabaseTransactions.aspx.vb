''' <summary>
''' Deletes all Emp_Trans and Emp_days records whose dates fall in the range chosen in
''' Date_From_TO1. BuildCriteria turns that range into a WHERE clause over a given date column, and
''' Button1_Click issues one delete per table once a range is present.
''' </summary>
Public Class EmptyDatabaseTransactions
    Inherits BasForm

    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Date_From_TO1 As Global.ObneDex.Date_From_TO
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    Dim Formname As String = "EmptyDbTrans"

    Public Function BuildCriteria(ByVal datefield As String) As String

        Dim Cri2 = ""

        If IsEmpty(Date_From_TO1.DateFrom) And IsEmpty(Date_From_TO1.DateTo) Then
            Return ""
        End If

        AddTo(datefield + " Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))), Cri2, True)

        Cri2 = IIf(Cri2 = "", "", " Where " + Cri2 + " ")

        Return Cri2

    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (UserSec.CanUserDoOperation(Formname, "Open")) Then
            Show_msg(BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Return
        End If

        ' Set on every load, so the warning appears again after each postback.
        Label7.Text = BiMsg("سيتم حذف البيانات للموظفين فى هذه الفترة", "All employees transactions will be deleted in this period.")

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim Cri2 As String

        ' The "x" column name never reaches SQL; this call only tests whether any date was
        ' entered, and each delete then rebuilds the clause with its own date column.
        Cri2 = BuildCriteria("x")

        If IsEmpty(Cri2) Then
            Return
        End If

        T11_AdoDB.Excute_SQL(Nothing, " delete from Emp_Trans " & BuildCriteria("Trans_date"))
        T11_AdoDB.Excute_SQL(Nothing, " delete from [Emp_days]  " & BuildCriteria("nDate"))

        Show_msg(BiMsg("تم عمل تصفير للداتا بنجاح.", "Reset database operation completed successfully."), "")


    End Sub
End Class
