Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The punch pages over HTTP (Trans_List, ACTrans_List, Emp_Durations, GenTransRead, Access_Control), for
''' the logged-in admin on the started site. Every test works on its own employees and dates.
''' </summary>
Partial Public Class OperationsTests

    <Fact>
    Public Sub TransListShowsATypedDateMovesItsDayAndStepsOn()
        Employee(51, "511")
        ' A complete record from 485 (08:05) to 960 (16:00) on 2 March 2026.
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (51, 20260302, 1, 485, 960, 1, 1, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/Trans_List.aspx", "02/03/2026")
        Assert.Contains("Employee 51", page.Html)
        ' btnChangeAll opens the move, and Button1 moves the day's records to 03/03/2026. The 2
        ' March list no longer shows the employee, and btn_Next steps to 3 March, where it shows
        ' again.
        page = u.Submit(u.Submit(page, "btnChangeAll"), "Button1", "txtDateChangeAll", "03/03/2026")
        Assert.Equal("20260303", Site.Rows("SELECT Trans_date FROM Emp_Trans WHERE Emp_id = 51"))
        Assert.DoesNotContain("Employee 51", page.Html)
        page = u.Submit(page, "btn_Next")
        Assert.Equal("03/03/2026", page.Value("txtDate"))
        Assert.Contains("Employee 51", page.Html)
    End Sub

    <Fact>
    Public Sub TransListOpensAStartOfDayPermissionForTheSelectedEmployee()
        Employee(52, "521")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (52, 20260309, 1, 500, 960, 1, 1, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/Trans_List.aspx", "09/03/2026")
        ' Select$0 assumes employee 52 is the first row on 9 March. The start-of-day permission
        ' then carries the record's date as yyyymmdd.
        page = u.Submit(u.Submit(u.PostBack(page, "gvTransList", "Select$0"), "btnAddPermission"), "mniAddStartofdayPermission1")
        Assert.Equal("20260309", page.Value("txtdatePrem"))
        ' Covers 08:00 to 08:20, the late check-in of 500.
        u.Submit(page, "btnAddPermn", "txttimeinPerm", "08:00", "txttimeOutPerm", "08:20", "txtRemPerm", "Late bus")
        Assert.Equal("20260309 Late bus", Site.Rows("SELECT Trans_date, Remarks FROM Table_03 WHERE Emp_id = 52"))
        ' End of day, on the row as selected (not in edit mode): from the day's last punch to the shift's end.
        page = OnDate(u, "Main/Operations/Trans_List.aspx", "09/03/2026")
        page = u.Submit(u.Submit(u.PostBack(page, "gvTransList", "Select$0"), "btnAddPermission"), "mniAddEndofdayPermission1")
        Assert.Equal("موظف 52", page.Selected("DLEmpPermistion"))
        ' Only the reason is typed; the assertion checks just that the stored permission has a
        ' time out.
        u.Submit(page, "btnAddPermn", "txtRemPerm", "Clinic")
        Assert.Equal("1", Site.Rows("SELECT COUNT(*) FROM Table_03 WHERE Emp_id = 52 AND Remarks = 'Clinic' AND Time_out > 0"))
    End Sub

    <Fact>
    Public Sub AnEmployeeSignedInSavesAPermissionInTransList()
        Employee(58, "581")
        ' Lets employee 58 sign in with its own password.
        Site.Exec("UPDATE Employees SET AllowLogin = 1, Password = 'pw58' WHERE Emp_id = 58")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (58, 20260323, 1, 500, 960, 1, 1, 1)")
        Site.Admin()
        Dim e As New Browser(Site)
        ' The employee signs in with its id as the user name and ch_EmpLog checked, in a browser
        ' separate from the admin's.
        e.Submit(e.Open("FormLogin.aspx"), "btnSinIn", "txtUserName", "58", "txtUserPassword", "pw58", "ch_EmpLog", "on")
        Dim page As Page = OnDate(e, "Main/Operations/Trans_List.aspx", "23/03/2026")
        page = e.Submit(e.Submit(e.PostBack(page, "gvTransList", "Select$0"), "btnAddPermission"), "mniAddStartofdayPermission1")
        e.Submit(page, "btnAddPermn", "txtRemPerm", "Traffic")
        ' A permission entered by the employee is stored as accepted, with User_id 0, Added_Emp_ID
        ' as the employee itself and Managed_Emp_ID 0.
        Assert.Equal("Traffic True 0 58 0", Site.Rows("SELECT Remarks, Is_Accepted, User_id, CAST(Added_Emp_ID AS INT), CAST(Managed_Emp_ID AS INT) FROM Table_03 WHERE Emp_id = 58"))
    End Sub

    <Fact>
    Public Sub ACTransListShowsATypedDateAndTheEditedPunchTime()
        Employee(53, "531")
        ' A single raw punch at 482, shown as 08:02.
        Site.Exec("INSERT INTO Emp_ACTrans (Emp_id, Trans_date, Trans_id, TransTime, Check_in) VALUES (53, 20260316, 1, 482, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/ACTrans_List.aspx", "16/03/2026")
        Assert.Matches("(?s)Employee 53.*08:02", page.Html)
        Dim edit As Page = u.PostBack(page, "gvTransList", "Edit$0")
        ' The typed 07:45 is stored as 7*60+45 = 465.
        Dim saved As Page = u.PostBack(edit, "gvTransList$ctl02$ctl00", "", Box(edit, "Txtime_IN_"), "07:45")
        Assert.Equal("465", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 53"))
        Assert.Matches("(?s)Employee 53.*07:45", saved.Html)
        ' btn_Next steps the typed 16 March on by one day.
        Assert.Equal("17/03/2026", u.Submit(saved, "btn_Next").Value("txtDate"))
    End Sub

    <Fact>
    Public Sub EmpDurationsShowsATypedDate()
        Employee(54, "541")
        ' A Total_duty of 475 minutes shows as 07:55.
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over) VALUES (54, 20260323, 475, 5, 0)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/SetupForms/Emp_Durations.aspx", "23/03/2026")
        Assert.Matches("(?s)Employee 54.*07:55", page.Html)
        ' btn_Prev steps back one day from the typed date.
        Assert.Equal("22/03/2026", u.Submit(page, "btn_Prev").Value("txtDate"))
    End Sub

    <Fact>
    Public Sub ReadingABioStarFileStoresItsPunches()
        Employee(55, "551")
        ' Clock type 8 lines give the badge, a field, yyyymmdd and hhmm. 0805 and 1610 become 485
        ' and 970.
        Dim read As Page = ReadFile("8", "551 1 20260330 0805" & vbCrLf & "551 1 20260330 1610" & vbCrLf)
        Assert.Contains("alert('Process complete ')", read.Html)
        Assert.Equal("485|970", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 55 ORDER BY TransTime"))
    End Sub

    <Fact>
    Public Sub FingerprintsAndPasswordsFetchedFromAnAmanoClockAreWrittenIntoItsEmployeeFile()
        Employee(57, "571")
        ' A serial clock of the same type, listed first; the buttons work on the clock chosen.
        Site.Exec("INSERT INTO Clocks (Clock_ID, Terminal_ID, Clock_Name, Clock_Type, Connection_Type, Settings, Autopoll) VALUES (70, 1, 'Amano serial', 7, 0, @p0, 0)", "COM=1" & vbCrLf & " Baude=9600" & vbCrLf)
        Site.Exec("INSERT INTO Clocks (Clock_ID, Terminal_ID, Clock_Name, Clock_Type, Connection_Type, Settings, Autopoll) VALUES (71, 1, 'Amano', 7, 2, @p0, 0)",
                  "IP Address =127.0.0.1" & vbCrLf & " TCP Port =4000" & vbCrLf & " User name=" & vbCrLf & " Password = " & vbCrLf)
        ' The clock stand-in's folder (web.config's W4commsv.Device) holds its list of fingerprints (af) and passwords (um),
        ' and finger 3 of employee 57.
        Dim data As String = Path.Combine(Site.Root, "ObneDex", "src", "Files", "Clock-Data")
        Dim device As String = Path.Combine(data, "W4commsv", "updata")
        File.WriteAllText(Path.Combine(device, "wdgl.wds"), "57.0000,1,af,3" & vbCrLf & "57.0000,1,um,4321" & vbCrLf)
        File.WriteAllText(Path.Combine(device, "57.0000_3.s10"), "finger")
        Try
            Dim u As Browser = Site.Admin()
            ' Choosing type 7 posts back to fill the clock list. Both buttons name clock 71, so
            ' the serial clock 70, listed first, is not used.
            Dim page As Page = u.Submit(u.PostBack(u.Open("Main/Operations/GenTransRead.aspx"), "ddlClockType", "", "ddlClockType", "7"), "btnDwnloadAmano", "ddlClockid", "71")
            u.Submit(page, "btnGetFingersFromAmano", "ddlClockid", "71")
            ' Employee 57's line in wdda.wts carries the English name and the fetched password
            ' 4321.
            Assert.Contains("57.0000,57.0000,Employee 57,4321,0,1980-10-31,0,AAA57.0000,0001000000,0", File.ReadAllLines(Path.Combine(data, "wdda.wts")))
            ' A clock that answers with an error stops the download with a message.
            Directory.Move(Path.Combine(data, "W4commsv"), Path.Combine(data, "W4commsv.off"))
            Try
                Assert.Contains("alert('Could not connect to the clock.')", u.Submit(page, "btnDwnloadAmano", "ddlClockid", "71").Html)
            Finally
                Directory.Move(Path.Combine(data, "W4commsv.off"), Path.Combine(data, "W4commsv"))
            End Try
        Finally
            ' Removes every file the test wrote or the fetch produced, in both folders.
            ' File.Delete ignores a missing file, so the list can name files a failing run never
            ' made.
            For Each f As String In {Path.Combine(device, "wdgl.wds"), Path.Combine(device, "57.0000_3.s10"), Path.Combine(data, "wdgl.wds"), Path.Combine(data, "wdgl.Txt"), Path.Combine(data, "57.0000_3.s10"), Path.Combine(data, "wdda.wts")}
                File.Delete(f)
            Next
            If Directory.Exists(Path.Combine(data, "W4commsv", "dwdata")) Then Directory.Delete(Path.Combine(data, "W4commsv", "dwdata"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ReadingPunchesTypedInAndOutLogsThemForTheEmployeeAndCountsDays()
        Employee(56, "561")
        ' The last line is the export with spaces, badge first.
        Dim read As Page = ReadFile("6", "20260406,561,0800,1,0," & vbCrLf & "20260406,561,1600,1,1," & vbCrLf & "20260407,561,0805,1,0," & vbCrLf & "561 20260408 0830 1 0" & vbCrLf)
        Assert.Equal("20260406 480|20260406 960|20260407 485|20260408 510", Site.Rows("SELECT Trans_date, TransTime FROM Emp_ACTrans WHERE Emp_id = 56 ORDER BY Trans_date, TransTime"))
        ' Punches on 6, 7 and 8 April count as 3 days.
        Assert.Equal("3", read.Text("cDayCount"))
    End Sub

    <Fact>
    Public Sub ANightShiftsCheckOutAfterMidnightClosesTheDayBefore()
        ' A night shift starting at 1320 (22:00) and ending at 360 (06:00), so its end is earlier
        ' in the day than its start.
        Schedule(3, "ليلي", "Night shift", "1260, 1320, 1380, 300, 360, 480")
        Employee(59, "591")
        Site.Exec("UPDATE Employees SET Dur_id = 3 WHERE Emp_id = 59")
        ReadFile("6", "20260413,591,2200,1,0," & vbCrLf & "20260414,591,0600,1,1," & vbCrLf)
        ' The 06:00 punch on 14 April closes the 13 April record, which is marked OverLap.
        Assert.Equal("20260413 1320 360 True", Site.Rows("SELECT Trans_date, Time_in, Time_out, OverLap FROM Emp_Trans WHERE Emp_id = 59"))
    End Sub

    <Fact>
    Public Sub ReadingAnAmanoMultimediaFileTakesOnlyItsPunchRecords()
        Employee(60, "601")
        UnderTheUnregisteredLimit()
        Dim u As Browser = Site.Admin()
        ' Fixed-width lines holding yyyymmdd, hhmm and the badge. Only the line beginning 31, at
        ' 0815, is stored, as 495, and counted as processed.
        Dim file As String = "4120260420090000010000000601XYZ" & vbCrLf & "3120260420081500010000000601XYZ" & vbCrLf & "5520260420170000010000000601XYZ" & vbCrLf
        Dim read As Page = u.Upload(u.Open("Main/Operations/GenTransRead.aspx"), "btnRead", "FileUploader", "amano.txt", file, "ddlClockType", "7", "cbReadFromFile", "on", "cbIsmultimediafile", "on")
        Assert.Equal("495", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 60"))
        Assert.Equal("1", read.Text("cProcesedTrans"))
    End Sub

    <Fact>
    Public Sub PunchesReadOutOfOrderArePairedAgainWithTheCheckOutsPhotoAndNotMarkedEdited()
        Employee(61, "611")
        ' Type 7 lines give the badge, the date and time, four fields and a photo name. They are
        ' read in the order 08:00, 16:00, 12:00.
        ReadFile("7", "611,2026-04-21 08:00,0,0,0,0,in.jpg" & vbCrLf & "611,2026-04-21 16:00,0,0,0,0,late.jpg" & vbCrLf & "611,2026-04-21 12:00,0,0,0,0,out.jpg" & vbCrLf)
        ' After sorting, 08:00 pairs with 12:00 and keeps both photos, and 16:00 opens a second
        ' record with late.jpg. The double spaces in the expected text are its empty Time_out and
        ' Photo_out.
        Assert.Equal("480 720 in.jpg out.jpg False|960  late.jpg  False", Site.Rows("SELECT Time_in, Time_out, Photo_in, Photo_out, ManualEdit FROM Emp_Trans WHERE Emp_id = 61 ORDER BY Trans_id"))
    End Sub

    <Fact>
    Public Sub WithBeginAndEndWindowsEachPeriodsPunchesGoToItsOwnRecordAndOneOutsideIsOnlyLogged()
        ' Period 1 has its in window from 420 to 540 and its out window from 660 to 750. Period 2
        ' has its in window from 765 to 840 and its out window from 960 to 1080.
        Schedule(4, "مقسم", "Split shift", "420, 480, 540, 660, 720, 750", "765, 780, 840, 960, 1020, 1080")
        Employee(62, "621")
        Site.Exec("UPDATE Employees SET Dur_id = 4 WHERE Emp_id = 62")
        Dim u As Browser = Site.Admin()
        ' The option is turned on through the options page; the Finally turns it off again so
        ' other tests read without it.
        u.Submit(u.PostBack(u.Open("Main/SetupForms/RecordOptions_Edit.aspx"), "Menu1", "2"), "btnOk", "cbUseBeginEndShifts", "on")
        Try
            ReadFile("7", String.Join(vbCrLf, Array.ConvertAll({"08:05", "10:00", "12:00", "13:00", "17:00"}, Function(t) "621,2026-04-22 " & t & ",0,0,0,0,")))
        Finally
            Site.Exec("UPDATE Settings SET Setting_value = 'False' WHERE Setting_name = 'UseBeginEndShifts'")
        End Try
        ' 485 falls in period 1's in window and 720 in its out window, while 780 and 1020 go to
        ' period 2. 600 lies between 540 and 660, inside no window, so it is only logged.
        Assert.Equal("1 485 720|2 780 1020", Site.Rows("SELECT Trans_id, Time_in, Time_out FROM Emp_Trans WHERE Emp_id = 62 ORDER BY Trans_id"))
        Assert.Equal("485|600|720|780|1020", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 62 ORDER BY TransTime"))
    End Sub

    <Fact>
    Public Sub AccessControlSetsTheChosenClockAndReadsAllTenUnlockGroups()
        ' Two type 6 clocks that differ only in name and port.
        For Each c As String() In {New String() {"21", "Front door", "4381"}, New String() {"22", "Back door", "4382"}}
            Site.Exec("INSERT INTO Clocks (Clock_ID, Terminal_ID, Clock_Name, Clock_Type, Connection_Type, Settings) VALUES (@p0, '1', @p1, 6, 2, @p2)", c(0), c(1), "IP=127.0.0.1" & vbCrLf & "Port=" & c(2) & vbCrLf & "User=" & vbCrLf & "Password=")
        Next
        Dim u As Browser = Site.Admin()
        Dim page As Page = u.PostBack(u.Open("Main/Operations/Access_Control.aspx"), "cmbType", "", "cmbType", "6")
        ' Clock 22 is chosen before zone 4 is set, so the setting goes to it alone.
        page = u.PostBack(u.Submit(page, "btnOk", "CmbClocks", "22"), "Menu1", "1")
        page = u.Submit(page, "cmdTzInfo", "txtTzIndex", "4", "txt7", "0700", "txt77", "1500")
        ' Field names alternate with values, so group n gets the value n for all ten groups.
        Dim groups As String() = {"txtGrp1", "1", "txtGrp2", "2", "txtGrp3", "3", "txtGrp4", "4", "txtGrp5", "5", "txtGrp6", "6", "txtGrp7", "7", "txtGrp8", "8", "txtGrp9", "9", "txtGrp10", "10"}
        Dim unlock As Page = u.Submit(u.Submit(page, "cmdSetUnlockGroups", groups), "cmdGetUnlockGrp")
        Assert.Contains("Groups 10 - 10", unlock.Html)
        Assert.Contains("0700-1500", u.Submit(unlock, "cmdTzInfo0", "txtTzIndex", "4").Html)
        ' Switching to clock 21 and reading zone 4 must not show the range set on clock 22.
        Dim front As Page = u.Submit(u.Submit(unlock, "btnOk", "CmbClocks", "21"), "cmdTzInfo0", "txtTzIndex", "4")
        Assert.DoesNotContain("0700-1500", front.Html)
    End Sub

    ''' <summary>
    ''' A schedule of seven equal days. Each period gives BeginIn, nStart, EndIn, BeginOut, nEnd and EndOut.
    ''' </summary>
    Private Sub Schedule(durId As Integer, nameA As String, nameE As String, ParamArray periods As String())
        ' Adds six numbered column names per period; for example, two periods give BeginIn_1 to
        ' EndOut_1 and then BeginIn_2 to EndOut_2.
        Dim columns As String = ""
        For p As Integer = 1 To periods.Length
            columns &= String.Format(", BeginIn_{0}, nStart_{0}, EndIn_{0}, BeginOut_{0}, nEnd_{0}, EndOut_{0}", p)
        Next
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Total_duty, Shift_Type) VALUES (@p0, @p1, @p2, 480, 1)", durId, nameA, nameE)
        For d As Integer = 1 To 7
            ' The periods are pasted into the SQL as literal text joined by commas, so each string
            ' must hold six numbers in column order.
            Site.Exec("INSERT INTO Times_b (Dur_id, Day_id, Total_duty" & columns & ") VALUES (@p0, @p1, 480, " & String.Join(", ", periods) & ")", durId, d)
        Next
    End Sub

    ''' <summary>The page with a date typed into its date box.</summary>
    Private Shared Function OnDate(u As Browser, url As String, day As String) As Page
        ' Posts back from the date box itself with the new value.
        Return u.PostBack(u.Open(url), "txtDate", "", "txtDate", day)
    End Function

    Private Function ReadFile(clockType As String, content As String) As Page
        UnderTheUnregisteredLimit()
        Dim u As Browser = Site.Admin()
        ' The caller picks the clock type, and the content is uploaded as punches.txt and read
        ' from the file.
        Return u.Upload(u.Open("Main/Operations/GenTransRead.aspx"), "btnRead", "FileUploader", "punches.txt", content, "ddlClockType", clockType, "cbReadFromFile", "on")
    End Function

    ''' <summary>
    ''' An unregistered copy reads punches only while Emp_Trans holds at most RegRecordCount (20) rows, so the
    ''' rows the other tests left go first.
    ''' </summary>
    Private Sub UnderTheUnregisteredLimit()
        ' Deletes every Emp_Trans row, including those from other tests, so no test that calls
        ' this can rely on earlier rows.
        Site.Exec("DELETE FROM Emp_Trans")
    End Sub

End Class
