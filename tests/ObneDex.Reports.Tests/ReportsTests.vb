Imports System.Collections.Generic
Imports System.Linq
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The report pages (~/Main/Reports) over HTTP for the logged-in admin: each computes its rows with its own
''' code for the period and criteria entered and shows them through its report file. Every test works on its
''' own employees and dates; the two departments, the day shift (08:00-16:00, 10 minutes' grace, Friday off), the
''' split shift (08:00-12:00 and 16:00-20:00, Saturday and Friday off) and the official holiday (23 September) are shared.
''' </summary>
Public Class ReportsTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The shared fixture through which the tests write rows straight into the database with Exec
    ''' and get browsers logged in as the admin with Admin.
    ''' </summary>
    Private ReadOnly Site As Site
    ''' <summary>
    ''' Shared, so the seed in the constructor runs once for the whole class even though xUnit
    ''' builds a new instance for each test. Without it, every test would insert the same
    ''' departments, schedules and holiday again.
    ''' </summary>
    Private Shared Seeded As Boolean

    ''' <summary>
    ''' Every Times_a and Times_b time is in minutes after midnight: 480 is 08:00, 720 is 12:00, 960
    ''' is 16:00 and 1200 is 20:00.
    ''' </summary>
    Public Sub New(site As Site)
        Me.Site = site
        If Not Seeded Then
            ' Both departments have Parent_id 0, so neither sits under the other. Firm_id 1 is the
            ' department the Employee helper uses by default.
            site.Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e, Firm_Code) VALUES (1, 0, N'الرئيسي', 'Main', '1')")
            site.Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e, Firm_Code) VALUES (2, 0, N'الفرع', 'Branch', '2')")
            site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (1, N'دوام', 'Day shift', 480, 1)")
            For d As Integer = 1 To 7
                ' Day 7 gets Is_Vac 1 and zero times, and the other six days run from 480 to 960
                ' with Late_1 10. These match the day shift's Friday off, its 08:00-16:00 hours
                ' and its grace, so Day_id 7 is the Friday.
                site.Exec("INSERT INTO Times_b (Dur_id, Day_id, Is_Vac, Total_duty, nStart_1, nEnd_1, Late_1) VALUES (1, @p0, " & If(d = 7, "1, 0, 0, 0, 0)", "0, 480, 480, 960, 10)"), d)
            Next
            site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (3, N'دوام مجزأ', 'Split shift', 480, 1)")
            For d As Integer = 1 To 7
                ' Days 1 and 7 are off, and the rest have two periods, 480-720 and 960-1200,
                ' totalling 480 minutes. With day 7 as the Friday, day 1 is the Saturday.
                site.Exec("INSERT INTO Times_b (Dur_id, Day_id, Is_Vac, Total_duty, nStart_1, nEnd_1, nStart_2, nEnd_2) VALUES (3, @p0, " & If(d = 1 OrElse d = 7, "1, 0, 0, 0, 0, 0)", "0, 480, 480, 720, 960, 1200)"), d)
            Next
            site.Exec("INSERT INTO Table_01 (Vac_id, Month_id, Day_id, Description) VALUES (1, 9, 23, 'National day')")
            ' Set only after every insert has run, so a failed seed is tried again by the next
            ' test's constructor.
            Seeded = True
        End If
    End Sub

    <Fact>
    Public Sub EveryReportOfTheHomeMenuOpens()
        Dim u As Browser = Site.Admin()
        ' The capture keeps each href from "Main/Reports/" onward, so each link opens relative to
        ' the site whatever prefix the menu writes before it.
        Dim links As String() = Regex.Matches(u.Open("Default.aspx").Html, "href=""[^""]*(Main/Reports/[^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(26, links.Length)
        For Each link As String In links
            ' Each report must end up at its own path. A redirect elsewhere, such as to the home
            ' page, changes the final URL and fails the test.
            Assert.EndsWith(link, u.Open(link).Url.AbsolutePath)
        Next
    End Sub

    <Theory>
    <InlineData("RepDepartments.aspx", "1 | الرئيسي | Main")>
    <InlineData("RepHolidays.aspx", "1 | 9 | 23 | National day")>
    <InlineData("Repschedules.aspx", "Day shift | 7 | True | 0 | 0")>
    <InlineData("RepSetupLists.aspx", "1 | مسلم | Muslim")>
    Public Sub AListReportShowsItsTable(url As String, row As String)
        ' Contains works on the joined row, so the expected text may be any run of its cells, as
        ' in the schedule row, which is matched from its name onward.
        Assert.Contains(Rows(Site.Admin().Open("Main/Reports/" & url)), Function(r) r.Contains(row))
    End Sub

    <Fact>
    Public Sub EmployeeListShowsTheEmployeesOfTheChosenRange()
        Employee(30)
        Employee(31)
        Dim u As Browser = Site.Admin()
        ' The employee-id box is ticked by a postback first, because the range boxes appear only
        ' on the page that postback returns.
        Dim range As Page = u.PostBack(u.Open("Main/Reports/RepEmpLists.aspx"), "Search_CRI1$chEmpId", "", "Search_CRI1$chEmpId", "on")
        Dim page As Page = u.Submit(range, "btnOk", "Search_CRI1$txtEmpIdFrom", "31", "Search_CRI1$txtEmpIdTo", "31")
        ' Emp_id prints with four decimals, so 31 shows as 31.0000, while the badge column shows
        ' 31.
        Assert.Equal({"31.0000 | موظف 31 | Employee 31 | 31 | الرئيسي | Main"}, Rows(page))
    End Sub

    <Theory>
    <InlineData("Rep405.aspx", 40, 41, 25, 0, "20210302 | 25 | 455")>
    <InlineData("Rep406.aspx", 42, 44, 0, 60, "20210302 | 60 | 480")>
    Public Sub LateAndOvertimeReportsListTheDaysOfTheChosenDepartment(url As String, id As Integer, branchId As Integer, late As Integer, over As Integer, row As String)
        Employee(id)
        ' The same days go to an employee of department 2, who must not show because only
        ' department 1 is chosen.
        Employee(branchId, firm:=2)
        For Each e As Integer In {id, branchId}
            Day(e, #3/1/2021#, 480, 0, 0)
            ' 1 March has no late time or overtime, so it gives no row. On 2 March, Rep405 gets
            ' late 25 and duty 480 - 25 = 455, and Rep406 gets overtime 60 with the full duty of
            ' 480; these are the last two cells of the expected row.
            Day(e, #3/2/2021#, 480 - late, late, over)
        Next
        Dim u As Browser = Site.Admin()
        ' Period returns an array, so the department field is appended and the result turned back
        ' into an array for the ParamArray.
        Dim page As Page = u.Submit(Department(u, url), "btnOk", Period(#3/1/2021#, #3/3/2021#).Concat({"Search_CRI1$cmbDepartment", "1"}).ToArray())
        Assert.Equal({id & ".0000 | موظف " & id & " | Employee " & id & " | " & row}, Rows(page))
    End Sub

    <Fact>
    Public Sub WorkInHolidaysListsTheOvertimeOfDaysWithoutDuty()
        Employee(43)
        Day(43, #4/8/2021#, 480, 0, 30)
        ' Only the day with zero duty counts. The 8th has 30 minutes of overtime but 480 minutes
        ' of duty, so it is left out.
        Day(43, #4/9/2021#, 0, 0, 120)
        Assert.Equal({"43.0000 | موظف 43 | Employee 43 | 20210409 | 120"}, Rows(Show("RepWorkInHolidays.aspx", "btnOk", #4/8/2021#, #4/9/2021#)))
    End Sub

    <Theory>
    <InlineData("RepUnCompleteTrans.aspx", "btnOk", 45, "20210503 | 2 | 480 | 0")>
    <InlineData("RepCompleteTrans.aspx", "btnOk", 46, "20210503 | 1 | 480 | 960")>
    <InlineData("RepIncorrectTrans.aspx", "btnok", 47, "20210503 | 2 | 480 | 0 | 1")>
    Public Sub TransactionReportsListTheirKindOfTransaction(url As String, button As String, id As Integer, row As String)
        Employee(id)
        ' One complete posted transaction (in 480, out 960, both checks) and one unposted
        ' transaction with only a check-in at 480. The complete report shows transaction 1 with
        ' out 960, and the other two reports show transaction 2 with out 0.
        Trans(id, #5/3/2021#, 1, 480, 960, 1, 1, 1)
        Trans(id, #5/3/2021#, 2, 480, 0, 1, 0, 0)
        ' All three theory cases insert on 3 May 2021, so each report also sees the other cases'
        ' employees; the filter keeps this one. The button argument carries each page's own
        ' control id, which is lowercase on RepIncorrectTrans.
        Assert.Equal({id & ".0000 | موظف " & id & " | Employee " & id & " | " & row}, Rows(Show(url, button, #5/3/2021#, #5/3/2021#)).Where(Function(r) r.Contains("Employee " & id)))
    End Sub

    <Fact>
    Public Sub PermissionsReportListsThePermissionsButNotTheAccessControlEmployees()
        Employee(48)
        ' Admin 1 marks the employee the report must leave out, even though he gets the same
        ' permission row as employee 48.
        Employee(70, admin:=1)
        Trans(48, #5/10/2021#, 1, 480, 960, 1, 1, 1)
        For Each id As Integer In {48, 70}
            ' A permission from 600 to 690 (10:00 to 11:30), entered as transaction 2 with
            ' Permission 1, next to employee 48's full day of transaction 1. Only this permission
            ' row is expected.
            Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Posted, Dur_id, Permission, Remarks) VALUES (@p0, 20210510, 2, 600, 690, 1, 1, 1, 1, 1, 'Bank')", id)
        Next
        Assert.Equal({"48.0000 | موظف 48 | Employee 48 | 20210510 | 600 | 690 | Bank"}, Rows(Show("RepPermission_426.aspx", "btnok", #5/10/2021#, #5/10/2021#)))
    End Sub

    <Fact>
    Public Sub InOutFirmReportSplitsTheEmployeesByTheirTransactionsInThePeriod()
        Employee(49)
        Employee(50)
        ' Only employee 49 has a transaction on 17 May; employee 50 has none.
        Trans(49, #5/17/2021#, 1, 480, 960, 1, 1, 1)
        Dim inside As String() = Rows(Show("RepEmpInOutFirm.aspx", "btnOk", #5/17/2021#, #5/17/2021#))
        ' rblInOut 1 switches to the employees without transactions. That list also holds other
        ' tests' employees, hence Contains and DoesNotContain rather than an exact match.
        Dim outside As String() = Rows(Show("RepEmpInOutFirm.aspx", "btnOk", #5/17/2021#, #5/17/2021#, "rblInOut", "1"))
        Assert.Equal({"49.0000 | موظف 49 | Employee 49 | 49 | الرئيسي | Main"}, inside)
        Assert.Contains(outside, Function(r) r.Contains("Employee 50"))
        Assert.DoesNotContain(outside, Function(r) r.Contains("Employee 49"))
    End Sub

    <Fact>
    Public Sub TimeSummarySumsTheDaysOfEachEmployee()
        Employee(51)
        Day(51, #6/6/2021#, 480, 0, 60)
        Day(51, #6/7/2021#, 450, 30, 0)
        ' Two days: duty 480 + 450 = 930, late 0 + 30 = 30, and overtime 60 + 0 = 60. The two
        ' empty cells are columns with no value for this employee.
        Assert.Equal({"51.0000 | موظف 51 | Employee 51 | 51 |  |  | Main | 2 | 930 | 30 | 60"}, Rows(Show("Rep_Time_summary.aspx", "btnOk", #6/6/2021#, #6/7/2021#)))
    End Sub

    <Fact>
    Public Sub DetailedTimeReportShowsTheOvertimeDaysPostedTransactionsAndTotals()
        Employee(52)
        Day(52, #6/13/2021#, 480, 0, 0)
        Day(52, #6/14/2021#, 480, 0, 30)
        ' 13 June is a plain day. On 14 June the employee goes out at 990, half an hour after the
        ' shift ends, matching the day's 30 minutes of overtime.
        Trans(52, #6/13/2021#, 1, 480, 960, 1, 1, 1)
        Trans(52, #6/14/2021#, 1, 480, 990, 1, 1, 1)
        Trans(52, #6/14/2021#, 3, 1000, 1020, 1, 1, 1)
        ' With CShowOverTime, only 14 June, the day with overtime, is listed. Its third
        ' transaction, 1000-1020, is left out of the default layout.
        Assert.Equal({"52.0000 | موظف 52 | Employee 52 | 20210614 | 480 | 990 |  |  | 480 | 0 | 30 | "},
                     Rows(Calculate("Time_report_detailed_410.aspx", "btnPrev", #6/13/2021#, #6/14/2021#, "CShowOverTime", "on")))
        ' With the transactions expanded, the layout shows the third and fourth pairs too.
        Assert.Equal({"52.0000 | موظف 52 | Employee 52 | 20210614 | 480 | 990 |  |  | 1000 | 1020 |  |  | 480 | 0 | 30 | "},
                     Rows(Calculate("Time_report_detailed_410.aspx", "btnPrev", #6/13/2021#, #6/14/2021#, "CShowOverTime", "on", "CExpandTrans", "on")))
    End Sub

    <Fact>
    Public Sub ControlReportListsTheTransactionsOfThePeriod()
        Employee(53)
        Trans(53, #6/20/2021#, 1, 470, 965, 1, 1, 1)
        ' The row shows the transaction as entered, in at 470 and out at 965, even though the
        ' sign-in is 10 minutes before the shift starts.
        Assert.Equal({"53.0000 | موظف 53 | Employee 53 | 20210620 | 1 | 470 | 965 | 0 | 0"}, Rows(Show("control_system_416.aspx", "btnPrev", #6/20/2021#, #6/20/2021#)))
    End Sub

    <Fact>
    Public Sub DailyReportsListTodaysAbsentAndLateEmployees()
        ' No day of this schedule is off, so today is a working day whatever weekday the test runs
        ' on.
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (2, N'كل يوم', 'Every day', 480, 1)")
        For d As Integer = 1 To 7
            Site.Exec("INSERT INTO Times_b (Dur_id, Day_id, Is_Vac, Total_duty, nStart_1, nEnd_1, Late_1) VALUES (2, @p0, 0, 480, 480, 960, 10)", d)
        Next
        For Each id As Integer In {54, 55, 56}
            Employee(id)
        Next
        ' Employee 54 signs in at 505, 25 minutes after 480 and past the 10-minute grace. Employee
        ' 55 signs in at 485, within the grace, and employee 56 has no transaction today. Both
        ' transactions carry schedule 2.
        Trans(54, Date.Today, 1, 505, 0, 1, 0, 0, 2)
        Trans(55, Date.Today, 1, 485, 0, 1, 0, 0, 2)
        Dim u As Browser = Site.Admin()
        Dim absent As String() = Rows(u.Open("Main/Reports/RepDailyAbsent.aspx"))
        Assert.Contains("56.0000 | موظف 56 | Employee 56 | 56 | الرئيسي | Main", absent)
        Assert.DoesNotContain(absent, Function(r) r.Contains("Employee 54") OrElse r.Contains("Employee 55"))
        ' Only employee 54 is late: in at 505, start at 480, so late by 25.
        Assert.Equal({"54.0000 | موظف 54 | Employee 54 | 505 | 480 | 25"}, Rows(u.Open("Main/Reports/RepDailyStartDayLate.aspx")))
    End Sub

    <Fact>
    Public Sub VacationsReportListsTheVacationsButNotTheTraining()
        Employee(58)
        Site.Exec("INSERT INTO Emp_Vac (Vac_ID, Emp_ID, Vac_Desc, nDate, EDate, Days, Vac_Type, Trans_Type) VALUES (58, 58, 'Leave', 20210704, 20210706, 3, 1, 0)")
        ' Same employee, but Trans_Type 1 marks the training row the report must leave out; the
        ' Trans_Type 0 leave is the one listed.
        Site.Exec("INSERT INTO Emp_Vac (Vac_ID, Emp_ID, Vac_Desc, nDate, EDate, Days, Vac_Type, Trans_Type) VALUES (59, 58, 'Course', 20210705, 20210705, 1, 1, 1)")
        ' Vac_Type 1 shows through its names in both languages.
        Assert.Equal({"58.0000 | موظف 58 | Employee 58 | 20210704 | 20210706 | 3 | إجازة سنوية | Annual vacation | Leave"}, Rows(Show("RepEmployeeVac.aspx", "btnOk", #7/1/2021#, #7/31/2021#)))
    End Sub

    <Fact>
    Public Sub DayStatusShowsEveryDayOfThePeriodWithItsTotals()
        Employee(59)
        Day(59, #2/28/2024#, 470, 10, 0)
        ' The period runs over 29 February 2024, a leap day, so three days show.
        Dim shown As String() = Rows(Calculate("Day_Status_421.aspx", "btnPrevRep", #2/28/2024#, #3/1/2024#))
        ' Days without an Emp_days row still show, with zeros, and their last cell reads 0 where
        ' the recorded day's last cell is empty.
        Assert.Equal({"59.0000 | موظف 59 | Employee 59 | 20240228 | 470 | 10 | 0 | ", "59.0000 | موظف 59 | Employee 59 | 20240229 | 0 | 0 | 0 | 0", "59.0000 | موظف 59 | Employee 59 | 20240301 | 0 | 0 | 0 | 0"},
                     shown.Where(Function(r) r.Contains("Employee 59")))
    End Sub

    <Theory>
    <InlineData("SalarySummary.aspx", 60, 66, "")>
    <InlineData("Performace_430.aspx", 61, 67, ".0000")>
    Public Sub SalaryAndPerformanceSummariesCountTheDaysAndHoursOfEachEmployee(url As String, id As Integer, splitId As Integer, decimals As String)
        ' Saturday 4 to Friday 10 March 2023: the day shift's six days, worked Saturday (10 minutes late) to
        ' Monday, on vacation Tuesday and Wednesday, absent Thursday; the split shift's five days, worked Sunday.
        Employee(id)
        ' Dur 3 puts this employee on the split shift, whose days 1 and 7 are off.
        Employee(splitId, dur:=3)
        Day(splitId, #3/5/2023#, 480, 0, 0)
        ' The split shift's two periods, each posted with Dur_id 3.
        Trans(splitId, #3/5/2023#, 1, 480, 720, 1, 1, 1, 3)
        Trans(splitId, #3/5/2023#, 2, 960, 1200, 1, 1, 1, 3)
        For Each d As Date In {#3/4/2023#, #3/5/2023#, #3/6/2023#}
            ' On Saturday the 4th the employee signs in at 490, 10 minutes after 480, giving 470
            ' minutes of duty and 10 late. Sunday and Monday are full 480-minute days.
            Day(id, d, If(d.Day = 4, 470, 480), If(d.Day = 4, 10, 0), 0)
            Trans(id, d, 1, If(d.Day = 4, 490, 480), 960, 1, 1, 1)
        Next
        ' @p0 fills both Vac_ID and Emp_ID, which keeps the vacation ids of the two theory cases
        ' apart.
        Site.Exec("INSERT INTO Emp_Vac (Vac_ID, Emp_ID, Vac_Desc, nDate, EDate, Days, Vac_Type, Trans_Type) VALUES (@p0, @p0, 'Leave', 20230307, 20230308, 2, 1, 0)", id)
        Dim shown As String() = Rows(Calculate(url, "btnPrev", #3/4/2023#, #3/10/2023#))
        ' Day shift: 3 days worked, 1 absent, 2 on vacation, duty 470 + 480 + 480 = 1430, late 10,
        ' overtime 0, and 48:00 for six duty days of 480 minutes (2880 minutes). The last cell
        ' names the vacation and its 2 days. SalarySummary prints the id without decimals, and
        ' Performace_430 prints it with four.
        Assert.Contains(id & decimals & " | موظف " & id & " | Employee " & id & " | 3 | 1 | 2 | 1430 | 10 | 0 | 48:00 |   Annual vacation:2", shown)
        ' Split shift: 1 day worked and 4 absent out of five duty days, 480 of duty, and 40:00 for
        ' 5 × 480 = 2400 minutes.
        Assert.Contains(splitId & decimals & " | موظف " & splitId & " | Employee " & splitId & " | 1 | 4 | 0 | 480 | 0 | 0 | 40:00 | ", shown)
    End Sub

    <Fact>
    Public Sub DayShiftsShowTheSignInsOfEachShift()
        Employee(62)
        Trans(62, #8/15/2021#, 1, 480, 720, 1, 1, 1)
        Trans(62, #8/15/2021#, 2, 780, 960, 1, 1, 1)
        Day(62, #8/15/2021#, 420, 0, 0)
        ' The two pairs fill the first four time cells of the single day row; the four empty cells
        ' are the third and fourth pairs.
        Assert.Equal({"62.0000 | موظف 62 | Employee 62 | 20210815 | 480 | 720 | 780 | 960 |  |  |  | "}, Rows(Show("Day_shifts_427.aspx", "btnPrev", #8/15/2021#, #8/15/2021#)))
    End Sub

    <Fact>
    Public Sub TimeSummaryDetailedMarksEachDayOfTheMonth()
        Employee(63)
        Day(63, #10/7/2021#, 480, 5, 0)
        Dim row As String = Rows(Calculate("Rep428-Time_summary_Detailed.aspx", "btnPrev", #10/7/2021#, #10/8/2021#)).Single(Function(r) r.Contains("Employee 63"))
        ' 7 October 2021 is a Thursday worked, the 8th the shift's Friday off.
        Dim days As IEnumerable(Of String) = Enumerable.Repeat("", 6).Concat({"P", "V"}).Concat(Enumerable.Repeat("", 23))
        ' The row holds the employee, the month as 202110 and the shift, then the days, then the
        ' totals ending in duty 480 and late 5.
        Assert.Equal(String.Join(" | ", {"63", "موظف 63", "Employee 63", "202110", "Day shift"}.Concat(days).Concat({"1", "0", "0", "0", "480", "5"})), row)
    End Sub

    <Fact>
    Public Sub AccessControlReportListsThePunches()
        Employee(64)
        ' Check_in 1 and Check_out 0 show as True and False; 495 is the punch time in minutes,
        ' 08:15.
        Site.Exec("INSERT INTO Emp_ACTrans (Emp_id, Trans_date, Trans_id, TransTime, Check_in, Check_out, deviceId) VALUES (64, 20211010, 1, 495, 1, 0, 3)")
        Assert.Equal({"64.0000 | موظف 64 | Employee 64 | 20211010 | 495 | True | False | 3"}, Rows(Show("RepBrowseACTrans.aspx", "btnOk", #10/10/2021#, #10/10/2021#)))
    End Sub

    <Fact>
    Public Sub AbsenceReportListsTheAbsentDaysOfTheChosenDepartment()
        ' Sunday 6 to Friday 11 March 2022 (Friday off): one employee absent Tuesday, one on vacation Monday and
        ' Tuesday, one of the other department absent throughout.
        Employee(65)
        Employee(68)
        Employee(69, firm:=2)
        ' Tuesday the 8th is missing from employee 65's days, so that is his absent day. Friday
        ' the 11th is the shift's day off.
        For Each d As Date In {#3/6/2022#, #3/7/2022#, #3/9/2022#, #3/10/2022#}
            Day(65, d, 480, 0, 0)
            ' Employee 68 also skips Monday the 7th, but his vacation covers the 7th and the 8th.
            If d.Day <> 7 Then Day(68, d, 480, 0, 0)
        Next
        Site.Exec("INSERT INTO Emp_Vac (Vac_ID, Emp_ID, Vac_Desc, nDate, EDate, Days, Vac_Type, Trans_Type) VALUES (68, 68, 'Leave', 20220307, 20220308, 2, 1, 0)")
        Dim u As Browser = Site.Admin()
        ' The absence calculation runs through the progress bar with the period and the department
        ' before the report button shows its result.
        Dim done As Page = u.PostBack(Department(u, "RepAbsence.aspx"), "ProgressBar2", "", Period(#3/6/2022#, #3/11/2022#).Concat({"Search_CRI1$cmbDepartment", "1"}).ToArray())
        ' The filter keeps rows that have one of the three ids as a whole cell, leaving out other
        ' tests' absent employees. Employee 68's vacation days and employee 69's other department
        ' give no row.
        Assert.Equal({"Employees absent in Tuesday 08 March 2022 | 65 | Employee 65 | Main"}, Rows(u.Submit(done, "btnPrevRep")).Where(Function(r) Regex.IsMatch(r, "\| (65|68|69) \|")))
    End Sub

    <Fact>
    Public Sub APeriodWithoutDataShowsAnEmptyReport()
        Dim page As Page = Calculate("Time_report_detailed_410.aspx", "btnPrev", #1/1/2090#, #1/31/2090#)
        ' The report frame still renders its page, just with no data bands.
        Assert.Contains("class=""fr-page""", page.Html)
        Assert.Empty(Rows(page))
    End Sub

    ''' <summary>The report page with the period entered and button clicked.</summary>
    Private Function Show(url As String, button As String, from As Date, [to] As Date, ParamArray fields As String()) As Page
        ' A fresh admin browser for each call, so no page state carries over from one report to
        ' the next.
        Dim u As Browser = Site.Admin()
        Return u.Submit(u.Open("Main/Reports/" & url), button, Period(from, [to]).Concat(fields).ToArray())
    End Function

    ''' <summary>The report page after its progress bar ran the calculation for the period and button showed the result.</summary>
    Private Function Calculate(url As String, button As String, from As Date, [to] As Date, ParamArray fields As String()) As Page
        Dim u As Browser = Site.Admin()
        ' The calculation must run first, posted back on ProgressBar2 with the period and fields.
        ' The button is then submitted from the page that postback returns, whose form still holds
        ' those values.
        Dim done As Page = u.PostBack(u.Open("Main/Reports/" & url), "ProgressBar2", "", Period(from, [to]).Concat(fields).ToArray())
        ' Fails here when the calculation did not finish, rather than later on an empty report.
        Assert.Contains("The task is done!", done.Html)
        Return u.Submit(done, button)
    End Function

    ''' <summary>The report page with its department box ticked, so that its list of departments shows.</summary>
    Private Shared Function Department(u As Browser, url As String) As Page
        ' Ticking the box posts back, and only the page this returns holds the department list
        ' from which the tests then choose 1.
        Return u.PostBack(u.Open("Main/Reports/" & url), "Search_CRI1$ChDepartment", "", "Search_CRI1$ChDepartment", "on")
    End Function

    Private Shared Function Period(from As Date, [to] As Date) As String()
        ' Day, month, year: 2 March 2021 gives 02/03/2021. In a custom format, "/" stands for the
        ' current culture's date separator.
        Return {"Date_From_TO1$txtDate", from.ToString("dd/MM/yyyy"), "Date_From_TO1$txtTo", [to].ToString("dd/MM/yyyy")}
    End Function

    ''' <summary>The rows the report's data bands printed, cells joined by " | ".</summary>
    Private Shared Function Rows(page As Page) As String()
        ' Only tr elements with exactly class="DataBand" count, and only td cells without
        ' attributes. The lazy match with Singleline takes one row or cell at a time, even across
        ' line breaks, and HtmlDecode turns entities back into text. An empty cell adds an empty
        ' string, so "<td>1</td><td></td>" gives "1 | ".
        Return Regex.Matches(page.Html, "<tr class=""DataBand"">(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().
            Select(Function(tr) String.Join(" | ", Regex.Matches(tr.Groups(1).Value, "<td>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().
            Select(Function(td) WebUtility.HtmlDecode(td.Groups(1).Value)))).ToArray()
    End Function

    Private Sub Employee(id As Integer, Optional firm As Integer = 1, Optional dur As Integer = 1, Optional admin As Integer = 0)
        ' Parameters follow the argument order, not the column order: @p0 is the id, @p1 and @p2
        ' the two names, @p3 the badge as text, @p4 the firm, @p5 the schedule and @p6 Admin.
        ' Group and nationality are always 0.
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e, Badge, Admin, Group_id, National_id) VALUES (@p0, @p4, @p5, @p1, @p2, @p3, @p6, 0, 0)", id, "موظف " & id, "Employee " & id, CStr(id), firm, dur, admin)
    End Sub

    Private Sub Day(id As Integer, d As Date, duty As Integer, late As Integer, over As Integer)
        ' The date goes in as a yyyyMMdd integer, so 2 March 2021 becomes 20210302. Dur_id is
        ' always 1, whatever the employee's schedule.
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over, Dur_id) VALUES (@p0, @p1, @p2, @p3, @p4, 1)", id, CInt(d.ToString("yyyyMMdd")), duty, late, over)
    End Sub

    Private Sub Trans(id As Integer, d As Date, transId As Integer, timeIn As Integer, timeOut As Integer, checkIn As Integer, checkOut As Integer, posted As Integer, Optional durId As Integer = 1)
        ' Times are minutes after midnight, as in the schedules. Check_in, Check_out and Posted go
        ' in as 1 or 0, and durId defaults to the day shift.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Posted, Dur_id) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                  id, CInt(d.ToString("yyyyMMdd")), transId, timeIn, timeOut, checkIn, checkOut, posted, durId)
    End Sub
End Class
