' Manages the Times_C entries that tie employees to the duration held in Session("CurDurId").
' BindGridView is the single refresh path: it reloads the current firm's employees into
' gvEmployees and the duration's Times_C rows into gvTransList. Every grid event and button
' handler changes session, view state or table data first and then calls BindGridView to redraw
' both grids. The handlers share the session keys CurFirmID, CurDurId, start_date and End_date.
' Before any change they check the Open, Add or Delete permission for this form through UserSec.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.UI.WebControls
Public Class Dur_Emp_List
    Inherits BasForm
    Dim conn As SqlConnection
    Dim dsTransList As DataSet
    Dim Online, Busy As Boolean
    Dim formname As String = "Dur_Emp_List"
    ''' <summary>
    ''' Colors green each gvTransList row whose lbEmp_id_ label, formatted by CurrToStr, equals
    ''' AsstringF of Fvalue; other rows keep their color.
    ''' </summary>
    Sub LocateRowDataview(ByVal cellindex As String, ByVal Fvalue As Object)
        Dim i As Integer = 0
        Dim RowEmpId As Object

        ' The bound includes Columns.Count, so the row scan runs Columns.Count + 1 times, and
        ' every pass colors the same rows.
        For r As Integer = 0 To Me.gvTransList.Columns.Count
            For Each myrow As GridViewRow In Me.gvTransList.Rows
                RowEmpId = CurrToStr(CType(myrow.Cells(cellindex).FindControl("lbEmp_id_"), Label).Text)

                If RowEmpId = AsstringF(Fvalue) Then
                    myrow.BackColor = Color.Green
                End If

            Next

            i = i + 1

        Next

    End Sub
    ''' <summary>
    ''' Reads the current firm and duration from session, fills both grids and closes the connection
    ''' that InitConnection_2 opened, so each call works on a fresh connection.
    ''' </summary>
    Private Sub BindGridView()
        Dim strFirm_id As String
        strFirm_id = AsIntegerF(Session("CurFirmID"))
        Dim CurDur_id As Integer
        CurDur_id = CType(Session("CurDurId"), Integer)
        Dim Start_date, End_date As Integer
        Start_date = CType(Session("start_date"), Integer)
        End_date = CType(Session("End_date"), Integer)
        Dim dBempList As DataTable
        InitConnection_2(conn, GetConnectionString)

        ' The employee list is limited to the selected firm, and btn_Add later reads the employee
        ' id from cell 1 of the selected row.
        Dim strSQL As String = "Select * from Employees where Firm_Id= " + IntToStr(strFirm_id) + "Order By Emp_id"

        dBempList = FillDatasetOneTable(conn, strSQL, "dsempList").Tables(0)
        Me.gvEmployees.DataSource = dBempList
        Me.gvEmployees.DataBind()
        ' The transaction list is filtered only by duration, and the join adds the employee names
        ' Name_a and Name_e to each Times_C row.
        strSQL = "select Times_C.*,Name_a,Name_e from (Times_C inner join employees  on (Times_C.Emp_ID=Employees.emp_Id)) where Times_C.Dur_Id=" + IntToStr(CurDur_id) + " Order By Employees.Emp_id "

        dsTransList = FillDatasetOneTable(conn, strSQL, "EmpDurList")
        ' Start_Date and End_Date are stored as integers, and these added string columns hold
        ' their DateToString text for the grid's display and edit templates.
        AddCalulatedField(dsTransList.Tables(0), "Start_Date_", "System.String")
        AddCalulatedField(dsTransList.Tables(0), "End_Date_", "System.String")

        For Each r As DataRow In dsTransList.Tables(0).Rows
            r("Start_Date_") = DateToString(AsIntegerF(r("Start_Date")))
            r("End_Date_") = DateToString(AsIntegerF(r("End_Date")))
        Next

        ' Sorting happens in memory on the DataView, using a "column direction" string such as
        ' "Emp_id ASC". Paging then works on the sorted view.
        dsTransList.Tables(0).DefaultView.Sort = Convert.ToString(ViewState("SortExpression"))
        Me.gvTransList.DataSource = dsTransList.Tables(0).DefaultView
        Me.gvTransList.DataBind()
        conn.Close()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The Open check runs on every request, postbacks included, and a user without it is
        ' redirected to DefaultPage.
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Only the first request sets the default sort and fills the firm tree, and later requests
        ' rely on view state and on handlers calling BindGridView.
        If Not IsPostBack Then
            ViewState("SortExpression") = "Emp_id ASC"

            'Populate TreeView
            FillTreeView(Me.TreeView1, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")

            BindGridView()
        End If
    End Sub


    Protected Sub gvPerson_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs)

        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Only rows whose state is exactly Normal or Alternate get the confirm prompt.
            ' Selected or editing rows carry combined flags and are skipped. When the user answers
            ' no, returning false stops the delete postback.
            If (e.Row.RowState = DataControlRowState.Normal Or e.Row.RowState = DataControlRowState.Alternate) Then
                ' This cast may fail when you have more header/footer rows
                DirectCast(e.Row.Cells(1).Controls(0), LinkButton).Attributes("onclick") = "if(!confirm('Are you certain you want to delete this person ?')) return false;"
            End If
        End If

    End Sub

    ''' <summary>
    ''' PageIndex must be set before rebinding, or the grid would redraw the old page.
    ''' </summary>
    Protected Sub gvPerson_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvTransList.PageIndexChanging
        gvTransList.PageIndex = e.NewPageIndex

        BindGridView()
    End Sub
    ''' <summary>
    ''' Rebinding with EditIndex set renders that row with its edit template, which supplies the
    ''' textboxes read in gvPerson_RowUpdating.
    ''' </summary>
    Protected Sub gvPerson_RowEditing(ByVal sender As Object, ByVal e As GridViewEditEventArgs) Handles gvTransList.RowEditing
        gvTransList.EditIndex = e.NewEditIndex

        BindGridView()

    End Sub
    Protected Sub gvPerson_RowCancelingEdit(ByVal sender As Object, ByVal e As GridViewCancelEditEventArgs) Handles gvTransList.RowCancelingEdit
        ' -1 leaves edit mode, and the rebind restores the item templates.
        gvTransList.EditIndex = -1

        BindGridView()

    End Sub

    Protected Sub gvPerson_RowUpdating(ByVal sender As Object, ByVal e As GridViewUpdateEventArgs)
        ' Without Add rights the row still leaves edit mode and the grid is rebound, so it does
        ' not stay stuck in editing.
        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            gvTransList.EditIndex = -1
            BindGridView()
            Exit Sub
        End If

        Dim strEmpID, StrSQL, strDur_id As String
        strEmpID = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("EmP_ID_"), TextBox).Text
        strDur_id = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("txtDur_id"), TextBox).Text
        Dim StartDat, EndDate As String
        StartDat = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("TxtStart_Date_"), TextBox).Text
        EndDate = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("TxtEnd_Date_"), TextBox).Text

        ' The edited text is parsed to a date and converted to the integer form stored in Times_C,
        ' then written into the SQL as a plain number.
        StartDat = IntToStr(DateToInt(StringToDate(StartDat)))
        EndDate = IntToStr(DateToInt(StringToDate(EndDate)))
        ' The employee id is passed through AscurrencyF and CurrToStr so it reaches the SQL as
        ' numeric text, and the duration id comes from the row's txtDur_id textbox.
        StrSQL = "Update [Times_C]Set  [Start_Date]=" & StartDat & "  ,[End_date]=" & EndDate & "  where ([Emp_id]= " & CurrToStr(AscurrencyF(strEmpID)) & ")and  ([Dur_ID]= " & IntToStr(AsIntegerF(strDur_id)) & " )"
        Excute_SQL(conn, StrSQL)

        gvTransList.EditIndex = -1
        BindGridView()
    End Sub

    Protected Sub gvPerson_RowDeleting(sender As Object, e As GridViewDeleteEventArgs)
        If UserSec.CanUserDoOperation(formname, "Delete") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim StrSQL, strEmp_id, strDurid As String
        ' A deleted row is in item mode, so its keys come from the labels rather than from
        ' textboxes.
        strEmp_id = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("lbEmp_id_"), Label).Text
        strDurid = CType(Me.gvTransList.Rows(e.RowIndex).FindControl("lbDur_id_"), Label).Text
        StrSQL = " Delete From Times_C Where (Emp_id=" & CurrToStr(AscurrencyF(strEmp_id)) & ") And (Dur_id=" & AsstringF(strDurid) & ")"
        Excute_SQL(conn, StrSQL)
        BindGridView()
    End Sub
    Protected Sub gvPerson_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs)
        ' The stored value is split on the space into column and direction. Clicking the same
        ' column flips ASC to DESC or back, for example "Emp_id ASC" becomes "Emp_id DESC". A
        ' different column starts at ASC. Every writer appends a direction, so lastExp(1) exists.
        Dim sortExpression As String = ViewState("SortExpression").ToString()
        Dim lastExp As String() = sortExpression.Split(" "c)
        If lastExp(0) = e.SortExpression Then
            If lastExp(1) = "ASC" Then
                ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " DESC"
            Else
                ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " ASC"
            End If
        Else
            ViewState("SortExpression") = Convert.ToString(e.SortExpression) + " ASC"
        End If
        BindGridView()
    End Sub


    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView1.SelectedNodeChanged
        Dim tNode As TreeNode = TreeView1.SelectedNode
        ' The selected node's value becomes the current firm id, so the rebind shows that firm's
        ' employees.
        Session("CurFirmID") = AsIntegerF(tNode.Value)
        BindGridView()

    End Sub

    Protected Sub gvTransList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvTransList.SelectedIndexChanged

    End Sub

    Protected Sub CalendarExtender1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Protected Sub btnaddall_Click(sender As Object, e As EventArgs) Handles btnaddall.Click
        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim CurDur_id As Integer
        CurDur_id = CType(Session("CurDurId"), Integer)
        Dim Start_date, End_date, Actdate As Integer
        Start_date = CType(Session("start_date"), Integer)
        End_date = CType(Session("End_date"), Integer)
        ' If the duration has already ended (End_date is set and earlier than today), new rows
        ' start at the duration's start. Otherwise they start today. When End_date is 0, rows
        ' therefore start today.
        If (End_date < DateToInt(Now())) And End_date <> 0 Then
            Actdate = Start_date
        Else
            Actdate = DateToInt(Now())
        End If

        Dim StrSQL As String
        ' Adds one Times_C row for every row in Employees, across all firms, and all of them get
        ' the same start and end.
        StrSQL = " Insert Into Times_C (Dur_id, Emp_id,Start_Date,End_date) select " + IntToStr(CurDur_id) + ",Emp_id," + IntToStr(Actdate) + "," + IntToStr(End_date) + " from Employees "
        Excute_SQL(Nothing, StrSQL)
        BindGridView()
    End Sub


    Protected Sub btnAddAllEmployess_Click(sender As Object, e As EventArgs) Handles btnAddAllEmployess.Click
        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim StrSQL As String
        Dim CurDur_id As Integer
        CurDur_id = CType(Session("CurDurId"), Integer)
        Dim Start_date, End_date, Actdate As Integer
        Start_date = CType(Session("start_date"), Integer)
        End_date = CType(Session("End_date"), Integer)
        Dim strFirm_id As String
        strFirm_id = AsIntegerF(Session("CurFirmID"))
        ' This uses the same start-date rule as btnaddall_Click.
        If (End_date < DateToInt(Now())) And End_date <> 0 Then
            Actdate = Start_date
        Else
            Actdate = DateToInt(Now())
        End If
        ' This is the same insert as btnaddall_Click, but limited to employees of the current
        ' firm.
        StrSQL = "Insert Into Times_C (Dur_id, Emp_id,Start_Date,End_date)" + _
                 "   select " + IntToStr(CurDur_id) + ", Emp_ID," + AsstringF(Actdate) + "," + AsstringF(End_date) + _
                " from  employees " & _
                "   where (employees.Firm_Id=" + IntToStr(strFirm_id) + ")"

        Excute_SQL(Nothing, StrSQL)
        BindGridView()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        If UserSec.CanUserDoOperation(formname, "Delete") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim CurDur_id As Integer
        CurDur_id = CType(Session("CurDurId"), Integer)
        ' Removes every Times_C row of the current duration, whatever the firm.
        Excute_SQL(Nothing, "Delete  From Times_C Where Dur_id=" + IntToStr(CurDur_id))
        BindGridView()
    End Sub

    Protected Sub btn_Add_Click(sender As Object, e As EventArgs) Handles btn_Add.Click
        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim StrSQL As String
        ' With no employee selected in gvEmployees, the click does nothing.
        If Me.gvEmployees.SelectedRow Is Nothing Then

        Else
            Dim CurDur_id As Integer
            CurDur_id = CType(Session("CurDurId"), Integer)
            Dim End_date, Start_date, Actdate As Integer
            Start_date = CType(Session("start_date"), Integer)
            End_date = CType(Session("End_date"), Integer)
            Dim strFirm_id As String
            strFirm_id = AsIntegerF(Session("CurFirmID"))
            Dim strEmp_id As Double
            ' The id is taken from the text of cell 1 of the selected row and parsed as a number.
            strEmp_id = AscurrencyF(Me.gvEmployees.SelectedRow.Cells(1).Text)
            ' This applies the same start-date rule as the bulk insert buttons before adding the
            ' single employee.
            If (End_date < DateToInt(Now())) And End_date <> 0 Then
                Actdate = Start_date
            Else
                Actdate = DateToInt(Now())
            End If
            StrSQL = "Insert Into Times_C (Dur_id, Emp_id,Start_Date,End_date) values  ( " + IntToStr(CurDur_id) + ", " + currAsStrF(strEmp_id) + "," + AsstringF(Actdate) + "," + AsstringF(End_date) + " )"
            Excute_SQL(Nothing, StrSQL)
            BindGridView()
        End If

    End Sub
End Class
