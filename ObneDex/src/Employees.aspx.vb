Imports System.IO
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Public Class Employeesaspx
    Inherits BasForm
    Dim strConn As String
    ''' <summary>
    ''' Connection shared by the handlers of one request. A new page instance is created for every
    ''' request, so this field starts as Nothing on each postback. That is why each handler creates
    ''' the connection with InitConnection_2 before using it.
    ''' </summary>
    Dim DBconnection As SqlClient.SqlConnection
    ''' <summary>
    ''' Key passed to UserSec.CanUserDoOperation together with an operation name ("Open", "Add",
    ''' "edit", "delete"). It is also the prefix of every log entry written by this page.
    ''' </summary>
    Dim formname As String = "Emp_List"

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal. For example,
    ''' O'Brien becomes O''Brien. Every text value is put through this, but checkbox values are not:
    ''' they go into the SQL as Boolean.ToString, which gives "True" or "False".
    ''' </summary>
    Private Function SqlStr(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Reloads every lookup drop-down and then binds the grid to the employees of the current firm.
    ''' Add, update, delete, clear-search, paging and tree selection all call it afterwards, so the
    ''' lists and grid are rebuilt after each change.
    ''' </summary>
    Public Sub getdata()
        Dim con As String = GetConnectionStr()
        Dim strsql As String
        Dim CurFirmID As String

        ' The department and managed-department lists both read the Firms table, so they hold the
        ' same items.
        T11_AdoDB.FillDropDownList(Me.dlDepartment, "Select * from Firms Order By Firm_Code", "Firm_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlNational, "Select * from LNational", "National_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlManagedDepart, "Select * from Firms Order By Firm_Code", "Firm_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlManagedGroup, "Select * from Table_02 Order By Group_id", "Group_id", "Name_a", con)

        ' The job, religion and task lists all come from the one Lists table and differ only by
        ' List_id (1, 8 and 2).
        T11_AdoDB.FillDropDownList(Me.dlJob, "Select * from Lists where List_id =1 order by Item_id", "Item_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlReligion, "Select * from Lists where List_id =8 order by Item_id", "Item_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlSchedule, "Select * from Times_a  Order By Dur_id", "Dur_id", "Name_a", con)
        T11_AdoDB.FillDropDownList(Me.dlTask, "Select * from Lists where List_id =2 order by Item_id", "Item_id", "Name_a", con)

        ' Each reload puts the search mode back to "by ID".
        Me.rbID.Checked = True
        CurFirmID = T11.AsIntegerF(Session("CurFirmID"))
        ' A value of 0 means no firm has been chosen yet. In that case the first root node of the
        ' tree is used and saved in Session, so later requests list the same firm. If the tree is
        ' empty the value stays 0 and the query filters on Firm_id=0.
        If CurFirmID = 0 Then
            If Me.TreeView1.Nodes.Count > 0 Then
                CurFirmID = Me.TreeView1.Nodes(0).Value
                Session("CurFirmID") = CurFirmID

            End If
        End If

        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        ' The firm id goes into the SQL as a bare number, without quotes.
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Emp_id,Name_a, Name_e FROM Employees where Firm_id=" + T11.AsstringF(CurFirmID), "Employees")


        Try

            Me.gvEmployees.DataSource = ds
            Me.gvEmployees.DataBind()
            ' The connection is closed only when binding succeeds. If binding throws, the Catch
            ' logs the error and shows the message.
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try


    End Sub


    ''' <summary>
    ''' The permission check comes first. A user without "Open" rights is redirected before anything
    ''' loads. The tree and grid are built only on the first request; postbacks keep them through
    ''' view state, and their handlers call getdata themselves.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        If Not IsPostBack Then
            ' The tree must be filled before getdata, because getdata falls back to the tree's
            ' first node when Session holds no firm.
            T11_AdoDB.FillTreeView(Me.TreeView1, "[Firms]", "Parent_id", 0, "Firm_id", "Name_a", "Name_e")
            If Me.TreeView1.Nodes.Count = 0 Then

                ' An empty tree raises the message, but getdata still runs with firm 0.
                RaiseError(T11.BiMsg("لا يوجد اقسام ", "No Department found "))
            End If


            Me.getdata()
        End If
    End Sub

    ''' <summary>
    ''' Needs the "Add" right. Builds one INSERT from the form and then rebinds the grid. The form
    ''' fields are left as they were.
    ''' </summary>
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim strsql As String
        Try
            If Not UserSec.CanUserDoOperation(formname, "Add") Then
                Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If


            ' The VALUES entries line up by position with the column list, so adding a column
            ' means editing both lists in the same place. cbAllowOvertime feeds both UseOverTime
            ' and UseHourOverTime. dlManagedGroup feeds both Group_id and Manage_Group_ID.
            ' SerialAmano_id is always written as ''.
            strsql = "INSERT INTO [Employees] ([Emp_id],[Firm_id], [Dur_id],[Name_a],[Name_e],[Badge], [UseOverTime], [UseHourOverTime], [UseHoliday], [FixLate], [Group_id],[AutoCheckOut],[Job_id],[Task_id],[Religion],[Admin] ,[IgnorTransInShift],[AllowPermission],[YearPermissions],[SerialAmano_id],[National_id],[Iqama_id],[Email],[Password],[IsManager] ,[AllowLogin],[Manage_Dept_ID],[Manage_Group_ID]) VALUES ('" & SqlStr(Me.txtEmpID.Text) & "','" & SqlStr(Me.dlDepartment.SelectedValue) & "','" + SqlStr(Me.dlSchedule.SelectedValue) + "','" & SqlStr(Me.txtEmpNameA.Text) & "','" + SqlStr(Me.txtEmpNameE.Text) + "','" + SqlStr(Me.txtBadgeID.Text) + "','" + Me.cbAllowOvertime.Checked.ToString + "','" + Me.cbAllowOvertime.Checked.ToString + "','" + Me.cbAllowOvertimeHolidays.Checked.ToString + "','" + Me.cbAllowBalancing.Checked.ToString + "','" + SqlStr(Me.dlManagedGroup.SelectedValue) + "','" + Me.cbAutoCheckOut.Checked.ToString + "','" + SqlStr(Me.dlJob.SelectedValue) + "','" + SqlStr(Me.dlTask.SelectedValue) + "','" + SqlStr(Me.dlReligion.SelectedValue) + "','" + Me.cbEmpAccessControl.Checked.ToString + "','" + Me.cbIgnoreTrans.Checked.ToString + "','" + Me.cbAllowPermission.Checked.ToString + "','" + SqlStr(Me.txtPermission.Text) + "','" + "" + "','" + SqlStr(Me.dlNational.SelectedValue) + "','" + SqlStr(Me.txtIqamaID.Text) + "','" + SqlStr(Me.txtEmail.Text) + "','" + SqlStr(Me.txtPassword.Text) + "','" + Me.cbIsManager.Checked.ToString + "','" + Me.cbAllowLoging.Checked.ToString + "','" + SqlStr(Me.dlManagedDepart.SelectedValue) + "','" + SqlStr(Me.dlManagedGroup.SelectedValue) + "')"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
            End If

            T11_AdoDB.AdapterOperation(DBconnection, strsql, "Insert")

            getdata()
        Catch ex As Exception

            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the Emp_id from cell 1 of the selected row. It then fetches the full Employees record
    ''' and copies it into the form with GetEmpData.
    ''' </summary>
    Protected Sub gvEmployees_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvEmployees.SelectedIndexChanged

        If DBconnection Is Nothing Then

            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        End If
        Dim ds As DataSet = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT * FROM Employees where Emp_id='" + SqlStr(gvEmployees.SelectedRow.Cells(1).Text) + "'", "Employees")
        Me.GetEmpData(gvEmployees.SelectedRow.Cells(1).Text, ds)

    End Sub
    ''' <summary>
    ''' Reads row 0 by column position, so it depends on the physical column order of Employees
    ''' returned by SELECT *. For example, Item(10) must be Group_id and Item(26) must be
    ''' Manage_Dept_ID. An empty result makes Rows(0) throw, and nothing in this method catches it.
    ''' </summary>
    Public Sub GetEmpData(ByVal EmpID As String, ByVal ds As DataSet)

        Me.txtEmpID.Text = ds.Tables(0).Rows(0).Item(0).ToString()
        ' Drop-down values are converted to an integer and back to a string before being selected.
        ' If the resulting value is not one of the list's items, setting SelectedValue throws
        ' ArgumentOutOfRangeException.
        Me.dlDepartment.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(1).ToString()))
        Me.dlSchedule.SelectedValue = T11.Asstring(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(2).ToString()))
        Me.dlManagedGroup.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(10).ToString()))

        Me.dlJob.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(12).ToString()))
        Me.dlTask.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(13).ToString()))
        Me.dlReligion.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(14).ToString()))
        Me.dlNational.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(20).ToString()))
        Me.dlManagedDepart.SelectedValue = T11.AsstringF(T11.AsIntegerF(ds.Tables(0).Rows(0).Item(26).ToString()))

        Me.txtEmpNameA.Text = ds.Tables(0).Rows(0).Item(3).ToString()
        Me.txtEmpNameE.Text = ds.Tables(0).Rows(0).Item(4).ToString()
        Me.txtBadgeID.Text = ds.Tables(0).Rows(0).Item(5).ToString()
        ' CBool throws on a DBNull column. Item(7) is never read back, because one checkbox stands
        ' for both overtime columns.
        Me.cbAllowOvertime.Checked = CBool(ds.Tables(0).Rows(0).Item(6))
        Me.cbAllowOvertimeHolidays.Checked = CBool(ds.Tables(0).Rows(0).Item(8))
        Me.cbAllowBalancing.Checked = CBool(ds.Tables(0).Rows(0).Item(9))
        Me.cbAutoCheckOut.Checked = CBool(ds.Tables(0).Rows(0).Item(11))
        Me.cbEmpAccessControl.Checked = CBool(ds.Tables(0).Rows(0).Item(15))
        Me.cbIgnoreTrans.Checked = CBool(ds.Tables(0).Rows(0).Item(16))
        Me.cbAllowPermission.Checked = CBool(ds.Tables(0).Rows(0).Item(17))
        Me.txtPermission.Text = ds.Tables(0).Rows(0).Item(18).ToString()
        Me.txtIqamaID.Text = ds.Tables(0).Rows(0).Item(21).ToString()
        Me.txtEmail.Text = ds.Tables(0).Rows(0).Item(22).ToString()
        Me.txtPassword.Text = ds.Tables(0).Rows(0).Item(23).ToString()
        Me.cbIsManager.Checked = CBool(ds.Tables(0).Rows(0).Item(24))
        Me.cbAllowLoging.Checked = CBool(ds.Tables(0).Rows(0).Item(25))

    End Sub
    ''' <summary>
    ''' Resets the text boxes and checkboxes only. The drop-downs keep their current selection.
    ''' </summary>
    Public Sub ClearData()

        Me.txtEmpID.Text = ""
        Me.txtEmpNameA.Text = ""
        Me.txtEmpNameE.Text = ""
        Me.txtBadgeID.Text = ""
        Me.cbAllowOvertime.Checked = False
        Me.cbAllowOvertime.Checked = False
        Me.cbAllowOvertimeHolidays.Checked = False
        Me.cbAllowBalancing.Checked = False
        Me.cbAutoCheckOut.Checked = False
        Me.cbEmpAccessControl.Checked = False
        Me.cbIgnoreTrans.Checked = False
        Me.cbAllowPermission.Checked = False
        Me.txtPermission.Text = ""

        Me.txtIqamaID.Text = ""
        Me.txtEmail.Text = ""
        Me.txtPassword.Text = ""
        Me.cbIsManager.Checked = False
        Me.cbAllowLoging.Checked = False

    End Sub
    ''' <summary>
    ''' Needs the "delete" right. Removes the employee from Employees, Emp_Trans and Emp_Days, in
    ''' that order, keyed by the Emp_id in the selected grid row.
    ''' </summary>
    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If Not UserSec.CanUserDoOperation(formname, "delete") Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub

        End If

        If True Then ' asked in the browser, by btnDelete's OnClientClick
        Else
            GoTo lb1

        End If

        Try
            ' If no row is selected, SelectedRow is Nothing. The resulting exception is caught
            ' below and shown. Each delete is a separate call, so if a later one throws, the
            ' earlier deletes stay applied.
            Dim strsql = "Delete From Employees Where (Emp_id='" & SqlStr(gvEmployees.SelectedRow.Cells(1).Text) & "')"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
            End If
            T11_AdoDB.AdapterOperation(DBconnection, strsql, "Delete")

            strsql = "Delete From Emp_Trans Where (Emp_id='" & SqlStr(gvEmployees.SelectedRow.Cells(1).Text) & "')"

            T11_AdoDB.AdapterOperation(DBconnection, strsql, "Delete")

            strsql = "Delete From Emp_Days Where (Emp_id='" & SqlStr(gvEmployees.SelectedRow.Cells(1).Text) & "')"

            T11_AdoDB.AdapterOperation(DBconnection, strsql, "Delete")
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
Lb1:
    End Sub

    ''' <summary>
    ''' Needs the "edit" right. Rewrites every form-backed column of the employee whose Emp_id is in
    ''' txtEmpID.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim strsql As String

        Try

            If Not UserSec.CanUserDoOperation(formname, "edit") Then
                Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            ' The WHERE clause matches on the same txtEmpID text that is written into Emp_id. If
            ' the ID in the box has been changed, no existing row matches and nothing is updated,
            ' rather than the employee being renamed. The column mapping repeats the one used in
            ' btnAdd_Click.
            strsql = "UPDATE Employees SET [Emp_id] = '" & SqlStr(Me.txtEmpID.Text) & "',Firm_id = '" & SqlStr(Me.dlDepartment.SelectedValue) & "', Dur_id = '" + SqlStr(Me.dlSchedule.SelectedValue) + "', Name_a = '" + SqlStr(Me.txtEmpNameA.Text) + "',Name_e = '" + SqlStr(Me.txtEmpNameE.Text) + "', Badge = '" + SqlStr(Me.txtBadgeID.Text) + "', UseOverTime = '" + Me.cbAllowOvertime.Checked.ToString + "',UseHourOverTime = '" + Me.cbAllowOvertime.Checked.ToString + "', UseHoliday = '" + Me.cbAllowOvertimeHolidays.Checked.ToString + "', FixLate = '" + Me.cbAllowBalancing.Checked.ToString + "',Group_id = '" + SqlStr(Me.dlManagedGroup.SelectedValue) + "', AutoCheckOut = '" + Me.cbAutoCheckOut.Checked.ToString + "', Job_id = '" + SqlStr(Me.dlJob.SelectedValue) + "',Task_id = '" + SqlStr(Me.dlTask.SelectedValue) + "', Religion = '" + SqlStr(Me.dlReligion.SelectedValue) + "', Admin = '" + Me.cbEmpAccessControl.Checked.ToString + "',IgnorTransInShift = '" + Me.cbIgnoreTrans.Checked.ToString + "', AllowPermission = '" + Me.cbAllowPermission.Checked.ToString + "', YearPermissions = '" + SqlStr(Me.txtPermission.Text) + "',SerialAmano_id = '', National_id = '" + SqlStr(Me.dlNational.SelectedValue) + "', Iqama_id = '" + SqlStr(Me.txtIqamaID.Text) + "',Email = '" + SqlStr(Me.txtEmail.Text) + "', Password = '" + SqlStr(Me.txtPassword.Text) + "', IsManager = '" + Me.cbIsManager.Checked.ToString + "',AllowLogin = '" + Me.cbAllowLoging.Checked.ToString + "', Manage_Dept_ID = '" + SqlStr(Me.dlManagedDepart.SelectedValue) + "', Manage_Group_ID = '" + SqlStr(Me.dlManagedGroup.SelectedValue) + "' Where [Emp_id] = '" + SqlStr(Me.txtEmpID.Text) + "'"
            If DBconnection Is Nothing Then
                T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
            End If
            T11_AdoDB.AdapterOperation(DBconnection, strsql, "Update")
            If Trace.IsEnabled Then
            End If
            getdata()
        Catch ex As Exception
            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Shows the yearly permission box and its label only while permissions are allowed.
    ''' </summary>
    Protected Sub cbAllowPermission_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAllowPermission.CheckedChanged

        If Me.cbAllowPermission.Checked Then
            Me.txtPermission.Visible = True
            Me.Label16.Visible = True
        ElseIf Not Me.cbAllowPermission.Checked Then
            Me.txtPermission.Visible = False
            Me.Label16.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Saves the posted file into SavePath under a name returned by GenFilename, keeping the
    ''' original extension. On success, fileName is set to the full path of the saved file and the
    ''' method returns True. On any exception it logs the error, shows the message and returns
    ''' False.
    ''' </summary>
    Public Function SaveUploadFile(ByVal uploadedFile As HttpPostedFile, ByVal SavePath As String, ByRef fileName As String) As Boolean

        fileName = System.IO.Path.GetFileName(uploadedFile.FileName)
        ' Extract the file name and extension.
        Dim fileNameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(fileName)
        Dim fileExtension As String = System.IO.Path.GetExtension(fileName)

        ' Create the path and file name to check for duplicates.
        Dim pathToCheck As String

        ' Check to see if a file already exists with the same name
        Dim counter As Integer = 0
        ' Appends a counter while a file with that name exists in SavePath. For example, data.xls
        ' becomes data[1].xls, then data[2].xls.
        While System.IO.File.Exists(System.IO.Path.Combine(SavePath, fileName))
            counter += 1

            fileName = fileNameWithoutExtension & "[" & counter & "]" & fileExtension

        End While


        Try
            ' Save the uploaded file to the server.
            Dim savedName As String = T11.GenFilename(fileExtension)
            ' SaveAs needs an absolute path, which is why SavePath comes from Server.MapPath in
            ' the caller. A missing folder makes this throw, and the method then returns False.
            uploadedFile.SaveAs(System.IO.Path.Combine(SavePath, savedName))

            fileName = System.IO.Path.Combine(SavePath, savedName)
            Return True
        Catch ex As Exception
            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg("ERROR: " + ex.Message + "<br />", "")
            Return False
        End Try

    End Function

    ' Uploads the selected file to the server
    Public Function UploadFileTOServer(ByRef filename As String) As Boolean

        ' Checks run in order: a file is present, its extension is .xls, then it is saved. The
        ' comparison ignores case, so "Staff.XLS" is accepted while ".xlsx" is rejected.
        If Not FileUploader.HasFile Then
            Me.Show_msg("NO FILE SELECTED", "")
            Return False
        End If
        ' The import reads the file as an Excel 97-2003 workbook (Excel 8.0), so only .xls is taken.
        If Not String.Equals(System.IO.Path.GetExtension(FileUploader.FileName), ".xls", StringComparison.OrdinalIgnoreCase) Then
            Me.Show_msg(T11.BiMsg("يمكن استيراد ملفات اكسل (.xls) فقط", "Only Excel (.xls) files can be imported"), "")
            Return False
        End If
        ' The upload goes to the Files/Temp folder under the application root.
        Dim SavePath As String = Server.MapPath("~/Files/Temp/")

        Dim uploadedFile As System.Web.HttpPostedFile = FileUploader.PostedFile

        If Me.SaveUploadFile(uploadedFile, SavePath, filename) = True Then
            Return True
        Else
            Me.Show_msg(T11.BiMsg("ERROR: FILE UPLOADING FAILED", "ERROR: FILE UPLOADING FAILED"), "")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Imports employees from the first sheet of an uploaded workbook and requires the "Add" right.
    ''' Each sheet row becomes one new Employees row, saved immediately. Rows with no name, or whose
    ''' badge already exists, are skipped.
    ''' </summary>
    Protected Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim filename As String = ""
        If Not Me.UploadFileTOServer(filename) Then

            Exit Sub
        End If

        Dim MyConnection As System.Data.OleDb.OleDbConnection
        ' filename is the full path returned by SaveUploadFile, quoted as the Jet data source.
        MyConnection = New System.Data.OleDb.OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0; Data " & "Source='" + filename + "'; " & "Extended Properties=Excel 8.0;")


        'Select data from Sheet1 [I didnt name my sheet1 so its sheet1 by default]
        Dim mycommand As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("select * from [Sheet1$]", MyConnection)
        ' Renames the default "Table" mapping. The loop reads Tables(0), so the name itself is not
        ' used.
        mycommand.TableMappings.Add("Table", "TestTable")

        Dim DtSet As DataSet = New DataSet
        ' Fill opens and closes the closed MyConnection itself.
        mycommand.Fill(DtSet)


        If DBconnection Is Nothing Then
            T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        End If

        DBconnection.Open()


        Dim da As System.Data.SqlClient.SqlDataAdapter
        da = Nothing

        ' Every column assigned on drnewrec below must appear in this SELECT. da starts as
        ' Nothing, and da.Update in the loop works only if OpenRecordSet_ assigns it.
        Dim dsImport As DataSet = T11_AdoDB.OpenRecordSet_("Select Emp_id,Badge,Name_a,Name_e,Firm_id,Email,National_ID,Iqama_id, Dur_id,Job_id,Task_id,Religion,AutoCheckOut,UseHoliday,UseOverTime,[Admin] From Employees", da, DBconnection, "ImportEmp")

        Try

            Dim drRec As DataRow
            Dim Badge As String
            Dim TmpEmp As String
            ' The sheet must have the headers Name_a, Name_e, Staff No#, Deprt_name, Email,
            ' National_ID, Iqama_id, Dur_id, Job_id, Task_id and Religion. A missing header throws
            ' before the inner Try, so the outer Catch ends the whole import.
            For Each drRec In DtSet.Tables(0).Rows
                If T11.Asstring(drRec("Name_a")) = "" And T11.Asstring(drRec("Name_e")) = "" Then GoTo Lb1
                Badge = T11.AsstringF(drRec("Staff No#"))
                ' A lookup result of "0" is treated as "no employee with this badge", and the
                ' badge is then used as the Emp_id.
                TmpEmp = T11.currAsStrF(T11_AdoDB.DLookup("Employees", "emp_ID", "Badge=""" & Replace(Badge, """", """""") & """ "))
                If TmpEmp = "0" Then TmpEmp = Badge

                ' The badge is reformatted using Setupdata.BadgeDigits. The duplicate check and
                ' the stored Badge both use this formatted value, while the lookup above used the
                ' raw sheet value.
                Badge = T11.Int2Str(T11.StrToInt(Badge), GlobalModule.Setupdata.BadgeDigits - Badge.Length)
                ' An existing badge skips the row, so importing the same sheet twice adds nothing
                ' the second time.
                If T11_AdoDB.DCount("Employees", "Badge=""" & Replace(Badge, """", """""") & """ ") > 0 Then GoTo Lb1

                ' The department is matched by its trimmed Arabic or English name. If there is no
                ' match, any firm with a non-zero id is used.
                Dim Dept As Integer = T11_AdoDB.DLookup("Firms", "Firm_id", "([Name_a]='" & SqlStr(Trim(drRec("Deprt_name"))) & "' )or([Name_e]='" & SqlStr(Trim(drRec("Deprt_name"))) & "')")
                If Dept = 0 Then Dept = T11_AdoDB.DLookup("Firms", "Firm_id", "Firm_id<>0")

                ' Each row is added and saved on its own. A successful Update leaves no pending
                ' changes, so if a row fails, RejectChanges discards just that row and the loop
                ' continues with the next.
                Try
                    Dim drnewrec As DataRow = dsImport.Tables(0).NewRow
                    drnewrec.Item("Emp_id") = TmpEmp
                    drnewrec.Item("Badge") = Badge
                    drnewrec.Item("Name_a") = T11.Asstring(drRec("Name_a"))
                    drnewrec.Item("Name_e") = T11.Asstring(drRec("Name_e"))
                    drnewrec.Item("Firm_id") = T11.AsIntegerF(Dept)
                    drnewrec.Item("Email") = T11.Asstring(drRec("Email"))
                    drnewrec.Item("National_ID") = T11.AsIntegerF(drRec("National_ID"))
                    drnewrec.Item("Iqama_id") = T11.AsIntegerF(drRec("Iqama_id"))
                    drnewrec.Item("Dur_id") = T11.AsIntegerF(drRec("Dur_id"))
                    drnewrec.Item("Job_id") = T11.AsIntegerF(drRec("Job_id"))
                    drnewrec.Item("Task_id") = T11.AsIntegerF(drRec("Task_id"))
                    drnewrec.Item("Religion") = T11.AsIntegerF(drRec("Religion"))
                    ' Imported employees always start with these four flags off.
                    drnewrec.Item("AutoCheckOut") = False
                    drnewrec.Item("UseHoliday") = False
                    drnewrec.Item("UseOverTime") = False
                    drnewrec.Item("Admin") = False


                    dsImport.Tables(0).Rows.Add(drnewrec)
                    da.Update(dsImport.Tables(0))
                Catch ex As Exception
                    T11.AddToLog(formname & ":" & ex.Message, 0)
                    dsImport.Tables(0).RejectChanges()
                End Try

Lb1:
            Next

            ' These resources are released only when the whole loop completes. An exception skips
            ' straight to the outer Catch.
            da.Dispose()
            DBconnection.Close()
            MyConnection.Close()

            Me.Show_msg(T11.BiMsg("تم الاستيراد", "Process done  "), "")
        Catch ex As Exception
            T11.AddToLog(formname & ":" & ex.Message, 0)

            Me.Show_msg(ex.ToString(), "")
        End Try

    End Sub

    ''' <summary>
    ''' Requires the same "Add" right as adding.
    ''' </summary>
    Protected Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            Me.RaiseError(T11.BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim ds As DataSet = Nothing

        T11_AdoDB.InitConnection_2(DBconnection, GetConnectionStr)
        ' The ID search is an exact match. The name search uses LIKE on the raw text with no
        ' wildcards added: "Ah%" matches names starting with Ah, while "Ahmed" matches only that
        ' exact name. If neither radio button is checked, ds stays Nothing and the grid shows no
        ' rows.
        If rbID.Checked Then


            ds = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Emp_id,Name_a, Name_e FROM Employees where Emp_id='" + SqlStr(Me.txtSearch.Text) + "'", "Employees")
        ElseIf rbName.Checked Then
            ds = T11_AdoDB.FillDatasetOneTable(DBconnection, "SELECT Emp_id,Name_a, Name_e FROM Employees where (Name_a like '" + SqlStr(Me.txtSearch.Text) + "') OR (Name_e like '" + SqlStr(Me.txtSearch.Text) + "')", "Employees")
        End If


        Try

            Me.gvEmployees.DataSource = ds
            Me.gvEmployees.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            T11.AddToLog(formname + ":" + ex.Message, 0)
            Me.Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub gvEmployees_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvEmployees.Load

    End Sub
    ''' <summary>
    ''' Restores the grid to the current firm's full list.
    ''' </summary>
    Protected Sub btnClearSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSearch.Click

        getdata()
    End Sub

    ''' <summary>
    ''' Keeps the two search-mode radio buttons exclusive on the server.
    ''' </summary>
    Protected Sub rbID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbID.CheckedChanged

        If Me.rbID.Checked Then Me.rbName.Checked = False

    End Sub

    Protected Sub rbName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbName.CheckedChanged
        If Me.rbName.Checked Then Me.rbID.Checked = False
    End Sub

    ''' <summary>
    ''' The grid keeps no data source across postbacks. After the page index is set, getdata reloads
    ''' and rebinds the current firm's rows for that page.
    ''' </summary>
    Protected Sub gvEmployees_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvEmployees.PageIndexChanging
        gvEmployees.PageIndex = e.NewPageIndex
        gvEmployees.DataBind()
        getdata()
    End Sub

    ''' <summary>
    ''' Saves the chosen firm in Session, so getdata and later requests list that firm.
    ''' </summary>
    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged
        Dim node As TreeNode = TreeView1.SelectedNode
        Session("CurFirmID") = T11.AsIntegerF(node.Value)
        getdata()
    End Sub

    ''' <summary>
    ''' The upload box and import button are shown only while reading from a file is checked.
    ''' </summary>
    Protected Sub cbReadFromFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbReadFromFile.CheckedChanged
        Me.FileUploader.Visible = Me.cbReadFromFile.Checked
        Me.btnImport.Visible = Me.cbReadFromFile.Checked
    End Sub
End Class
