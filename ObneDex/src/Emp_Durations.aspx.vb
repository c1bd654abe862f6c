' Shows one firm's per-employee duty, late and overtime totals for a single day in a grid, with a
' firm tree and day navigation. The day is kept in Session("CurDate") as a DateToInt integer and
' the firm in Session("CurFirmID"). Each handler that changes either one updates the session,
' rewrites txtDate where needed, and then calls BindGridView, which reads the date back from
' txtDate and the firm from the session. Page_Load first checks the "Open" permission and
' redirects if it is denied; on the first request it sets today, fills the firm tree and binds
' once.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Partial Public Class Emp_Durations
    Inherits BasForm

    Private conn As SqlConnection
    ''' <summary>
    ''' Result of the last BindGridView query, rebuilt on every bind.
    ''' </summary>
    Private dsTransList As DataSet
    Private Online, Busy As Boolean
    ''' <summary>
    ''' Form name passed to UserSec.CanUserDoOperation for the permission check.
    ''' </summary>
    Private formname As String = "Dur_Groups"

    Sub LocateRowDataview(ByVal cellindex As String, ByVal Fvalue As Object)
        ' Highlights the GridView rows whose employee ID matches the given value

        Dim i As Integer
        Dim colIndex As Integer
        Dim RowEmpId As Object
        Dim numbercolums As Integer
        Dim gridrow As GridViewRow
        i = 0
        numbercolums = Me.gvTransList.Columns.Count
        ' The outer loop runs numbercolums + 1 times and repeats the same row scan, so the rows
        ' that turn green are the same as after one pass; only rows on the grid's current page are
        ' searched.
        For colIndex = 0 To numbercolums
            For Each gridrow In Me.gvTransList.Rows
                ' Reads the lbEmp_id_ label in the cell at cellindex and normalises it with
                ' CurrToStr, so it can be compared with the searched value through AsstringF.
                RowEmpId = CurrToStr(CType(gridrow.Cells(CInt(cellindex)).FindControl("lbEmp_id_"), Label).Text)
                If RowEmpId = AsstringF(Fvalue) Then
                    gridrow.BackColor = Color.Green
                End If
            Next
            i = i + 1
        Next

    End Sub

    Private Sub BindGridView()

        Dim D As Integer
        ' The date is read from the text box, not from Session("CurDate"), so callers must set
        ' txtDate before binding.
        D = DateToInt(StrToDate(txtDate.Text))

        Dim CurFirm As String
        CurFirm = CStr(AsIntegerF(Session("CurFirmID")))

        ' A zero firm means none has been chosen yet; the first tree node's firm is used and
        ' stored. If the tree is empty, the firm stays 0.
        If CurFirm = 0 Then
            If TreeView1.Nodes.Count > 0 Then
                CurFirm = TreeView1.Nodes(0).Value
                Session("CurFirmID") = CurFirm
            End If
        End If

        InitConnection_2(conn, GetConnectionString)

        Dim StrSql, dd As String
        ' When Setupdata.UseHijri is set, the integer day goes through ConvertDate before it is
        ' placed in the query; otherwise the DateToInt value is used as is.
        dd = Asstring(IIf(Setupdata.UseHijri, ConvertDate(D), D))

        ' The inner join keeps only employees of the firm that have an Emp_days row for that one
        ' day, ordered by employee id.
        StrSql = "SELECT Emp_days.Emp_id, Employees.Firm_id, Employees.Name_a AS EmpNameA," & _
                " Employees.Name_e AS EmpNameE, Emp_days.nDate, Emp_days.Total_duty," & _
                " Emp_days.Total_Late, Emp_days.Total_Over, Emp_Days.Remarks" & _
             " FROM Employees INNER JOIN" & _
             " Emp_days ON Employees.Emp_id = Emp_days.Emp_id" & _
             " Where (Employees.Firm_id = " & IntToStr(CInt(CurFirm)) & ") And (Emp_Days.nDate = " & dd & ") Order By Employees.Emp_id"

        dsTransList = FillDatasetOneTable(conn, StrSql, "EmpDurations")

        ' Adds string columns that the loop below fills with MinIndexStrToTimestr text, leaving
        ' the raw total columns unchanged.
        AddCalulatedField(dsTransList.Tables(0), "TotalDuty", "System.String")
        AddCalulatedField(dsTransList.Tables(0), "TotalOver", "System.String")
        AddCalulatedField(dsTransList.Tables(0), "TotalLate", "System.String")

        Dim WorkTimeRow As DataRow

        For Each WorkTimeRow In dsTransList.Tables(0).Rows
            WorkTimeRow("TotalDuty") = MinIndexStrToTimestr(WorkTimeRow("Total_duty").ToString)
            WorkTimeRow("TotalOver") = MinIndexStrToTimestr(WorkTimeRow("Total_Over").ToString)
            WorkTimeRow("TotalLate") = MinIndexStrToTimestr(WorkTimeRow("Total_Late").ToString)
        Next

        gvTransList.DataSource = dsTransList
        gvTransList.DataBind()
        ' The connection is closed only after the grid has been bound from the dataset.
        conn.Close()

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim D As Integer

        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else


            If Not IsPostBack Then
                D = DateToInt(Date.Now)
                ' The box may show the converted day, while the session keeps the plain DateToInt
                ' value that Prev and Next step from.
                txtDate.Text = DateToString(CInt(IIf(Setupdata.UseHijri, ConvertDate(D), D)))
                Session("CurDate") = D
                Me.ViewState("SortExpression") = "Emp_id ASC"


                Dim tmp As TreeView
                tmp = TreeView1
                ' Fills the tree from Firms as a hierarchy linked by Parent_id from root 0, keyed
                ' by Firm_id, with Name_a and Name_e as captions.
                FillTreeView(tmp, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")
                TreeView1 = tmp
                BindGridView()
            End If
            D = CInt(Session("ChangeDate"))

        End If

    End Sub

    Protected Sub gvPerson_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvTransList.PageIndexChanging
        ' The new page index must be set before rebinding, so that the new page is the one shown.
        gvTransList.PageIndex = e.NewPageIndex
        BindGridView()
    End Sub

    Protected Sub gvPerson_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs)

        gvTransList.EditIndex = e.NewEditIndex
        BindGridView()

    End Sub

    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged

        Dim tnCurentNode As TreeNode
        tnCurentNode = TreeView1.SelectedNode
        ' Storing the node's firm before binding makes BindGridView query that firm.
        Session("CurFirmID") = AsIntegerF(tnCurentNode.Value)
        BindGridView()
    End Sub

    Protected Sub btn_Prev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Prev.Click
        Dim D As Integer
        ' Steps one day back from the session integer, not from the text box, then shows and binds
        ' the new day.
        D = CInt(Session("CurDate"))
        Dim CurDate As Date = IntToDate(D)
        D = DateToInt(IncDay(CurDate, -1))
        Session("CurDate") = D
        txtDate.Text = DateToString(CInt(IIf(Setupdata.UseHijri, ConvertDate(D), D)))
        BindGridView()

    End Sub

    Protected Sub btn_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Next.Click
        Dim D As Integer
        D = CInt(Session("CurDate"))
        Dim CurDate As Date = IntToDate(D)
        ' Same as Prev, one day forward.
        D = DateToInt(IncDay(CurDate, +1))
        Session("CurDate") = D
        txtDate.Text = DateToString(CInt(IIf(Setupdata.UseHijri, ConvertDate(D), D)))
        BindGridView()
    End Sub

    Protected Sub txtDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        Dim D As Integer
        ' A typed date replaces the session date.
        D = DateToInt(StrToDate(txtDate.Text))
        Session("CurDate") = D
        BindGridView()

    End Sub

    Protected Sub btn_Jump_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Jump.Click
        ' Searches the cell at index 3 of each row for the entered employee id.
        LocateRowDataview(3, txtFEmpID.Text)
    End Sub

    Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click

        ' The calendar stays visible until a date is picked.
        Calendar1.Visible = True
    End Sub

    Protected Sub txtDate_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.DataBinding

    End Sub

    Protected Sub CalendarExtender1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        ' Writes the picked date as plain text, hides the calendar, stores the day in the session
        ' and rebinds for it.
        txtDate.Text = DateToString(DateToInt(Calendar1.SelectedDate))
        Calendar1.Visible = False
        Dim D As Integer
        D = DateToInt(StrToDate(txtDate.Text))
        Session("CurDate") = D
        BindGridView()
    End Sub

    Protected Sub gvPerson_RowCancelingEdit(ByVal sender As Object, ByVal e As GridViewCancelEditEventArgs) Handles gvTransList.RowCancelingEdit

    End Sub

End Class
