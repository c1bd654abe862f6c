Imports System.Data.SqlClient

''' <summary>
''' Web form listing the access-control transactions of one firm on one day. Every grid event, date
''' change and firm change ends in BindGridView, which rebuilds the list from the database each
''' time.
''' </summary>
Public Class ACTrans_List
    Inherits BasForm
    ''' <summary>
    ''' Opened by InitConnection_2 in BindGridView and closed at the end of it. The update and
    ''' delete handlers also pass it to Excute_SQL before they rebind.
    ''' </summary>
    Private conn As SqlConnection
    ''' <summary>
    ''' Holds the result of the last BindGridView query, one table named TransList.
    ''' </summary>
    Dim dsTransList As DataSet
    Private Online As Boolean
    Private Busy As Boolean ' not busy

    ''' <summary>
    ''' Permission key passed to UserSec.CanUserDoOperation for the Open, Add and Delete checks.
    ''' </summary>
    Private formname As String = "ACTrans_List"


    ''' <summary>
    ''' Colours green every row on the current grid page whose employee id label, found in cell
    ''' cellindex, matches Fvalue. Both sides are turned into strings first, with CurrToStr and
    ''' AsstringF, so typed text can be compared with the label text.
    ''' </summary>
    Sub LocateRowDataview(ByVal cellindex As String, ByVal Fvalue As Object)
        Dim i As Integer
        Dim j As Integer
        Dim row As GridViewRow
        Dim RowEmpId As Object
        i = 0
        For j = 0 To gvTransList.Columns.Count
            For Each row In gvTransList.Rows()

                RowEmpId = CurrToStr(CType(row.Cells(cellindex).FindControl("lbEmp_id_"), Label).Text)

                If RowEmpId = AsstringF(Fvalue) Then

                    row.BackColor = Drawing.Color.Green
                End If
            Next

            i = i + 1
        Next j

    End Sub

    ''' <summary>
    ''' Builds the extra WHERE condition that limits rows to the employees the logged-in user may
    ''' see. It returns an empty string when the user did not log in as an employee. Otherwise it
    ''' returns the departments in DeptCRI for a manager with Manage_Dept_ID &gt; 0, the managed
    ''' group for any other manager, or only the user's own Emp_ID.
    ''' </summary>
    Function EmpCri() As String
        If Not EmployeeLogin Then
            Return ""
        End If

        If UserSec.secEmp_.ISManager Then
            If UserSec.secEmp_.Manage_Dept_ID > 0 Then
                Return " ( " + "Employees.Firm_id in (" + UserSec.secEmp_.DeptCRI + "))"
            Else
                Return " ( " + "Employees.Group_id = " + IntToStr(UserSec.secEmp_.ManagedGroupID) + ")"
            End If
        Else
            Return " ( " + " Employees.Emp_ID = " + CurrToStr(UserSec.secEmp_.Emp_ID) + ")"

        End If

    End Function

    ''' <summary>
    ''' The single refresh path for the grid. It reads the firm from Session, the date from txtDate
    ''' and the sort from ViewState, queries the transactions, adds a display time column and binds
    ''' the sorted view.
    ''' </summary>
    Private Sub BindGridView()
        Dim SQL As String, FirmId As String = ""
        Dim CurDate As Integer = DateToInt(StrToDate(txtDate.Text))
        Dim CurDate_ As String
        FirmId = AsIntegerF(Session("CurFirmID"))
        ' When no firm is in Session yet, the first root node of the firm tree becomes the current
        ' firm and is saved so later postbacks reuse it. If the tree is empty, FirmId stays 0.
        If FirmId = 0 Then
            If TreeView1.Nodes.Count > 0 Then
                FirmId = TreeView1.Nodes(0).Value
                Session("CurFirmID") = FirmId
            End If
        End If
        Call InitConnection_2(conn, GetConnectionString())

        ' When Setupdata.UseHijri is set, Trans_date is compared with ConvertDate(CurDate);
        ' otherwise it is compared with the integer date itself.
        CurDate_ = Asstring(IIf(Setupdata.UseHijri, ConvertDate(CurDate), CurDate))
        ' Rows must match the firm, the EmpCri scope and the date, and admin employees are left
        ' out. The " And " after EmpCri is added only when it returns text, so the WHERE clause
        ' stays well formed in both cases.
        SQL = "SELECT	Employees.Emp_id, Employees.Firm_id, Employees.Name_a AS EmpNameA,Employees.Name_e AS EmpNameE, " _
           + "Emp_ACTrans.Trans_date, Emp_ACTrans.Trans_id, Emp_ACTrans.TransTime," + _
            "Emp_ACTrans.Check_in, Emp_ACTrans.Check_out, Emp_ACTrans.Posted, Emp_ACTrans.deviceId," + _
            "Emp_ACTrans.Dur_id, Emp_ACTrans.Remarks, Emp_ACTrans.ManualEdit, Emp_ACTrans.Photo_ " + _
             "FROM  Employees INNER JOIN Emp_ACTrans ON Employees.Emp_id = Emp_ACTrans.Emp_id" _
            + " Where (Employees.Firm_id = " + IntToStr(FirmId) + ") And " + _
             IIf(EmpCri() = "", "", EmpCri() + " And ") + _
               "( Emp_ACTrans.Trans_date = " + CurDate_ + ") " + _
              "And (Employees.Admin=0) " + _
              "Order By " + _
              "Employees.Emp_id, " + _
              " Emp_ACTrans.TransTime "

        dsTransList = FillDatasetOneTable(conn, SQL, "TransList")
        Dim dt As DataTable = dsTransList.Tables(0)
        ' TransTime holds a minute index. TransTime_ is added as a text column, and each row is
        ' filled through MinIndexStrToTimestr for display.
        AddCalulatedField(dt, "TransTime_", "System.String")

        For Each dr As DataRow In dsTransList.Tables(0).Rows
            dr("TransTime_") = MinIndexStrToTimestr(dr("TransTime").ToString)
        Next
        ' The DefaultView sort replaces the SQL Order By whenever ViewState holds an expression.
        ' Page_Load sets the first one to "Emp_id ASC".
        dt.DefaultView.Sort = Convert.ToString(Me.ViewState("SortExpression"))
        gvTransList.DataSource = dt.DefaultView
        gvTransList.DataBind()

        conn.Close()
    End Sub

    ''' <summary>
    ''' The Open permission is checked before anything else, and a refused user is redirected to
    ''' DefaultPage. Only the first request sets up the page; postbacks depend on the event handlers
    ''' to rebind.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim CurDate As Integer
        Dim NodeList As TreeView
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()

            Exit Sub
        End If

        If Not IsPostBack Then
            ' Today's integer date goes to Session("CurDate"), which the Prev and Next buttons
            ' step from. txtDate shows the Hijri form when Setupdata.UseHijri is set.
            CurDate = DateToInt(Now)
            txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(CurDate), CurDate))
            Session("CurDate") = CurDate
            Me.ViewState("SortExpression") = "Emp_id ASC"
            NodeList = TreeView1

            ' Loads the firm hierarchy from [Firms], linking children through Parent_id from root
            ' 0, with Firm_id as node value and Name_a and Name_e as captions.
            FillTreeView(NodeList, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")
            TreeView1 = NodeList

            BindGridView()
        End If


        CurDate = Session("ChangeDate")


    End Sub

    Protected Sub gvPerson_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim Editable As Integer
        ' Make sure we aren't in header/footer rows
        If e.Row.RowType = DataControlRowType.DataRow Then

            ' RowState is a set of flags, so a row that is also in edit or selected state equals
            ' neither value. Only plain Normal or Alternate rows get Editable = 1.
            If e.Row.RowState = DataControlRowState.Normal _
            OrElse e.Row.RowState = DataControlRowState.Alternate _
            Then
                Editable = 1
            Else
                Editable = 0
            End If
            If Editable Then

            End If
        End If


    End Sub

    ''' <summary>
    ''' The grid keeps no data source between posts, so changing the page, entering edit mode or
    ''' cancelling edit each set the index and then query again through BindGridView.
    ''' </summary>
    Protected Sub gvPerson_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvTransList.PageIndexChanging
        gvTransList.PageIndex = e.NewPageIndex

        BindGridView()
    End Sub

    Protected Sub gvPerson_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvTransList.RowEditing
        gvTransList.EditIndex = e.NewEditIndex

        BindGridView()
    End Sub

    Protected Sub gvPerson_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvTransList.RowCancelingEdit
        gvTransList.EditIndex = -1

        BindGridView()
    End Sub

    ''' <summary>
    ''' Saving an edited row needs the "Add" permission. A refused user is taken out of edit mode.
    ''' </summary>
    Protected Sub gvPerson_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs)
        ' Retrieve the TextBoxes out of the Edit GridView row based on
        ' known e.RowIndex
        Dim txtEMP_ID As TextBox
        Dim txtTrans_ID As TextBox
        Dim txtTime_in As TextBox
        Dim txtTime_out As TextBox
        Dim SQL As Object
        Dim CurDate As Integer
        Dim EMP_ID As String, Trans_ID As String, Time_In As String, Time_out As String
        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            gvTransList.EditIndex = -1
            BindGridView()
            Exit Sub
        End If

        ' The row key uses the date currently in txtDate together with the Emp_id and Trans_id
        ' typed in the edit row.
        CurDate = DateToInt(StrToDate(txtDate.Text))


        txtEMP_ID = CType(gvTransList.Rows(e.RowIndex).FindControl("EmP_ID_"), TextBox)
        EMP_ID = txtEMP_ID.Text

        txtTrans_ID = CType(gvTransList.Rows(e.RowIndex).FindControl("Trans_ID_"), TextBox)
        Trans_ID = txtTrans_ID.Text

        txtTime_in = CType(gvTransList.Rows(e.RowIndex).FindControl("Txtime_IN_"), TextBox)
        Time_In = txtTime_in.Text

        txtTime_out = CType(gvTransList.Rows(e.RowIndex).FindControl("Txtime_Out_"), TextBox)
        Time_out = txtTime_out.Text

        ' Both times are stored as minute indexes. Check_in and Check_out become 1 only when their
        ' text is not blank, and ManualEdit = 1 marks the row as changed by hand.
        SQL = "Update [Emp_ACTrans]" + _
          "Set  [TransTime]=" + TimestrToMinIndexStr(Time_In) + "  ," + _
          "[Time_out]=" + TimestrToMinIndexStr((Time_out)) + "  , " + _
         "[Check_in]=" + IIf(Trim(Time_In) <> "", "1", "0") + "  ," + _
          "[Check_out]=" + IIf(Trim(Time_out) <> "", "1", "0") + "  , " + _
          "[ManualEdit]=1 " + _
          " where ([Emp_id]= " + CurrToStr(AscurrencyF(EMP_ID)) + ")" + _
          "and ([Trans_date]=" + AsstringF(CurDate) + "  )" + _
          " and ([Trans_id]= " + CurrToStr(AscurrencyF(Trans_ID)) + " )"
        Excute_SQL(conn, SQL)

        gvTransList.EditIndex = -1

        BindGridView()
    End Sub

    ''' <summary>
    ''' Deleting needs the "Delete" permission. On refusal the grid is not rebound.
    ''' </summary>
    Protected Sub gvPerson_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs)
        Dim SQL As String
        Dim CurDate As Integer
        Dim EMP_ID As String, Trans_ID As String
        If Not UserSec.CanUserDoOperation(formname, "Delete") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))

            Exit Sub
        End If


        CurDate = DateToInt(StrToDate(txtDate.Text))

        ' The key is read from the labels of the displayed row, not from edit text boxes. The date
        ' again comes from txtDate.
        EMP_ID = CType(gvTransList.Rows(e.RowIndex).FindControl("lbEmp_id_"), Label).Text
        Trans_ID = CType(gvTransList.Rows(e.RowIndex).FindControl("lbTrans_ID_"), Label).Text


        SQL = " Delete From Emp_ACTrans" + _
        " Where (Emp_id=" + CurrToStr(AscurrencyF(EMP_ID)) + ")" + _
        " And (Trans_date=" + AsstringF(CurDate) + ")" + _
        " And (Trans_id=" + CurrToStr(AscurrencyF(Trans_ID)) + ")"

        Excute_SQL(conn, SQL)

        BindGridView()
    End Sub

    ''' <summary>
    ''' ViewState holds "column direction", split on the space. Clicking the same column flips the
    ''' direction: "Emp_id ASC" becomes "Emp_id DESC". Clicking another column starts ascending:
    ''' "EmpNameA ASC".
    ''' </summary>
    Protected Sub gvPerson_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs)
        Dim SortExpression() As String
        Dim Exp As String = Me.ViewState("SortExpression").ToString
        SortExpression = Exp.Split(" ")

        If SortExpression(0) = e.SortExpression Then
            If SortExpression(1) = "ASC" Then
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
    ''' Choosing a firm in the tree stores its id as the current firm, which BindGridView then
    ''' reads.
    ''' </summary>
    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged
        Dim tn As TreeNode
        tn = TreeView1.SelectedNode
        Session("CurFirmID") = AsIntegerF(tn.Value)
        BindGridView()
    End Sub

    ''' <summary>
    ''' Steps one day back from Session("CurDate"), not from the text box. It then rewrites txtDate,
    ''' in Hijri form when configured, so BindGridView reads the new date.
    ''' </summary>
    Protected Sub btn_Prev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Prev.Click
        Dim CurDate As Integer

        CurDate = Session("CurDate")
        CurDate = DateToInt(IncDay(IntToDate(CurDate), -1))
        Session("CurDate") = CurDate
        txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(CurDate), CurDate))

        BindGridView()
    End Sub

    ''' <summary>
    ''' Same as btn_Prev_Click but one day forward.
    ''' </summary>
    Protected Sub btn_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Next.Click
        Dim CurDate As Integer

        CurDate = Session("CurDate")
        CurDate = DateToInt(IncDay(IntToDate(CurDate), 1))
        Session("CurDate") = CurDate
        txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(CurDate), CurDate))
        BindGridView()

    End Sub

    ''' <summary>
    ''' Keeps Session("CurDate") in step with a typed date, so Prev and Next start from it.
    ''' </summary>
    Protected Sub txtDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        Dim CurDate As Integer

        CurDate = DateToInt(StrToDate(txtDate.Text))
        Session("CurDate") = CurDate

        BindGridView()
    End Sub

    Protected Sub gvTransList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvTransList.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Highlights the rows whose employee id label in cell 3 matches the id typed in txtFEmpID.
    ''' </summary>
    Protected Sub btn_Jump_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Jump.Click
        LocateRowDataview(3, txtFEmpID.Text)
    End Sub

    Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click
        Calendar1.Visible = True
    End Sub

    Protected Sub txtDate_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.DataBinding

    End Sub


    Protected Sub CalendarExtender1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Writes the picked date without Hijri conversion, hides the calendar, and stores the date in
    ''' Session before rebinding.
    ''' </summary>
    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        Dim CurDate As Integer

        txtDate.Text = DateToString(DateToInt(Calendar1.SelectedDate))
        Calendar1.Visible = False
        CurDate = DateToInt(StrToDate(txtDate.Text))
        Session("CurDate") = CurDate

        BindGridView()

    End Sub

    Protected Sub btn_Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Print.Click

    End Sub
End Class
