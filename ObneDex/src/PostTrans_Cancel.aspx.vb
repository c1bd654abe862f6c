' Lets an authorised user cancel posted attendance transactions for a date range, optionally
' narrowed by department, schedule group, employee group or employee id range. Each checkbox
' handler shows or hides its filter control and fills drop-down lists from lookup tables. On the
' cancel button, BuildCriteria turns the dates and checked filters into two WHERE fragments held
' in the shared fields Cri1 and Cri2. The click handler then deletes matching Emp_Days rows and
' resets Posted to 0 on matching Emp_Trans rows.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Public Class PostTrans_Cancel
    Inherits BasForm

    Dim DBconnection As SqlClient.SqlConnection
    ''' <summary>
    ''' Read once per page instance, when the field initialisers run, and passed to FillDropDownList
    ''' for every lookup query.
    ''' </summary>
    Dim constr As String = GetConnectionStr()
    ''' <summary>
    ''' Cri1 filters Emp_Trans by Trans_date and Cri2 filters Emp_Days by nDate. BuildCriteria must
    ''' fill both before Button1_Click uses them.
    ''' </summary>
    Dim Cri1, Cri2 As String
    Dim formname As String = "TransCancel"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The "Open" right is checked on every request, postbacks included, so a user without it
        ' is redirected before any handler runs.
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(GlobalModule.DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Calendars are hidden on every load, so one opened by a date button stays visible only
        ' for the postback that showed it.
        CalFrom.Visible = False
        CalTo.Visible = False
        ' Filter controls are hidden only on the first request. Later visibility comes from the
        ' checkbox handlers and is kept in view state across postbacks.
        If Not IsPostBack Then
            ddlDepartment.Visible = False
            ddlEmpGroup.Visible = False
            ddlScheduleGroup.Visible = False
            txtEmpFrom.Visible = False
            txtEmpTo.Visible = False
            lblTo.Visible = False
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
        ' The chosen date goes through DateToInt and back to text, so the textbox holds the same
        ' format that StrToDate later reads.
        txtFromDate.Text = DateToString(DateToInt(CalFrom.SelectedDate))
        CalFrom.Visible = False
    End Sub
    Protected Sub CalTo_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalTo.SelectionChanged
        txtToDate.Text = DateToString(DateToInt(CalTo.SelectedDate))
        CalTo.Visible = False
    End Sub
    Protected Sub cbDepartment_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDepartment.CheckedChanged
        If cbDepartment.Checked = True Then
            ddlDepartment.Visible = True
            ' The list is refilled on every check, so it reflects the Firms table at that moment.
            FillDropDownList(ddlDepartment, "Select * from Firms Order By Firm_Code", "Firm_id", "Name_a", constr)
        Else
            ddlDepartment.Visible = False
        End If
    End Sub
    Protected Sub cbSchedule_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSchedule.CheckedChanged
        If cbSchedule.Checked = True Then
            ddlScheduleGroup.Visible = True
            FillDropDownList(ddlScheduleGroup, "Select * from Times_a  Order By Dur_id", "Dur_id", "Name_a", constr)
        Else
            ddlScheduleGroup.Visible = False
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
    Protected Sub cbEmpRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEmpRange.CheckedChanged
        If cbEmpRange.Checked = True Then
            txtEmpFrom.Visible = True
            txtEmpTo.Visible = True
            lblTo.Visible = True
        Else
            txtEmpFrom.Visible = False
            txtEmpTo.Visible = False
            lblTo.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' VB Val reads the leading numeric part of the text, so "15" gives "15", "7x" gives "7", ""
    ''' gives "0", and "3.5" gives "3.5". Formatting with the invariant culture keeps "." as the
    ''' decimal point in the SQL.
    ''' </summary>
    Private Function SqlNum(ByVal Value As String) As String
        Return Val(Value).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
    Sub BuildCriteria()
        ' Both date bounds come from the textboxes, which are parsed again here, so an empty or
        ' unparsable date is handled entirely by StrToDate.
        Me.Cri1 = "(Trans_date Between " & Asstring(DateToInt(StrToDate(txtFromDate.Text))) & " And " & Asstring(DateToInt(StrToDate(txtToDate.Text))) & ")"
        Me.Cri2 = "(nDate Between " & Asstring(DateToInt(StrToDate(txtFromDate.Text))) & " And " & Asstring(DateToInt(StrToDate(txtToDate.Text))) & ")"

        Dim Cri As String
        If cbDepartment.Checked = True Then
            Cri = "Employees.Firm_id = " & SqlNum(ddlDepartment.SelectedValue)
            Add(Cri, Cri1)
            Cri = "Employees.Firm_id = " & SqlNum(ddlDepartment.SelectedValue)
            Add(Cri, Cri2)
        End If
        If cbSchedule.Checked = True Then
            Cri = "Employees.Dur_id = " & SqlNum(ddlScheduleGroup.SelectedValue)
            Add(Cri, Cri1)
            Cri = "Employees.Dur_id = " & SqlNum(ddlScheduleGroup.SelectedValue)
            Add(Cri, Cri2)
        End If
        If cbGroup.Checked = True Then
            Cri = "Employees.Group_id = " & SqlNum(ddlEmpGroup.SelectedValue)
            Add(Cri, Cri1)
            Cri = "Employees.Group_id = " & SqlNum(ddlEmpGroup.SelectedValue)
            Add(Cri, Cri2)
        End If
        If cbEmpRange.Checked = True Then
            ' The employee-range filter names a different table in each fragment because Cri1 goes
            ' into the Emp_Trans update and Cri2 into the Emp_Days delete.
            Cri = "Emp_Trans.Emp_id Between " & SqlNum(txtEmpFrom.Text) & " And " & SqlNum(txtEmpTo.Text)
            Add(Cri, Cri1)
            Cri = "Emp_Days.Emp_id Between " & SqlNum(txtEmpFrom.Text) & " And " & SqlNum(txtEmpTo.Text)
            Add(Cri, Cri2)
        End If
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cancelling needs the "edit" right in addition to "Open", and is refused before any
        ' criteria are built.
        If UserSec.CanUserDoOperation(formname, "edit") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        ' Confirmed in the browser, by the button's OnClientClick.
        BuildCriteria()
        Dim SqlCmd1, SqlCmd2 As String
        ' Both statements join Employees, so the Employees.* filters added in BuildCriteria
        ' resolve in either query.
        SqlCmd1 = "Delete Emp_Days From Emp_Days Inner Join Employees On Emp_Days.Emp_id = Employees.Emp_id Where " & Cri2
        SqlCmd2 = "Update Emp_Trans Set Emp_Trans.Posted=0 From Emp_Trans Inner Join Employees On Emp_Trans.Emp_id = Employees.Emp_id  Where " & Cri1
        Excute_SQL(DBconnection, SqlCmd1)
        Excute_SQL(DBconnection, SqlCmd2)

    End Sub
End Class
