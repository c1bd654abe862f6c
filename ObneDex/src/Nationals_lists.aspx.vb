Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class NationalsList : Inherits BasForm
    ''' <summary>
    ''' Shared by getdata and the add, update and delete handlers. It is unset at the start of every
    ''' request because each postback gets a new page object.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Permission key for UserSec, also put in front of every message this page writes to the log.
    ''' </summary>
    Dim Formname As String = "List_Nationals"

    ''' <summary>
    ''' Doubles single quotes so text stays inside one quoted SQL literal. For example Cote d'Ivoire
    ''' becomes Cote d''Ivoire, which SQL Server stores as Cote d'Ivoire.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Reloads all LNational rows into GridView1. A failure in FillDatasetOneTable is raised to the
    ''' caller, because that call sits before the Try.
    ''' </summary>
    Sub getdata()
        ' Fill Default Nationality Grid View
        InitConnection_2(DBconnection, GetConnectionStr)

        Dim DS As DataSet = FillDatasetOneTable(DBconnection, "SELECT * FROM LNational", "nATIO")
        Try
            GridView1.DataSource = DS
            GridView1.DataBind()
            ' Closed only after a successful bind; the DataSet keeps its rows after this.
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(Formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs before every click and grid event, so Open rights are always checked ahead of the
    ''' operation-specific check in each handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(Formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        If UserSec.CanUserDoOperation(Formname, "Open") = False Then
            Show_msg(BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If

        ' Only the first request fills the grid here. Handlers that change data refresh it
        ' themselves afterwards.
        If Not Page.IsPostBack Then
            getdata()
        End If
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        ' The permission check sits outside the Try, so a denied user gets the error message but
        ' nothing is logged.
        If UserSec.CanUserDoOperation(Formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim SQLstatment As String

        Try
            ' National_id is taken as typed; unlike the holiday page, no ID is generated when the
            ' box is empty.
            SQLstatment = "INSERT INTO [LNational] ([National_id], [Name_a], [Name_e]) VALUES ('" & SqlText(txtNationalID.Text) & "','" & SqlText(txtNameA.Text) & "','" & SqlText(txtNameE.Text) & "')"
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            AdapterOperation(DBconnection, SQLstatment, "Insert")
            Show_msg("New Row Inserted", "")
            getdata()
        Catch ex As Exception
            AddToLog(Formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

    End Sub
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        If UserSec.CanUserDoOperation(Formname, "edit") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim SQLstatment As String

        Try
            ' SET and WHERE both use the textbox ID, so the row keeps its National_id and only the
            ' two names change. If no row matches, nothing is updated.
            SQLstatment = "UPDATE LNational SET National_id = '" & SqlText(txtNationalID.Text) & "',Name_a = '" & SqlText(txtNameA.Text) & "', Name_e = '" & SqlText(txtNameE.Text) & "'Where [National_id] = '" & SqlText(txtNationalID.Text) & "'"
            ' Page_Load does not call getdata on postback, so on a click this is normally Nothing
            ' and a connection is opened here.
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            AdapterOperation(DBconnection, SQLstatment, "Update")
            Show_msg("Updated Row Successfully", "")
            getdata()
        Catch ex As Exception
            AddToLog(Formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies cells 1 to 3 of the chosen row into the textboxes in the order the INSERT and UPDATE
    ''' use them.
    ''' </summary>
    Protected Sub GridView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.SelectedIndexChanged
        txtNationalID.Text = CellText(GridView1.SelectedRow.Cells(1))
        txtNameA.Text = CellText(GridView1.SelectedRow.Cells(2))
        txtNameE.Text = CellText(GridView1.SelectedRow.Cells(3))
        ' Clearing the selection lets the same row be picked again and raise this event once more.
        GridView1.SelectedIndex = -1
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDel.Click
        If UserSec.CanUserDoOperation(Formname, "delete") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim SQLstatment As String

        Try
            SQLstatment = "Delete From LNational Where [National_id] = '" & SqlText(txtNationalID.Text) & "'"
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            ' Unlike add and update, a successful delete shows no message; the refreshed grid is
            ' the only feedback.
            AdapterOperation(DBconnection, SQLstatment, "Delete")
            getdata()
        Catch ex As Exception
            AddToLog(Formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' getdata afterwards supplies the data again, so the grid is drawn at the new page index.
        GridView1.PageIndex = e.NewPageIndex
        GridView1.DataBind()
        getdata()
    End Sub

    Protected Sub GridView1_DataBound(sender As Object, e As EventArgs) Handles GridView1.DataBound
    End Sub
End Class
