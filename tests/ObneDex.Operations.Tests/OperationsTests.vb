Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The daily-operation pages (~/Main/Operations) over HTTP, each doing its job for the logged-in admin on
''' the started site. Every test works on its own employees and dates; the firm and the day shift
''' (08:00-16:00 every day) are shared.
''' </summary>
Public Class OperationsTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The fixture is shared by every test in the class, so rows one test writes stay visible to
    ''' the others. Tests keep apart by using their own employee ids and dates.
    ''' </summary>
    Private ReadOnly Site As Site
    ''' <summary>
    ''' Captured as each test instance is built. The punch tests derive their dates and yyyymmdd
    ''' keys from it, so they follow the current day.
    ''' </summary>
    Private ReadOnly Today As Date = Date.Today
    ''' <summary>
    ''' Shared because xUnit builds a new class instance for every test while the fixture lives on.
    ''' Without the flag the firm and shift rows would be inserted again with the same keys.
    ''' </summary>
    Private Shared Seeded As Boolean

    Public Sub New(site As Site)
        Me.Site = site
        If Not Seeded Then
            site.Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e, Firm_Code) VALUES (1, 0, N'الرئيسي', 'Main', '1')")
            site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (1, N'دوام', 'Day shift', 480, 1)")
            site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (2, N'مسائي', 'Evening shift', 480, 1)")
            ' Day-shift rows for all seven days, in minutes from midnight: nStart_1 480 is 08:00
            ' and nEnd_1 960 is 16:00, with the Begin/End columns bounding windows around them.
            ' The evening shift gets no Times_b rows and is used only as a target duration.
            For d As Integer = 1 To 7
                site.Exec("INSERT INTO Times_b (Dur_id, Day_id, Total_duty, BeginIn_1, nStart_1, EndIn_1, BeginOut_1, nEnd_1, EndOut_1) VALUES (1, @p0, 480, 420, 480, 600, 840, 960, 1080)", d)
            Next
            Seeded = True
        End If
    End Sub

    <Fact>
    Public Sub ReadingATransactionFileStoresItsPunchesAndTransListShowsThem()
        Employee(10, "101")
        ' Emp_Trans is cleared first, because an unregistered copy reads punches only while that
        ' table holds few rows.
        UnderTheUnregisteredLimit()
        Dim u As Browser = Site.Admin()
        ' An IDTI clock's file: yyyymmdd, hhmm and the badge in columns 17-32.
        Dim file As String = Ymd(Today) & " 0805   0000000000000101" & vbCrLf & Ymd(Today) & " 1602   0000000000000101" & vbCrLf
        Dim read As Page = u.Upload(u.Open("Main/Operations/GenTransRead.aspx"), "btnRead", "FileUploader", "punches.txt", file,
                                    "ddlClockType", "4", "cbReadFromFile", "on")
        Assert.Contains("alert('Process complete ')", read.Html)
        ' Punches are stored as minutes from midnight: 0805 becomes 8*60+5 = 485 and 1602 becomes
        ' 962. Rows joins rows with | and columns with spaces.
        Assert.Equal("485|962", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 10 AND Trans_date = @p0 ORDER BY TransTime", Ymd(Today)))
        ' The two raw punches are also paired into one Emp_Trans record, the earlier as check-in
        ' and the later as check-out.
        Assert.Equal("485 962", Site.Rows("SELECT Time_in, Time_out FROM Emp_Trans WHERE Emp_id = 10 AND Trans_date = @p0", Ymd(Today)))
        Dim list As Page = u.Open("Main/Operations/Trans_List.aspx")
        ' Tags are replaced by spaces so the pattern can match the name and the times across table
        ' cells, with minutes shown again as hh:mm.
        Assert.Matches("(?s)Employee 10.*08:05.*16:02", Regex.Replace(list.Html, "<[^>]*>", " "))
        Dim acList As Page = u.Open("Main/Operations/ACTrans_List.aspx")
        ' ACTrans_List shows each raw punch as its own row, so the employee name appears before
        ' each of the two times.
        Assert.Matches("(?s)Employee 10.*08:05.*Employee 10.*16:02", Regex.Replace(acList.Html, "<[^>]*>", " "))
    End Sub

    <Fact>
    Public Sub EditingAPunchInTransListSavesIt()
        Employee(11, "111")
        ' A complete record for yesterday, 480 to 960. Trans_List opens on today, so btn_Prev is
        ' needed to reach it.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (11, @p0, 1, 480, 960, 1, 1, 1)", Ymd(Today.AddDays(-1)))
        Dim u As Browser = Site.Admin()
        Dim list As Page = u.Submit(u.Open("Main/Operations/Trans_List.aspx"), "btn_Prev")
        ' Edit$0 edits the first grid row and relies on employee 11's record being the first one
        ' shown for yesterday.
        Dim edit As Page = u.PostBack(list, "gvTransList", "Edit$0")
        ' The edit row's Update link validates, so it posts back as itself.
        Dim saved As Page = u.PostBack(edit, "gvTransList$ctl02$ctl00", "", Box(edit, "Txtime_IN_"), "09:15")
        ' Only Time_in changes, Time_out stays 960, and the edit sets ManualEdit.
        Assert.Equal("555 960 True True", Site.Rows("SELECT Time_in, Time_out, Check_in, ManualEdit FROM Emp_Trans WHERE Emp_id = 11"))
        Assert.Contains("09:15", saved.Html)
    End Sub

    <Fact>
    Public Sub AnUncompleteTransactionIsListedAndCompletedFromItsShift()
        Employee(12, "121")
        ' A check-in at 470 (07:50) with no check-out, which makes the record uncomplete.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (12, @p0, 1, 470, 0, 1, 0, 1)", Ymd(Today))
        Dim u As Browser = Site.Admin()
        Dim list As Page = u.Open("Main/Operations/UncompleteTrans.aspx")
        ' The grid may hold rows from other tests, so the last Select link before the first
        ' mention of Employee 12 is taken as that employee's row.
        Dim rowLinks As MatchCollection = Regex.Matches(list.Html.Substring(0, list.Html.IndexOf("Employee 12")), "Select\$\d+")
        Dim done As Page = u.Submit(u.PostBack(list, "gvUncompleteTrans", rowLinks(rowLinks.Count - 1).Value), "Button4")
        ' Button4 fills the missing check-out from the shift, giving the day shift's end of 960
        ' (16:00), and keeps the check-in at 470.
        Assert.Equal("470 960 True True", Site.Rows("SELECT Time_in, Time_out, Check_out, ManualEdit FROM Emp_Trans WHERE Emp_id = 12"))
        ' Once completed, the record leaves the uncomplete list.
        Assert.DoesNotContain("Employee 12", done.Html)
    End Sub

    <Fact>
    Public Sub APermissionIsAddedAndListed()
        Employee(13, "131")
        Dim u As Browser = Site.Admin()
        Dim open As Page = u.Open("Main/Operations/Permissions_List.aspx")
        ' The date is typed as dd/MM/yyyy and the times as hh:mm, and they are stored as yyyymmdd
        ' and minutes, so 10:00 to 11:30 becomes 600 690. OptionValue finds the dropdown option by
        ' the employee's Arabic name.
        Dim page As Page = u.Submit(open, "btn_Add", "ddlEmpName", open.OptionValue("ddlEmpName", "موظف 13"), "txtDate", Today.ToString("dd/MM/yyyy"), "txttimeIN", "10:00", "TxtTimeOut", "11:30", "txtRemarks", "Bank visit")
        Assert.Equal(Ymd(Today) & " 600 690 Bank visit", Site.Rows("SELECT Trans_date, Time_in, Time_out, Remarks FROM Table_03 WHERE Emp_id = 13"))
        Assert.Contains("Bank visit", page.Html)
        ' One with no reason is refused, and posting asks in the browser first.
        page = u.Submit(page, "btn_Add", "txttimeIN", "13:00", "TxtTimeOut", "14:00", "txtRemarks", "")
        Assert.Contains("alert('You must enter permission reason.')", page.Html)
        Assert.Equal("1", Site.Rows("SELECT COUNT(*) FROM Table_03 WHERE Emp_id = 13"))
        Assert.Contains("return confirm(", Regex.Match(page.Html, "<input[^>]*name=""btn_Post""[^>]*>").Value)
        ' One that starts inside it is refused, and one wholly before it is stored.
        page = u.Submit(page, "btn_Add", "txttimeIN", "11:00", "TxtTimeOut", "12:30", "txtRemarks", "Overlap")
        Assert.Contains("alert('Date or time repeated')", page.Html)
        page = u.Submit(page, "btn_Add", "txttimeIN", "08:00", "TxtTimeOut", "09:00", "txtRemarks", "Early")
        ' Ordered by Trans_id, the rows are the first permission and then the early one, and the
        ' refused attempts added none.
        Assert.Equal("600 690|480 540", Site.Rows("SELECT Time_in, Time_out FROM Table_03 WHERE Emp_id = 13 ORDER BY Trans_id"))
        ' Posting with no permission selected adds no time record.
        page = u.Submit(u.Open("Main/Operations/Permissions_List.aspx"), "btn_Post", "ddlEmpName", open.OptionValue("ddlEmpName", "موظف 13"), "txtDate", Today.ToString("dd/MM/yyyy"), "txttimeIN", "15:00", "TxtTimeOut", "16:00", "txtRemarks", "Typed")
        Assert.Contains("alert('You must select employee first.')", page.Html)
        Assert.Equal("0", Site.Rows("SELECT COUNT(*) FROM Emp_Trans WHERE Emp_id = 13"))
        ' Posting the selected permission adds its time record once: a second post is refused.
        For i As Integer = 1 To 2
            page = u.Open("Main/Operations/Permissions_List.aspx")
            page = u.Submit(u.PostBack(page, "gvPermissions", SelectOf(page, "Bank visit")), "btn_Post")
        Next
        Assert.Contains("alert('This record is already posted.')", page.Html)
        ' A single row is expected, since Rows would join a second one with |.
        Assert.Equal("600 690", Site.Rows("SELECT Time_in, Time_out FROM Emp_Trans WHERE Emp_id = 13"))
    End Sub

    <Theory>
    <InlineData("EmpVacations.aspx", 0, "btnEndDate")>
    <InlineData("EmpTraining.aspx", 1, "btnTodate")>
    <InlineData("Emp_BuzTrip.aspx", 2, "btnToDate")>
    Public Sub AVacationTrainingOrBusinessTripIsAddedAndListed(url As String, transType As Integer, endButton As String)
        ' 20+transType keeps the three cases on separate employees, for example 22 for business
        ' trips.
        Employee(20 + transType, CStr(200 + transType))
        Dim u As Browser = Site.Admin()
        Dim open As Page = u.Open("Main/Operations/" & url)
        ' A typed start and an end picked in the calendar (its argument counts days from 1 January 2000) give the period.
        Dim first As New Date(Today.Year, Today.Month, 1)
        ' The end button is submitted with a typed start, then the ToDate calendar postback gets
        ' the day count for the start plus two days. The period is counted inclusively, so a start
        ' on day 1 and an end on day 3 give 3.
        Dim picked As Page = u.PostBack(u.Submit(open, endButton, "txtStartDate", first.ToString("dd/MM/yyyy")), "ToDate", CStr((first.AddDays(2) - #1/1/2000#).Days))
        Assert.Equal({first.AddDays(2).ToString("dd/MM/yyyy"), "3"}, {picked.Value("txtEndDate"), picked.Value("txtPeriod")})
        ' Posted from the originally opened page: a start of 01/03/2026 with period 3 is stored as
        ' 20260301 to 20260303, counting both ends.
        Dim page As Page = u.Submit(open, "btnAdd", "ddlEmpName", open.OptionValue("ddlEmpName", "موظف " & (20 + transType)),
                                   "txtStartDate", "01/03/2026", "txtPeriod", "3", "ddlVacType", "2", "txtDesc", "Entry " & url)
        ' Vac_Type comes from ddlVacType, and Trans_Type records which of the three pages added
        ' the entry.
        Assert.Equal("20260301 20260303 3 2 " & transType, Site.Rows("SELECT nDate, EDate, Days, Vac_Type, Trans_Type FROM Emp_Vac WHERE Emp_ID = @p0", 20 + transType))
        Assert.Contains("Entry " & url, page.Html)
    End Sub

    <Fact>
    Public Sub CorrectingTheShiftRewritesTheRecordsOfThePeriodOnly()
        ' Records in January and February 2004, both on the day shift; only the January one lies
        ' inside the chosen period.
        For Each d As Integer In {20040105, 20040205}
            Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Dur_id) VALUES (18, @p0, 1, 1)", d)
            Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Dur_id) VALUES (18, @p0, 1)", d)
        Next
        Dim u As Browser = Site.Admin()
        ' ChDuration is checked through its own postback before the correction, which then applies
        ' cmbDuration 2, the evening shift seeded in the constructor.
        Dim page As Page = u.PostBack(u.Open("Main/Operations/Correct_Shift.aspx"), "Search_CRI1$ChDuration", "", "Search_CRI1$ChDuration", "on")
        page = u.Submit(page, "Button1", "Date_From_TO1$txtDate", "01/01/2004", "Date_From_TO1$txtTo", "31/01/2004", "Search_CRI1$cmbDuration", "2")
        Assert.Equal("Update completed", page.Text("Label7"))
        ' Both Emp_Trans and Emp_days change for 20040105 only, while February keeps Dur_id 1.
        Assert.Equal("20040105 2|20040205 1", Site.Rows("SELECT Trans_date, Dur_id FROM Emp_Trans WHERE Emp_id = 18 ORDER BY Trans_date"))
        Assert.Equal("20040105 2|20040205 1", Site.Rows("SELECT nDate, Dur_id FROM Emp_days WHERE Emp_id = 18 ORDER BY nDate"))
    End Sub

    <Fact>
    Public Sub PostingAnswersThatTheCopyIsUnregisteredAndPostsNothing()
        Employee(14, "141")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (14, 20250105, 1, 480, 960, 1, 1, 1)")
        Dim u As Browser = Site.Admin()
        Dim open As Page = u.Open("Main/Operations/Trans_Post.aspx")
        ' The button is enabled and the count is non-zero before posting, so the refusal below
        ' comes from the unregistered copy and not from having nothing to post.
        Assert.DoesNotContain("disabled", Regex.Match(open.Html, "<input[^>]*name=""btn_Ok""[^>]*>").Value)
        Assert.NotEqual("0", open.Value("Unpostedrecords"))
        Dim posted As Page = u.Submit(open, "btn_Ok")
        Assert.Contains("alert('This is Unregistered Copy,for show only.')", posted.Html)
        ' After the refusal the page shows 0 unposted records, yet the row stays unposted and no
        ' daily record is made.
        Assert.Equal("0", posted.Value("Unpostedrecords"))
        Assert.Equal("False", Site.Rows("SELECT Posted FROM Emp_Trans WHERE Emp_id = 14"))
        Assert.Equal("0", Site.Rows("SELECT COUNT(*) FROM Emp_days WHERE Emp_id = 14"))
    End Sub

    <Fact>
    Public Sub CancellingPostingUnpostsThePeriodAndDropsItsDailyRecords()
        For Each d As Integer In {20050110, 20050210}
            Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Check_in, Check_out, Posted) VALUES (19, @p0, 1, 1, 1, 1)", d)
            Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Posted) VALUES (19, @p0, 1)", d)
        Next
        ' Employee 19 is inserted directly rather than through Employee, with no badge or Arabic
        ' name.
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_e) VALUES (19, 1, 1, 'Employee 19')")
        Dim u As Browser = Site.Admin()
        ' Cancelling January unposts 20050110 and deletes its Emp_days row, while February stays
        ' posted.
        u.Submit(u.Open("Main/Operations/PostTrans_Cancel.aspx"), "Button1", "txtFromDate", "01/01/2005", "txtToDate", "31/01/2005")
        Assert.Equal("20050110 False|20050210 True", Site.Rows("SELECT Trans_date, Posted FROM Emp_Trans WHERE Emp_id = 19 ORDER BY Trans_date"))
        Assert.Equal("20050210", Site.Rows("SELECT nDate FROM Emp_days WHERE Emp_id = 19"))
    End Sub

    <Fact>
    Public Sub RepairingTheDatabaseDropsEmptyDailyRecords()
        ' This day has no lateness and no overtime, so the repair drops it. The next day, with 15
        ' minutes late, stays.
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over) VALUES (31, 20060101, 480, 0, 0)")
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over) VALUES (31, 20060102, 480, 15, 0)")
        Dim u As Browser = Site.Admin()
        u.Submit(u.Open("Main/Operations/Repair_DB.aspx"), "Button1")
        Assert.Equal("20060102", Site.Rows("SELECT nDate FROM Emp_days WHERE Emp_id = 31"))
    End Sub

    <Fact>
    Public Sub DeletingTheTransactionsOfAPeriodDeletesOnlyThatPeriodAndNothingForAReversedOne()
        For Each d As Integer In {20010101, 20010102, 20010103}
            Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id) VALUES (15, @p0, 1)", d)
            Site.Exec("INSERT INTO Emp_days (Emp_id, nDate) VALUES (15, @p0)", d)
        Next
        Dim u As Browser = Site.Admin()
        Dim page As Page = u.Open("Main/Operations/EmptyDatabaseTransactions.aspx")
        ' From 3 January to 2 January is a reversed period, and nothing is deleted.
        u.Submit(page, "Button1", "Date_From_TO1$txtDate", "03/01/2001", "Date_From_TO1$txtTo", "02/01/2001")
        Assert.Equal("20010101|20010102|20010103", Site.Rows("SELECT Trans_date FROM Emp_Trans WHERE Emp_id = 15 ORDER BY Trans_date"))
        ' A one-day period, 2 January 2001, removes that day from both Emp_Trans and Emp_days.
        u.Submit(page, "Button1", "Date_From_TO1$txtDate", "02/01/2001", "Date_From_TO1$txtTo", "02/01/2001")
        Assert.Equal("20010101|20010103", Site.Rows("SELECT Trans_date FROM Emp_Trans WHERE Emp_id = 15 ORDER BY Trans_date"))
        Assert.Equal("20010101|20010103", Site.Rows("SELECT nDate FROM Emp_days WHERE Emp_id = 15 ORDER BY nDate"))
    End Sub

    <Fact>
    Public Sub DeletingPhotosClearsOnlyThePeriodsPhotos()
        For Each d As Integer In {20020101, 20020102}
            ' The photo values carry the date, so each row's photos differ.
            Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Photo_in, Photo_out) VALUES (16, @p0, 1, @p1, @p2)", d, "in" & d, "out" & d)
        Next
        Dim u As Browser = Site.Admin()
        u.Submit(u.Open("Main/Operations/Delete_Photos.aspx"), "Button1", "Date_From_TO1$txtDate", "02/01/2002", "Date_From_TO1$txtTo", "31/01/2002")
        ' The period starts on 2 January, so only the 20020101 row keeps photos; joining Photo_in
        ' and Photo_out checks both at once.
        Assert.Equal("20020101", Site.Rows("SELECT Trans_date FROM Emp_Trans WHERE Emp_id = 16 AND Photo_in + Photo_out <> ''"))
        ' Both rows remain, because only their photos are cleared.
        Assert.Equal("2", Site.Rows("SELECT COUNT(*) FROM Emp_Trans WHERE Emp_id = 16"))
    End Sub

    <Fact>
    Public Sub DeletingUncompleteTransactionsKeepsTheCompleteOnes()
        ' Trans_id 1 has both check-in and check-out; Trans_id 2 lacks the check-out and is the
        ' one removed.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Check_in, Check_out) VALUES (17, 20030101, 1, 1, 1)")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Check_in, Check_out) VALUES (17, 20030101, 2, 1, 0)")
        Dim u As Browser = Site.Admin()
        u.Submit(u.Open("Main/Operations/Kill_Uncomplete_Trans.aspx"), "Button1")
        Assert.Equal("1", Site.Rows("SELECT Trans_id FROM Emp_Trans WHERE Emp_id = 17"))
    End Sub

    <Fact>
    Public Sub AccessControlSetsATimeZoneOnTheZkClockAndReadsItBack()
        Site.Exec("INSERT INTO Clocks (Clock_ID, Terminal_ID, Clock_Name, Clock_Type, Connection_Type, Settings) VALUES (5, '1', 'Door', 6, 2, @p0)", "IP=127.0.0.1" & vbCrLf & "Port=4370" & vbCrLf & "User=" & vbCrLf & "Password=")
        Dim u As Browser = Site.Admin()
        ' Choosing type 6 posts back to list that type's clocks. btnOk then opens clock 5, and
        ' Menu1 item 1 shows the time-zone view.
        Dim page As Page = u.PostBack(u.Open("Main/Operations/Access_Control.aspx"), "cmbType", "", "cmbType", "6")
        page = u.PostBack(u.Submit(page, "btnOk", "CmbClocks", "5"), "Menu1", "1")
        ' Time zone 3 gets two ranges in hhmm, txt7 to txt77 and txt1 to txt11.
        Dim set_ As Page = u.Submit(page, "cmdTzInfo", "txtTzIndex", "3", "txt7", "0800", "txt77", "1700", "txt1", "0900", "txt11", "1800")
        Assert.Contains("alert('set TZ info successful!')", set_.Html)
        ' Reading zone 3 back lists each range as an option in start-end form.
        Dim read As Page = u.Submit(set_, "cmdTzInfo0", "txtTzIndex", "3")
        Assert.Matches("<option[^>]*>0800-1700</option>\s*<option[^>]*>0900-1800</option>", read.Html)
    End Sub

    Private Sub Employee(id As Integer, badge As String)
        ' Every employee gets firm 1, the day shift and YearPermissions 5. The Arabic name is what
        ' OptionValue looks up, and the English name is what the lists show.
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e, Badge, Admin, YearPermissions) VALUES (@p0, 1, 1, @p1, @p2, @p3, 0, 5)", id, "موظف " & id, "Employee " & id, badge)
    End Sub

    Private Shared Function Ymd(d As Date) As Integer
        ' For example, 5 March 2026 becomes 20260305, an eight-digit key that fits in Integer.
        Return CInt(d.ToString("yyyyMMdd"))
    End Function

    ''' <summary>The name a grid's text box in its edit row is posted under.</summary>
    Private Shared Function Box(page As Page, id As String) As String
        ' Grid controls are posted under names ending in $ plus their id. The first such name is
        ' returned, or empty if there is none.
        Return Regex.Match(page.Html, "name=""([^""]*\$" & id & ")""").Groups(1).Value
    End Function
End Class
