Imports System.Data.SqlClient
''' <summary>
''' Maintains employee trip records, which are the Emp_Vac rows with Trans_Type 2. The page shows
''' them in a grid and lets the user add, edit, delete and search them. getdata is the shared
''' refresh: it fills the employee and type drop-downs and rebinds the grid, and each change handler
''' calls it after writing. The add, edit and delete handlers build SQL text with SqlText-escaped
''' values and send it over the DBconnection field, creating that connection when it is Nothing.
''' Selecting a grid row copies that record into the edit boxes, so btnUpdate and btnDelete both
''' expect a selected row.
''' </summary>
Public Class EmpBusinessTrips
    Inherits BasForm
    Dim inif As New Ini.IniFile
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    ''' <summary>
    ''' A new page object is built on each request, so this is Nothing at the start of every
    ''' postback unless getdata has run; handlers therefore check it before use.
    ''' </summary>
    Dim DBconnection As SqlConnection
    Dim formname As String = "Emp_BuzTrip"


    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reloads both drop-downs and the grid from the database and closes the connection once the
    ''' grid is bound.
    ''' </summary>
    Sub getdata()
        Dim strConn As String = GetConnectionStr()
        T11_AdoDB.FillDropDownList(ddlEmpName, "Select * from Employees Order By Emp_id", "Emp_id", "Name_a", strConn)
        T11_AdoDB.FillDropDownList(ddlVacType, "Select * from Lists where List_id =10 order by Item_id", "Item_id", "Name_a", strConn)

        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())

        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "Select * From Emp_Vac Where Trans_Type = 2 Order By Emp_id", "")
        ' Left joins keep a trip even when its employee or list item is missing; putting
        ' list_id=10 inside the ON clause rather than WHERE keeps unmatched trips from being
        ' dropped.
        Dim strSql As String = "Select ev.vac_id,e.name_a,e.name_e,ev.nDate,ev.EDate,ev.Days,l.name_a , l.name_e,ev.Vac_Desc " & _
                                "From ((Emp_Vac as ev Left join employees as e on ev.emp_id=e.emp_id)  " & _
                                "Left join Lists as L on ((ev.Vac_Type=l.item_id) and (l.list_id=10)) ) " & _
                                "Where ev.Trans_Type = 2 Order By ev.Emp_id"
        ds = T11_AdoDB.FillDatasetOneTable(DBconnection, strSql, "Emp_trip")
        ' Adds two string columns to the grid table and fills them row by row from nDate and EDate
        ' through the T11 helpers.
        T11_AdoDB.AddCalulatedField(ds.Tables(0), "Startdate", "System.String")
        T11_AdoDB.AddCalulatedField(ds.Tables(0), "Enddate", "System.String")
        For Each row As DataRow In ds.Tables(0).Rows
            row("Startdate") = T11.DateToDashString(T11.StrToInt(row("nDate").ToString))
            row("Enddate") = T11.DateToDashString(T11.StrToInt(row("EDate").ToString))
        Next
        Try
            gvEmpVacs.DataSource = ds
            gvEmpVacs.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message)
            Me.Show_msg(ex.Message)
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so a user without Open rights is redirected
        ' before any handler acts.
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Both calendars are hidden on each load and only reappear in the same request when a
        ' toggle button handler runs, because click events fire after Load.
        Calendar1.Visible = False
        ToDate.Visible = False
        ' On postbacks the grid and lists come from view state; handlers call getdata themselves
        ' after a change.
        If Not IsPostBack Then


            getdata()

        End If

    End Sub

    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        txtStartDate.Text = T11.DateToString(T11.DateToInt(Calendar1.SelectedDate.ToShortDateString))
        Calendar1.Visible = False
    End Sub

    Protected Sub ToDate_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToDate.SelectionChanged
        txtEndDate.Text = T11.DateToString(T11.DateToInt(ToDate.SelectedDate))
        ' The period counts both end days. For example, a start on the 1st and an end on the 3rd
        ' gives (3-1)+1 = 3.
        txtPeriod.Text = T11.IntToStr((ToDate.SelectedDate - T11.StrToDate(txtStartDate.Text)).Days + 1)
        ToDate.Visible = False
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Page_Load has already hidden the calendar on this request, so this toggle always ends up
        ' showing it.
        If Calendar1.Visible Then
            Calendar1.Visible = False
        Else
            Calendar1.Visible = True
        End If

    End Sub
    Protected Sub btnToDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToDate.Click
        If ToDate.Visible Then
            ToDate.Visible = False
        Else
            ToDate.Visible = True
        End If

    End Sub

    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim sql As String


        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))

            Exit Sub
        End If

        ' The stored end date comes from start plus period, not from txtEndDate. For example,
        ' start 1st with period 3 gives AddDays(2), which is the 3rd, matching the count used in
        ' ToDate_SelectionChanged.
        Dim sdate As String = T11.DateToInteger(T11.StrToDate(txtStartDate.Text))
        Dim dstart As DateTime = T11.StrToDate(txtStartDate.Text)
        Dim cntdays As Integer = T11.AsIntegerF(txtPeriod.Text)
        Dim dEnd As DateTime
        dEnd = dstart.AddDays(cntdays - 1)
        Dim endate As String = T11.AsstringF(T11.DateToInteger(dEnd))
        ' The new key is fetched before the insert and written as an explicit Vac_ID.
        Dim vacid As String = T11_AdoDB.GetNextID("Emp_Vac", "Vac_ID")


        Try

            ' V_Days is always written empty and Trans_Type fixed at 2, so the row appears in this
            ' page's filtered queries.
            sql = "INSERT INTO [Emp_Vac] ([Vac_ID],[Emp_ID], [Vac_Desc],[nDate],[EDate],[Days], [V_Days], [Vac_Type], [Trans_Type]) VALUES ('" & SqlText(vacid) & "','" & SqlText(ddlEmpName.SelectedValue) & "','" & SqlText(txtDesc.Text) & "','" & SqlText(sdate) & "','" & SqlText(endate) & "','" & SqlText(txtPeriod.Text) & "','','" & SqlText(ddlVacType.SelectedValue) & "','2')"

            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, sql, "Insert")

            ' Rebinding refreshes the grid and closes the connection that the insert used.
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message)
            Me.Show_msg(ex.Message)
        End Try
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim sql As String

        If UserSec.CanUserDoOperation(formname, "delete") = False Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))

            Exit Sub
        End If



        If True Then ' asked in the browser, by the delete button's OnClientClick
            Try
                ' Reads the key from the selected row's second cell; with no selected row,
                ' SelectedRow is Nothing and the exception is logged and shown.
                sql = "Delete From Emp_Vac Where (Vac_ID='" & SqlText(gvEmpVacs.SelectedRow.Cells(1).Text) & "')"
                If DBconnection Is Nothing Then
                    T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
                End If
                T11_AdoDB.AdapterOperation(DBconnection, sql, "Delete")

                getdata()
            Catch ex As Exception
                T11.AddToLog(formname & ":" & ex.Message)
                Me.Show_msg(ex.Message)
            End Try
        End If
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim ds As DataSet = Nothing
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        ' If neither option is checked, ds stays Nothing and the grid is bound with no source. The
        ' name option matches Vac_Desc exactly, not by partial text.
        If rbID.Checked Then
            ds = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where (Trans_Type = 2) and (Emp_id='" & SqlText(txtSearch.Text) & "')", "Employees")
        ElseIf rbName.Checked Then
            ds = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where (Trans_Type = 2) and (Vac_Desc = '" & SqlText(txtSearch.Text) & "')", "Emp_Vac")
        End If

        Try
            gvEmpVacs.DataSource = ds
            gvEmpVacs.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message)
            Me.Show_msg(ex.Message)
        End Try

    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim sql As String
        If UserSec.CanUserDoOperation(formname, "edit") = False Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))

            Exit Sub
        End If


        ' Dates are computed the same way as in btnAdd_Click, so an edited record keeps end =
        ' start + period - 1.
        Dim sdate As String = T11.DateToInteger(T11.StrToDate(txtStartDate.Text))
        Dim dstart As DateTime = T11.StrToDate(txtStartDate.Text)
        Dim cntdays As Integer = T11.AsIntegerF(txtPeriod.Text)
        Dim dEnd As DateTime
        dEnd = dstart.AddDays(cntdays - 1)
        Dim endate As String = T11.AsstringF(T11.DateToInteger(dEnd))

        Try
            ' Every column except Vac_ID is rewritten; the WHERE key comes from the selected grid
            ' row as in the delete handler.
            sql = "UPDATE Emp_Vac SET Emp_ID = '" & SqlText(ddlEmpName.SelectedValue) & "', Vac_Desc = '" & SqlText(txtDesc.Text) & "', nDate = '" & SqlText(sdate) & "',EDate = '" & SqlText(endate) & "', Days = '" & SqlText(txtPeriod.Text) & "', V_Days = '',Vac_Type = '" & SqlText(ddlVacType.SelectedValue) & "', Trans_Type = '2' Where [Vac_id] = '" & SqlText(gvEmpVacs.SelectedRow.Cells(1).Text) & "'"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
            End If
            T11_AdoDB.AdapterOperation(DBconnection, sql, "Update")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message)
            Me.Show_msg(ex.Message)
        End Try

    End Sub

    Protected Sub gvEmpVacs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvEmpVacs.SelectedIndexChanged

        If DBconnection Is Nothing Then
            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr())
        End If

        ' The result is read by ordinal, so positions must follow the table's column order. Here
        ' that order matches the INSERT list: 1 Emp_ID, 2 Vac_Desc, 3 nDate, 4 EDate, 5 Days, 7
        ' Vac_Type. Reordering the table would fill the wrong boxes.
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where Vac_id=" & gvEmpVacs.SelectedRow.Cells(1).Text, "Emp_Vac")

        ddlEmpName.SelectedValue = ds.Tables(0).Rows(0).Item(1).ToString
        txtDesc.Text = ds.Tables(0).Rows(0).Item(2).ToString
        ' The stored nDate and EDate values go into the boxes unformatted, as read from the row.
        txtStartDate.Text = ds.Tables(0).Rows(0).Item(3).ToString
        txtEndDate.Text = ds.Tables(0).Rows(0).Item(4).ToString
        txtPeriod.Text = ds.Tables(0).Rows(0).Item(5).ToString
        ddlVacType.SelectedValue = ds.Tables(0).Rows(0).Item(7).ToString

    End Sub

    Protected Sub rbID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbID.CheckedChanged
        ' Keeps the two search options exclusive on the server side as well.
        If rbID.Checked Then
            rbName.Checked = False
        End If
    End Sub

    Protected Sub rbName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbName.CheckedChanged
        If rbName.Checked Then
            rbID.Checked = False
        End If
    End Sub


    Protected Sub btnClearSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSearch.Click

        ' Drops any search filter by reloading the full trip list.
        getdata()
    End Sub


    Protected Sub gvEmpVacs_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvEmpVacs.PageIndexChanging
        ' getdata rebinds with the full list, so the new page index applies to unfiltered data
        ' even after a search.
        gvEmpVacs.PageIndex = e.NewPageIndex
        gvEmpVacs.DataBind()
        getdata()
    End Sub




End Class
