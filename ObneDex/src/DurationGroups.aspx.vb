Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime




Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Manages duration records: it lists Times_a rows with their shift-type names, and lets a user
''' add, edit or delete a record and open related schedule and employee pages. getdata loads the
''' rows, adds display-string columns for the integer duty and date values, and binds the grid. It
''' runs on the first request and again after each insert, update or page change. Selecting a grid
''' row copies its values into the edit fields, which the button handlers then read. Each handler
''' that changes data first checks the user's permission through UserSec. Insert and update also
''' copy the entered dates onto times_c rows for the same Dur_ID whose start and end dates are both
''' still 0.
''' </summary>
Public Class DurationGroups
    Inherits BasForm
    ''' <summary>
    ''' The page object is rebuilt on each request, so this is Nothing in a postback handler unless
    ''' getdata ran first. That is why each handler initializes it when it is Nothing.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Serves as the operation key for UserSec permission checks and as the prefix for log entries.
    ''' </summary>
    Dim formname As String = "Dur_Groups"

    Sub getdata()

        Dim newRow As DataRow
        ' The connection has to be initialized here because getdata can be the first thing to use
        ' it on a request.
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        T11_AdoDB.FillDropDownList(dlShifttype, "Select * from Lists where Lists.List_id=7", "Item_Id", "Name_e", GetConnectionStr)


        ' List_id=7 sits in the join condition, not in a WHERE clause, so durations with no
        ' matching shift type still appear, with null TypeName columns.
        Dim tbl As DataTable = T11_AdoDB.FillDatasetOneTable(DBconnection, " SELECT Times_a.* ,Lists.Name_a  as TypeName_a,Lists.Name_E as TypeName_e FROM Times_a  Left join Lists on ((Times_a.Shift_Type =Lists.Item_id) and (Lists.List_id=7))", "nATIO").Tables(0)
        ' The stored duty and date fields are integers, so these extra string columns carry the
        ' formatted text for display.
        T11_AdoDB.AddCalulatedField(tbl, "DutyStr", "System.String")
        T11_AdoDB.AddCalulatedField(tbl, "Start_dateStr", "System.String")
        T11_AdoDB.AddCalulatedField(tbl, "End_dateStr", "System.String")

        For Each newRow In tbl.Rows
            newRow.Item("DutyStr") = IntToTimeString(AsIntegerF(newRow.Item("Total_duty")))
            newRow.Item("Start_dateStr") = DateToDashString(AsIntegerF(newRow.Item("Start_date")))
            newRow.Item("End_dateStr") = DateToDashString(AsIntegerF(newRow.Item("End_date")))
        Next
        ' A failure while binding is logged and shown to the user instead of being raised.
        Try
            gvDurGroups.DataSource = tbl
            gvDurGroups.DataBind()
            DBconnection.Close()
        Catch ex As Exception


            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load



        ' This check runs before anything else on every request, postbacks included. A denied user
        ' is sent to the default page and Return stops the rest of the load.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Return
        End If

        ' Postbacks keep the grid from view state. Handlers that change data call getdata
        ' themselves.
        If (Not IsPostBack) Then

            getdata()

        End If


    End Sub



    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        Dim count As Integer
        Dim SqlStr As String

        Try
            If Not UserSec.CanUserDoOperation(formname, "Add") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Return

            End If


            ' The next free id is used only when the id box converts to 0, so an id typed by the
            ' user wins.
            count = T11_AdoDB.GetNextID("Times_a", "Dur_id", "")

            If AsIntegerF(txtDur_id.Text) = 0 Then txtDur_id.Text = AsstringF(count)
            ' Single quotes in text are doubled before being embedded. Total_duty starts at 0, and
            ' an empty date box is stored as 0; otherwise the date is converted to its integer
            ' form.
            SqlStr = "INSERT INTO[Times_a] ([Dur_id], [Name_a], [Name_e], [Total_duty], [Shift_Type],Start_Date,End_Date) " & _
                           "VALUES ('" & txtDur_id.Text.Replace("'", "''") & "','" & txtNameA.Text.Replace("'", "''") & "','" & txtNameE.Text.Replace("'", "''") & "',0," & _
                           AsstringF(dlShifttype.SelectedValue) & "," & IIf(IsEmpty(txtstDate.Text), "0", IntToStr(DateToInt(StrToDate(txtstDate.Text)))) & "," & _
                           IIf(IsEmpty(txtenddate.Text), "0", IntToStr(DateToInt(StrToDate(txtenddate.Text)))) & ")"


            ' On a postback getdata has not run, so the connection may still be Nothing here.
            If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            T11_AdoDB.AdapterOperation(DBconnection, SqlStr, "Insert")

            ' This runs only when both a start date and an English name are entered. It touches
            ' only times_c rows for this Dur_ID whose start and end dates are both 0, so rows that
            ' already have dates keep them.
            If Not IsEmpty(txtstDate.Text) And Not IsEmpty(txtNameE.Text) Then
                T11_AdoDB.Excute_SQL(DBconnection, "Update times_c set Start_Date=" + IIf(IsEmpty(txtstDate.Text), "0", IntToStr(DateToInt(StrToDate(txtstDate.Text)))) + " ,End_Date=" + _
                IIf(IsEmpty(txtenddate.Text), "0", IntToStr(DateToInt(StrToDate(txtenddate.Text)))) + " where start_date =0 and end_date=0 and Dur_ID=" + CStr(AsIntegerF(txtDur_id.Text)))
            End If

            ' Rebinds the grid so the new row appears.
            getdata()

        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

    End Sub



    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click

        Dim SqlStr As String
        Try
            If Not UserSec.CanUserDoOperation(formname, "Edit") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Return
            End If
            ' A record must be chosen before editing; an id that converts to 0 means none is
            ' loaded.
            If AsIntegerF(txtDur_id.Text) = 0 Then
                LblError.Text = BiMsg("يجب اختيار الدوام اولا ", "You must select duration")
                Return
            End If
            ' The same Dur_id value is both written and used as the key in the WHERE clause.
            SqlStr = "UPDATE Times_a SET Dur_id = '" & txtDur_id.Text.Replace("'", "''") & "', Shift_Type=" & AsstringF(dlShifttype.SelectedValue) & _
            ",Start_Date=" & IIf(IsEmpty(txtstDate.Text), "0", IntToStr(DateToInt(StrToDate(txtstDate.Text)))) & _
            " ,End_Date=" & IIf(IsEmpty(txtenddate.Text), "0", IntToStr(DateToInt(StrToDate(txtenddate.Text)))) & _
            ",Name_a = '" & txtNameA.Text.Replace("'", "''") & "', Name_e = '" & txtNameE.Text.Replace("'", "''") & "'" & _
            "Where [Dur_id] = '" & txtDur_id.Text.Replace("'", "''") & "'"
            If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            T11_AdoDB.AdapterOperation(DBconnection, SqlStr, "Update")
            ' This applies the same times_c date step as insert, guarded by the same two non-empty
            ' fields.
            If Not IsEmpty(txtstDate.Text) And Not IsEmpty(txtNameE.Text) Then
                SqlStr = "Update times_c set Start_Date=" + IIf(AsIntegerF(txtstDate.Text) = "0", "0", IntToStr(DateToInt(StrToDate(txtstDate.Text)))) + " ,End_Date=" + _
                IIf(AsIntegerF(txtstDate.Text) = "0", "0", IntToStr(DateToInt(StrToDate(txtenddate.Text)))) + " where start_date =0 and end_date=0 and Dur_ID=" + CStr(AsIntegerF(txtDur_id.Text))
                T11_AdoDB.Excute_SQL(DBconnection, SqlStr)
            End If
            getdata()


        Catch ex As Exception


            AddToLog(formname & ":" & ex.Message, 0)

            Show_msg(ex.Message, "")
        End Try

    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDel.Click

        Dim SqlStr As String

        Try
            If Not UserSec.CanUserDoOperation(formname, "delete") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Return
            End If


            If AsIntegerF(txtDur_id.Text) = 0 Then
                LblError.Text = BiMsg("يجب اختيار الدوام اولا ", "You must select duration")
                Return
            End If


            ' Deletes the duration row first and then its times_c rows, which match on the same
            ' id.
            SqlStr = "Delete From Times_a " & _
            "Where [Dur_id] = '" & txtDur_id.Text.Replace("'", "''") & "'"
            If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())

            T11_AdoDB.AdapterOperation(DBconnection, SqlStr, "Delete")
            T11_AdoDB.Excute_SQL(DBconnection, "Delete From times_c where Dur_Id=" + CStr(AsIntegerF(txtDur_id.Text)))

            ' The redirect reloads the page as a first request, which clears the fields and
            ' reloads the grid.
            Response.Redirect("~/Main/SetupForms/DurationGroups.aspx")

        Catch ex As Exception

            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The new page index is set before getdata, so the rebind with a fresh table shows the
    ''' requested page.
    ''' </summary>
    Protected Sub gvDurGroups_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvDurGroups.PageIndexChanging
        gvDurGroups.PageIndex = e.NewPageIndex
        gvDurGroups.DataBind()
        getdata()
    End Sub

    Protected Sub btnDurDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDurDetails.Click
        If gvDurGroups.SelectedRow Is Nothing Then
            LblError.Text = BiMsg("يجب اختيار الدوام اولا ", "You must select duration")
            Return
        End If
        ' Reads the id from the second cell, the same cell SelectedIndexChanged uses to fill the
        ' id box.
        Session("DurID") = gvDurGroups.SelectedRow.Cells(1).Text
        Session("DayID") = 1
        Response.Redirect("~/Main/SetupForms/Schedules.aspx")
    End Sub

    ''' <summary>
    ''' The picked date goes through DateToInt and DateToString to fill the box in the app's date
    ''' format. The session keeps its integer form.
    ''' </summary>
    Protected Sub Calendar2_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Calendar2.SelectionChanged
        txtstDate.Text = DateToString(DateToInt(Calendar2.SelectedDate))
        Calendar2.Visible = False
        Dim stdate As Integer = DateToInt(StrToDate(txtstDate.Text))
        Session("Datefrom") = stdate

    End Sub
    ''' <summary>
    ''' This mirrors the start-date calendar for the end date and stores the result under DateTo.
    ''' </summary>
    Protected Sub Calendar3_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Calendar3.SelectionChanged
        txtenddate.Text = DateToString(DateToInt(Calendar3.SelectedDate))
        Calendar3.Visible = False
        Dim stdate As Integer = DateToInt(StrToDate(txtenddate.Text))
        Session("DateTo") = stdate
    End Sub
    ''' <summary>
    ''' Shows the calendar; picking a date hides it again.
    ''' </summary>
    Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click
        Calendar2.Visible = True
    End Sub
    Protected Sub imgPopup0_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup0.Click
        Calendar3.Visible = True
    End Sub

    Protected Sub gvDurGroups_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles gvDurGroups.SelectedIndexChanging

    End Sub

    ''' <summary>
    ''' Fills the edit fields from the selected row, reading the dates from the sixth and seventh
    ''' cells. The shift type is looked up in Times_a by id instead of being read from a cell.
    ''' </summary>
    Protected Sub gvDurGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvDurGroups.SelectedIndexChanged
        txtDur_id.Text = AsIntegerF(gvDurGroups.Rows(gvDurGroups.SelectedIndex).Cells(1).Text)

        txtNameA.Text = Asstring(CellText(gvDurGroups.SelectedRow.Cells(2)))
        txtNameE.Text = Asstring(CellText(gvDurGroups.SelectedRow.Cells(3)))
        dlShifttype.SelectedValue = AsIntegerF(T11_AdoDB.DLookup("Times_a", "Shift_Type", "Dur_ID=" + txtDur_id.Text))
        txtstDate.Text = Asstring(CellText(gvDurGroups.SelectedRow.Cells(6)))
        txtenddate.Text = Asstring(CellText(gvDurGroups.SelectedRow.Cells(7)))
    End Sub

    ''' <summary>
    ''' Passes the current id and the integer forms of both dates through the session to the
    ''' employee-list page.
    ''' </summary>
    Protected Sub btnDurDetails0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDurDetails0.Click
        Session("CurDurId") = AsIntegerF(txtDur_id.Text)

        Session("start_date") = T11.DateToInt(T11.StrToDate(txtstDate.Text))

        Session("End_date") = T11.DateToInt(T11.StrToDate(txtenddate.Text))
        Response.Redirect("~/Main/SetupForms/Dur_Emp_List.aspx")
    End Sub

End Class
