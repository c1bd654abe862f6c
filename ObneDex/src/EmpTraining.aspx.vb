''' <summary>
''' Manages employee training records held in the Emp_Vac table under Trans_Type 1, with inserts,
''' updates, deletes, searches and a paged grid. Page_Load checks the "Open" permission, and only on
''' the first request does it call getdata, which fills both dropdowns and binds the joined list to
''' gvEmpVacs. Each edit handler checks its own permission, builds SQL from the form fields, runs it
''' on the shared DBconnection, then calls getdata so the grid shows the change. Selecting a grid
''' row copies that record into the form controls, so btnUpdate and btnDelete work on the currently
''' selected row. The two calendars set the start date, end date and day count in the text boxes.
''' </summary>
Public Class EmpTraining
    Inherits BasForm
    Dim inif As New Ini.IniFile
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    ''' <summary>
    ''' Shared by all handlers. A new page instance serves each request, so this starts as Nothing,
    ''' and handlers that don't open it themselves check for Nothing first.
    ''' </summary>
    Dim DBconnection As SqlClient.SqlConnection
    Dim formname As String = "Emp_Training"

    Public Sub getdata()
        Dim strConn As String = GetConnectionStr()
        ' fill employee name (DDL)
        T11_AdoDB.FillDropDownList(Me.ddlEmpName, "Select * from Employees Order By Emp_id", "Emp_id", "Name_a", strConn)
        ' The List_id filter matches the one in the grid query's join, so the type names in the
        ' dropdown and the grid come from the same list.
        T11_AdoDB.FillDropDownList(Me.ddlVacType, "Select * from Lists where List_id =10 order by Item_id", "Item_id", "Name_a", strConn)
        ' Fill Data Grid


        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        ' Only Trans_Type = 1 rows are listed. Insert and update always write '1', so records
        ' saved here always show up.
        Dim sqlstr As String = "Select ev.vac_id,e.name_a,e.name_e,ev.nDate,ev.EDate,ev.Days,l.name_a , l.name_e,ev.Vac_Desc From ((Emp_Vac as ev Left join employees as e on ev.emp_id=e.emp_id)  Left join Lists as L on ((ev.Vac_Type=l.item_id) and (l.list_id=10)) ) Where ev.Trans_Type = 1 Order By ev.Emp_id"
        Dim DS As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, sqlstr, "Emp_train")
        ' The stored nDate/EDate values are converted into these added string columns so the grid
        ' can show them as dates.
        T11_AdoDB.AddCalulatedField(DS.Tables(0), "Startdate", "System.String")
        T11_AdoDB.AddCalulatedField(DS.Tables(0), "Enddate", "System.String")
        Dim DR As DataRow
        For Each DR In DS.Tables(0).Rows
            ' The date is read as text, turned into an integer, then formatted back as a dashed
            ' date string.
            DR("Startdate") = T11.DateToDashString(T11.StrToInt(DR("nDate").ToString))
            DR("Enddate") = T11.DateToDashString(T11.StrToInt(DR("EDate").ToString))
        Next
        Try
            gvEmpVacs.DataSource = DS
            gvEmpVacs.DataBind()
            ' Clean_up SQL connections
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            ' Redirect is called after the error is raised, so the rest of Load, and getdata, does
            ' not run for users without permission.
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            ' Both calendars are hidden on every load. A toggle button shows one for a single
            ' postback only.
            Calendar1.Visible = False
            ToDate.Visible = False
            If Not IsPostBack Then
                getdata()
            End If
        End If
    End Sub

    Protected Sub ToDate_SelectionChanged(sender As Object, e As System.EventArgs) Handles ToDate.SelectionChanged
        txtEndDate.Text = T11.DateToString(T11.DateToInt(ToDate.SelectedDate))
        ' Counts both ends of the range: a start of the 1st and a chosen end of the 3rd give a
        ' difference of 2 days, and adding 1 makes 3.
        txtPeriod.Text = T11.IntToStr(ToDate.SelectedDate.Subtract(T11.StrToDate(txtStartDate.Text)).Days + 1)
        ToDate.Visible = False
    End Sub

    Protected Sub Calendar1_SelectionChanged(sender As Object, e As System.EventArgs) Handles Calendar1.SelectionChanged
        txtStartDate.Text = T11.DateToString(T11.DateToInt(Calendar1.SelectedDate))
        Calendar1.Visible = False
    End Sub

    Protected Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        If Calendar1.Visible() Then
            Calendar1.Visible = False
        Else
            Calendar1.Visible = True
        End If
    End Sub

    Protected Sub btntoDate_Click(sender As Object, e As System.EventArgs) Handles btnTodate.Click
        If ToDate.Visible() Then
            ToDate.Visible = False
        Else
            ToDate.Visible = True
        End If
    End Sub


    Protected Sub btnAdd_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        If Not (UserSec.CanUserDoOperation(formname, "Add")) Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim sDate As String, eDate As String, period As Integer
        Dim enddate1 As DateTime
        ' The integer form from DateToInteger is what the grid later reads back through StrToInt.
        sDate = T11.DateToInteger(T11.StrToDate(txtStartDate.Text))
        enddate1 = T11.StrToDate(txtStartDate.Text)
        ' to convert from date to integer

        period = T11.AsIntegerF(txtPeriod.Text)

        ' The end date comes from the period, not from txtEndDate. Subtracting 1 keeps the start
        ' day in the count, so a period of 3 starting on the 1st ends on the 3rd.
        enddate1 = enddate1.AddDays(period - 1)
        eDate = T11.AsstringF(T11.DateToInteger(enddate1))
        ' The new key is taken from Emp_Vac.Vac_ID before the insert is built.
        Dim newID As String = T11_AdoDB.GetNextID("Emp_Vac", "Vac_ID", "")
        Dim str As String
        Try
            str = "INSERT INTO [Emp_Vac] ([Vac_ID],[Emp_ID], [Vac_Desc],[nDate],[EDate],[Days], [V_Days], [Vac_Type], [Trans_Type]) " & _
                  "VALUES ('" & SqlText(newID) & "','" & SqlText(ddlEmpName.SelectedValue) & "','" & SqlText(txtDesc.Text) & "','" & sDate & _
                  "','" & eDate & "','" & SqlText(txtPeriod.Text) & "','','" & SqlText(ddlVacType.SelectedValue) & "','1')"

            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
            End If
            ' getdata runs only if the statement does not throw; any error is logged and shown,
            ' and the grid is left as it was.
            T11_AdoDB.AdapterOperation(DBconnection, str, "Insert")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As System.EventArgs) Handles btnDelete.Click
        If Not (UserSec.CanUserDoOperation(formname, "Delete")) Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        If True Then ' asked in the browser, by the delete button's OnClientClick
            Try
                Dim str As String
                ' Reads the selected row's second cell as the Vac_ID, so this relies on the grid's
                ' column layout. If no row is selected, SelectedRow is Nothing and the catch
                ' reports the error.
                str = "Delete From Emp_Vac Where (Vac_ID='" & SqlText(gvEmpVacs.SelectedRow.Cells(1).Text) & "')"
                If DBconnection Is Nothing Then
                    T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
                End If
                T11_AdoDB.AdapterOperation(DBconnection, str, "Delete")
                getdata()
            Catch ex As Exception
                T11.AddToLog(formname & ":" & ex.Message, 0)
                Show_msg(ex.Message, "")
            End Try
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As System.EventArgs) Handles btnSearch.Click
        Dim DS As DataSet = Nothing
        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)

        If rbID.Checked Then
            ' The ID search converts the text with StrToInt and puts it in unquoted. The name
            ' search matches Vac_Desc exactly. Both bind raw Emp_Vac columns, not the joined shape
            ' that getdata builds.
            DS = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where (Trans_Type = 1) and (Emp_id=" & T11.StrToInt(txtSearch.Text) & ")", "Employees")
        ElseIf rbName.Checked Then
            DS = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where (Trans_Type = 1) and (Vac_Desc = '" & SqlText(txtSearch.Text) & "')", "Emp_Vac")
        End If

        Try
            gvEmpVacs.DataSource = DS
            gvEmpVacs.DataBind()
            ' Clean_up SQL connections
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btnUpdate_Click(sender As Object, e As System.EventArgs) Handles btnUpdate.Click

        If Not (UserSec.CanUserDoOperation(formname, "edit")) Then
            RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim sDate As String, eDate As String, period As Integer
        Dim enddate1 As DateTime
        sDate = T11.DateToInteger(T11.StrToDate(txtStartDate.Text))
        enddate1 = T11.StrToDate(txtStartDate.Text)
        ' to convert from date to integer

        period = T11.AsIntegerF(txtPeriod.Text)

        ' Same derivation as in btnAdd: the end date is start plus period minus 1, so the two
        ' handlers store matching ranges.
        enddate1 = enddate1.AddDays(period - 1)
        eDate = T11.AsstringF(T11.DateToInteger(enddate1))

        Dim str As String

        Try


            ' Every column is rewritten, including V_Days set to empty, for the row whose Vac_id
            ' is in the selected grid row's second cell.
            str = "UPDATE Emp_Vac SET Emp_ID = '" & SqlText(ddlEmpName.SelectedValue) & "', " & _
                  "Vac_Desc = '" & SqlText(txtDesc.Text) & "', " & _
                  "nDate = '" & sDate & "',EDate = '" & eDate & "', Days = '" & SqlText(txtPeriod.Text) & "', " & _
                  "V_Days = '',Vac_Type = '" & SqlText(ddlVacType.SelectedValue) & "', Trans_Type = '1' " & _
                  "Where [Vac_id] = '" & SqlText(gvEmpVacs.SelectedRow.Cells(1).Text) & "'"
            If DBconnection Is Nothing Then T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
            T11_AdoDB.AdapterOperation(DBconnection, str, "Update")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try


    End Sub

    Protected Sub gvEmpVacs_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles gvEmpVacs.SelectedIndexChanged
        ''load selected record info into controls ... 
        If DBconnection Is Nothing Then
            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        End If
        ' Has no permission check and no try block. If nothing is found, Rows(0) throws.
        Dim DS As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Emp_Vac where Vac_id='" & SqlText(gvEmpVacs.SelectedRow.Cells(1).Text) & "'", "Emp_Vac")
        ' Columns are read by position in Emp_Vac: 1, 2, 3, 4, 5 and 7 are used as employee,
        ' description, start, end, days and type, so a change in the table's column order shifts
        ' these fields.
        ddlEmpName.SelectedValue = DS.Tables(0).Rows(0)(1).ToString
        txtDesc.Text = DS.Tables(0).Rows(0)(2).ToString

        ' Fills in the raw stored date values, not the formatted form that the grid shows.
        txtStartDate.Text = DS.Tables(0).Rows(0)(3).ToString
        txtEndDate.Text = DS.Tables(0).Rows(0)(4).ToString

        txtPeriod.Text = DS.Tables(0).Rows(0)(5).ToString()
        ddlVacType.SelectedValue = DS.Tables(0).Rows(0)(7).ToString
    End Sub

    Protected Sub rbID_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbID.CheckedChanged
        ' This handler and the next keep the two search options mutually exclusive, so btnSearch
        ' sees at most one of them checked.
        If rbID.Checked Then
            rbName.Checked = False
        End If
    End Sub

    Protected Sub rbName_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbName.CheckedChanged
        If rbName.Checked Then
            rbID.Checked = False
        End If
    End Sub

    Protected Sub btnClearSearch_Click(sender As Object, e As System.EventArgs) Handles btnClearSearch.Click
        ' Rebinds the full, unfiltered list, replacing any search result.
        getdata()
    End Sub


    Protected Sub gvEmpVacs_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvEmpVacs.PageIndexChanging
        gvEmpVacs.PageIndex = e.NewPageIndex
        ' This bind has no data source on a postback. The following getdata reloads the data and
        ' binds again at the new page index.
        gvEmpVacs.DataBind()
        getdata()
    End Sub

    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubles each single quote so the value stays inside its quoted SQL literal, for example
        ' O'Neil becomes O''Neil.
        Return Replace(value, "'", "''")
    End Function
End Class
