' Compacts the database whose name is read from the ini file. It shrinks the log file, then, if
' Cancel Post is ticked, drops and recreates Emp_days and shrinks the database. It then deletes
' Emp_Days rows with no totals, or with zero late and zero over, and shrinks the database again.
Imports System
Imports ObneDex.Ini
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class Repair_DB
    Inherits BasForm
    Private Formname As String = "Repair_DB"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(Formname, "Open") = False Then
            Show_msg(T11.BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        CheckBox1.Text = T11.BiMsg("الغاء الترحيل", "Cancel Post ")
    End Sub

    ''' <summary>
    ''' Brackets a name and doubles any ']' so it stays one identifier. For example, "a]b" becomes
    ''' "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteName(ByVal Name As String) As String
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function

    Public Sub RepairDB(pUser_ID As Integer, DropPosted As Boolean)
        Dim DB_Name As String
        Dim SqlCmd As String
        Dim ini As New IniFile(Defaultinipath)
        DB_Name = ini.IniReadValue("DBconnection", "DBName")
        ' With no database name in the ini file, nothing is done.
        If DB_Name = "" Then
            Exit Sub
        End If

        Try
            ' The log's logical name is taken as the database name plus "_log", with a 6 MB
            ' target. Errors are swallowed, so the rest still runs.
            SqlCmd = "DBCC SHRINKFILE(" & QuoteName(DB_Name & "_log") & ", 6)"
            T11_AdoDB.Excute_SQL(Nothing, SqlCmd)
        Catch
        End Try


        If DropPosted = True Then

            ' Dropping and recreating empties Emp_days of all rows, posted ones included. There is
            ' no Try here, so a failure stops the method.
            SqlCmd = " drop table emp_days "
            T11_AdoDB.Excute_SQL(Nothing, SqlCmd)

            ' Recreates the table keyed by Emp_id and nDate, so each employee has at most one row
            ' per day.
            SqlCmd = "create table Emp_days (  Emp_id	  	Money, nDate		Integer Default 0, Total_duty	Integer Default 0, Total_Late	Integer Default 0, Total_Over	Integer Default 0, Posted		Bit Default 0, Remarks		Text, Left_early	Integer,	Dur_id		Smallint Default 0,     primary key (Emp_id, nDate)) "
            T11_AdoDB.Excute_SQL(Nothing, SqlCmd)

            SqlCmd = " DBCC SHRINKDATABASE (" & QuoteName(DB_Name) & ")"
            T11_AdoDB.Excute_SQL(Nothing, SqlCmd)

        End If

        Try
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Days Where ((Total_Duty Is null) And (Total_Late Is null) And (Total_Over Is null))")
            ' Rows are removed whatever Total_duty holds, e.g. duty 480 with late 0 and over 0. A
            ' null late or over value is not matched by =0.
            T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Days Where ( (Total_Late =0) And (Total_Over =0))")
        Catch
        End Try
        SqlCmd = "DBCC SHRINKDATABASE (" & QuoteName(DB_Name) & ")"
        T11_AdoDB.Excute_SQL(Nothing, SqlCmd)

    End Sub

    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        RepairDB(UserSec.UserData.User_id, CheckBox1.Checked)
    End Sub

End Class
