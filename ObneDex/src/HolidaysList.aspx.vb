Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class HolidaysList : Inherits BasForm
    ''' <summary>
    ''' Connection used by getdata and the button handlers within one request. Each request builds a
    ''' new page object, so this field starts unset on every postback.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Key passed to UserSec for every permission check on this page, and put in front of each
    ''' logged error message.
    ''' </summary>
    Dim formname As String = "Vac_List"

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal. For example O'Neil
    ''' becomes O''Neil, which SQL Server reads back as O'Neil. Every text value in the statements
    ''' below goes through this.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Opens the connection, loads every row of Table_01 into a DataSet and binds it to the grid.
    ''' FillDatasetOneTable runs before the Try, so a failure there goes to the caller. The button
    ''' handlers catch it in their own Try, but Page_Load does not.
    ''' </summary>
    Public Sub getdata()
        InitConnection_2(DBconnection, GetConnectionStr)

        Dim ds As DataSet = FillDatasetOneTable(DBconnection, "SELECT Vac_id, Month_id, Day_id, Description FROM Table_01", "Holidayslist")
        Try
            gvHolidays.DataSource = ds
            gvHolidays.DataBind()
            ' Reached only after the bind succeeds; the DataSet holds its rows without the
            ' connection.
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Load runs before any button or grid event, so every postback is checked for Open rights
    ''' before the handler's own Add, edit or delete check.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' The grid is filled here only on the first request. On postbacks, each data-changing
        ' handler calls getdata itself afterwards.
        If Not Page.IsPostBack Then
            getdata()
        End If
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        Dim SQLstatment As String
        DBconnection = New SqlConnection
        Try
            If UserSec.CanUserDoOperation(formname, "Add") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' When the typed ID converts to zero, the value GetNextID gives for Table_01's Vac_id
            ' column is written into the textbox first. The INSERT, and any later Update or Delete
            ' from this form, then use that ID.
            If AsIntegerF(txtVacID.Text) = 0 Then
                txtVacID.Text = AsIntegerF(GetNextID("Table_01", "Vac_id", ""))
            End If

            ' Every value, the ID included, is written as a quoted literal after passing through
            ' SqlText.
            SQLstatment = "INSERT INTO [Table_01] (Vac_id, Month_id, Day_id, Description) VALUES ('" & SqlText(txtVacID.Text) & "','" & SqlText(txtMonth.Text) & "','" & SqlText(txtDay.Text) & "','" & SqlText(txtDesc.Text) & "')"
            InitConnection_2(DBconnection, GetConnectionStr)
            AdapterOperation(DBconnection, SQLstatment, "Insert")
            Show_msg("New Row Inserted successfully", "")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        Dim SQLstatment As String
        Try
            If UserSec.CanUserDoOperation(formname, "edit") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' The same textbox value fills both the SET and the WHERE, so the row is found by the
            ' ID shown and keeps that ID. If no row has it, the statement changes nothing.
            SQLstatment = "UPDATE Table_01 SET Vac_id = '" & SqlText(txtVacID.Text) & "',Month_id = '" & SqlText(txtMonth.Text) & "', Day_id = '" & SqlText(txtDay.Text) & "', Description = '" & SqlText(txtDesc.Text) & "'Where [Vac_id] = '" & SqlText(txtVacID.Text) & "'"
            ' Page_Load skips getdata on postback, so on a click this field is normally still
            ' unset and a connection is opened here.
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            AdapterOperation(DBconnection, SQLstatment, "Update")
            Show_msg("Updated Row Successfully", "")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDel.Click
        Dim SQLstatment As String
        Try
            If UserSec.CanUserDoOperation(formname, "delete") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' Removes every row whose Vac_id equals the textbox value, then getdata refreshes the
            ' grid.
            SQLstatment = "Delete From Table_01 Where [Vac_id] = '" & SqlText(txtVacID.Text) & "'"
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            AdapterOperation(DBconnection, SQLstatment, "Delete")
            Show_msg("Delete Row Successfully", "")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Cells are read from index 1 in the order the textboxes feed the INSERT and UPDATE. This
    ''' loads the chosen row into the form for editing or deleting.
    ''' </summary>
    Protected Sub gvHolidays_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvHolidays.SelectedIndexChanged
        txtVacID.Text = CellText(gvHolidays.SelectedRow.Cells(1))
        txtMonth.Text = CellText(gvHolidays.SelectedRow.Cells(2))
        txtDay.Text = CellText(gvHolidays.SelectedRow.Cells(3))
        txtDesc.Text = CellText(gvHolidays.SelectedRow.Cells(4))
    End Sub

    ''' <summary>
    ''' Sets the new page first; getdata then rebinds with fresh data, so the grid shows that page.
    ''' </summary>
    Protected Sub gvHolidays_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvHolidays.PageIndexChanging
        gvHolidays.PageIndex = e.NewPageIndex
        gvHolidays.DataBind()
        getdata()
    End Sub
End Class
