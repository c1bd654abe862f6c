' Lists employees that have no schedule (Dur_id = 0), loads a picked employee into edit controls,
' and saves the chosen schedule and flags back to the Employees table. Page_Load checks the "Open"
' permission and binds the grid and schedule list on the first request only. Selecting a grid row
' reads that employee's full row, and GetEmpData copies it into the controls. Saving checks the
' "Add" permission, runs an UPDATE, then clears the form and rebinds, so an employee given a
' nonzero schedule drops out of the grid.
Imports System.Data.SqlClient
Public Class Emp_No_Dur
    Inherits BasForm

    Dim strConn As String
    Dim DBconnection As SqlConnection
    Dim formname As String = "Emp_No_Dur"

    Public Sub getdata()
        Dim strConnection As String = GetConnectionStr()
        Dim exp As Exception
        T11_AdoDB.FillDropDownList(Me.dlSchedule, "Select * from Times_a  Order By Dur_id", "Dur_id", "Name_a", strConnection)

        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        ' Only employees with Dur_id = 0 are listed, which is why a saved employee disappears
        ' after the rebind.
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Emp_id,Name_a, Name_e FROM Employees where Dur_id=0 Order By Emp_id", "Employees")
        Try
            gvEmployees.DataSource = ds
            gvEmployees.DataBind()

            ' The connection is closed only when binding succeeds, because this line is inside the
            ' Try.
            DBconnection.Close()
        Catch exp
            AddToLog(exp.Message, 0)
            Me.Show_msg(exp.Message, "")
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        ' Binding only on the first request keeps the grid selection and dropdown choice across
        ' postbacks.
        If Not IsPostBack Then

            getdata()
        End If
    End Sub

    Protected Sub gvEmployees_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvEmployees.SelectedIndexChanged

        ' A new page object serves each request, so this field starts as Nothing in every postback
        ' handler.
        If DBconnection Is Nothing Then
            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        End If
        Dim ds As New DataSet
        Using da As New SqlDataAdapter("SELECT * FROM Employees where Emp_id=@Emp_id", DBconnection)
            ' The employee id is taken from the text of the row's second cell, so the grid must
            ' keep Emp_id in that position.
            da.SelectCommand.Parameters.AddWithValue("@Emp_id", gvEmployees.SelectedRow.Cells(1).Text)
            da.Fill(ds, "Employees")
        End Using
        GetEmpData(gvEmployees.SelectedRow.Cells(1).Text, ds)
    End Sub


    Sub GetEmpData(ByVal EmpID As String, ByVal ds As DataSet)
        ' Columns are read by position from SELECT *, so reordering the table's columns shifts
        ' these values. Rows(0) throws if no row matched, and CBool throws on a DBNull flag.
        txtEmpID.Text = ds.Tables(0).Rows(0)(0).ToString
        txtEmpNameA.Text = ds.Tables(0).Rows(0)(3).ToString
        txtEmpNameE.Text = ds.Tables(0).Rows(0)(4).ToString
        txtBadgeID.Text = ds.Tables(0).Rows(0)(5).ToString
        cbAllowOvertime.Checked = CBool(ds.Tables(0).Rows(0)(6))
        cbAllowOvertimeHolidays.Checked = CBool(ds.Tables(0).Rows(0)(8))
        cbAllowBalancing.Checked = CBool(ds.Tables(0).Rows(0)(9))
        cbAutoCheckOut.Checked = CBool(ds.Tables(0).Rows(0)(11))

    End Sub
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try

            Dim strUpd As String
            ' Saving is gated by the "Add" operation, even though the statement updates an
            ' existing row.
            If UserSec.CanUserDoOperation(formname, "Add") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If

            ' Emp_id is set to its own value, and the WHERE uses the text box, so an empty box
            ' matches no row.
            strUpd = "UPDATE Employees " & _
           "SET [Emp_id] = @Emp_id, " & _
           "Dur_id = @Dur_id, " & _
           "Name_a = @Name_a," & _
           "Name_e = @Name_e, " & _
           "Badge = @Badge, " & _
           "UseOverTime = @UseOverTime," & _
           "UseHourOverTime = @UseHourOverTime, " & _
           "UseHoliday = @UseHoliday, " & _
           "FixLate = @FixLate, " & _
           "AutoCheckOut = @AutoCheckOut " & _
           "Where [Emp_id] = @Emp_id"

            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If

            Using cmd As New SqlCommand(strUpd, DBconnection)
                cmd.Parameters.AddWithValue("@Emp_id", txtEmpID.Text)
                cmd.Parameters.AddWithValue("@Dur_id", Me.dlSchedule.SelectedValue)
                cmd.Parameters.AddWithValue("@Name_a", txtEmpNameA.Text)
                cmd.Parameters.AddWithValue("@Name_e", txtEmpNameE.Text)
                cmd.Parameters.AddWithValue("@Badge", txtBadgeID.Text)
                ' Flags are sent as "True"/"False" strings. UseHourOverTime is always written as
                ' False.
                cmd.Parameters.AddWithValue("@UseOverTime", Me.cbAllowOvertime.Checked.ToString)
                cmd.Parameters.AddWithValue("@UseHourOverTime", CStr(False))
                cmd.Parameters.AddWithValue("@UseHoliday", Me.cbAllowOvertimeHolidays.Checked.ToString)
                cmd.Parameters.AddWithValue("@FixLate", Me.cbAllowBalancing.Checked.ToString)
                cmd.Parameters.AddWithValue("@AutoCheckOut", Me.cbAutoCheckOut.Checked.ToString)
                Try
                    If DBconnection.State <> ConnectionState.Open Then
                        DBconnection.Open()
                    End If
                    cmd.ExecuteNonQuery()
                Finally
                    ' The connection is closed even when the update fails; the outer Catch then
                    ' logs and shows the error.
                    DBconnection.Close()
                End Try
            End Using

            ClearData()
            getdata()
        Catch exp As Exception
            AddToLog(exp.Message, 0)
            Me.Show_msg(exp.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Resets only the edit boxes and checkboxes; the schedule dropdown keeps its selection.
    ''' </summary>
    Sub ClearData()
        txtEmpID.Text = ""
        txtEmpNameA.Text = ""
        txtEmpNameE.Text = ""
        txtBadgeID.Text = ""
        cbAllowOvertime.Checked = False
        cbAllowOvertime.Checked = False
        cbAllowOvertimeHolidays.Checked = False
        cbAllowBalancing.Checked = False
        cbAutoCheckOut.Checked = False

    End Sub

End Class
