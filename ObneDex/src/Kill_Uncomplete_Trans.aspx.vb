' Removes every Emp_trans row whose Check_in and Check_out differ, after an access check on load.
' The button calls KillUncompleteTrans, which reports through Label7.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class Kill_Uncomplete_Trans
    Inherits BasForm
    Private Formname As String = "KillUncompleted"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(Formname, "Open") = False Then
            Show_msg(T11.BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
    End Sub

    Public Function KillUncompleteTrans() As Boolean
        Dim Res As Integer

        Try
            ' Counts rows with the same condition the delete uses.
            Res = T11_AdoDB.DCount("Emp_trans", "Check_in <> Check_out")


            ' A zero count only sets the message. The delete still runs, and True is returned.
            If Res = 0 Then
                Label7.Text = T11.BiMsg("لا يوجد بيانات للحذف", "No records for uncomplete transactions")
            End If
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_trans Where Check_in <> Check_out")
            Return True
        Catch ex As Exception
            ' Any failure, counting or deleting, shows an error text.
            Label7.Text = T11.BiMsg("حدث خطأ أثناء حذف البيانات", "An error occurred while deleting uncomplete transactions")
            ' Button1_Click ignores this result, so Label7 is the only sign of failure.
            Return False
        End Try

    End Function


    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        KillUncompleteTrans()
    End Sub
End Class
