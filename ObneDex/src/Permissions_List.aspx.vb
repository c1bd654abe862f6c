Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web.Configuration
''' <summary>
''' Page for maintaining permission records kept in Table_03: it lists every record in a grid, loads
''' a selected record into the editors, and adds, updates, deletes or posts records, each action
''' gated by UserSec for the form name "Permissions_List".
''' </summary>
Public Class Permissions_List
    Inherits BasForm
    ''' <summary>
    ''' Shared connection that each handler opens through InitConnection_2 when it is Nothing.
    ''' ASP.NET builds a new page object for every request, so on a postback this starts as Nothing
    ''' until a handler opens it.
    ''' </summary>
    Dim DBconnection As System.Data.SqlClient.SqlConnection
    Dim dsPermissionsList As System.Data.DataSet
    ''' <summary>
    ''' Time helper used only when posting: it is given the employee id, fills that day's time
    ''' pairs, and writes time records.
    ''' </summary>
    Dim Tim As New TTime_class
    ''' <summary>
    ''' Message texts come in Arabic/English pairs, and BiMsg is always called with the Arabic text
    ''' first and the English text second.
    ''' </summary>
    Dim Msg10A As String = "Name_a"
    Dim Msg10E As String = "Name_e"
    Dim MSg100E As String = "‍‍‌‌‍‍‍‌‌Incorrect employee number."
    Dim MSg100A As String = "رقم الموظف غير صحيح"
    Dim Msg101E As String = "Incorrect date range."
    Dim Msg101A As String = "التاريخ غير صحيح"
    Dim Msg102E As String = "You must enter permission reason."
    Dim Msg102A As String = "يجب ادخال سبب الإذن"
    Dim Msg103E As String = "Can not continue, because the count of permissions per year finished."
    Dim Msg103A As String = "لا يمكن إضافة أذونات أخرى لانتهاء عدد الأذونات المسموح في السنة"
    Dim Msg104A As String = "تمت إضافة الإذن للموظف بنجاح."
    Dim Msg104E As String = "Add permission to employee completed successfully."
    Dim formname As String = "Permissions_List"
    ''' <summary>
    ''' Builds a SQL condition on the Employees table for the logged-in employee. A manager with a
    ''' department gets a Firm_id IN list from DeptCRI, a manager without one gets a Group_id test,
    ''' and anyone else is limited to their own Emp_ID. When EmployeeLogin is false the empty string
    ''' means no restriction.
    ''' </summary>
    Public Function EmpCri() As String
        If EmployeeLogin Then
            If UserSec.secEmp_.ISManager = True Then
                If UserSec.secEmp_.Manage_Dept_ID > 0 Then
                    Return " ( Employees.Firm_id in (" & UserSec.secEmp_.DeptCRI & "))"
                Else
                    Return " ( Employees.Group_id = " & IntToStr(UserSec.secEmp_.ManagedGroupID) & ")"
                End If
            Else
                Return " ( Employees.Emp_ID = " & CurrToStr(UserSec.secEmp_.Emp_ID) & ")"
            End If
        Else
            Return ""
        End If
    End Function
   
    ''' <summary>
    ''' Resets the page to its starting state: today's date in the date box, the employee list, and
    ''' the full Table_03 grid. Add, edit, delete and post all call it after they succeed so the
    ''' grid shows the change.
    ''' </summary>
    Sub GetData_()
      Dim con_str As String
     
        Dim curDate As Integer = DateToInt(Date.Now)
        ' IIf evaluates both branches, so ConvertDate runs even when Hijri is off, but the Hijri
        ' value is shown only when Setupdata.UseHijri is set.
        txtDate.Text = DateToString(IIf(Setupdata.UseHijri, ConvertDate(curDate), curDate))
        Session("CurDate") = curDate
        con_str = GetConnectionStr()

        ' Only employees with Admin=0 are offered, showing Name_a and keyed by Emp_id.
        FillDropDownList(ddlEmpName, "Select * from Employees Where Admin=0 Order By Emp_id", "Emp_id", "Name_a", con_str)
        InitConnection_2(DBconnection, GetConnectionString)
        ' Time_in and Time_out are stored as minutes since midnight, and the SQL formats them as
        ' H:MM. For example, 545 gives 545/60 = 9 and 545%60 = 5, which is padded to '005' and
        ' trimmed to '05', so the grid shows "9:05".
        dsPermissionsList = FillDataSetOneTable(DBconnection, "Select Trans_id,Emp_id, Trans_date, CONVERT(VARCHAR,[Time_in] / 60) + ':' + RIGHT('00' + CONVERT(VARCHAR,[Time_in] % 60),2) As TimeIN,CONVERT(VARCHAR,[Time_out] / 60) + ':' + RIGHT('00' + CONVERT(VARCHAR,[Time_out] % 60),2) AS TimeOut , Whole_Day, Is_Accepted, Posted, Remarks from Table_03 ORDER BY Trans_date ,Trans_id", "PermissionsList")
        gvPermissions.DataSource = dsPermissionsList
        gvPermissions.DataBind()
        DBconnection.Close()
    End Sub
    ''' <summary>
    ''' The Open right is checked on every request. When it is denied, the user gets an error and is
    ''' redirected to DefaultPage. GetData_ runs only on the first request, so postbacks keep
    ''' whatever the user typed into the controls.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
         If UserSec.CanUserDoOperation(formname, "Open") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            If Not IsPostBack Then
                GetData_()
            End If
        End If
    End Sub
    Public Function EditPermissions(ByRef EmpId As String, ByRef TransDate As Integer, ByRef TimeIn As Integer, ByRef TimeOut As Integer, ByRef rems As String, ByRef WholeDay As Boolean, ByRef Accepted As Boolean, ByRef Rejected As Boolean) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Turns the dropdown value into a number with AscurrencyF and back into a string before it is
    ''' placed into SQL criteria.
    ''' </summary>
    Private Function SelectedEmpId() As String
        Return AsString(AscurrencyF(ddlEmpName.SelectedValue))
    End Function

    ''' <summary>
    ''' Cell 1 of the grid row holds Trans_id. The record is read again from Table_03 rather than
    ''' taken from the grid, so the editors receive raw minute values instead of the formatted H:MM
    ''' text.
    ''' </summary>
    Protected Sub GridView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvPermissions.SelectedIndexChanged
        Dim Permissionsd As System.Data.DataSet
        If DBconnection Is Nothing Then
            InitConnection_2(DBconnection, GetConnectionStr())
        End If
        Permissionsd = FillDatasetOneTable(DBconnection, "SELECT * FROM Table_03 where Trans_id=" & gvPermissions.SelectedRow.Cells(1).Text, "Permissions")
        GetPermissionData(gvPermissions.SelectedRow.Cells(1).Text, Permissionsd)
    End Sub
    ''' <summary>
    ''' Reads the first row by column position from a SELECT *, so it depends on Table_03's column
    ''' order: 1 is Emp_id, 2 is Trans_date, 3 and 4 are Time_in and Time_out, 5 is Whole_Day, 7 is
    ''' Remarks, and 9 is Is_Accepted.
    ''' </summary>
    Sub GetPermissionData(ByVal Trans_id As String, ByVal ds As System.Data.DataSet)

        ddlEmpName.SelectedValue = ds.Tables(0).Rows(0).Item(1).ToString
        txtDate.Text = ds.Tables(0).Rows(0).Item(2).ToString
        ' Converts the stored minute count back into the time text the time boxes use.
        txttimeIN.Text = MinIndexStrToTimestr(ds.Tables(0).Rows(0).Item(3).ToString)
        TxtTimeOut.Text = MinIndexStrToTimestr(ds.Tables(0).Rows(0).Item(4).ToString)
        cbWholeDay.Checked = CBool(ds.Tables(0).Rows(0).Item(5))
        txtRemarks.Text = ds.Tables(0).Rows(0).Item(7).ToString
        CAccepted.Checked = CBool(ds.Tables(0).Rows(0).Item(9))
    End Sub

    ''' <summary>
    ''' Checks run in this order: the Add right, an existing employee, required remarks, the yearly
    ''' allowance, and then a time overlap on the same day. Only when every check passes is a record
    ''' inserted and the grid reloaded.
    ''' </summary>
    Protected Sub btn_Add_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Add.Click
        If UserSec.CanUserDoOperation(formname, "Add") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        If ddlEmpName.Text = "" Then RaiseError(BiMsg(MSg100A, MSg100E)) : Exit Sub
        If DCount("Employees", "Emp_id=" & SelectedEmpId()) = 0 Then
            RaiseError(BiMsg(MSg100A, MSg100E))
            Exit Sub
        End If
        Dim Sqlstr As String
        ' YearPermissions is the employee's yearly permission allowance.
        Dim YearPermissionsCount As Integer = CInt(DLookup("Employees", "YearPermissions", "Emp_id=" & SelectedEmpId()))
        If txtRemarks.Text = "" Then
            RaiseError(BiMsg(Msg102A, Msg102E))
            Exit Sub
        End If
        Dim Yr As New Date
        Yr = StrToDate(txtDate.Text)
        Dim YY As Integer = YearOf(Yr)
        ' The year bounds are built as the year followed by 0101 and 1231, then compared directly
        ' against the integer Trans_date.
        Dim DateFrom As String = IntToStr(YY) & "0101"
        Dim DateTo As String = IntToStr(YY) & "1231"
        ' The yearly usage is counted in Emp_Trans (rows with Permission<>0), not in Table_03.
        Dim pcount As Integer = DCount("Emp_Trans", "(Emp_id=" & SelectedEmpId() & ") And (Permission<>0) And(Trans_date >= " & DateFrom & ") And (Trans_date <= " & DateTo & ")")

        ' Blocks only when the count equals the allowance. For example, with an allowance of 12
        ' and 12 rows found, the add is refused.
        If pcount = YearPermissionsCount Then
            RaiseError(BiMsg(Msg103A, Msg103E))
            Exit Sub
        End If

        Dim T_In As String
        Dim T_out As String
        If cbWholeDay.Checked = False Then
            T_In = AsString(TimeToMinIndex(TimeToInt(STrToTime(txttimeIN.Text))))
            T_out = AsString(TimeToMinIndex(TimeToInt(STrToTime(TxtTimeOut.Text))))
        Else
            ' A whole-day request uses 0 and 0 in the overlap test below.
            T_In = "0"
            T_out = "0"
        End If
        Dim EmpNo As Double = AscurrencyF(ddlEmpName.SelectedValue)
        ' Finds an existing record for the same employee and date that overlaps the new times. For
        ' example, an existing 540–600 and a new 570–630 match the first clause (570 >= 540 and
        ' 570 < 600), so the add is refused. A new 600–660 matches no clause, so records that only
        ' touch at an end are allowed.
        Dim num As Integer = DCount("Table_03", "(Emp_id=" & AsString(EmpNo) & ")" _
            & " And(Trans_date = " & AsString(DateToInt(StrToDate(txtDate.Text))) & ")" _
            & " and (((" & T_In & " >=Time_in   )and (" & T_In & " < Time_out ) )" _
            & "  or ((" & T_In & " <= Time_in )and (" & T_out & ">Time_in ) )" _
            & " or ((" & T_In & " <= Time_in )and (" & T_out & ">= Time_out ) ))")
        If num > 0 Then
            RaiseError(BiMsg("التاريخ او الوقت مكرر", "Date or time repeated"))
            Exit Sub
        End If
        ' The new Trans_id comes from GetNextID on Table_03 with no criteria.
        Dim NewID As Integer = CInt(GetNextID("Table_03", "Trans_id", ""))

        ' The inserted times are taken from the text boxes even for a whole-day record. Only the
        ' overlap check used 0.
        Dim Mint As String = TimestrToMinIndexStr(txttimeIN.Text)
        Dim Maxt As String = TimestrToMinIndexStr(TxtTimeOut.Text)
        InitConnection_2(DBconnection, GetConnectionString)
        ' Single quotes in the remarks are doubled so they stay inside the SQL string literal.
        ' Managed_Emp_ID, Added_Emp_ID and user_id are written as 0.
        Sqlstr = "Insert Into Table_03 (Trans_id,Emp_id, Trans_date, Time_in, Time_out, Whole_Day, Is_Accepted, Managed_Emp_ID, Added_Emp_ID,user_id, Remarks) Values (" & AsString(NewID) & ", " & AsString(EmpNo) & ", " & AsString(DateToInt(StrToDate(txtDate.Text))) & ", " & AsString(Mint) & ", " & AsString(Maxt) & ", " & BoolSQLStr(cbWholeDay.Checked) & ", " & BoolSQLStr(CAccepted.Checked) & ", 0,0,0,'" & txtRemarks.Text.Replace("'", "''") & "')"


        If DBconnection Is Nothing Then
            InitConnection_2(DBconnection, GetConnectionStr())
        End If
        ' If the insert fails, the error is logged and shown, and the grid is not reloaded.
        Try
            AdapterOperation(DBconnection, Sqlstr, "Insert")
            GetData_()
        Catch ex As Exception
            AddToLog(ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the selected record from the editors with no validation. Booleans are written as
    ''' the text "True" or "False", which SQL Server converts when storing them in bit columns. If
    ''' no row is selected, the resulting exception is caught and shown by the Catch.
    ''' </summary>
    Protected Sub btn_Edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Edit.Click
        Try
            If UserSec.CanUserDoOperation(formname, "edit") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            Dim sqlStr As String
            Dim T_In As String
            Dim T_OUT As String
            T_In = TimestrToMinIndexStr(txttimeIN.Text)
            T_OUT = TimestrToMinIndexStr(TxtTimeOut.Text)
            sqlStr = "UPDATE TAble_03 SET [Emp_id] = '" & SelectedEmpId() & "',Trans_date = '" & AsString(DateToInt(StrToDate(txtDate.Text))) & "', Time_in = '" & AsString(T_In) _
                     & "', Time_out = '" & AsString(T_OUT) & "',Whole_Day = '" & cbWholeDay.Checked.ToString & "',Remarks = '" & txtRemarks.Text.Replace("'", "''") & "',Is_Accepted = '" & CAccepted.Checked.ToString & "' Where [Trans_id] = '" & gvPermissions.SelectedRow.Cells(1).Text & "'"

            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, sqlStr, "Update")
            GetData_()
        Catch ex As Exception
            AddToLog(ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub btn_Del_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Del.Click
        If UserSec.CanUserDoOperation(formname, "Delete") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        If True Then ' asked in the browser, by the delete button's OnClientClick
            Try
                ' The record to delete is identified by Trans_id from cell 1 of the selected grid
                ' row.
                Dim Sqlstr As String = "Delete From Table_03 Where (Trans_id='" & gvPermissions.SelectedRow.Cells(1).Text & "')"
                If DBconnection Is Nothing Then
                    InitConnection_2(DBconnection, GetConnectionStr())
                End If
                AdapterOperation(DBconnection, Sqlstr, "Delete")
                GetData_()

            Catch ex As Exception
                AddToLog(ex.Message, 0)
                Show_msg(ex.Message, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Posting checks the edit right, a selected row, and that the record is not already posted. It
    ''' then repeats the yearly allowance check, writes time records through Tim, marks the record
    ''' Posted = 1, and finally shows the success message.
    ''' </summary>
    Protected Sub btn_Post_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Post.Click
        If UserSec.CanUserDoOperation(formname, "edit") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        If gvPermissions.SelectedRow Is Nothing Then RaiseError(BiMsg("يجب اختيار موظف اولا", "You must select employee first.")) : Exit Sub
        ' The grid's Posted column (cell 8) shows a check box.
        If CType(gvPermissions.SelectedRow.Cells(8).Controls(0), CheckBox).Checked Then RaiseError(BiMsg("تم اعتماد هذه الحركة من قبل", "This record is already posted.")) : Exit Sub
        Sure(BiMsg("سيتم اعتماد هذه الحركة", "This Record Will be Posted "))

        ' This uses the same Emp_Trans yearly count and equality test as adding.
        Dim YearPermissionsCount As Integer = CInt(DLookup("Employees", "YearPermissions", "Emp_id=" & SelectedEmpId()))

        Dim Yr As New Date
        Yr = StrToDate(txtDate.Text)
        Dim YY As Integer = YearOf(Yr)
        Dim DateFrom As String = IntToStr(YY) & "0101"
        Dim DateTo As String = IntToStr(YY) & "1231"
        Dim pcount As Integer = DCount("Emp_Trans", "(Emp_id=" & SelectedEmpId() & ") And (Permission<>0) And(Trans_date >= " & DateFrom & ") And (Trans_date <= " & DateTo & ")")

        If pcount = YearPermissionsCount Then
            RaiseError(BiMsg(Msg103A, Msg103E))
            Exit Sub
        End If

        Dim Curdate As Integer
        Curdate = DateToInt(Yr)
        Tim.Emp_id = SelectedEmpId()
        ' FillTimes loads up to four time pairs for the employee on that date into T1a/T1b through
        ' T4a/T4b.
        Tim.FillTimes(Curdate)
        If cbWholeDay.Checked = True Then
            ' A whole-day permission records each pair whose two values sum above zero. A pair of
            ' 0 and 0 is skipped.
            If Tim.T1a + Tim.T1b > 0 Then
                Tim.TimeAddRecord(Tim.Emp_id, Tim.T1a, Tim.T1b, Curdate, 1, 1, 0, 1, 1, txtRemarks.Text)
            End If
            If Tim.T2a + Tim.T2b > 0 Then Tim.TimeAddRecord(Tim.Emp_id, Tim.T2a, Tim.T2b, Curdate, 1, 1, 0, 1, 1, txtRemarks.Text)
            If Tim.T3a + Tim.T3b > 0 Then Tim.TimeAddRecord(Tim.Emp_id, Tim.T3a, Tim.T3b, Curdate, 1, 1, 0, 1, 1, txtRemarks.Text)
            If Tim.T4a + Tim.T4b > 0 Then Tim.TimeAddRecord(Tim.Emp_id, Tim.T4a, Tim.T4b, Curdate, 1, 1, 0, 1, 1, txtRemarks.Text)
        Else
            ' A partial-day permission records one span built from the two time boxes, converted
            ' to minute indexes.
            Dim fromtime As Integer = CInt(AsString(TimeToMinIndex(TimeToInt(STrToTime(txttimeIN.Text)))))
            Dim ToTime As Integer = CInt(AsString(TimeToMinIndex(TimeToInt(STrToTime(TxtTimeOut.Text)))))
            Tim.TimeAddRecord(Tim.Emp_id, fromtime, ToTime, Curdate, 1, 1, 0, 1, 1, txtRemarks.Text)
        End If
        Try
            Dim Sqlstr As String
            ' The record is marked as posted only after the time records have been written.
            Sqlstr = "UPDATE TAble_03 SET [Posted] = 1  Where [Trans_id] = " & gvPermissions.SelectedRow.Cells(1).Text
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, Sqlstr, "Update")

            GetData_()
        Catch ex As Exception

            AddToLog(ex.Message, 0)
            Show_msg(ex.Message, "")
            Exit Sub
        End Try
        ' The success message is reached only when the update did not fail, because the Catch
        ' exits the handler first.
        RaiseError(BiMsg(Msg104A, Msg104E))
    End Sub

End Class
