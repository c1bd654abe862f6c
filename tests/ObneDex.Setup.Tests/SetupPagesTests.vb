Imports System.Collections.Generic
Imports Xunit

''' <summary>ObneDex's setup and security pages over HTTP, each doing its job for the logged-in admin.</summary>
Public Class SetupPagesTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The shared fixture used for database writes, database queries and browsers.
    ''' </summary>
    Private ReadOnly Site As Site
    ''' <summary>
    ''' An admin browser for each test instance, used by the Open helper and most steps.
    ''' </summary>
    Private ReadOnly B As Browser
    ''' <summary>
    ''' Shared across the per-test instances, so the department is inserted only once for the class.
    ''' </summary>
    Private Shared Seeded As Boolean

    Public Sub New(site As Site)
        Me.Site = site
        ' One department, the root of the departments tree the pages open on.
        If Not Seeded Then
            site.Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e) VALUES (@p0, 0, @p1, @p2)", 1, "الإدارة العامة", "Head office")
            Seeded = True
        End If
        ' Logged in afresh for each test, since xUnit builds a new instance of the class for each
        ' test.
        B = site.Admin()
    End Sub

    Private Function Open(page As String) As Page
        ' Pages are named under Main without their extension, as in "SetupForms/GroupsList".
        Return B.Open("Main/" & page & ".aspx")
    End Function

    <Fact>
    Public Sub EverySetupAndSecurityPageOpens()
        For Each p As String In {"DepartmentsTree", "Nationals_lists", "SetupList", "GroupsList", "HolidaysList", "DurationGroups", "Schedules",
                                 "Dur_Emp_List", "Emp_Durations", "Emp_No_Dur", "Dur_Change", "Employees", "Setup_Clock", "RecordOptions_Edit",
                                 "Init_settings", "FormContacts", "Send_Config", "Full_Auto_Pull"}
            Dim page As Page = Open("SetupForms/" & p)
            ' The path must stay the page's own, so a redirect such as to the home page fails. The
            ' master page's user-name label shows that the page rendered inside the logged-in
            ' layout.
            Assert.EndsWith("/Main/SetupForms/" & p & ".aspx", page.Url.AbsolutePath)
            Assert.Contains("Master1_LblUserName", page.Html)
        Next
        Assert.EndsWith("/Main/SecForm/Group_User_Details.aspx", Open("SecForm/Group_User_Details").Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub GroupsListAddsEditsAndDeletesAGroup()
        ' btnNew inserts the values in the boxes. Each grid row starts with the text of its Select
        ' link.
        Dim page As Page = B.Submit(Open("SetupForms/GroupsList"), "btnNew", "txtGroupID", "41", "txtNameA", "المبيعات", "txtNameE", "Sales")
        Assert.Contains("Select|41|المبيعات|Sales", Rows(page, "gvGroups"))
        ' Select$ takes the index among the data rows, which RowIndex gives by skipping the
        ' header.
        page = B.PostBack(page, "gvGroups", "Select$" & RowIndex(page, "gvGroups", "41"))
        Assert.Equal("Sales", page.Value("txtNameE"))
        page = B.Submit(page, "btnUpdate", "txtNameE", "Sales team")
        Assert.Contains("Select|41|المبيعات|Sales team", Rows(Open("SetupForms/GroupsList"), "gvGroups"))
        ' The page still holds group 41 as selected after the update, so btnDel deletes it.
        page = B.Submit(page, "btnDel")
        Assert.Equal(-1, RowIndex(Open("SetupForms/GroupsList"), "gvGroups", "41"))
    End Sub

    <Fact>
    Public Sub NationalitiesListAddsEditsAndDeletesANationality()
        Dim page As Page = B.Submit(Open("SetupForms/Nationals_lists"), "btnNew", "txtNationalID", "5", "txtNameA", "مصري", "txtNameE", "Egyptian")
        ' The insert reports success only through an alert, and it must be the page's only alert.
        Assert.Equal({"New Row Inserted"}, Alerts(page))
        page = B.PostBack(page, "GridView1", "Select$" & RowIndex(page, "GridView1", "5"))
        page = B.Submit(page, "btnUpdate", "txtNameE", "Egypt")
        Assert.Contains("Select|5|مصري|Egypt", Rows(page, "GridView1"))
        page = B.Submit(page, "btnDel")
        Assert.Equal(-1, RowIndex(Open("SetupForms/Nationals_lists"), "GridView1", "5"))
    End Sub

    <Fact>
    Public Sub SetupListAddsEditsAndDeletesAnItemOfAList()
        Dim page As Page = Open("SetupForms/SetupList")
        ' Computed once and reused: Jobs is selected again after each submit, before gvDetails is
        ' checked, so the same master row index must hold throughout.
        Dim jobs As String = "Select$" & RowIndex(page, "gvMaster", "Jobs")
        page = B.PostBack(page, "gvMaster", jobs)
        Assert.Contains("Select|1|موظف|Employee", Rows(page, "gvDetails"))
        page = B.Submit(page, "btnNew", "txtItemID", "6", "txtNameA", "محاسب", "txtNameE", "Accountant")
        page = B.PostBack(page, "gvMaster", jobs)
        Assert.Contains("Select|6|محاسب|Accountant", Rows(page, "gvDetails"))
        ' The update and the delete carry the item id in txtItemID, which picks the row they act
        ' on.
        page = B.Submit(page, "btnUpdate", "txtItemID", "6", "txtNameA", "محاسب", "txtNameE", "Accounts clerk")
        Assert.Contains("Select|6|محاسب|Accounts clerk", Rows(B.PostBack(page, "gvMaster", jobs), "gvDetails"))
        page = B.Submit(page, "btnDel", "txtItemID", "6")
        Assert.Equal(-1, RowIndex(B.PostBack(page, "gvMaster", jobs), "gvDetails", "6"))
    End Sub

    <Fact>
    Public Sub HolidaysListNumbersANewHolidayAndEditsAndDeletesIt()
        ' An empty txtVacID leaves the numbering to the page, so the id is read back from the
        ' grid's second cell and must not be 0.
        Dim page As Page = B.Submit(Open("SetupForms/HolidaysList"), "btnNew", "txtVacID", "", "txtDay", "23", "txtMonth", "9", "txtDesc", "National day")
        Assert.Equal({"New Row Inserted successfully"}, Alerts(page))
        ' Single requires exactly one row ending with this month, day and description.
        Dim row As String = Rows(page, "gvHolidays").Single(Function(r) r.EndsWith("|9|23|National day"))
        Dim id As String = row.Split("|"c)(1)
        Assert.NotEqual("0", id)
        page = B.PostBack(page, "gvHolidays", "Select$" & RowIndex(page, "gvHolidays", id))
        Assert.Equal("23", page.Value("txtDay"))
        ' Only the day changes; the month and the description keep the values of the selected row.
        page = B.Submit(page, "btnUpdate", "txtDay", "24")
        Assert.Contains("Select|" & id & "|9|24|National day", Rows(page, "gvHolidays"))
        page = B.Submit(page, "btnDel")
        Assert.Equal(-1, RowIndex(page, "gvHolidays", id))
    End Sub

    <Fact>
    Public Sub DepartmentsTreeAddsADepartmentUnderTheChosenOneAndEditsAndDeletesIt()
        Dim page As Page = Open("SetupForms/DepartmentsTree")
        ' Node gives the TreeView postback argument of the node's link. Choosing Head office first
        ' makes the new department its child.
        page = B.PostBack(page, "TreeView1", Node(page, "Head office"))
        page = B.Submit(page, "btnNew", "txtFirmID", "12", "txtNameA", "المالية", "txtNameE", "Finance")
        Assert.Contains("Select|12|المالية|Finance", Rows(page, "gvDepartments"))
        page = B.PostBack(page, "TreeView1", Node(page, "Finance"))
        Assert.Equal("Finance", page.Value("txtNameE"))
        ' The argument is "sel|0_" followed by a number, one level below the root node, so Finance
        ' sits directly under Head office.
        Assert.Matches("^sel\|0_\d+$", Node(page, "Finance"))
        page = B.Submit(page, "btnUpdate", "txtNameE", "Finance dept")
        Assert.Contains("Select|12|المالية|Finance dept", Rows(page, "gvDepartments"))
        page = B.Submit(page, "btnDel")
        ' Node returns an empty string when no node shows the text, so this proves the deleted
        ' department is gone from the tree.
        Assert.Equal("", Node(page, "Finance dept"))
    End Sub

    <Fact>
    Public Sub EmployeesPageAddsFindsEditsAndDeletesAnEmployee()
        ' Group 43, which the direct update below puts the employee in.
        Site.Exec("INSERT INTO Table_02 (Group_id, Name_a, Name_e) VALUES (@p0, @p1, @p2)", 43, "المخازن", "Stores")
        Dim page As Page = Open("SetupForms/Employees")
        ' The department is posted by its option value, looked up from its shown name; nationality
        ' and managed group are posted as 0.
        page = B.Submit(page, "btnAdd", "txtEmpID", "201", "txtBadgeID", "201", "txtEmpNameA", "أحمد", "txtEmpNameE", "Ahmed",
                                        "dlDepartment", page.OptionValue("dlDepartment", "الإدارة العامة"), "dlNational", "0", "dlManagedGroup", "0")
        Assert.Contains("Select|201.0000|أحمد|Ahmed", Rows(page, "gvEmployees"))
        ' The name search takes a % wildcard, so "Ahm%" matches names starting with Ahm. The grid
        ' then holds only the header and this one row.
        page = B.Submit(page, "btnSearch", "SearchBy", "rbName", "txtSearch", "Ahm%")
        Assert.Equal({"|Emp_id|Name_a|Name_e", "Select|201.0000|أحمد|Ahmed"}, Rows(page, "gvEmployees"))
        ' GroupsList puts him in a group, which leaves the group he manages as it was.
        Site.Exec("UPDATE Employees SET Group_id = 43 WHERE Emp_id = 201")
        ' Select$0 is his row, the only one the search left.
        page = B.PostBack(page, "gvEmployees", "Select$0")
        Assert.Equal("201", page.Value("txtBadgeID"))
        Assert.Equal("الإدارة العامة", page.Selected("dlDepartment"))
        page = B.Submit(page, "btnUpdate", "txtEmpNameE", "Ahmad", "cbAllowOvertime", "on")
        Assert.Contains("Select|201.0000|أحمد|Ahmad", Rows(page, "gvEmployees"))
        ' Site.Rows joins the cells with spaces. The group set outside the page survives the
        ' update, and the ticked overtime box sets both UseOverTime and UseHourOverTime.
        Assert.Equal("43 True True", Site.Rows("SELECT Group_id, UseOverTime, UseHourOverTime FROM Employees WHERE Emp_id = 201"))
        ' Selects the row, then deletes the selected employee.
        page = B.Submit(B.PostBack(page, "gvEmployees", "Select$" & RowIndex(page, "gvEmployees", "201.0000")), "btnDelete")
        Assert.Equal(-1, RowIndex(Open("SetupForms/Employees"), "gvEmployees", "201.0000"))
        ' The import takes an Excel (.xls) file only.
        page = B.Upload(B.PostBack(page, "cbReadFromFile", "", "cbReadFromFile", "on"), "btnImport", "FileUploader", "staff.txt", "Name_a" & vbTab & "Name_e")
        Assert.Contains("alert('Only Excel (.xls) files can be imported')", page.Html)
    End Sub

    <Fact>
    Public Sub ASchedulesDayTimesAreSavedRepeatedAndTotalled()
        ' A blank txtDur_id leaves the id to the page; the dates go in as dd/MM/yyyy.
        Dim page As Page = B.Submit(Open("SetupForms/DurationGroups"), "btnNew",
                                    "txtDur_id", "", "txtNameA", "مسائي", "txtNameE", "Evening", "dlShifttype", "1", "txtstDate", "01/01/2026", "txtenddate", "31/12/2026")
        Dim row As String = Rows(page, "gvDurGroups").Single(Function(r) r.Contains("|Evening|"))
        ' The grid shows dates as dd-MM-yyyy, and a duty of 00:00 while the schedule has no day
        ' times.
        Assert.EndsWith("|Evening|Fixed shift|00:00|01-01-2026|31-12-2026", row)
        ' A schedule with no end date keeps it empty.
        Dim openEnded As Page = B.Submit(page, "btnNew", "txtDur_id", "", "txtNameA", "مفتوح", "txtNameE", "Open", "dlShifttype", "1", "txtstDate", "01/01/2026", "txtenddate", "")
        Assert.EndsWith("|Open|Fixed shift|00:00|01-01-2026|", Rows(openEnded, "gvDurGroups").Single(Function(r) r.Contains("|Open|")))
        Dim id As String = row.Split("|"c)(1)
        ' btnDurDetails on the selected schedule goes on to the Schedules page for its days.
        page = B.Submit(B.PostBack(page, "gvDurGroups", "Select$" & RowIndex(page, "gvDurGroups", id)), "btnDurDetails")
        Assert.EndsWith("/Main/SetupForms/Schedules.aspx", page.Url.AbsolutePath)
        ' Button8 saves the first period of the day shown: 16:00 to 18:00, with 10 minutes of late
        ' grace.
        page = B.Submit(page, "Button8", "txtIN_1", "16:00", "txtOut_1", "18:00", "txtLate_1", "10")
        ' btnRepeat copies those times to the other days; btnSun then shows Sunday, which must
        ' hold the same values.
        page = B.Submit(page, "btnRepeat")
        page = B.Submit(page, "btnSun")
        Assert.Equal({"16:00", "18:00", "10"}, {page.Value("txtIN_1"), page.Value("txtOut_1"), page.Value("txtLate_1")})
        ' btnDurrations goes back to the schedule list, with the schedule's total recomputed.
        page = B.Submit(page, "btnDurrations")
        ' Seven days of two hours.
        Assert.Contains("Select|" & id & "|مسائي|Evening|Fixed shift|14:00|01-01-2026|31-12-2026", Rows(page, "gvDurGroups"))
        ' Selects the schedule, then updates its name; Single finds the row by its id to check
        ' that the id was kept.
        page = B.Submit(B.PostBack(page, "gvDurGroups", "Select$" & RowIndex(page, "gvDurGroups", id)), "btnUpdate", "txtNameE", "Late shift")
        Assert.Contains("|Late shift|", Rows(page, "gvDurGroups").Single(Function(r) r.StartsWith("Select|" & id & "|")))
        page = B.Submit(page, "btnDel")
        Assert.Equal(-1, RowIndex(page, "gvDurGroups", id))
    End Sub

    <Fact>
    Public Sub AnEmployeeIsAssignedToAScheduleForItsPeriodAndTheAssignmentEditedAndRemoved()
        ' Start_Date and End_Date are yyyyMMdd integers; the assignment's end date below comes
        ' from End_Date 20991231.
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Shift_Type, Start_Date, End_Date) VALUES (@p0, @p1, @p2, 1, 20260101, 20991231)", 61, "ليلي", "Night")
        ' Dur_id 0: the employee starts with no schedule.
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e) VALUES (@p0, 1, 0, @p1, @p2)", 601, "سالم", "Salem")
        Dim page As Page = Open("SetupForms/DurationGroups")
        ' btnDurDetails0 on the selected schedule opens the page for assigning employees to it.
        page = B.Submit(B.PostBack(page, "gvDurGroups", "Select$" & RowIndex(page, "gvDurGroups", "61")), "btnDurDetails0")
        Assert.EndsWith("/Main/SetupForms/Dur_Emp_List.aspx", page.Url.AbsolutePath)
        ' Choosing the department lists its employees in gvEmployees.
        page = B.PostBack(page, "TreeView1", Node(page, "Head office"))
        page = B.Submit(B.PostBack(page, "gvEmployees", "Select$" & RowIndex(page, "gvEmployees", "601")), "btn_Add")
        ' The assignment starts today, written with the invariant culture so that "/" stays a
        ' slash, and ends on 31/12/2099. The replacements keep only the English part of the Edit
        ' and Delete cells, and Skip(1) drops the header.
        Assert.Equal({"Edit|Delete|601|سالم|Salem|61|" & Date.Today.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "|31/12/2099"}, Rows(page, "gvTransList").Skip(1).Select(Function(r) r.Replace("تعديل / ", "").Replace("حذف / ", "")))
        page = B.PostBack(page, "gvTransList", "Edit$0")
        ' ctl02 is the first data row's naming container (the header takes ctl01), so the field is
        ' that row's end-date box.
        page = B.PostBack(page, "gvTransList", "Update$0", "gvTransList$ctl02$TxtEnd_Date_", "30/06/2099")
        Assert.EndsWith("|601|سالم|Salem|61|" & Date.Today.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "|30/06/2099", Rows(page, "gvTransList")(1))
        page = B.PostBack(page, "gvTransList", "Delete$0")
        ' Rows returns nothing at all, not even the header, when the grid is not shown, so with
        ' its only assignment gone the list disappears.
        Assert.Empty(Rows(page, "gvTransList"))
    End Sub

    <Fact>
    Public Sub AnEmployeeWithNoScheduleIsGivenOneAndLeavesTheList()
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Shift_Type) VALUES (@p0, @p1, @p2, 1)", 62, "مرن", "Flexible")
        ' Dur_id 0 puts him on the list of employees without a schedule. UseOverTime 1 with
        ' UseHourOverTime 0 sets up the check below.
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e, Badge, UseOverTime, UseHourOverTime) VALUES (@p0, 1, 0, @p1, @p2, @p3, 1, 0)", 602, "خالد", "Khaled", "602")
        Dim page As Page = Open("SetupForms/Emp_No_Dur")
        page = B.PostBack(page, "gvEmployees", "Select$" & RowIndex(page, "gvEmployees", "602.0000"))
        ' Selecting fills the boxes, and txtEmpID keeps the id's four decimals.
        Assert.Equal({"602.0000", "602", "Khaled"}, {page.Value("txtEmpID"), page.Value("txtBadgeID"), page.Value("txtEmpNameE")})
        page = B.Submit(page, "btnSave", "dlSchedule", "62")
        ' Once a schedule is saved, he leaves the list.
        Assert.Equal(-1, RowIndex(page, "gvEmployees", "602.0000"))
        ' The overtime box shows UseOverTime, so saving keeps it.
        Assert.Equal("True", Site.Rows("SELECT UseOverTime FROM Employees WHERE Emp_id = 602"))
        ' The Employees page is opened twice: once for the row index and once to post the
        ' selection. The schedule list then shows his schedule by name.
        Assert.Equal("مرن", B.PostBack(Open("SetupForms/Employees"), "gvEmployees", "Select$" & RowIndex(Open("SetupForms/Employees"), "gvEmployees", "602.0000")).Selected("dlSchedule"))
    End Sub

    <Fact>
    Public Sub AGroupsScheduleIsChangedForAllItsEmployees()
        Site.Exec("INSERT INTO Table_02 (Group_id, Name_a, Name_e) VALUES (@p0, @p1, @p2)", 63, "الحراسة", "Guards")
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Shift_Type) VALUES (@p0, @p1, @p2, 1)", 63, "حراسة", "Guard shift")
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Group_id, Name_a, Name_e) VALUES (@p0, 1, 0, 63, @p1, @p2)", 603, "ماجد", "Majed")
        ' Button1 sets the chosen schedule for every employee of the chosen group, and the page
        ' stays where it is.
        Dim page As Page = B.Submit(Open("SetupForms/Dur_Change"), "Button1", "ddlEmpGroup", "63", "ddlScheduleGroup", "63")
        Assert.EndsWith("/Main/SetupForms/Dur_Change.aspx", page.Url.AbsolutePath)
        Dim employees As Page = Open("SetupForms/Employees")
        Assert.Equal("حراسة", B.PostBack(employees, "gvEmployees", "Select$" & RowIndex(employees, "gvEmployees", "603.0000")).Selected("dlSchedule"))
    End Sub

    <Fact>
    Public Sub EmployeesDurationsShowTheDaysTotalsAndStepThroughTheDays()
        ' year × 10000 + month × 100 + day is the yyyyMMdd integer by which the day rows are
        ' keyed.
        Dim today As Integer = Date.Today.Year * 10000 + Date.Today.Month * 100 + Date.Today.Day
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e) VALUES (@p0, 1, 0, @p1, @p2)", 604, "فهد", "Fahd")
        ' 480, 15 and 90 minutes show as 08:00, 00:15 and 01:30.
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over, Remarks) VALUES (@p0, @p1, 480, 15, 90, @p2)", 604, today, "checked")
        Dim page As Page = Open("SetupForms/Emp_Durations")
        ' The page opens on today, with the date written in the current culture.
        Assert.Equal(Date.Today.ToString("dd/MM/yyyy"), page.Value("txtDate"))
        Assert.Contains(today & "|فهد|Fahd|604|08:00|00:15|01:30|checked", Rows(page, "gvTransList"))
        ' btn_Prev steps one day back, where this employee has no row; btn_Next then steps forward
        ' to today again.
        page = B.Submit(page, "btn_Prev")
        Assert.Equal(Date.Today.AddDays(-1).ToString("dd/MM/yyyy"), page.Value("txtDate"))
        Assert.DoesNotContain(Rows(page, "gvTransList"), Function(r) r.Contains("|Fahd|"))
        page = B.Submit(page, "btn_Next")
        Assert.Contains(today & "|فهد|Fahd|604|08:00|00:15|01:30|checked", Rows(page, "gvTransList"))
    End Sub

    <Fact>
    Public Sub ClockSetupAddsATcpClockReadsItsSettingsBackEditsAndDeletesIt()
        ' Choosing TCP/IP posts back and replaces the serial settings with the network ones.
        Dim page As Page = B.PostBack(Open("SetupForms/Setup_Clock"), "ddlConnType", "", "ddlConnType", "TCP/IP")
        Assert.Contains("txtTCPIPAddress", page.Html)
        Assert.DoesNotContain("txtSerialCOM", page.Html)
        ' ddlClocktype takes the type's value, 6, which reads back below as its name in the list.
        page = B.Submit(page, "btnAdd", "txtClockID", "7", "txtTerminalID", "T7", "txtClockname", "Gate", "ddlClocktype", "6",
                                               "txtTCPIPAddress", "192.168.1.20", "txtTCPPort", "4370")
        ' The row index comes from the page returned by the add, but the selection posts from a
        ' freshly opened page, so both must list the clocks in the same order.
        page = B.PostBack(Open("SetupForms/Setup_Clock"), "gvClocks", "Select$" & RowIndex(page, "gvClocks", "7"))
        Assert.Equal({"T7", "Gate", "ZKTeco", "TCP/IP", "192.168.1.20", "4370"},
                     {page.Value("txtTerminalID"), page.Value("txtClockname"), page.Selected("ddlClocktype"), page.Selected("ddlConnType"), page.Value("txtTCPIPAddress"), page.Value("txtTCPPort")})
        page = B.Submit(page, "btnUpdate", "txtClockname", "Main gate")
        Assert.Contains("Select|7|Main gate", Rows(page, "gvClocks"))
        ' The page after the update still shows the TCP/IP panel of the chosen type.
        Assert.Contains("txtTCPIPAddress", page.Html)
        page = B.Submit(B.PostBack(page, "gvClocks", "Select$" & RowIndex(page, "gvClocks", "7")), "btnDelete")
        Assert.Equal(-1, RowIndex(Open("SetupForms/Setup_Clock"), "gvClocks", "7"))
    End Sub

    <Fact>
    Public Sub ProgramOptionsAreSavedAndShownAgain()
        Dim page As Page = Open("SetupForms/RecordOptions_Edit")
        ' The page is opened again after saving so that the values are read back from what was
        ' stored.
        page = B.Submit(page, "btnOk", "txtFirmName", "ObneDex Trading", "txtPhone", "0114567890")
        page = Open("SetupForms/RecordOptions_Edit")
        Assert.Equal({"ObneDex Trading", "0114567890"}, {page.Value("txtFirmName"), page.Value("txtPhone")})
        ' Menu1 with argument 4 switches to another view of the options, which holds txtHost but
        ' not the firm fields.
        page = B.PostBack(page, "Menu1", "4")
        Assert.Contains("txtHost", page.Html)
        Assert.DoesNotContain("txtFirmName", page.Html)
    End Sub

    <Fact>
    Public Sub InitializingDeletesTheTickedData()
        ' Clock 9 is inserted directly and must be listed before the initializing runs.
        Site.Exec("INSERT INTO Clocks (Clock_ID, Clock_Name, Clock_Type, Connection_Type, Autopoll) VALUES (@p0, @p1, 1, 0, 0)", 9, "Old clock")
        Assert.NotEqual(-1, RowIndex(Open("SetupForms/Setup_Clock"), "gvClocks", "Old clock"))
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e) VALUES (77, 1, 77, N'باق', 'Kept')")
        Site.Exec("INSERT INTO Table_01 (Vac_id, Month_id, Day_id, Description) VALUES (77, 2, 22, 'Founding day')")
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e) VALUES (77, N'مؤقت', 'Gone')")
        ' Two transactions of employee 77: the 1 January one has both checks, and the 2 January
        ' one has only a check-in.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Check_in, Check_out) VALUES (77, 20260101, 1, 1, 1), (77, 20260102, 1, 1, 0)")
        ' Button1 runs the initializing with boxes 1, 5 and 7 ticked.
        B.Submit(Open("SetupForms/Init_settings"), "Button1", "CheckBox1", "on", "CheckBox5", "on", "CheckBox7", "on")
        Assert.Empty(Rows(Open("SetupForms/Setup_Clock"), "gvClocks"))
        ' Schedules and complete unposted transactions go; the employee, the holiday and the uncomplete day stay.
        Assert.Equal("0 1 1 20260102", Site.Rows("SELECT (SELECT COUNT(*) FROM Times_a), (SELECT COUNT(*) FROM Employees WHERE Emp_id = 77), (SELECT COUNT(*) FROM Table_01 WHERE Vac_id = 77), Trans_date FROM Emp_Trans WHERE Emp_id = 77"))
    End Sub

    <Fact>
    Public Sub AUserWithoutTheRightToOpenAScreenIsSentHome()
        Dim page As Page = Open("SecForm/Group_User_Details")
        ' With the admin node chosen, btnAddUser starts a new user, which is saved as clerk with
        ' the password entered twice.
        page = B.Submit(B.PostBack(page, "TreeView1", Node(page, "admin")), "btnAddUser")
        page = B.Submit(page, "btnSave", "xUser_name", "clerk", "xUser_pass", "456", "xpass", "456")
        page = Open("SecForm/Group_User_Details")
        Dim clerk As String = Node(page, "clerk")
        ' The new user's node sits one level below the root of the tree.
        Assert.Matches("^sel\|0_\d+$", clerk)
        page = B.PostBack(B.PostBack(page, "TreeView1", clerk), "TreeView1", clerk)
        Assert.Equal("clerk", page.Value("xUser_name"))
        ' RowIndex finds the Group_Sec row among the data rows of the rights grid.
        Dim row As Integer = RowIndex(page, "gvTransList", "Group_Sec")
        page = B.PostBack(page, "gvTransList", "Edit$" & row)
        ' Uncheck edits the page's HTML, so the update posts the row without its CanOperate box
        ' ticked.
        Uncheck(page, "$cb_CanOperate")
        page = B.PostBack(page, "gvTransList", "Update$" & row)
        ' row + 1, because Rows puts the header first.
        Assert.Contains("Group_Sec", Rows(page, "gvTransList")(row + 1))
        ' The Emp_List row is on the grid's second page.
        page = B.PostBack(page, "gvTransList", "Page$2")
        row = RowIndex(page, "gvTransList", "Emp_List")
        page = B.PostBack(page, "gvTransList", "Edit$" & row)
        ' The clerk loses the right to add on the employees screen.
        Uncheck(page, "$cb_CanAdd")
        page = B.PostBack(page, "gvTransList", "Update$" & row)

        ' A second browser logs in as the clerk, leaving B logged in as the admin.
        Dim c As New Browser(Site)
        c.LogIn("clerk", "456")
        ' Without CanOperate on Group_Sec, the clerk is sent to the home page, while a screen
        ' whose rights he kept opens normally.
        Assert.EndsWith("/Default.aspx", c.Open("Main/SecForm/Group_User_Details.aspx").Url.AbsolutePath)
        Assert.EndsWith("/Main/SetupForms/GroupsList.aspx", c.Open("Main/SetupForms/GroupsList.aspx").Url.AbsolutePath)
        ' Without the right to add employees, the import is refused too.
        Dim import As Page = c.Submit(c.PostBack(c.Open("Main/SetupForms/Employees.aspx"), "cbReadFromFile", "", "cbReadFromFile", "on"), "btnImport")
        Assert.Contains("alert('You have no premission to do this task')", import.Html)
        ' Logging in again as the admin shows that the clerk's changed rights left the admin's
        ' rights as they were.
        B.LogIn("admin", "123")
        Assert.EndsWith("/Main/SecForm/Group_User_Details.aspx", Open("SecForm/Group_User_Details").Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub AnEmptyUserNameIsRefusedWithThePagesMessage()
        ' btnAddGroup starts a new entry, and saving it with an empty name must be stopped by the
        ' required-name validator.
        Dim page As Page = B.Submit(Open("SecForm/Group_User_Details"), "btnAddGroup")
        page = B.Submit(page, "btnSave", "xUser_name", "", "xUser_pass", "x", "xpass", "x")
        Assert.Equal("الاسم مطلوب / The name is required", page.Text("RequiredFieldValidator1"))
        ' The other validator shows no text, so only the missing name is reported.
        Assert.Null(page.Text("RequiredFieldValidator4"))
    End Sub
End Class
