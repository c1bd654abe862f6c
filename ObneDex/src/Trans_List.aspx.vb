' Lists one firm's attendance transactions for one day by joining Emp_Trans to Employees, and lets
' the user edit, delete, add, sort, page and re-date them, or add start-of-day and end-of-day
' permissions. Most handlers end by calling BindGridView, which rebuilds the query from four
' inputs: Session("CurFirmID"), the date in txtDate, the login filter from EmpCri and the sort in
' ViewState("SortExpression"). Session("CurDate") holds the day being viewed, and the date buttons
' and calendar keep it and txtDate in step. Permissions take two steps: Button_Click fills pnlPerm
' from the selected grid row, then btnAddPermn_Click inserts into Table_03, calls PostPermition
' and calls CorrectTransTimeOrder.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

Public Class TransList
        Inherits BasForm

        ''' <summary>
        ''' Opened by InitConnection_2 inside BindGridView and closed at the end of that method. The
        ''' write handlers pass it to Excute_SQL, and the permission inserts pass Nothing instead.
        ''' </summary>
        Private conn As SqlConnection
        ''' <summary>
        ''' Holds the result of the latest BindGridView query. The grid binds to the DefaultView of
        ''' its only table.
        ''' </summary>
        Dim dsTransList As DataSet
        ''' <summary>
        ''' Paired messages ending in A and E are passed together to BiMsg. Pair 100 reports an
        ''' unknown employee, 102 a missing permission reason and 104 a successful permission
        ''' insert.
        ''' </summary>
        Dim MSg100A As String = "رقم الموظف غير صحيح"
        Dim Msg101E As String = "Incorrect date range."
        Dim Msg10A As String = "Name_a"
        Dim Msg10E As String = "Name_e"
        Dim MSg100E As String = "Incorrect employee number."
        Dim Msg101A As String = "التاريخ غير صحيح"
        Dim Msg102E As String = "You must enter permission reason."
        Dim Msg102A As String = "يجب ادخال سبب الإذن"
        Dim Msg103E As String = "Can not continue, because the count of permissions per year finished."
        Dim Msg103A As String = "لا يمكن إضافة أذونات أخرى لانتهاء عدد الأذونات المسموح في السنة"
        Dim Msg104A As String = "تمت إضافة الإذن للموظف بنجاح."
        Dim Msg104E As String = "Add permission to employee completed successfully."
        Private Online As Boolean
        Private Busy As Boolean
        ''' <summary>
        ''' Key passed to UserSec.CanUserDoOperation with the operation names "Open", "Add",
        ''' "Delete" and "Edit".
        ''' </summary>
        Private formname As String = "Trans_List"

        ''' <summary>
        ''' Colours green every row on the current grid page whose lbEmp_id_ label, found inside
        ''' cell cellindex, matches Fvalue. Both sides are turned into strings first: the label text
        ''' through CurrToStr and Fvalue through AsstringF. The outer loop repeats the same pass
        ''' over the rows, so repeating it does not change which rows end up green.
        ''' </summary>
        Public Sub LocateRowDataview(ByVal cellindex As String, ByVal Fvalue As Object)
            Dim emp_id As Object
            Dim rowcount As Integer = 0
            Dim cellcount As Integer = gvTransList.Columns.Count
            For i As Integer = 0 To cellcount
                For Each GridViewRow As GridViewRow In gvTransList.Rows

                    ' FindControl searches only inside the given cell, so the lbEmp_id_ label must
                    ' sit in that column's template. If it does not, the cast result is Nothing
                    ' and reading .Text throws.
                    emp_id = CurrToStr(CType(GridViewRow.Cells(cellindex).FindControl("lbEmp_id_"), Label).Text)


                    If emp_id = AsstringF(Fvalue) Then

                        GridViewRow.BackColor = Drawing.Color.Green

                    End If

                Next

                rowcount = rowcount + 1
            Next
        End Sub

        ''' <summary>
        ''' Builds a SQL condition that limits rows by who is logged in. A manager with
        ''' Manage_Dept_ID above 0 gets a Firm_id IN list taken from DeptCRI. Any other manager gets
        ''' an equality test on Group_id. An ordinary employee gets only their own Emp_ID. A login
        ''' that is not an employee login gets an empty string, which callers read as "no extra
        ''' filter".
        ''' </summary>
        Function EmpCri() As String
            If EmployeeLogin Then
                If UserSec.secEmp_.ISManager Then

                    If (UserSec.secEmp_.Manage_Dept_ID > 0) Then
                        Return " ( Employees.Firm_id in (" & UserSec.secEmp_.DeptCRI & "))"
                    Else
                        Return " ( Employees.Group_id = " & IntToStr(UserSec.secEmp_.ManagedGroupID) & ")"
                    End If
                Else
                    Return " ( Employees.Emp_ID = " & CurrToStr(UserSec.secEmp_.Emp_ID) & ")"
                End If

            End If
            ' Empty result means no restriction. BindGridView then leaves out the extra " And "
            ' clause entirely.
            Return ""
        End Function

        ''' <summary>
        ''' Rebuilds the grid from the database on every call. The grid's data is not kept between
        ''' requests, so paging, editing, sorting and date changes all call this method again.
        ''' </summary>
        Private Sub BindGridView()


            ' txtDate must hold a parseable date here.
            Dim Curdate As Integer = DateToInt(StrToDate(txtDate.Text))


            ' A missing or zero firm in Session falls back to the first root node of TreeView1,
            ' and that value is saved so later binds reuse it. With an empty tree, firm_id stays 0
            ' and the query filters on Firm_id = 0.
            Dim firm_id As String = AsintegerF(Session("CurFirmID"))
            If firm_id = 0 Then
                If TreeView1.Nodes.Count > 0 Then
                    firm_id = TreeView1.Nodes(0).Value
                    Session("CurFirmID") = firm_id
                End If

            End If

            Dim SQL As String

            ' The connection is opened here on each bind and closed at the end of this method.
            InitConnection_2(conn, GetConnectionString())

            ' The add-transaction employee list is refilled on every bind with all employees
            ' ordered by Emp_id. It is not limited by the selected firm.
            FillDropDownList(ddlEmpName, "Select * from Employees Order By Emp_id", "Emp_id", "Name_a", GetConnectionString)
            ' When Setupdata.UseHijri is set, the integer date goes through ConvertDate, and the
            ' query compares Trans_date with the converted value. The update and delete handlers
            ' convert the same way, so their WHERE clauses hit the rows shown here.
            Dim curdateStr As String = Asstring(IIf(Setupdata.UseHijri, ConvertDate(Curdate), Curdate))

            ' Filters on firm, the optional EmpCri condition, the single day and non-admin
            ' employees, ordered by Emp_id then Trans_id. IIf evaluates both of its branches, so
            ' EmpCri runs more than once per bind. The SQL order matters only while the view sort
            ' below is empty.
            SQL = "SELECT Employees.Emp_id, Employees.Firm_id, Employees.Name_a AS EmpNameA, Employees.Name_e AS EmpNameE, " _
                & "Emp_Trans.Trans_date, Emp_Trans.Trans_id, Emp_Trans.Time_in, Emp_Trans.Time_out, Emp_Trans.Check_in, " _
                & "Emp_Trans.Check_out, Emp_Trans.Posted , Emp_Trans.Remarks, Emp_Trans.Photo_in , Emp_Trans.Photo_out, Emp_Trans.ManualEdit " _
                & "FROM Employees INNER JOIN Emp_Trans ON Employees.Emp_id = Emp_Trans.Emp_id " _
                & "Where (Employees.Firm_id = " & IntToStr(firm_id) & ") And " & IIf(EmpCri() = "", "", EmpCri() & " And ") _
                & "(Emp_Trans.Trans_date = " & curdateStr & ") " _
                & "And (Employees.Admin=0) " _
                & "Order By " _
                & "Employees.Emp_id, " _
                & "Emp_Trans.Trans_id "

            dsTransList = FillDatasetOneTable(conn, SQL, "TransList")


            ' Adds display-only string columns. Each row's stored Time_In and Time_out
            ' minute-index values are turned into time text by MinIndexStrToTimestr.
            AddCalulatedField(dsTransList.Tables(0), "TimeIn", "System.String")
            AddCalulatedField(dsTransList.Tables(0), "TimeOut", "System.String")
            For Each dr As DataRow In dsTransList.Tables(0).Rows
                dr("TimeIn") = MinIndexStrToTimestr(dr("Time_In").ToString)
                dr("TimeOut") = MinIndexStrToTimestr(dr("Time_out").ToString)


            Next
            ' The sort is applied to the DataView, not the SQL. Its value, such as "Emp_id ASC",
            ' must name a column in this result table, including aliases like EmpNameA.
            dsTransList.Tables(0).DefaultView.Sort = Convert.ToString(Me.ViewState("SortExpression"))
            gvTransList.DataSource = dsTransList.Tables(0).DefaultView
            gvTransList.DataBind()
            conn.Close()
        End Sub

        ''' <summary>
        ''' The access check runs on every request. Without "Open" permission the user is redirected
        ''' to GlobalModule.DefaultPage.
        ''' </summary>
        Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

            If Not UserSec.CanUserDoOperation(formname, "Open") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                response.Redirect(GlobalModule.DefaultPage)
                response.Flush()

                Exit Sub
            End If

            ' Defaults are set only on the first request. Postbacks rely on each event handler to
            ' call BindGridView itself.
            If Not Page.IsPostBack Then
                ' Session("CurDate") keeps today's integer before any Hijri conversion, and only
                ' txtDate shows the converted form. btn_Prev and btn_Next step from the Session
                ' value.
                Dim Today = DateToInt(System.DateTime.Now)
                txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(Today), Today))

                Session("CurDate") = CInt(Today)

                Me.ViewState("SortExpression") = "Emp_id ASC"
                FillTreeView(TreeView1, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")
                BindGridView()

            End If

        End Sub

        ''' <summary>
        ''' Adds a browser confirm prompt to the LinkButton that must be the first control in cell
        ''' 1. It is added only when RowState is exactly Normal or Alternate. RowState is a flag
        ''' value, so a row whose state also has Edit or Selected set, for example Alternate plus
        ''' Edit, gets no prompt.
        ''' </summary>
        Protected Sub gvPerson_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)

            If e.Row.RowType = DataControlRowType.DataRow Then
                If e.Row.RowState = DataControlRowState.Normal OrElse e.Row.RowState = DataControlRowState.Alternate Then

                    CType(e.Row.Cells(1).Controls(0), LinkButton).Attributes("onclick") = "if(!confirm('Are you certain you want to delete this person ?')) return false;"

                End If

            End If
        End Sub

        ''' <summary>
        ''' Setting PageIndex alone shows nothing new, because the grid holds no data between
        ''' requests. The rebind supplies the rows for the new page.
        ''' </summary>
        Protected Sub gvPerson_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvTransList.PageIndexChanging

            gvTransList.PageIndex = e.NewPageIndex
            BindGridView()

        End Sub

        ''' <summary>
        ''' EditIndex switches the chosen row to its edit template on the rebind. That template
        ''' holds the EmP_ID_, Trans_ID_, Txtime_IN_ and Txtime_Out_ text boxes that RowUpdating
        ''' reads.
        ''' </summary>
        Protected Sub gvPerson_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvTransList.RowEditing

            gvTransList.EditIndex = e.NewEditIndex
            BindGridView()
        End Sub

        Protected Sub gvPerson_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvTransList.RowCancelingEdit

            ' An EditIndex of -1 returns every row to item display.
            gvTransList.EditIndex = -1
            BindGridView()
        End Sub

        ''' <summary>
        ''' Writes the edited in and out times back to Emp_Trans. The row is found by Emp_id,
        ''' Trans_date and Trans_id. Check_in and Check_out become 1 when the matching text box is
        ''' not blank after Trim, otherwise 0, and ManualEdit is always set to 1. Users without
        ''' "Add" permission get an error and the row leaves edit mode.
        ''' </summary>
        Protected Sub gvPerson_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs)
            Dim EmP_ID_, Trans_ID_, Txtime_IN_, Txtime_Out_ As String
            If Not UserSec.CanUserDoOperation(formname, "Add") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                gvTransList.EditIndex = -1
                BindGridView()
                Exit Sub
            End If

            ' The date is read again from txtDate, so the update targets whatever day the page
            ' currently shows.
            Dim Curdate As Integer = DateToInt(StrToDate(txtDate.Text))

            ' These controls exist only in the edit template of the row being updated, found
            ' through e.RowIndex.
            EmP_ID_ = CType(gvTransList.Rows(e.RowIndex).FindControl("EmP_ID_"), TextBox).Text()
            Trans_ID_ = CType(gvTransList.Rows(e.RowIndex).FindControl("Trans_ID_"), TextBox).Text()

            Txtime_IN_ = CType(gvTransList.Rows(e.RowIndex).FindControl("Txtime_IN_"), TextBox).Text()
            Txtime_Out_ = CType(gvTransList.Rows(e.RowIndex).FindControl("Txtime_Out_"), TextBox).Text()


            Dim sql = "Update " & "[Emp_Trans]" & "Set  " _
                & "[Time_in]=" & TimestrToMinIndexStr(Txtime_IN_) _
                & "  ," _
                & "[Time_out]=" & TimestrToMinIndexStr(Txtime_Out_) _
                & "  , [Check_in]=" & IIf(Trim(Txtime_IN_) <> "", "1", "0") _
                & "  ," _
                & "[Check_out]=" & IIf(Trim(Txtime_Out_) <> "", "1", "0") _
                & "  , [ManualEdit]=1 " _
                & " where ([Emp_id]= " & CurrToStr(AscurrencyF(EmP_ID_)) _
                & ")and ([Trans_date]=" & AsstringF(IIf(Setupdata.UseHijri, ConvertDate(Curdate), Curdate)) & "  )" _
                & " and ([Trans_id]= " & IntToStr(AsIntegerF(Trans_ID_)) & " )"
            ' EditIndex is cleared after the write so the rebind shows the saved values in
            ' read-only form.
            Excute_SQL(conn, sql)

            gvTransList.EditIndex = -1
            BindGridView()
        End Sub

        ''' <summary>
        ''' Deletes one transaction using the same three-part key as the update. The key values come
        ''' from the item-template labels lbEmp_id_ and lbTrans_ID_. Without "Delete" permission the
        ''' handler exits before any SQL runs.
        ''' </summary>
        Protected Sub gvPerson_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs)

            Dim sql As String
            Dim EmP_ID_, Trans_ID_ As String
            If Not UserSec.CanUserDoOperation(formname, "Delete") Then

                RaiseError(BiMsg(MSG0001A, MSG0001E))

                Exit Sub
            End If

            Dim Curdate As Integer = DateToInt(StrToDate(txtDate.Text))

            EmP_ID_ = CType(gvTransList.Rows(e.RowIndex).FindControl("lbEmp_id_"), Label).Text()
            Trans_ID_ = CType(gvTransList.Rows(e.RowIndex).FindControl("lbTrans_ID_"), Label).Text()
            ' The date is converted under UseHijri just as BindGridView converts it, so the delete
            ' matches the row that was displayed.
            sql = " Delete From Emp_Trans Where (Emp_id=" & CurrToStr(AscurrencyF(EmP_ID_)) & ") And (Trans_date=" & AsstringF(IIf(Setupdata.UseHijri, ConvertDate(Curdate), Curdate)) _
            & ") And (Trans_id=" & IntToStr(AsIntegerF(Trans_ID_)) _
            & ")"

            Excute_SQL(conn, sql)

            BindGridView()
        End Sub

        ''' <summary>
        ''' Toggles the sort direction when the same column is clicked again. For example, "Emp_id
        ''' ASC" becomes "Emp_id DESC" on a second Emp_id click, and a click on EmpNameA gives
        ''' "EmpNameA ASC". The stored value must have the form "column direction" because element 1
        ''' of the split is read. Page_Load seeds it with "Emp_id ASC".
        ''' </summary>
        Protected Sub gvPerson_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs)
            Dim SortstrArr As String()
            Dim sortString As Char() = {" "c}


            Dim CurSortExpression As String = Me.ViewState("SortExpression").ToString()
            SortstrArr = CurSortExpression.Split(sortString)

            If SortstrArr(0) = e.SortExpression Then
                If SortstrArr(1) = "ASC" Then
                    Me.ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " DESC"
                Else
                    Me.ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " ASC"
                End If

            Else
                Me.ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " ASC"

            End If

            BindGridView()
        End Sub

        ''' <summary>
        ''' The selected node's value becomes the current firm id for this and later binds.
        ''' PageIndex is left unchanged.
        ''' </summary>
        Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged
            Dim SelTreeNode As TreeNode = TreeView1.SelectedNode
            Session("CurFirmID") = AsIntegerF(SelTreeNode.Value)

            BindGridView()

        End Sub

        ''' <summary>
        ''' Moves one day back from Session("CurDate") by way of a Date value, so month and year
        ''' boundaries are handled by IncDay. Session keeps the unconverted integer, and txtDate
        ''' shows the Hijri form when that setting is on.
        ''' </summary>
        Protected Sub btn_Prev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Prev.Click
            Dim curDate As Integer = CInt(Session("CurDate"))
            Dim d As Date = IntToDate(curDate)
            curDate = DateToInt(IncDay(d, -1))

            Session("CurDate") = CInt(curDate)
            txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(curDate), curDate))

            BindGridView()
        End Sub

        ''' <summary>
        ''' Same as btn_Prev_Click but one day forward.
        ''' </summary>
        Protected Sub btn_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Next.Click
            Dim curDate As Integer = CInt(Session("CurDate"))
            Dim d As Date = IntToDate(curDate)
            curDate = DateToInt(IncDay(d, 1))
            Session("CurDate") = CInt(curDate)
            txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(curDate), curDate))

            BindGridView()
        End Sub

        ''' <summary>
        ''' Re-parses the typed date into Session("CurDate") so the previous and next buttons step
        ''' from what the user typed.
        ''' </summary>
        Protected Sub txtDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
            Dim CurDate As Integer = DateToInt(StrToDate(txtDate.Text))
            Session("CurDate") = CInt(CurDate)
            BindGridView()

        End Sub

        ''' <summary>
        ''' Inserts one manual transaction for the employee chosen in ddlEmpName on the current
        ''' txtDate. Trans_id comes from GetNextID limited to that employee and date, so numbering
        ''' is per employee per day. Dur_id is copied from Employees. Posted is 0 and ManualEdit is
        ''' 1. Without "add" permission nothing is written.
        ''' </summary>
        Protected Sub lbtnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbtnSubmit.Click

            Dim ID As Double


            Dim dur_id As Integer


            Dim NextID As Integer
            Dim SQL As String = ""
            If Not UserSec.CanUserDoOperation(formname, "add") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))

                Exit Sub
            End If
            Dim curDate As Integer
            Dim TimeIn As String
            Dim Timeout As String
            curDate = DateToInt(StrToDate(txtDate.Text))


            ID = AscurrencyF(ddlEmpName.SelectedValue)
            TimeIn = TimestrToMinIndexStr(txttimeIN.Text)
            Timeout = TimestrToMinIndexStr(TxtTimeOut.Text)
            NextID = GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & CurrToStr(ID) & ") And (Trans_date=" & AsstringF(curDate) & ")")

            dur_id = DLookup("Employees", "Dur_id", "Emp_ID=" & CurrToStr(ID))
            SQL = "Insert Into Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Dur_id, Check_in, Check_out, Posted, ManualEdit, Remarks) Values (" & Asstring(ID) & ", " & Asstring(curDate) & ", '" _
                    & Asstring(NextID) & "', " & Asstring(TimeIn) & ", " & Asstring(Timeout) & ", " & Asstring(dur_id) & ", "
            ' Check_in is written as 0 only when the converted time string is exactly "0",
            ' otherwise as 1. Check_out follows the same rule below.
            If Asstring(TimeIn) = "0" Then
                SQL = SQL & "0" & ","
            Else
                SQL = SQL & "1" & ","
            End If

            If Asstring(Timeout) = "0" Then
                SQL = SQL & "0" & ","
            Else
                SQL = SQL & "1" & ","
            End If

            ' Doubling each apostrophe keeps the remark inside its SQL string literal.
            SQL = SQL & "0" & "," & "1" & ",'" & txtRemarks.Text.Replace("'", "''") & "')"
            Excute_SQL(conn, SQL)

            ' Clears the add panel's inputs and hides it, just as lbtnCancel_Click does.
            txtEmpID.Text = ""
            txtDate2.Text = ""
            txtRemarks.Text = ""
            txttimeIN.Text = ""
            TxtTimeOut.Text = ""


            pnlAdd.Visible = False
        End Sub

        Protected Sub lbtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbtnCancel.Click
            txtEmpID.Text = ""
            txtDate2.Text = ""
            txtRemarks.Text = ""
            txttimeIN.Text = ""
            TxtTimeOut.Text = ""


            pnlAdd.Visible = False

        End Sub

        ''' <summary>
        ''' Copies the selected employee id into txtEmpID so the id box follows the dropdown.
        ''' </summary>
        Protected Sub ddlEmpName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlEmpName.SelectedIndexChanged
            txtEmpID.Text = ddlEmpName.SelectedValue
        End Sub

        Protected Sub txtEmpID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpID.TextChanged

        End Sub


        ''' <summary>
        ''' Only shows the date-change panel. Button1_Click performs the move.
        ''' </summary>
        Protected Sub btnChangeAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeAll.Click
            pnlSelectDate.Visible = True
        End Sub

        Protected Sub gvTransList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvTransList.SelectedIndexChanged

        End Sub

        Protected Sub btn_Jump_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Jump.Click
            ' Cell index 3 is where LocateRowDataview looks for the lbEmp_id_ label.
            LocateRowDataview(3, txtFEmpID.Text)
        End Sub

        ''' <summary>
        ''' Moves every unposted transaction on the current txtDate to the date in txtDateChangeAll
        ''' and sets ManualEdit on each. The UPDATE has no firm or employee filter, so it applies to
        ''' all employees on that day. It checks no user permission. The new date is checked with
        ''' IsHijri after conversion when UseHijri is set, otherwise with IsDate_.
        ''' </summary>
        Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim sql As String
            Dim NewDate As Integer = DateToInt(StrToDate(txtDateChangeAll.Text))
            Dim curDate As Integer = DateToInt(StrToDate(txtDate.Text))
            Sure(BiMsg("سيتم تغيير كل تاريخ الحركات ", "Transactions date will be changed "))
            If Setupdata.UseHijri = True Then

                If Not IsHijri(ConvertDate(NewDate)) Then
                    RaiseError(BiMsg("التاريخ غير صحيح", "Invalid Date"))
                    Exit Sub
                End If

            Else
                If Not IsDate_(NewDate) Then
                    RaiseError(BiMsg("التاريخ غير صحيح", "Invalid Date"))
                    Exit Sub
                End If

            End If

            ' Only rows with Posted=0 are moved. The new date is passed through ConvertDate when
            ' UseHijri is set.
            sql = "Update Emp_Trans set  ManualEdit=1 ,Trans_date=" & IIf(Setupdata.UseHijri, IntToStr(ConvertDate(NewDate)), IntToStr(NewDate)) + " where (Posted=0)and((Trans_date)=" + IntToStr(curDate) + ")"

            Excute_SQL(conn, sql)

            pnlSelectDate.Visible = False
            BindGridView()
        End Sub


        Protected Sub txtDateChangeAll_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateChangeAll.TextChanged

        End Sub

        Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click
            ' The pop-up calendar stays hidden until the image is clicked, and
            ' Calendar1_SelectionChanged hides it again.
            Calendar1.Visible = True
        End Sub

        Protected Sub txtDate_DataBinding(ByVal sender As Object, ByVal e As EventArgs) Handles txtDate.DataBinding

        End Sub

        Protected Sub CalendarExtender1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)

        End Sub

        ''' <summary>
        ''' Fills txtDate from the picked calendar day, re-parses it into Session("CurDate") and
        ''' rebinds, so picking a day works the same as typing one.
        ''' </summary>
        Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
            txtDate.Text = DateToString(DateToInt(Calendar1.SelectedDate))
            Calendar1.Visible = False
            Dim CurDate As Integer = DateToInt(StrToDate(txtDate.Text))
            Session("CurDate") = CInt(CurDate)
            BindGridView()
        End Sub

        ''' <summary>
        ''' Fills the target date for the date-change panel. Button1_Click reads txtDateChangeAll,
        ''' not Session("ChangeDate").
        ''' </summary>
        Protected Sub Calendar2_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar2.SelectionChanged
            txtDateChangeAll.Text = DateToString(DateToInt(Calendar2.SelectedDate))
            Calendar2.Visible = False
            Dim ChangeDate As Integer = DateToInt(StrToDate(txtDateChangeAll.Text))
            Session("ChangeDate") = CInt(ChangeDate)
        End Sub

        Protected Sub imgPopup3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup3.Click
            Calendar2.Visible = True
        End Sub

        Protected Sub btnAddPermission_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPermission.Click
            ' Reveals the three permission choices. Button_Click hides them again whichever one is
            ' clicked.
            mniAddStartofdayPermission1.Visible = True
            mniAddPermitionorder1.Visible = True
            mniAddEndofdayPermission1.Visible = True

        End Sub

        ''' <summary>
        ''' Shared click handler for the three permission buttons, told apart by sender. The order
        ''' option redirects to Permissions_List.aspx. The start-of-day and end-of-day options need
        ''' a selected grid row, then fill pnlPerm so btnAddPermn_Click can save it. Without "Edit"
        ''' permission the handler exits after hiding the buttons.
        ''' </summary>
        Protected Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mniAddPermitionorder1.Click, mniAddStartofdayPermission1.Click, mniAddEndofdayPermission1.Click
            mniAddStartofdayPermission1.Visible = False
            mniAddPermitionorder1.Visible = False
            mniAddEndofdayPermission1.Visible = False

            Dim empID As String
            Dim TransID As String
            Dim TimeIn As String
            Dim Timeout As String


            If Not UserSec.CanUserDoOperation(formname, "Edit") Then
                RaiseError(BiMsg(Msg0003A, Msg0003E))

                Exit Sub
            End If

            'get current date.
            Dim curDate As Integer = DateToInt(StrToDate(txtDate.Text))

            If sender Is mniAddPermitionorder1 Then
                Response.Redirect("~/Main/Operations/Permissions_List.aspx")
                Exit Sub
            End If
            Dim Ts1 As Integer

            If sender Is mniAddStartofdayPermission1 Then
                ' The permission employee list shows only non-admin employees. It is filled with
                ' Nothing in place of a connection string.
                FillDropDownList(DLEmpPermistion, "Select * from Employees Where Admin=0 Order By Emp_id", "Emp_id", "Name_a", Nothing)

                Dim EmpTimes As New TTime_class

                ' SelectedRow is set only after the user selects a grid row. Without a selected
                ' row the handler stops with an error.
                If gvTransList.SelectedRow Is Nothing Then
                    RaiseError(BiMsg("يجب اختيار موظف اولا", "You must select employee first."))
                    Exit Sub
                End If

                empID = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbEmp_id_"), Label).Text
                EmpTimes.Emp_id = CurrToStr(AscurrencyF(empID))
                EmpTimes.FillTimes(curDate)

                Dim SQl As String
                ' Reads the employee's Trans_id 1 row for the day, which is their first
                ' transaction. dt.Rows(0) needs that row to exist.
                SQl = "Select * from [Emp_Trans] where ( emp_Id=" & CurrToStr(AscurrencyF(empID)) & ")and (Trans_id=1) and (trans_date=" & IntToStr(curDate) & ")"
                Dim dt As DataTable = OpenRecordSet(SQl)

                Dim Row As DataRow = dt.Rows(0)
                Dim FirstTimeIn As String
                FirstTimeIn = IntToTimeString(AsIntegerF(Row("Time_in")))
                If EmpTimes.T1a < StrToInt(TimestrToMinIndexStr(Ts1)) Then

                    Ts1 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(Time2Str(EmpTimes.T1a)), -Setupdata.TimeGap)))
                    Dim e1 As Integer = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(FirstTimeIn), -Setupdata.TimeGap - 1)))

                End If

                ' The panel defaults to a partial-day, accepted permission with an empty reason.
                ' The employee is preselected and the start-of-day option is checked.
                txtdatePrem.Text = curDate
                cbWholeDay.Checked = False
                CAccepted.Checked = True

                txtRemPerm.Text = ""
                DLEmpPermistion.SelectedValue = empID
                rbstartday.Checked = True
                rbDayEnd.Checked = False
                pnlPerm.Visible = True

            Else
                ' End-of-day reads the selected row's labels, as start-of-day does, then prefills the
                ' panel from the day's last punch and latest scheduled end.
                If sender Is mniAddEndofdayPermission1 Then

                    FillDropDownList(DLEmpPermistion, "Select * from Employees Where Admin=0 Order By Emp_id", "Emp_id", "Name_a", Nothing)

                    pnlPerm.Visible = True

                    If Not UserSec.CanUserDoOperation(formname, "Edit") Then
                        RaiseError(BiMsg(Msg0003A, Msg0003E))

                        Exit Sub
                    End If

                    If gvTransList.SelectedRow Is Nothing Then
                        RaiseError(BiMsg("يجب اختيار موظف اولا", "You must select employee first."))

                        Exit Sub
                    End If

                    Dim GridViewRow As GridViewRow
                    GridViewRow = gvTransList.SelectedRow
                    Dim EmpTimes As New TTime_class
                    If gvTransList.SelectedRow Is Nothing Then
                        RaiseError(BiMsg("يجب اختيار موظف اولا", "You must select employee first."))
                        Exit Sub
                    End If
                    empID = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbEmp_id_"), Label).Text()
                    TransID = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTrans_ID_"), Label).Text()

                    TimeIn = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTime_IN_"), Label).Text()
                    Timeout = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTime_Out_"), Label).Text()

                    EmpTimes.Emp_id = CurrToStr(AscurrencyF(empID))
                    EmpTimes.FillTimes(curDate)

                    Dim DatatableNew As DataTable
                    Dim R As DataRow
                    Dim row As DataRow()
                    Dim SQl As String
                    Dim LatestShiftEnd As Integer
                    Dim u As Integer
                    row = Nothing

                    SQl = "Select * from [Emp_Trans] where ( emp_Id=" & CurrToStr(AscurrencyF(empID)) & ")and (trans_date=" & IntToStr(curDate) & ")"
                    DatatableNew = OpenRecordSet(SQl)
                    ' Finds the highest Trans_Id from 4 down to 1 that exists for this employee
                    ' and day. With rows 1 and 2 only, the row with Trans_Id 2 is used. Trans_Id
                    ' values above 4 are never considered.
                    If Not LocateDatatable(DatatableNew, "Trans_Id =4", row) Then


                        If Not LocateDatatable(DatatableNew, "Trans_Id =3", row) Then
                            If Not LocateDatatable(DatatableNew, "Trans_Id =2", row) Then

                                If Not LocateDatatable(DatatableNew, "Trans_Id =1", row) Then

                                End If
                            End If
                        End If
                    End If
                    R = row(0)
                    ' Takes the last scheduled end that is above 0, checking T4b, T3b, T2b and
                    ' then T1b. With a two-shift schedule where only T1b and T2b are set,
                    ' LatestShiftEnd is T2b.
                    If EmpTimes.T4b > 0 Then
                        LatestShiftEnd = EmpTimes.T4b
                    Else
                        If EmpTimes.T3b > 0 Then
                            LatestShiftEnd = EmpTimes.T3b
                        Else
                            If EmpTimes.T2b > 0 Then
                                LatestShiftEnd = EmpTimes.T2b
                            Else
                                If EmpTimes.T1b > 0 Then
                                    LatestShiftEnd = EmpTimes.T1b
                                End If
                            End If
                        End If
                    End If

                    Dim MinOut As String
                    MinOut = IntToTimeString(AsIntegerF(R("Time_Out")))
                    If EmpTimes.T1a < AsIntegerF(R("Time_in")) Then
                        Dim Ts3 As Integer
                        Dim Tsr3 As Integer

                        'From in Time
                        Ts3 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(MinOut), Setupdata.TimeGap + 1)))
                        Tsr3 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(Time2Str(LatestShiftEnd)), Setupdata.TimeGap)))
                    End If

                    ' Same defaults as the start-of-day path, except that the end-of-day option is
                    ' checked instead.
                    txtdatePrem.Text = curDate
                    cbWholeDay.Checked = False
                    CAccepted.Checked = True

                    txtRemPerm.Text = ""
                    DLEmpPermistion.SelectedValue = empID
                    rbstartday.Checked = False
                    rbDayEnd.Checked = True
                    pnlPerm.Visible = True

                End If
            End If
        End Sub

        Protected Sub btnCancelPerm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelPerm.Click
            ' Hides the permission panel without saving anything.
            pnlPerm.Visible = False

        End Sub

        ''' <summary>
        ''' Saves the permission described in pnlPerm. The employee is first checked through
        ''' ddlEmpName, then the reason must not be empty, then the user needs "Edit" permission.
        ''' The start-of-day or end-of-day radio button picks how the start and end minutes Ts1 and
        ''' te1 are worked out. The same insert, posting and reordering steps then run for both
        ''' choices.
        ''' </summary>
        Protected Sub btnAddPermn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPermn.Click
            pnlPerm.Visible = False
            If ddlEmpName.Text = "" Then

            Else
                ' A count of 0 means the id picked in ddlEmpName is not in Employees, and the
                ' error shows in LblError rather than through RaiseError.
                If DCount("Employees", "Emp_id=" & CurrToStr(AscurrencyF(ddlEmpName.SelectedValue))) = 0 Then
                    LblError.Text = BiMsg(MSg100A, MSg100E)
                Else
                    Dim MaxPerm As Integer = DLookup("Employees", "YearPermissions", "Emp_id=" & CurrToStr(AscurrencyF(ddlEmpName.SelectedValue)))
                    If txtRemPerm.Text = "" Then
                        LblError.Text = BiMsg(Msg102A, Msg102E)


                    Else

                        If Not UserSec.CanUserDoOperation(formname, "Edit") Then
                            RaiseError(BiMsg(Msg0003A, Msg0003E))

                            Exit Sub
                        End If

                        'get current date.
                        Dim curDate As Integer = DateToInt(StrToDate(txtDate.Text))

                        ' Ts1 and te1 are the permission's start and end minute indexes, written
                        ' to Table_03 and passed to PostPermition. In the start-of-day path they
                        ' are set only inside the If below, otherwise both stay 0.
                        Dim Ts1 As Integer
                        Dim te1 As Integer
                        Dim TransEmpID As Double

                        If rbstartday.Checked Then

                            Dim EmpTimes As New TTime_class
                            ' The permission is stored for the employee chosen in DLEmpPermistion,
                            ' not ddlEmpName.
                            EmpTimes.Emp_id = CurrToStr(AscurrencyF(DLEmpPermistion.SelectedValue))
                            EmpTimes.FillTimes(curDate)


                            If EmpTimes.T1a < StrToInt(TimestrToMinIndexStr(Ts1)) Then

                                Ts1 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(Time2Str(txttimeinPerm.Text)), -Setupdata.TimeGap)))
                                te1 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(txttimeOutPerm.Text), -Setupdata.TimeGap - 1)))



                            End If

                            Dim perm_Date As Integer
                            Dim Dur_ID As Integer
                            Dim Posted As Boolean
                            Dim Addrec As Boolean
                            Dim RaiseMsg As Boolean
                            Dim RaiseMsg1 As Boolean
                            Dim RaiseMsg2 As Boolean
                            Dim RaiseMsg3 As Boolean
                            Dim RaiseMsg4 As Boolean
                            Dim title As String
                            Dim Perm_Reason As String

                            perm_Date = DateToInt(StrToDate(txtdatePrem.Text))
                            Dur_ID = 0

                            ' The value named Posted comes from the whole-day box and fills the
                            ' Whole_Day column. The Posted column itself is written as the literal
                            ' 1.
                            Posted = cbWholeDay.Checked
                            Addrec = CAccepted.Checked

                            RaiseMsg = Not CAccepted.Checked
                            Perm_Reason = txtRemPerm.Text
                            pnlPerm.Visible = False

                            ' Empty criteria make GetNextID number Trans_id across all of
                            ' Table_03, not per employee.
                            Dim PermID = GetNextID("Table_03", "Trans_id", "")
                            Dim sql As String
                            sql = "Insert into [Table_03] " _
                                            & "([Trans_id],[Emp_id],[Trans_date],[Time_in],[Time_out],[Whole_Day],[Remarks],[Posted],[Is_Accepted],[User_id],[Added_Emp_ID],[Managed_Emp_ID]) " _
                                            & "values ( " & IntToStr(PermID) _
                                            & "," & CurrToStr(EmpTimes.Emp_id) _
                                            & "," & AsstringF(perm_Date) _
                                            & "," & AsstringF(Ts1) _
                                            & "," & AsstringF(te1) _
                                            & "," & IIf(Posted, "1", "0") _
                                            & ",'" & Perm_Reason.Replace("'", "''") _
                                            & "',1," & IIf(Addrec, "1", "0")


                            ' Adds the last three columns, User_id, Added_Emp_ID and
                            ' Managed_Emp_ID. An employee login writes User_id 0 and its own id as
                            ' Added_Emp_ID. It fills Managed_Emp_ID with its own id only when the
                            ' permission is accepted and the employee is a manager, otherwise 0.
                            ' Any other login writes its id as User_id and 0 for the other two.
                            If EmployeeLogin Then
                                sql = sql & ",0" & "," & currAsStrF(UserSec.secEmp_.Emp_ID)
                                If (Addrec) Then
                                    If UserSec.secEmp_.ISManager Then
                                        sql = sql & "," & currAsStrF(UserSec.secEmp_.Emp_ID)
                                    Else

                                        sql = sql & ",0"
                                    End If
                                Else
                                    sql = sql & ",0"
                                End If
                            Else
                                sql = sql & "," & currAsStrF(UserSec.secEmp.Emp_ID) & ",0,0"

                            End If

                            sql = sql & ")"

                            ' Passing Nothing leaves Excute_SQL to supply its own connection.
                            Excute_SQL(Nothing, sql)

                            ' PostPermition receives the minute indexes turned back into times
                            ' through STrToTime, plus the whole-day flag and the reason.
                            EmpTimes.PostPermition(perm_Date, Posted, Perm_Reason, STrToTime(Ts1), STrToTime(te1))
                            Dim CTR As New TClockTransRead

                            Dim Dur_IDMan As Integer
                            ' The duration is taken first from the Times_c row whose Start_Date to
                            ' End_Date range covers the day. If that lookup returns 0, the
                            ' employee's default Dur_id is used. CorrectTransTimeOrder then
                            ' reorders the day's transactions using that duration.
                            Dur_IDMan = DLookup("Times_c", "Dur_ID", "(Start_Date<=" & IntToStr(curDate) & ")and(End_Date>=" & IntToStr(curDate) & ")and(emp_ID=" & CurrToStr(EmpTimes.Emp_id) & ")")
                            If Dur_IDMan = 0 Then
                                Dur_IDMan = DLookup("Employees", "Dur_id", "(Emp_id=" & CurrToStr(EmpTimes.Emp_id) & ")")
                            End If
                            TransEmpID = AscurrencyF(EmpTimes.Emp_id)
                            CTR.CorrectTransTimeOrder(TransEmpID, curDate, False, Dur_IDMan)
                            Show_msg(BiMsg(Msg104A, Msg104E), "")

                        Else
                            ' The end-of-day path works out Ts1 and te1 from the selected row's
                            ' transactions and schedule, not from the panel's time boxes.
                            If rbDayEnd.Checked Then
                                Dim empID As String
                                Dim EmpTimes As New TTime_class

                                Dim TransID As String
                                Dim TimeIn As String
                                Dim Timeout As String
                                If gvTransList.SelectedRow Is Nothing Then
                                    RaiseError(BiMsg("يجب اختيار موظف اولا", "You must select employee first."))
                                    Exit Sub
                                End If
                                empID = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbEmp_id_"), Label).Text()
                                TransID = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTrans_ID_"), Label).Text()
                                TimeIn = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTime_IN_"), Label).Text()
                                Timeout = CType(gvTransList.Rows(gvTransList.SelectedIndex).FindControl("lbTime_Out_"), Label).Text()

                                EmpTimes.Emp_id = CurrToStr(AscurrencyF(empID))
                                EmpTimes.FillTimes(curDate)

                                Dim DatatableNew As DataTable
                                Dim R As DataRow
                                Dim row As DataRow()
                                Dim sql As String
                                row = Nothing

                                sql = "Select * from [Emp_Trans] where ( emp_Id=" & CurrToStr(AscurrencyF(empID)) & ")and (trans_date=" & IntToStr(curDate) & ")"
                                DatatableNew = OpenRecordSet(sql)
                                If Not LocateDatatable(DatatableNew, "Trans_Id =4", row) Then


                                    If Not LocateDatatable(DatatableNew, "Trans_Id =3", row) Then
                                        If Not LocateDatatable(DatatableNew, "Trans_Id =2", row) Then

                                            If Not LocateDatatable(DatatableNew, "Trans_Id =1", row) Then

                                            End If
                                        End If
                                    End If
                                End If
                                R = row(0)
                                ' te1 starts as the last scheduled end above 0, checking T4b, T3b,
                                ' T2b and then T1b, the same order Button_Click uses.
                                If EmpTimes.T4b > 0 Then
                                    te1 = EmpTimes.T4b
                                Else
                                    If EmpTimes.T3b > 0 Then
                                        te1 = EmpTimes.T3b
                                    Else
                                        If EmpTimes.T2b > 0 Then
                                            te1 = EmpTimes.T2b
                                        Else
                                            If EmpTimes.T1b > 0 Then
                                                te1 = EmpTimes.T1b
                                            End If
                                        End If
                                    End If
                                End If

                                Dim MinOut As String
                                MinOut = IntToTimeString(AsIntegerF(R("Time_Out")))
                                ' When the scheduled first start T1a is earlier than the chosen
                                ' row's Time_in, the permission starts TimeGap+1 minutes after
                                ' that row's Time_Out and ends TimeGap minutes after the scheduled
                                ' end. With TimeGap 5 the offsets are 6 and 5 minutes. Otherwise
                                ' Ts1 stays 0 and te1 stays as the raw scheduled end.
                                If EmpTimes.T1a < AsIntegerF(R("Time_in")) Then

                                    'From in Time
                                    Ts1 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(MinOut), Setupdata.TimeGap + 1)))
                                    te1 = TimeToMinIndex(TimeToInt(IncMinute(STrToTime(te1), Setupdata.TimeGap)))
                                End If

                                Dim perm_Date As Integer
                                Dim Dur_ID As Integer
                                Dim Posted As Boolean
                                Dim Addrec As Boolean
                                Dim RaiseMsg As Boolean
                                Dim RaiseMsg1 As Boolean
                                Dim RaiseMsg2 As Boolean
                                Dim RaiseMsg3 As Boolean
                                Dim RaiseMsg4 As Boolean
                                Dim title As String
                                Dim Perm_Reason As String
                                Dim Dur_ID1 As Integer
                                perm_Date = DateToInt(StrToDate(txtdatePrem.Text))
                                Dur_ID = 0

                                Posted = cbWholeDay.Checked
                                Addrec = CAccepted.Checked

                                RaiseMsg = Not CAccepted.Checked
                                Perm_Reason = txtRemPerm.Text

                                pnlPerm.Visible = False

                                ' From here on the insert, the posting, the duration lookup and
                                ' the reordering are the same as in the start-of-day path above.
                                Dim PermID = GetNextID("Table_03", "Trans_id", "")
                                sql = "Insert into [Table_03] " _
                                           & "([Trans_id],[Emp_id],[Trans_date],[Time_in],[Time_out],[Whole_Day],[Remarks],[Posted],[Is_Accepted],[User_id],[Added_Emp_ID],[Managed_Emp_ID]) " _
                                           & "values ( " & IntToStr(PermID) _
                                           & "," & CurrToStr(EmpTimes.Emp_id) _
                                           & "," & AsstringF(perm_Date) _
                                           & "," & AsstringF(Ts1) _
                                           & "," & AsstringF(te1) _
                                           & "," & IIf(Posted, "1", "0") _
                                           & ",'" & Perm_Reason.Replace("'", "''") _
                                           & "',1," & IIf(Addrec, "1", "0")


                                If EmployeeLogin Then
                                    sql = sql & ",0" & "," & currAsStrF(UserSec.secEmp_.Emp_ID)
                                    If (Addrec) Then
                                        If UserSec.secEmp_.ISManager Then
                                            sql = sql & "," & currAsStrF(UserSec.secEmp_.Emp_ID)
                                        Else

                                            sql = sql & ",0"
                                        End If
                                    Else
                                        sql = sql & ",0"
                                    End If
                                Else
                                    sql = sql & "," & currAsStrF(UserSec.secEmp.Emp_ID) & ",0,0"

                                End If

                                sql = sql & ")"

                                Excute_SQL(Nothing, sql)

                                EmpTimes.PostPermition(perm_Date, Posted, Perm_Reason, STrToTime(Ts1), STrToTime(te1))

                                Dim CTR As New TClockTransRead
                                Dim Dur_IDMan As Integer
                                Dur_IDMan = DLookup("Times_c", "Dur_ID", "(Start_Date<=" & IntToStr(curDate) & ")and(End_Date>=" & IntToStr(curDate) & ")and(emp_ID=" & CurrToStr(EmpTimes.Emp_id) & ")")
                                If Dur_IDMan = 0 Then
                                    Dur_IDMan = DLookup("Employees", "Dur_id", "(Emp_id=" & CurrToStr(EmpTimes.Emp_id) & ")")
                                End If
                                TransEmpID = AscurrencyF(EmpTimes.Emp_id)
                                CTR.CorrectTransTimeOrder(TransEmpID, curDate, False, Dur_IDMan)
                                Show_msg(BiMsg(Msg104A, Msg104E), "")
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        Protected Sub btn_AddTrans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_AddTrans.Click

            ' Only reveals the add panel. lbtnSubmit_Click saves the entry, and lbtnCancel_Click
            ' clears and hides the panel.
            pnlAdd.Visible = True

        End Sub


End Class
