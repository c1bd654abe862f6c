' Lets a user with the Open right on this form clear chosen data sets from the database. On load,
' the page checks access and captions ten checkboxes. The button then runs one or two DELETE
' statements for each ticked box through T11_AdoDB.Excute_SQL. Each statement is sent separately,
' with Nothing as the first argument.
#Region "Imports"

Imports System
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region


Public Class Init_settings
    Inherits BasForm
    Private Formname As String = "Init_settings"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A user without the Open right is sent to the default page before any caption is set.
        If UserSec.CanUserDoOperation(Formname, "Open") = False Then
            Show_msg(T11.BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        ' Captions are set on every load, postbacks included. Each one is given to T11.BiMsg as an
        ' Arabic and English pair.
        CheckBox1.Text = T11.BiMsg("إعدادات الالات", "Clocks definitions")
        CheckBox2.Text = T11.BiMsg("هيئات الالات", "Clocks configuration")
        CheckBox3.Text = T11.BiMsg("بيانات الموظفين", "Employees data")
        CheckBox4.Text = T11.BiMsg("مجموعات الموظفين", "Employee groups")
        CheckBox5.Text = T11.BiMsg("مواعيد العمل", "Schedules definitions")
        CheckBox6.Text = T11.BiMsg("الاجازات و العطلات الرسمية", "Official holidays")
        CheckBox7.Text = T11.BiMsg("الحركات المكتملة الغير مرحلة", "Complete Unposted Transactions")
        CheckBox8.Text = T11.BiMsg("الحركات الغير مكتملة", "Uncomplete Transactions")
        CheckBox9.Text = T11.BiMsg("الحركات المرحلة", "Posted transactions")
        CheckBox10.Text = T11.BiMsg("الاجازات الخاصة بالموظفين", "Employees's Vacations")

        ' The click handler itself removes only the Employees table when box 3 is ticked.
        Label7.Text = T11.BiMsg("حذف بيانات الموظفين يؤدي الى حذف كل بيانات الحركات و التقارير", "Deleting Employees data comes to deleting all Transactions And reporting data")


    End Sub

 

    ''' <summary>
    ''' Each ticked box deletes the rows its label names: whole tables, or for the three transaction
    ''' boxes the Emp_Trans rows in that state (and the posted days of Emp_Days with the posted ones).
    ''' The deletes run in this fixed order. If no box is ticked, the click changes nothing.
    ''' </summary>
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If CheckBox1.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Clocks;")
        End If

        If CheckBox2.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Clock_Config;")
        End If

        If CheckBox3.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Employees;")
        End If

        If CheckBox4.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Table_02;")
        End If

        If CheckBox5.Checked Then
            ' Box 5 clears both Times_b and Times_a, in that order.
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Times_b;")
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Times_a;")
        End If

        If CheckBox6.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Table_01;")
        End If

        If CheckBox7.Checked Then
            ' A complete unposted row has Posted 0 and both times nonzero. A row with Check_in 480
            ' and Check_out 0 is kept here.
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Trans Where (Posted=0) And (Check_in<>0) And (Check_out<>0);")
        End If

        If CheckBox8.Checked Then
            ' The only test is that the two times differ, so a row with Posted 0, Check_in 480 and
            ' Check_out 1020 also matches box 7. Rows with equal times, such as 0 and 0, are never
            ' removed by this box.
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Trans Where (Check_in<>Check_out);")
        End If

        If CheckBox9.Checked Then
            ' Every Emp_Days row is deleted, not only the posted ones. After that, the Emp_Trans
            ' rows whose Posted is any nonzero value are deleted.
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Days;")
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Trans Where (Posted<>0);")
        End If

        If CheckBox10.Checked Then
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Vac;")
        End If


    End Sub


End Class
