' Lists, adds, edits, deletes and searches employee vacation records in the Emp_Vac table, and
' shows them in the gvEmpVacs grid. Every change handler first checks the user's right under
' formname, then runs a parameterized command through ExecuteCommand, then calls getdata to reload
' the grid. A grid selection copies the chosen record into the form fields, and btnUpdate and
' btnDelete then act on that selected row. Two calendars fill the start and end dates and work out
' the inclusive day count in txtPeriod.
Imports System.Data.SqlClient
Partial Public Class EmpVacations
    Inherits BasForm

    Dim inif As New Ini.IniFile
    ''' <summary>
    ''' This is read once per page instance, from section DBconnection and key strConn of the ini
    ''' file.
    ''' </summary>
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    ''' <summary>
    ''' ASP.NET builds a new page for each request, so this starts as Nothing on every postback.
    ''' Each handler initializes it before use.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' This is the key passed to every UserSec permission check and the prefix of every log entry
    ''' written here.
    ''' </summary>
    Dim formname As String = "Emp_Vac_List"

    ''' <summary>
    ''' The connection is opened only if it is closed, and closed only if this method opened it. A
    ''' connection that the caller left open stays open, even when ExecuteNonQuery throws.
    ''' </summary>
    Private Sub ExecuteCommand(ByVal cmd As SqlCommand)
        Dim opened As Boolean = False
        If cmd.Connection.State <> ConnectionState.Open Then
            cmd.Connection.Open()
            opened = True
        End If
        Try
            cmd.ExecuteNonQuery()
        Finally
            If opened Then cmd.Connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The table is filled under tableName. SqlDataAdapter opens and closes a closed connection by
    ''' itself, so callers need not open it.
    ''' </summary>
    Private Function FillDataset(ByVal cmd As SqlCommand, ByVal tableName As String) As DataSet
        Dim ds As New DataSet
        Using da As New SqlDataAdapter(cmd)
            da.Fill(ds, tableName)
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Both dropdowns are refilled, then the grid is rebound with every Trans_Type 0 vacation.
    ''' Every handler that changes or resets the grid calls this.
    ''' </summary>
    Sub getdata()
        Dim con As String = GetConnectionStr()
        T11_AdoDB.FillDropDownList(ddlEmpName, "Select * from Employees Order By Emp_id", "Emp_id", "Name_a", con)
        ' Vacation types are the Lists rows with List_id 10. The join below uses the same filter,
        ' so the type names shown in the grid match this dropdown.
        T11_AdoDB.FillDropDownList(ddlVacType, "Select * from Lists where List_id =10 order by Item_id", "Item_id", "Name_a", con)
        Dim ds As DataSet
        Dim strSql As String
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        ' Left joins keep a vacation row even when its employee or type has no match. In that case
        ' the name columns come back null.
        strSql = "Select ev.vac_id,e.name_a,e.name_e,ev.nDate,ev.EDate,ev.Days,l.name_a , l.name_e,ev.Vac_Desc From ((Emp_Vac as ev Left join employees as e on ev.emp_id=e.emp_id)  Left join Lists as L on ((ev.Vac_Type=l.item_id) and (l.list_id=10)) ) Where ev.Trans_Type = 0 Order By ev.Emp_id"
        ds = T11_AdoDB.FillDatasetOneTable(DBconnection, strSql, "EmpVac")
        ' These text columns are added to hold readable forms of the integer nDate and EDate
        ' values.
        T11_AdoDB.AddCalulatedField(ds.Tables(0), "Startdate", "System.String")
        T11_AdoDB.AddCalulatedField(ds.Tables(0), "Enddate", "System.String")
        For Each dr As DataRow In ds.Tables(0).Rows
            ' The integer date is passed through its text form into StrToInt and then into
            ' DateToDashString.
            dr("Startdate") = T11.DateToDashString(T11.StrToInt(dr("nDate").ToString))
            dr("Enddate") = T11.DateToDashString(T11.StrToInt(dr("EDate").ToString))
        Next

        Try
            gvEmpVacs.DataSource = ds
            gvEmpVacs.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try


    End Sub

    ''' <summary>
    ''' Users without the Open right are redirected away. Otherwise both calendars are hidden on
    ''' every request, before any click handler runs, and the data is loaded only on the first
    ''' visit.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (UserSec.CanUserDoOperation(formname, "Open") = False) Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            Calendar1.Visible = False
            ToDate.Visible = False
            If Not IsPostBack Then getdata()
        End If
    End Sub




    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        ' The picked date is turned into an integer and then into text before it fills
        ' txtStartDate.
        txtStartDate.Text = T11.DateToString(T11.DateToInt(Calendar1.SelectedDate))
        Calendar1.Visible = False
    End Sub

    Protected Sub ToDate_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToDate.SelectionChanged
        txtEndDate.Text = T11.DateToString(T11.DateToInt(ToDate.SelectedDate))
        ' Counts from the start date in txtStartDate, whether picked, typed or loaded from a row.
        Dim diff As Integer = ToDate.SelectedDate.Subtract(T11.StrToDate(txtStartDate.Text)).Days
        ' The count includes both ends. A start of 1 March and an end of 5 March give diff 4, so
        ' the period is 5.
        txtPeriod.Text = T11.IntToStr(diff + 1)
        ToDate.Visible = False
    End Sub


    ''' <summary>
    ''' Load has already hidden Calendar1 by the time this runs on a postback, so the click makes it
    ''' visible.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Calendar1.Visible = True Then
            Calendar1.Visible = False
        Else
            Calendar1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' This works the same way as Button1_Click, but for the end-date calendar.
    ''' </summary>
    Protected Sub btnEndDate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEndDate.Click
        If ToDate.Visible = True Then
            ToDate.Visible = False
        Else
            ToDate.Visible = True
        End If

    End Sub
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Dim tdate As String
        If (UserSec.CanUserDoOperation(formname, "Add") = False) Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
        Else
            ' The start date is stored as an integer built from the text in txtStartDate.
            Dim tndate As String = CStr(T11.DateToInt(T11.StrToDate(txtStartDate.Text)))
            Dim tStartDate As DateTime = T11.StrToDate(txtStartDate.Text)
            Dim tcdate As Integer = T11.AsIntegerF(txtPeriod.Text)
            ' The end date comes from the period, not from txtEndDate. A start of 1 March with a
            ' period of 5 gives 1 March plus 4 days, which is 5 March.
            Dim tEdate As DateTime = tStartDate.AddDays(tcdate - 1)
            tdate = T11.AsstringF(T11.DateToInteger(tEdate))
            ' The new key comes from GetNextID on Emp_Vac.Vac_ID, before the insert runs.
            Dim NewVID As String = CStr(T11_AdoDB.GetNextID("Emp_Vac", "Vac_ID", ""))

            Dim strSql As String
            Try
                ' V_Days is always written as empty and Trans_Type as 0, so the new row matches
                ' the getdata filter.
                strSql = "INSERT INTO [Emp_Vac] ([Vac_ID],[Emp_ID], [Vac_Desc],[nDate],[EDate],[Days], [V_Days], [Vac_Type], [Trans_Type]) VALUES (" &
                "@Vac_ID, @Emp_ID, @Vac_Desc, @nDate, @EDate, @Days, '', @Vac_Type, '0')"

                If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
                Using cmd As New SqlCommand(strSql, DBconnection)
                    cmd.Parameters.AddWithValue("@Vac_ID", NewVID)
                    cmd.Parameters.AddWithValue("@Emp_ID", ddlEmpName.SelectedValue)
                    cmd.Parameters.AddWithValue("@Vac_Desc", txtDesc.Text)
                    cmd.Parameters.AddWithValue("@nDate", tndate)
                    cmd.Parameters.AddWithValue("@EDate", tdate)
                    cmd.Parameters.AddWithValue("@Days", txtPeriod.Text)
                    cmd.Parameters.AddWithValue("@Vac_Type", ddlVacType.SelectedValue)
                    ExecuteCommand(cmd)
                End Using
                ' The grid is reloaded only after the insert succeeds. Any error is logged and
                ' shown instead.
                getdata()
            Catch ex As Exception
                T11.AddToLog(formname & ":" & ex.Message, 0)
                Me.Show_msg(ex.Message, "")
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Deletes the record whose Vac_ID is in the second cell of the selected grid row. With no row
    ''' selected, the error is caught, logged and shown.
    ''' </summary>
    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click

        If (UserSec.CanUserDoOperation(formname, "Delete") = False) Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        If True Then ' asked in the browser, by the delete button's OnClientClick
            Dim StrSql As String
            Try
                StrSql = "Delete From Emp_Vac Where (Vac_ID=@Vac_ID)"

                If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
                Using cmd As New SqlCommand(StrSql, DBconnection)
                    cmd.Parameters.AddWithValue("@Vac_ID", gvEmpVacs.SelectedRow.Cells(1).Text)
                    ExecuteCommand(cmd)
                End Using
                getdata()
            Catch ex As Exception
                T11.AddToLog(formname & ":" & ex.Message, 0)
                Me.Show_msg(ex.Message, "")
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Filters by employee id when rbID is checked, or by an exact description match when rbName is
    ''' checked. With neither checked, ds stays Nothing and the grid binds empty.
    ''' </summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim ds As DataSet = Nothing
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())

        If rbID.Checked = True Then
            ' Rows here come straight from Emp_Vac, so they lack the joined names and the
            ' Startdate and Enddate columns that getdata adds.
            Using cmd As New SqlCommand("SELECT * FROM Emp_Vac where (Trans_Type = 0) and (Emp_id=@Emp_ID)", DBconnection)
                cmd.Parameters.AddWithValue("@Emp_ID", txtSearch.Text)
                ds = FillDataset(cmd, "Employees")
            End Using
        ElseIf rbName.Checked = True Then
            Using cmd As New SqlCommand("SELECT * FROM Emp_Vac where (Trans_Type = 0) and (Vac_Desc = @Vac_Desc)", DBconnection)
                cmd.Parameters.AddWithValue("@Vac_Desc", txtSearch.Text)
                ds = FillDataset(cmd, "Emp_Vac")
            End Using
        End If

        Try
            ' The grid shows the first table of the DataSet, whatever name FillDataset gave it.
            gvEmpVacs.DataSource = ds
            gvEmpVacs.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites every field of the selected record, keyed by the second cell of the selected row.
    ''' The end date is derived from the start date and the period, just as in btnAdd.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click

        If (UserSec.CanUserDoOperation(formname, "edit") = False) Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
        Else
            Dim tndate As String = CStr(T11.DateToInteger(T11.StrToDate(txtStartDate.Text)))
            Dim tStartDate As DateTime = T11.StrToDate(txtStartDate.Text)
            Dim tcdate As Integer = T11.AsIntegerF(txtPeriod.Text)
            Dim tEdate As DateTime = tStartDate.AddDays(tcdate - 1)
            ' With a start of 10 May and a period of 3, the end date is 12 May.
            Dim tnEdate As String = CStr(T11.AsIntegerF(T11.DateToInteger(tEdate)))
            Dim StrSql As String
            Try
                StrSql = "UPDATE Emp_Vac SET Emp_ID = @Emp_ID" &
                ", Vac_Desc = @Vac_Desc, nDate = @nDate,EDate = @EDate" &
                ", Days = @Days, V_Days = '',Vac_Type = @Vac_Type" &
                ", Trans_Type = '0' Where [Vac_id] = @Vac_ID"


                If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
                Using cmd As New SqlCommand(StrSql, DBconnection)
                    cmd.Parameters.AddWithValue("@Emp_ID", ddlEmpName.SelectedValue)
                    cmd.Parameters.AddWithValue("@Vac_Desc", txtDesc.Text)
                    cmd.Parameters.AddWithValue("@nDate", tndate)
                    cmd.Parameters.AddWithValue("@EDate", tnEdate)
                    cmd.Parameters.AddWithValue("@Days", txtPeriod.Text)
                    cmd.Parameters.AddWithValue("@Vac_Type", ddlVacType.SelectedValue)
                    cmd.Parameters.AddWithValue("@Vac_ID", gvEmpVacs.SelectedRow.Cells(1).Text)
                    ExecuteCommand(cmd)
                End Using

                getdata()
            Catch ex As Exception
                T11.AddToLog(formname & ":" & ex.Message, 0)
                Me.Show_msg(ex.Message, "")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Copies the selected record back into the form fields, with no error handling. The record is
    ''' read by column position, so it depends on the column order in the Emp_Vac table.
    ''' </summary>
    Protected Sub gvEmpVacs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvEmpVacs.SelectedIndexChanged
        If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())

        Dim ds As DataSet
        Using cmd As New SqlCommand("SELECT * FROM Emp_Vac where Vac_id=@Vac_ID", DBconnection)
            cmd.Parameters.AddWithValue("@Vac_ID", gvEmpVacs.SelectedRow.Cells(1).Text)
            ds = FillDataset(cmd, "Emp_Vac")
        End Using
        ddlEmpName.SelectedValue = ds.Tables(0).Rows(0).Item(1).ToString
        txtDesc.Text = ds.Tables(0).Rows(0).Item(2).ToString
        ' The stored nDate and EDate values go into the text boxes unchanged, without the date
        ' formatting that the calendars apply.
        txtStartDate.Text = ds.Tables(0).Rows(0).Item(3).ToString
        txtEndDate.Text = ds.Tables(0).Rows(0).Item(4).ToString
        txtPeriod.Text = ds.Tables(0).Rows(0).Item(5).ToString
        ' Position 6 is skipped, and position 7 is read as the vacation type.
        ddlVacType.SelectedValue = ds.Tables(0).Rows(0).Item(7).ToString

    End Sub

    ''' <summary>
    ''' This and rbName_CheckedChanged keep the two search modes exclusive on the server when their
    ''' change events fire.
    ''' </summary>
    Protected Sub rbID_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbID.CheckedChanged
        If rbID.Checked = True Then
            rbName.Checked = False
        End If
    End Sub

    Protected Sub rbName_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbName.CheckedChanged
        If rbName.Checked = True Then
            rbID.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Drops any search filter by reloading the full list.
    ''' </summary>
    Protected Sub btnClearSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearSearch.Click
        getdata()
    End Sub


    ''' <summary>
    ''' The new page index is stored first, then getdata sets the data source again and binds the
    ''' grid at that page.
    ''' </summary>
    Protected Sub gvEmpVacs_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvEmpVacs.PageIndexChanging
        gvEmpVacs.PageIndex = e.NewPageIndex
        gvEmpVacs.DataBind()
        getdata()
    End Sub
End Class
