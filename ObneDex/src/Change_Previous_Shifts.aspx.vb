' Reassigns Dur_id on past rows of Emp_days and Emp_Trans whose dates fall in a chosen range,
' optionally narrowed by firm, group or an employee-id range. Page_Load checks the Open right on
' every request, and on first load it hides the filter inputs and fills the schedule list. The
' checkbox handlers show those inputs and fill their lists. On Button1, BuildCriteria writes
' matching WHERE clauses into the shared fields Cri1 and Cri2. ExecuteShiftUpdate then runs one
' update per table on the shared DBconnection, binding only the parameters whose filter boxes are
' checked.
Imports System.Data
Imports System.Data.SqlClient
Public Class Change_Previous_Shifts
    Inherits BasForm


    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Read when the page instance is created, and used for every list fill and for the connection.
    ''' </summary>
    Dim constr As String = GetConnectionStr()
    ''' <summary>
    ''' Cri1 filters Emp_days and Cri2 filters Emp_Trans. BuildCriteria rebuilds both on each click,
    ''' so they carry nothing over between requests.
    ''' </summary>
    Dim Cri1 As String
    Dim Cri2 As String
    Dim MyCRI As String
    Dim formname As String = "Correct_Shift"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' This runs on postbacks too, so every button and checkbox event is guarded by the Open
        ' right.
        If Not (UserSec.CanUserDoOperation(formname, "Open")) Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        ' The calendars are hidden on every request, so one appears only in the response to the
        ' button postback that toggles it.
        CalFrom.Visible = False
        CalTo.Visible = False
        If Not IsPostBack Then
            ' The filter inputs are hidden only on first load. Later, view state keeps whatever
            ' visibility the checkbox handlers set.
            ddlDepartment.Visible = False
            ddlEmpGroup.Visible = False
            txtEmpFrom.Visible = False
            txtEmpTo.Visible = False
            lblTo.Visible = False
            FillDropDownList(ddlScheduleGroup, "Select * from Times_a  Order By Dur_id", "Dur_id", "Name_a", constr)
        End If
    End Sub

    Protected Sub btnFromDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFromDate.Click
        If CalFrom.Visible = True Then
            CalFrom.Visible = False
        Else
            CalFrom.Visible = True
        End If
    End Sub

    Protected Sub btnToDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToDate.Click
        If CalTo.Visible = True Then
            CalTo.Visible = False
        Else
            CalTo.Visible = True
        End If
    End Sub

    Protected Sub CalFrom_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalFrom.SelectionChanged
        ' The date goes into the text box rather than a field. BuildCriteria parses the text with
        ' StrToDate, so typed and picked dates follow the same path.
        txtFromDate.Text = CalFrom.SelectedDate.ToShortDateString
        CalFrom.Visible = False

    End Sub

    Protected Sub CalTo_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalTo.SelectionChanged
        txtToDate.Text = CalTo.SelectedDate.ToShortDateString
        CalTo.Visible = False

    End Sub

    Protected Sub cbDepartment_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDepartment.CheckedChanged
        If cbDepartment.Checked = True Then
            ddlDepartment.Visible = True
            ' The list is refilled each time the box is checked.
            FillDropDownList(ddlDepartment, "Select * from Firms Order By Firm_Code", "Firm_id", "Name_a", constr)
        Else
            ddlDepartment.Visible = False
        End If
    End Sub

    Protected Sub cbGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroup.CheckedChanged
        If cbGroup.Checked = True Then
            ddlEmpGroup.Visible = True
            FillDropDownList(ddlEmpGroup, "Select * from Table_02 Order By Group_id", "Group_id", "Name_a", constr)
        Else
            ddlEmpGroup.Visible = False
        End If
    End Sub

    Sub BuildCriteria()
        ' Between includes both ends. If From converts to a later value than To, no rows match and
        ' nothing is updated.
        Cri1 = "([Emp_days].[nDate] Between " & Asstring(DateToInt(StrToDate(txtFromDate.Text))) & " And " & Asstring(DateToInt(StrToDate(txtToDate.Text))) & ")"
        Cri2 = "([Emp_Trans].[Trans_date] Between " & Asstring(DateToInt(StrToDate(txtFromDate.Text))) & " And " & Asstring(DateToInt(StrToDate(txtToDate.Text))) & ")"
        Dim MCri As String
        If cbDepartment.Checked Then
            ' @FirmId is bound in ExecuteShiftUpdate only when cbDepartment is checked, so the
            ' placeholder and the binding must stay under the same condition.
            MCri = "[Emp_days].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Firm_id = @FirmId)"
            ' Each filter is passed to Add for both clauses, so Emp_days and Emp_Trans are always
            ' filtered alike.
            Add(MCri, Cri1)

            MCri = "[Emp_Trans].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Firm_id = @FirmId)"
            Add(MCri, Cri2)

        End If

        If cbGroup.Checked Then
            MCri = "[Emp_days].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Group_id = @GroupId)"
            Add(MCri, Cri1)
            MCri = "[Emp_Trans].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Group_id = @GroupId)"
            Add(MCri, Cri2)
        End If

        If cbEmpRange.Checked Then
            ' Val reads the leading number and gives 0 for blank text. For example, "12abc" gives
            ' 12, and two blank boxes give Between 0 And 0.
            MCri = "Emp_days.Emp_id Between " & CLng(Val(txtEmpFrom.Text)) & " And " & CLng(Val(txtEmpTo.Text))
            Add(MCri, Cri1)
            MCri = "Emp_Trans.Emp_id Between " & CLng(Val(txtEmpFrom.Text)) & " And " & CLng(Val(txtEmpTo.Text))
            Add(MCri, Cri2)
        End If


    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not (UserSec.CanUserDoOperation(formname, "Add")) _
            Then RaiseError(BiMsg(MSG0001A, MSG0001E)) : Exit Sub

        Dim RS As Boolean = True ' asked in the browser, by the button's OnClientClick
        If RS Then
            ' This must run before Sql1 and Sql2 are built, because it overwrites Cri1 and Cri2.
            BuildCriteria()
            ' Both statements share this SET text, so both tables get the same @DurId value.
            MyCRI = "Dur_id = @DurId"
            Dim Sql1 As String = " Update [Emp_days]  Set " & MyCRI & " where " & Cri1
            Dim Sql2 As String = " Update [Emp_Trans]  Set " & MyCRI & " where " & Cri2
            ' Emp_days is updated first, then Emp_Trans, as two separate commands on one
            ' connection, which is closed after both, or after a failed one.
            Try
                ExecuteShiftUpdate(Sql1)
                ExecuteShiftUpdate(Sql2)
            Finally
                If DBconnection IsNot Nothing Then DBconnection.Close()
            End Try
        End If
    End Sub

    Private Sub ExecuteShiftUpdate(ByVal Sql As String)
        ' The connection is created on the first call and reused by the second. The state check
        ' reopens it if it is closed.
        If DBconnection Is Nothing Then InitConnection_2(DBconnection, constr)
        If DBconnection.State <> ConnectionState.Open Then DBconnection.Open()
        Using cmd As New SqlCommand(Sql, DBconnection)
            ' SelectedValue is a string, so the parameter is sent as text and converted by SQL
            ' Server against the column.
            cmd.Parameters.AddWithValue("@DurId", ddlScheduleGroup.SelectedValue)
            ' A placeholder with no bound value makes the command fail, so these conditions mirror
            ' those in BuildCriteria.
            If cbDepartment.Checked Then cmd.Parameters.AddWithValue("@FirmId", ddlDepartment.SelectedValue)
            If cbGroup.Checked Then cmd.Parameters.AddWithValue("@GroupId", ddlEmpGroup.SelectedValue)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Protected Sub cbEmpRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEmpRange.CheckedChanged
        ' Only visibility changes here. BuildCriteria reads the range boxes only while this box is
        ' checked.
        If cbEmpRange.Checked Then
            txtEmpFrom.Visible = True
            txtEmpTo.Visible = True
            lblTo.Visible = True
        Else
            txtEmpFrom.Visible = False
            txtEmpTo.Visible = False
            lblTo.Visible = False
        End If
    End Sub


End Class
