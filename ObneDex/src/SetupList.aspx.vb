Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

''' <summary>
''' Page for browsing named lists in a master grid, showing the items of the selected list in a
''' detail grid, and adding, editing or deleting items through three text boxes. Each handler checks
''' a permission for formname before it acts, and each write ends by rebinding both grids.
''' </summary>
Public Class SetupList
    Inherits BasForm

    ''' <summary>
    ''' Shared by the loaders and the write handlers within one request, and created on demand when
    ''' it is Nothing.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Key for the permission checks and prefix for log entries.
    ''' </summary>
    Dim formname As String = "Setup_list_Form"

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside a quoted SQL literal, so O'Hara
    ''' becomes O''Hara. Nothing gives an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    Sub LaodData()

        ' start loading data
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        ' Selects every row of List_Names with no filter.
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT List_id,Name_a, Name_e FROM List_Names", "Setuplist")
        Try

            gvMaster.DataSource = ds
            gvMaster.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(Me.formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A user without the Open permission gets an error message and is redirected to the
        ' default page before any data loads.
        If (Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "Open")) Then
            Me.RaiseError(T11.BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Response.Redirect(GlobalModule.DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Binding only on the first request keeps the master grid's selection across postbacks,
        ' and the detail and write handlers read that selection.
        If (Not IsPostBack) Then
            LaodData()
        End If
    End Sub


    Sub opendetails()

        If DBconnection Is Nothing Then
            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        End If
        ' The list id comes from the second cell of the selected master row, so a master row must
        ' be selected before this runs.
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Item_id, Name_a, Name_e FROM Lists where List_id='" & SqlText(gvMaster.SelectedRow.Cells(1).Text) & "'", "Setuplist2")
        Try
            gvDetails.DataSource = ds
            gvDetails.DataBind()
            DBconnection.Close()
            ' Clearing the boxes after the rebind means values from an earlier detail selection
            ' are not carried into the next write.
            Me.txtItemID.Text = ""
            txtNameA.Text = ""
            txtNameE.Text = ""
        Catch ex As Exception
            T11.AddToLog(Me.formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub
    Protected Sub gvMaster_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvMaster.SelectedIndexChanged
        opendetails()
    End Sub

    Protected Sub gvDetails_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvDetails.SelectedIndexChanged
        ' Cells 1 to 3 hold Item_id, Name_a and Name_e in the order of the detail query, and cell
        ' 0 is not read.
        Me.txtItemID.Text = CellText(gvDetails.SelectedRow.Cells(1))
        Me.txtNameA.Text = CellText(gvDetails.SelectedRow.Cells(2))
        Me.txtNameE.Text = CellText(gvDetails.SelectedRow.Cells(3))
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        Try
            ' This check sits inside Try, so an exception it raises is logged and shown instead of
            ' propagating.
            If (Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "Add")) Then
                Me.RaiseError(T11.BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
                Exit Sub
            End If

            Dim stmt As String
            ' The new item joins the list selected in the master grid, and its values come from
            ' the text boxes.
            stmt = "INSERT INTO [Lists] ([item_id], [List_id], [Name_a], [Name_e]) VALUES ('" & SqlText(Me.txtItemID.Text) & "','" & SqlText(gvMaster.SelectedRow.Cells(1).Text) & "','" & SqlText(Me.txtNameA.Text) & "','" & SqlText(Me.txtNameE.Text) & "')"

            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, stmt, "Insert")
            If Trace.IsEnabled Then
            End If
            ' Reloading the master and then the details refreshes both grids, and opendetails also
            ' empties the text boxes.
            LaodData()
            opendetails()

        Catch ex As Exception
            T11.AddToLog(Me.formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try


    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        If (Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "edit")) Then
            Me.RaiseError(T11.BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Exit Sub
        End If
        Try
            ' The row is matched on the selected list id and on the item id in txtItemID, and
            ' Item_id is set to that same value, so in effect only the two names change.
            Dim stmt As String = "UPDATE Lists SET Item_id = '" & SqlText(Me.txtItemID.Text) & "',Name_a = '" & SqlText(Me.txtNameA.Text) & "', Name_e = '" & SqlText(Me.txtNameE.Text) & "'" & _
            "Where (List_id='" & SqlText(gvMaster.SelectedRow.Cells(1).Text) & "') AND ([Item_id] = '" & SqlText(Me.txtItemID.Text) & "')"


            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, stmt, "Update")
            If Trace.IsEnabled Then
            End If
            LaodData()
            opendetails()
        Catch ex As Exception
            T11.AddToLog(Me.formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDel.Click

        If (Not GlobalModule.UserSec.CanUserDoOperation(Me.formname, "Delete")) Then
            Me.RaiseError(T11.BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Exit Sub
        End If
        Try


            ' This removes the item of the selected list whose id is in txtItemID, and selecting a
            ' detail row fills that box.
            Dim stmt As String = "Delete From Lists Where (List_id='" & SqlText(gvMaster.SelectedRow.Cells(1).Text) & "') AND ([Item_id] = '" & SqlText(Me.txtItemID.Text) & "')"

            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, stmt, "Delete")
            LaodData()
            opendetails()
        Catch ex As Exception
            T11.AddToLog(Me.formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub gvDetails_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvDetails.PageIndexChanging
        ' The new page index is set before opendetails runs a fresh query and rebinds, so the
        ' requested page is the one shown.
        gvDetails.PageIndex = e.NewPageIndex
        gvDetails.DataBind()
        Me.opendetails()
    End Sub
End Class
