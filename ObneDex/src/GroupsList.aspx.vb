Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
''' <summary>
''' Lets a user maintain employee groups held in Table_02 and move employees into and out of them.
''' getdata binds two grids, one with all groups and one with employees whose Group_id is 0, which
''' acts as the pool of unassigned employees. Selecting a group fills the edit boxes and lists its
''' members in gvGroupEmps, and each later action works against that selected row. After every
''' change, getdata rebinds both lists, and the membership handlers also re-run the group selection
''' handler to refresh the member grid. Page open, add, edit and delete are each gated by UserSec
''' using formname as the permission key.
''' </summary>
Public Class GroupsList
    Inherits BasForm
    Dim inif As New Ini.IniFile
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    ''' <summary>
    ''' Serves both as the permission key passed to UserSec and as the prefix of every log entry.
    ''' </summary>
    Dim formname As String = "Groups_List"
    ''' <summary>
    ''' A page object is created for each request, so this is Nothing at the start of every
    ''' postback, which is why handlers test it before calling InitConnection_2.
    ''' </summary>
    Dim DBconnection As SqlConnection

    Public Sub getdata()
        Dim tmpstr As String
        tmpstr = GetConnectionStr()
        InitConnection_2(DBconnection, GetConnectionStr())

        ' Both queries run before the Try, so a failure here is not caught or logged by this
        ' method.
        Dim ds As DataSet = FillDatasetOneTable(DBconnection, "Select * From Table_02 Order By Group_id", "Table_02")
        Dim dsE As DataSet = FillDatasetOneTable(DBconnection, "Select emp_id, name_a, name_e From Employees Where Group_id = 0 Order By  Emp_id", "Employees")
        Try
            gvGroups.DataSource = ds
            gvGroups.DataBind()

            gvEmployees.DataSource = dsE
            gvEmployees.DataBind()

            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Grids are bound only on the first request, and postbacks rely on view state to keep
        ' their rows and the selected group for the handlers below.
        If Not IsPostBack Then
            getdata()
        End If
    End Sub

    ''' <summary>
    ''' Cells(1) holds the group id and Cells(2) and Cells(3) hold the two names, following the
    ''' grid's column order.
    ''' </summary>
    Protected Sub gvGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvGroups.SelectedIndexChanged
        txtGroupID.Text = CellText(gvGroups.SelectedRow.Cells(1))
        txtNameA.Text = CellText(gvGroups.SelectedRow.Cells(2))
        txtNameE.Text = CellText(gvGroups.SelectedRow.Cells(3))
        lGroupName.Text = gvGroups.SelectedRow.Cells(2).Text
        Dim tmpstr As String
        tmpstr = GetConnectionStr()
        InitConnection_2(DBconnection, GetConnectionStr())

        Dim dsE As New DataSet
        Using cmd As New SqlCommand("Select emp_id, name_a, name_e From Employees Where " & " Group_id = @Group_id Order By  Emp_id", DBconnection)
            ' The id is sent as a string, and SQL Server converts it to the column type when
            ' comparing.
            cmd.Parameters.AddWithValue("@Group_id", gvGroups.SelectedRow.Cells(1).Text)
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dsE, "Employees")
            End Using
        End Using
        Try
            gvGroupEmps.DataSource = dsE
            gvGroupEmps.DataBind()

            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        Dim sqlstr As String

        Try
            If Not UserSec.CanUserDoOperation(formname, "Add") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' Each quote is doubled, so a name typed as O'Neil is stored inside the literal as
            ' 'O''Neil'.
            sqlstr = "INSERT INTO [Table_02] ([Group_id], [Name_a], [Name_e]) VALUES (" & _
                    "'" & txtGroupID.Text.Replace("'", "''") & _
                    "','" & txtNameA.Text.Replace("'", "''") & _
                    "','" & txtNameE.Text.Replace("'", "''") & _
                    "')"

            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, sqlstr, "Insert")
            If Trace.IsEnabled Then
            End If

            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        Dim sqlstr As String

        Try
            If Not UserSec.CanUserDoOperation(formname, "edit") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' The WHERE clause uses the same text box value as the SET, so this only rewrites the
            ' names of the group whose id is typed. For example, typing id 5 with new names
            ' updates row 5, and an unknown id matches no rows.
            sqlstr = "UPDATE " & _
                    "Table_02 " & _
                        "SET Group_id = '" & txtGroupID.Text.Replace("'", "''") & _
                        "',Name_a = '" & txtNameA.Text.Replace("'", "''") & _
                        "', Name_e = '" & txtNameE.Text.Replace("'", "''") & _
                        "'Where [Group_id] = '" & txtGroupID.Text.Replace("'", "''") & "'"


            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, sqlstr, "Update")
            If Trace.IsEnabled Then
            End If
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDel.Click

        Try
            If Not UserSec.CanUserDoOperation(formname, "delete") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' Deletes by the id in the text box rather than the selected grid row, and leaves
            ' Employees rows that still carry that Group_id untouched.
            Dim sqlstr = "Delete From Table_02 Where [Group_id] = '" & txtGroupID.Text.Replace("'", "''") & "'"

            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, sqlstr, "Delete")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the clicked pool employee into the selected group. If no group is selected,
    ''' SelectedRow is Nothing, and the resulting exception is logged and shown.
    ''' </summary>
    Protected Sub gvEmployees_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvEmployees.SelectedIndexChanged
        Dim sqlstr As String
        Try
            sqlstr = "UPDATE " & _
                    "Employees " & _
                        "SET Group_id = @Group_id " & _
                        "Where [Emp_id] = @Emp_id"

            ExecuteEmployeeUpdate(sqlstr, _
                New SqlParameter("@Group_id", gvGroups.SelectedRow.Cells(1).Text), _
                New SqlParameter("@Emp_id", gvEmployees.SelectedRow.Cells(1).Text))
            If Trace.IsEnabled Then
            End If
            getdata()
            ' Re-running the group handler refreshes gvGroupEmps so the moved employee appears
            ' there. The handler ignores its event arguments.
            gvGroups_SelectedIndexChanged(sender, EventArgs.Empty)
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Setting Group_id to 0 returns the employee to the pool listed in gvEmployees.
    ''' </summary>
    Protected Sub gvGroupEmps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvGroupEmps.SelectedIndexChanged
        Dim sqlstr As String

        Try

            sqlstr = "UPDATE " & _
                    "Employees " & _
                        "SET Group_id = 0 " & _
                        "Where [Emp_id] = @Emp_id"

            ExecuteEmployeeUpdate(sqlstr, _
                New SqlParameter("@Emp_id", gvGroupEmps.SelectedRow.Cells(1).Text))
            If Trace.IsEnabled Then
            End If
            getdata()
            gvGroups_SelectedIndexChanged(sender, EventArgs.Empty)
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shared connection only if it was closed and closes it again in Finally, so the
    ''' caller sees the same connection state even when ExecuteNonQuery throws.
    ''' </summary>
    Private Sub ExecuteEmployeeUpdate(ByVal sqlstr As String, ByVal ParamArray params() As SqlParameter)
        If DBconnection Is Nothing Then
            InitConnection_2(DBconnection, GetConnectionStr())
        End If
        Dim wasClosed As Boolean = (DBconnection.State = ConnectionState.Closed)
        Using cmd As New SqlCommand(sqlstr, DBconnection)
            ' New parameter objects are built for each call, because a SqlParameter cannot belong
            ' to two command collections at once.
            cmd.Parameters.AddRange(params)
            If wasClosed Then
                DBconnection.Open()
            End If
            Try
                cmd.ExecuteNonQuery()
            Finally
                If wasClosed Then
                    DBconnection.Close()
                End If
            End Try
        End Using
    End Sub

    Protected Sub gvGroups_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles gvGroups.PageIndexChanging
        ' The new page index is set before getdata reassigns the data source and binds, so the
        ' requested page is what gets shown.
        gvGroups.PageIndex = e.NewPageIndex
        gvGroups.DataBind()
        getdata()
    End Sub

End Class
