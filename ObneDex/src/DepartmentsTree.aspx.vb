Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports ObneDex.GlobalModule
Public Class DepartmentsTree
    Inherits BasForm
    ''' <summary>
    ''' Serves as the permission key passed to every UserSec.CanUserDoOperation check and as the
    ''' prefix on each log entry written by this page.
    ''' </summary>
    Dim formname As String = "Dep_Tree"
    ''' <summary>
    ''' A new page object is created for each request, so this connection starts as Nothing on every
    ''' postback until getdata or one of the button handlers initializes it.
    ''' </summary>
    Dim DBconnection As System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Rebuilds both views from the Firms table. The tree is filled through Parent_id with root
    ''' value 0, and the grid is bound to a dataset table named "Dept". Only the binding step is
    ''' inside the Try, so errors from opening the connection or filling the data reach the caller.
    ''' </summary>
    Sub getdata()
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        T11_AdoDB.FillTreeView(Me.TreeView1, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")
        Dim DS As System.Data.DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Firm_id,Name_a, Name_e FROM Firms", "Dept")
        Try
            gvDepartments.DataSource = DS
            gvDepartments.DataBind()
            ' The connection is closed only when binding succeeds.
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The Open permission is checked on every request, postbacks included, before any data is
        ' loaded.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(GlobalModule.DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Data is loaded only on the first request. After that the controls keep their state
        ' across postbacks, and each handler that changes data calls getdata again.
        If Not Page.IsPostBack Then
            getdata()
        End If
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim sqlstr As String
        Dim CurParentDeptID As String
        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Try
            ' The parent id comes from the tree selection stored in the session. When it converts
            ' to 0 and the tree has nodes, the first root node's value becomes the parent and is
            ' saved back to the session. For example, with no selection and a first node valued 5,
            ' the new row gets Parent_id 5.
            CurParentDeptID = CStr(T11.AsIntegerF(Session("CurFirmID")))
            If CDbl(CurParentDeptID) = 0 Then
                If TreeView1.Nodes.Count > 0 Then
                    CurParentDeptID = TreeView1.Nodes(0).Value
                    Session("CurFirmID") = CurParentDeptID
                End If
            End If
            ' Single quotes are doubled so that a name like O'Neil is written as O''Neil inside
            ' the SQL literal. The parent id is re-converted to an integer and inserted unquoted.
            sqlstr = "INSERT INTO [Firms] ([Firm_id],Parent_id, [Name_a], [Name_e]) VALUES ('" & Replace(txtFirmID.Text, "'", "''") & "'," & CStr(T11.AsIntegerF(CurParentDeptID)) & ",'" & Replace(txtNameA.Text, "'", "''") & "','" & Replace(txtNameE.Text, "'", "''") & "')"
            ' Postbacks skip getdata in Page_Load, so the connection is usually still Nothing at
            ' this point.
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, sqlstr, "Insert")
            Show_msg("New Row Inserted successfully", "")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim sqlstr As String

        If Not UserSec.CanUserDoOperation(formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Try
            ' The WHERE clause and the SET both use the same id text box. The matched row
            ' therefore keeps its Firm_id, and only its two names change.
            sqlstr = "UPDATE Firms SET Firm_id = '" & Replace(txtFirmID.Text, "'", "''") & "',Name_a = '" & Replace(txtNameA.Text, "'", "''") & "', Name_e = '" & Replace(txtNameE.Text, "'", "''") & "'Where [Firm_id] = '" & Replace(txtFirmID.Text, "'", "''") & "'"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, sqlstr, "Update")

            Show_msg("Updated Row Successfully", "")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim sqlstr As String
        Try
            ' The permission name is passed in lower case here, while the other checks use
            ' capitalized operation names.
            If Not UserSec.CanUserDoOperation(formname, "delete") Then
                RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            sqlstr = "Delete From Firms Where [Firm_id] = '" & Replace(txtFirmID.Text, "'", "''") & "'"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, sqlstr, "Delete")

            Show_msg("Delete Row Successfully", "")

            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub gvDepartments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvDepartments.SelectedIndexChanged
        ' Cells 1 to 3 carry Firm_id, Name_a and Name_e, matching the column order of the query in
        ' getdata.
        Me.txtFirmID.Text = CellText(gvDepartments.SelectedRow.Cells(1))
        Me.txtNameA.Text = CellText(gvDepartments.SelectedRow.Cells(2))
        Me.txtNameE.Text = CellText(gvDepartments.SelectedRow.Cells(3))

    End Sub

    Protected Sub gvDepartments_PageIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvDepartments.PageIndexChanged
    End Sub

    Protected Sub gvDepartments_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvDepartments.PageIndexChanging
        ' The new page index is set first, so that getdata's rebind shows the requested page.
        gvDepartments.PageIndex = e.NewPageIndex
        gvDepartments.DataBind()
        getdata()
    End Sub

    Protected Sub TreeView1_SelectedNodeChanged(sender As Object, e As System.EventArgs) Handles TreeView1.SelectedNodeChanged
        Dim CurrentNode As TreeNode
        Dim Grw As GridViewRow
        CurrentNode = TreeView1.SelectedNode
        ' Stored as an integer so that btnNew_Click can use it as the parent of the next inserted
        ' row.
        Session("CurFirmID") = T11.AsIntegerF(CurrentNode.Value)

        ' Searches grid column 1 for the node's id. When no row matches, the text boxes keep their
        ' earlier values.
        Grw = T11_AdoDB.locateRow_InGridView(Me.gvDepartments, 1, CurrentNode.Value, "integer")
        If Not Grw Is Nothing Then
            txtFirmID.Text = Grw.Cells(1).Text
            txtNameA.Text = Grw.Cells(2).Text
            txtNameE.Text = Grw.Cells(3).Text

        End If
    End Sub


End Class
