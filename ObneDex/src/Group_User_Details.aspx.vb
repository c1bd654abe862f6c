Imports System.Data.SqlClient
Imports GenTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls


''' <summary>
''' Page behind the user and group security screen. A tree lists secUsers records by Parent_id, so
''' groups are roots and users sit beneath them. The selected record's user id and parent id live in
''' Session as CurUser_id and CurParentID, and each handler that changes data ends by calling
''' BindGridView to reload from the database.
''' </summary>
Public Class Group_User_Details
    Inherits BasForm
    ''' <summary>
    ''' Opened by BindGridView and closed at its end; the handlers that run SQL pass this same
    ''' field.
    ''' </summary>
    Dim conn As SqlConnection
    ''' <summary>
    ''' Holds the secUsers row(s) for the current user id; only row 0 is shown.
    ''' </summary>
    Dim dbUser As DataTable
    ''' <summary>
    ''' Per-screen permission rows from secUsersList, with display columns added by
    ''' initialize_dbScrPerm, bound to gvTransList.
    ''' </summary>
    Dim dbScrPerm As DataTable
    Dim dbPermisions As DataTable
    Dim UserPerm As TzSecUserInfo
    Dim iFeatures As String

    ''' <summary>
    ''' Screen key passed to every UserSec.CanUserDoOperation check on this page.
    ''' </summary>
    Dim Formname As String = "Group_Sec"

    ''' <summary>
    ''' Clears every detail field and group flag so a record that is not found, or a new one, shows
    ''' empty inputs rather than the previous record's values.
    ''' </summary>
    Sub resetCnr()
        xUser_name.Text = ""

        xPhone.Text = ""
        lbgroupName.Text = ""
        xEmail.Text = ""
        xUser_pass.Text = ""
        xpass.Text = ""
        xExpire_date_.Text = ""
        xExpired.Checked = False
        xExpire_date.Checked = False

        xGAddUser.Checked = False
        xGGDelete.Checked = False
        xGGAdd.Checked = False
        xGDeleteUser.Checked = False
        xGEditPerm.Checked = False
        xGViewUserLog.Checked = False

    End Sub
    ''' <summary>
    ''' Builds an empty table whose columns mirror the six group flags plus the four "all" switches.
    ''' </summary>
    Sub initialize_dbPermisions()
        dbPermisions = New DataTable()
        T11_AdoDB.AddCalulatedField(dbPermisions, "User_id", "System.Int32")
        T11_AdoDB.AddCalulatedField(dbPermisions, "Perm_group", "System.Int32")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GGAdd", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GGDelete", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GAddUser", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GDeleteUser", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GEditPerm", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "GViewUserLog", "System.Boolean")

        T11_AdoDB.AddCalulatedField(dbPermisions, "OperateAll", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "AddAll", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "EditAll", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbPermisions, "DeleteAll", "System.Boolean")


    End Sub
    ''' <summary>
    ''' Appends unbound columns to the already loaded dbScrPerm so InsertIntoDbFormPermissions has
    ''' somewhere to write display names and flags; it must run on each newly filled table, because
    ''' a reload returns a table without them.
    ''' </summary>
    Sub initialize_dbScrPerm()
        T11_AdoDB.AddCalulatedField(dbScrPerm, "FormNameA", "System.String")
        T11_AdoDB.AddCalulatedField(dbScrPerm, "FormNameE", "System.String")
        T11_AdoDB.AddCalulatedField(dbScrPerm, "CanAdd", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbScrPerm, "CanDelete", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbScrPerm, "CanEdit", "System.Boolean")
        T11_AdoDB.AddCalulatedField(dbScrPerm, "CanOperate", "System.Boolean")
    End Sub


    ''' <summary>
    ''' Fills the detail panel from dbUser row 0, after clearing it; with no row the panel stays
    ''' cleared. User_id, Features and User_name are not read here.
    ''' </summary>
    Sub InsertIntoUserData(ByVal User_id As Integer, ByVal Features As String, ByVal User_name As String, ByVal groupname As String)

        resetCnr()


        If dbUser.Rows.Count < 1 Then Exit Sub

        Dim drU As DataRow = dbUser.Rows(0)

        xUser_name.Text = T11.AsstringF(drU("User_name"))

        xPhone.Text = T11.AsstringF(drU("Phone"))
        lbgroupName.Text = groupname
        xEmail.Text = T11.AsstringF(drU("Email"))
        xUser_pass.Text = T11.DecryptStr(T11.AsstringF(drU("User_pass")))
        xpass.Text = T11.DecryptStr(T11.AsstringF(drU("User_pass")))
        xExpire_date_.Text = T11.AsstringF(drU("Expire_date"))
        xExpired.Checked = T11.AsBooleanF(drU("Expired"))
        xExpire_date.Checked = T11.AsBooleanF(drU("Expires"))
        ' WFeatures is stored encrypted as comma-separated 0/1 flags. The six GetToken calls read
        ' them in the order Button1_Click writes them (AddUser, GGDelete, GGAdd, DeleteUser,
        ' EditPerm, ViewUserLog), so the two orders must change together; for example
        ' "1,0,0,0,1,0" ticks only AddUser and EditPerm. Any token other than "0" counts as
        ' checked.
        Dim sFeatures As String = T11.DecryptStr(T11.AsstringF(drU("WFeatures")))
        xGAddUser.Checked = T11.GetToken(sFeatures, ",") <> "0"
        xGGDelete.Checked = T11.GetToken(sFeatures, ",") <> "0"
        xGGAdd.Checked = T11.GetToken(sFeatures, ",") <> "0"
        xGDeleteUser.Checked = T11.GetToken(sFeatures, ",") <> "0"
        xGEditPerm.Checked = T11.GetToken(sFeatures, ",") <> "0"
        xGViewUserLog.Checked = T11.GetToken(sFeatures, ",") <> "0"


    End Sub

    ''' <summary>
    ''' Adds screen names and permission flags to each dbScrPerm row, taking them from R's ScreenSec
    ''' entries, which are matched by the row's Sec_name.
    ''' </summary>
    Sub InsertIntoDbFormPermissions(ByVal User_id As Integer, ByVal Features As String, ByVal User_name As String, ByVal R As TzSecUserInfo)
        If dbUser.Rows.Count < 1 Then Exit Sub
        initialize_dbScrPerm()
        ' A user with no secUsersList rows has them created by ResetUserFormSecurity from its
        ' Features. The table is then reloaded, R is refreshed so ScreenSec matches the new rows,
        ' and the display columns are added again to the new table.
        If dbScrPerm.Rows.Count < 1 Then
            UserSec.ResetUserFormSecurity(User_id, Features)
            dbScrPerm = T11_AdoDB.FillDatasetOneTable(conn, "select * from [secUsersList]  Where User_ID=" & T11.IntToStr(User_id), "dbScrPerm").Tables(0)

            UserSec.GetUserInfo(User_id, R)
            initialize_dbScrPerm()
        End If
        For Each dbr As DataRow In dbScrPerm.Rows
            Dim idx As Integer = UserSec.GetFormIndex(R, T11.AsstringF(dbr("Sec_name")))
            ' GetFormIndex gives -1 when R has no entry for the Sec_name; such rows keep empty
            ' display columns.
            If idx <> -1 Then
                dbr("FormNameA") = T11.BiMsg(R.ScreenSec(idx).ScreenNameA, R.ScreenSec(idx).ScreenNameE)
                dbr("CanOperate") = R.ScreenSec(idx).CanOperate
                dbr("CanAdd") = R.ScreenSec(idx).CanAdd
                dbr("CanEdit") = R.ScreenSec(idx).CanEdit
                dbr("CanDelete") = R.ScreenSec(idx).CanDel
            End If
        Next
    End Sub
    ''' <summary>
    ''' Central reload used by nearly every handler: it resolves the current ids, loads the group
    ''' name, the user row and the permission rows, fills the detail panel and rebinds gvTransList.
    ''' </summary>
    Sub BindGridView()
        Dim User_id As Integer = T11.AsIntegerF(Session("CurUser_id"))
        Dim Parent_id As Integer = T11.AsIntegerF(Session("CurParentID"))
        ' With no current user, the first root node of the tree becomes current as a top-level
        ' record. If the tree is empty the id stays 0, and the queries below then look up User_ID
        ' 0.
        If User_id = 0 Then
            If TreeView1.Nodes.Count > 0 Then
                User_id = CInt(TreeView1.Nodes(0).Value)
                Session("CurUser_id") = User_id
                Session("CurParentID") = 0
            End If

        End If


        Dim r As New TzSecUserInfo()


        ' The parent's record supplies the group label. r is then reused, and overwritten with the
        ' user's own info when there is a user id, so r.Features below belongs to the user.
        UserSec.GetUserInfo(Parent_id, r)
        Dim groupname As String = r.User_name
        lbgroupName.Text = r.User_name

        If User_id <> 0 Then UserSec.GetUserInfo(User_id, r)
        T11_AdoDB.InitConnection_2(conn, T11_AdoDB.GetConnectionString())

        ' Both loads use the same user id, so the panel and the grid always describe one record.
        dbUser = T11_AdoDB.FillDatasetOneTable(conn, "select * from [secUsers]  Where User_ID=" & T11.IntToStr(User_id), "dbUser").Tables(0)
        dbScrPerm = T11_AdoDB.FillDatasetOneTable(conn, "select * from [secUsersList]  Where User_ID=" & T11.IntToStr(User_id), "dbScrPerm").Tables(0)
        gvTransList.Visible = False
        InsertIntoUserData(User_id, r.Features, r.User_name, groupname)
        gvTransList.Visible = True


        InsertIntoDbFormPermissions(User_id, r.Features, r.User_name, r)
        gvTransList.DataSource = dbScrPerm
        gvTransList.DataBind()

        conn.Close()
    End Sub

    ''' <summary>
    ''' Refuses entry without "Open" permission. On the first request it fills the tree from
    ''' secUsers, starting at Parent_id 0 and labelled by User_name, then binds; postbacks rely on
    ''' view state and the handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(Formname, "Open") Then
            Show_msg(T11.BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not UserSec.CanUserDoOperation(Formname, "Open") Then
            Show_msg(T11.BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not IsPostBack Then
            T11_AdoDB.FillTreeView(TreeView1, "[secUsers]", "Parent_id", 0, "User_id", "User_name", "User_name")
            BindGridView()
        End If

    End Sub

    ''' <summary>
    ''' Makes the clicked node current. Root nodes get parent 0, and child nodes store the parent
    ''' node's Value string, which AsIntegerF converts when it is read back.
    ''' </summary>
    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged
        Dim sd As TreeNode = TreeView1.SelectedNode
        Session("CurUser_id") = T11.AsIntegerF(sd.Value)
        If sd.Parent Is Nothing Then
            Session("CurParentID") = 0
        Else
            Session("CurParentID") = sd.Parent.Value
        End If
        BindGridView()
    End Sub

    Protected Sub gvPerson_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs)
    End Sub

    Protected Sub gvPerson_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs)

    End Sub

    ''' <summary>
    ''' The grid is bound from a freshly loaded table each time, so the edit index and page index
    ''' (in the next two handlers too) only take effect after BindGridView.
    ''' </summary>
    Protected Sub gvPerson_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvTransList.RowCancelingEdit
        gvTransList.EditIndex = -1
        BindGridView()
    End Sub

    ''' <summary>
    ''' Saves one grid row's four screen flags for the current user, after checking "Edit"
    ''' permission.
    ''' </summary>
    Protected Sub gvPerson_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs)
        If Not UserSec.CanUserDoOperation(Formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim User_id As Integer = T11.AsIntegerF(Session("CurUser_id"))

        Dim sWFeatures As String


        ' Sec_ID is read from a TextBox in the row template; the CInt below throws if its text is
        ' not numeric.
        Dim Sec_id As String = DirectCast(gvTransList.Rows(e.RowIndex).FindControl("Sec_ID_"), TextBox).Text


        Dim CanOperate As Boolean = DirectCast(gvTransList.Rows(e.RowIndex).FindControl("cb_CanOperate"), CheckBox).Checked
        Dim CanAdd As Boolean = DirectCast(gvTransList.Rows(e.RowIndex).FindControl("cb_CanAdd"), CheckBox).Checked
        Dim CanEdit As Boolean = DirectCast(gvTransList.Rows(e.RowIndex).FindControl("cb_CanEdit"), CheckBox).Checked
        Dim CanDelete As Boolean = DirectCast(gvTransList.Rows(e.RowIndex).FindControl("cb_CanDelete"), CheckBox).Checked
        ' Flag order is CanOperate, CanAdd, CanEdit, CanDelete. Ticking Operate and Edit gives
        ' "1,0,1,0", which is encrypted before storage.
        sWFeatures = ""
        If CanOperate Then sWFeatures = "1" Else sWFeatures = "0"
        If CanAdd Then sWFeatures += ",1" Else sWFeatures += ",0"
        If CanEdit Then sWFeatures += ",1" Else sWFeatures += ",0"
        If CanDelete Then sWFeatures += ",1" Else sWFeatures += ",0"
        Dim s As String = "Update [secUsersList]  Set   [secUsersList].[wFeatures]=  '" & T11.EncryptStr(sWFeatures) & "' where ( [secUsersList].[User_id]= " & T11.AsstringF(User_id) & ") and ([secUsersList].[Sec_ID]= " & T11.IntToStr(CInt(Sec_id)) & ")"

        T11_AdoDB.Excute_SQL(conn, s)
        gvTransList.EditIndex = -1
        BindGridView()

    End Sub

    Protected Sub gvPerson_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvTransList.RowEditing
        gvTransList.EditIndex = e.NewEditIndex
        BindGridView()
    End Sub

    Protected Sub gvPerson_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvTransList.PageIndexChanging
        gvTransList.PageIndex = e.NewPageIndex
        BindGridView()
    End Sub

    Protected Sub gvPerson_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        If e.Row.RowType = DataControlRowType.DataRow Then
            Select Case e.Row.RowState
                Case DataControlRowState.Normal, DataControlRowState.Alternate
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Saves the detail panel as an update or an insert, depending on whether the current user id
    ''' already exists in secUsers.
    ''' </summary>
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim User_id As Integer = T11.AsIntegerF(Session("CurUser_id"))
        Dim Parent_id As Integer = T11.AsIntegerF(Session("CurParentID"))
        Dim s As String
        Dim sFeatures As String

        ' The same six-flag order that InsertIntoUserData reads back.
        If xGAddUser.Checked Then sFeatures = "1" Else sFeatures = "0"
        If xGGDelete.Checked Then sFeatures += ",1" Else sFeatures += ",0"
        If xGGAdd.Checked Then sFeatures += ",1" Else sFeatures += ",0"
        If xGDeleteUser.Checked Then sFeatures += ",1" Else sFeatures += ",0"
        If xGEditPerm.Checked Then sFeatures += ",1" Else sFeatures += ",0"
        If xGViewUserLog.Checked Then sFeatures += ",1" Else sFeatures += ",0"

        ' Id 0 means a new record, set up by btnAddGroup or btnAddUser, so a fresh id is taken
        ' from GetNextID. Session is not updated with it.
        If User_id = 0 Then User_id = CInt(T11_AdoDB.GetNextID("secUsers", "User_ID", ""))

        ' An existing id needs "edit" permission and a new one needs "Add". Text fields have
        ' single quotes doubled so they fit inside the SQL string literals.
        If T11.AsIntegerF(T11_AdoDB.DCount("secUsers", "User_id=" & T11.IntToStr(User_id))) > 0 Then
            If Not UserSec.CanUserDoOperation(Formname, "edit") Then
                RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            s = "Update [secUsers]  Set  [Parent_id]= " & T11.IntToStr(Parent_id) & " , [User_name]='" & xUser_name.Text.Replace("'", "''") & "'  , [User_pass]='" & T11.EncryptStr(xUser_pass.Text) & "'  ,  [WFeatures]='" & T11.EncryptStr(sFeatures) & "'  , [Expires]=" & T11.BoolSQLStr(xExpire_date.Checked) & "  , [Expire_date]= '" & xExpire_date_.Text.Replace("'", "''") & "' , [Expired]=" & T11.BoolSQLStr(xExpired.Checked) & "  , [Phone]= '" & xPhone.Text.Replace("'", "''") & "' , [Email]= '" & xEmail.Text.Replace("'", "''") & "'     where [User_id]=" & T11. _
                IntToStr(User_id)
        Else
            If Not UserSec.CanUserDoOperation(Formname, "Add") Then
                RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            s = "Insert Into [secUsers]([User_id] , [Parent_id] , [User_name] , [User_pass] , [WFeatures] , [Expires] , [Expire_date] , [Expired] , [Phone] , [Email] )Values (" & T11.IntToStr(User_id) & "," & T11.IntToStr(Parent_id) & ",'" & xUser_name.Text.Replace("'", "''") & "','" & T11.EncryptStr(xUser_pass.Text) & "','" & T11.EncryptStr(sFeatures) & "'," & T11.BoolSQLStr(xExpire_date.Checked) & ",'" & xExpire_date_.Text.Replace("'", "''") & "'," & T11.BoolSQLStr(xExpired.Checked) & ",'" & xPhone.Text.Replace("'", "''") & "','" & xEmail.Text.Replace("'", "''") & "')"


        End If
        T11_AdoDB.Excute_SQL(conn, s)


        BindGridView()
    End Sub

    Protected Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        BindGridView()

    End Sub

    ''' <summary>
    ''' This and the next three handlers set one flag (CanOperate, CanAdd, CanEdit, CanDel) across
    ''' all of the current user's screens through UserFormSecurityUpdate, then reload the grid to
    ''' show the result.
    ''' </summary>
    Protected Sub ChOperateAll_CheckedChanged(sender As Object, e As EventArgs) Handles ChOperateAll.CheckedChanged
        If Not UserSec.CanUserDoOperation(Formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim ID As Integer = T11.AsIntegerF(Session("CurUser_id"))
        UserSec.UserFormSecurityUpdate(ID, "CanOperate", ChOperateAll.Checked)
        BindGridView()
    End Sub

    Protected Sub ChAddAll_CheckedChanged(sender As Object, e As EventArgs) Handles ChAddAll.CheckedChanged
        If Not UserSec.CanUserDoOperation(Formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim ID As Integer = T11.AsIntegerF(Session("CurUser_id"))
        UserSec.UserFormSecurityUpdate(ID, "CanAdd", ChAddAll.Checked)
        BindGridView()
    End Sub

    Protected Sub ChEditAll_CheckedChanged(sender As Object, e As EventArgs) Handles ChEditAll.CheckedChanged
        If Not UserSec.CanUserDoOperation(Formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim ID As Integer = T11.AsIntegerF(Session("CurUser_id"))
        UserSec.UserFormSecurityUpdate(ID, "CanEdit", ChEditAll.Checked)
        BindGridView()
    End Sub

    Protected Sub ChDeleteAll_CheckedChanged(sender As Object, e As EventArgs) Handles ChDeleteAll.CheckedChanged
        If Not UserSec.CanUserDoOperation(Formname, "Edit") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim ID As Integer = T11.AsIntegerF(Session("CurUser_id"))
        UserSec.UserFormSecurityUpdate(ID, "CanDel", ChDeleteAll.Checked)
        BindGridView()
    End Sub

    ''' <summary>
    ''' Deletes the secUsers row of the current session user once "Delete" permission is granted.
    ''' The page is not rebound here.
    ''' </summary>
    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        If Not UserSec.CanUserDoOperation(Formname, "Delete") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim User_id As Integer = T11.AsIntegerF(Session("CurUser_id"))
        Dim s As String = "Delete from secUsers   where [User_id]=" & T11.IntToStr(User_id)
        T11_AdoDB.Excute_SQL(conn, s)
    End Sub

    ''' <summary>
    ''' Prepares a new top-level record: both ids become 0, so the next save creates an id with
    ''' Parent_id 0.
    ''' </summary>
    Protected Sub btnAddGroup_Click(sender As Object, e As EventArgs) Handles btnAddGroup.Click
        If Not UserSec.CanUserDoOperation(Formname, "Add") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        resetCnr()
        Session("CurUser_id") = 0
        Session("CurParentID") = 0
    End Sub

    ''' <summary>
    ''' Prepares a new child record. When the current record is a root (parent 0), that root becomes
    ''' the parent; otherwise the current parent is kept, so the new user joins the same group. User
    ''' id 0 then makes the next save insert.
    ''' </summary>
    Protected Sub btnAddUser_Click(sender As Object, e As EventArgs) Handles btnAddUser.Click
        If Not UserSec.CanUserDoOperation(Formname, "Add") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        resetCnr()
        If Session("CurParentID") = 0 Then
            Session("CurParentID") = Session("CurUser_id")
        End If

        Session("CurUser_id") = 0

    End Sub

    Protected Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click

    End Sub
End Class
