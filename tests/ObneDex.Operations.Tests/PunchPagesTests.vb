Imports System.Text.RegularExpressions
Imports Xunit

' Each page class starts its own site, and the sites share the site root's ini file: one class at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The punch pages over HTTP (Trans_List, ACTrans_List, Emp_Durations, GenTransRead, Access_Control), for
''' the logged-in admin on the started site. Every test works on its own employees and dates.
''' </summary>
Public Class PunchPagesTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site
    Private Shared Seeded As Boolean

    Public Sub New(site As Site)
        Me.Site = site
        If Not Seeded Then site.Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e, Firm_Code) VALUES (1, 0, N'الرئيسي', 'Main', '1')")
        Seeded = True
    End Sub

    <Fact>
    Public Sub TransListShowsATypedDateMovesItsDayAndStepsOn()
        Employee(41, "411")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (41, 20260302, 1, 485, 960, 1, 1, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/Trans_List.aspx", "02/03/2026")
        Assert.Contains("Employee 41", page.Html)
        page = u.Submit(u.Submit(page, "btnChangeAll"), "Button1", "txtDateChangeAll", "03/03/2026")
        Assert.Equal("20260303", Site.Rows("SELECT Trans_date FROM Emp_Trans WHERE Emp_id = 41"))
        Assert.DoesNotContain("Employee 41", page.Html)
        page = u.Submit(page, "btn_Next")
        Assert.Equal("03/03/2026", page.Value("txtDate"))
        Assert.Contains("Employee 41", page.Html)
    End Sub

    <Fact>
    Public Sub TransListOpensAStartOfDayPermissionForTheSelectedEmployee()
        Employee(42, "421")
        Site.Exec("INSERT INTO Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out, Dur_id) VALUES (42, 20260309, 1, 500, 960, 1, 1, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/Trans_List.aspx", "09/03/2026")
        page = u.Submit(u.Submit(u.PostBack(page, "gvTransList", "Select$0"), "btnAddPermission"), "mniAddStartofdayPermission1")
        Assert.Equal("20260309", page.Value("txtdatePrem"))
    End Sub

    <Fact>
    Public Sub ACTransListShowsATypedDateAndTheEditedPunchTime()
        Employee(43, "431")
        Site.Exec("INSERT INTO Emp_ACTrans (Emp_id, Trans_date, Trans_id, TransTime, Check_in) VALUES (43, 20260316, 1, 482, 1)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/Operations/ACTrans_List.aspx", "16/03/2026")
        Assert.Matches("(?s)Employee 43.*08:02", page.Html)
        Dim edit As Page = u.PostBack(page, "gvTransList", "Edit$0")
        Dim saved As Page = u.PostBack(edit, "gvTransList$ctl02$ctl00", "", Box(edit, "Txtime_IN_"), "07:45")
        Assert.Equal("465", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 43"))
        Assert.Matches("(?s)Employee 43.*07:45", saved.Html)
        Assert.Equal("17/03/2026", u.Submit(saved, "btn_Next").Value("txtDate"))
    End Sub

    <Fact>
    Public Sub EmpDurationsShowsATypedDate()
        Employee(44, "441")
        Site.Exec("INSERT INTO Emp_days (Emp_id, nDate, Total_duty, Total_Late, Total_Over) VALUES (44, 20260323, 475, 5, 0)")
        Dim u As Browser = Site.Admin()
        Dim page As Page = OnDate(u, "Main/SetupForms/Emp_Durations.aspx", "23/03/2026")
        Assert.Matches("(?s)Employee 44.*07:55", page.Html)
        Assert.Equal("22/03/2026", u.Submit(page, "btn_Prev").Value("txtDate"))
    End Sub

    <Fact>
    Public Sub ReadingABioStarFileStoresItsPunches()
        Employee(45, "451")
        Dim read As Page = ReadFile("8", "451 1 20260330 0805" & vbCrLf & "451 1 20260330 1610" & vbCrLf)
        Assert.Contains("alert('Process complete ')", read.Html)
        Assert.Equal("485|970", Site.Rows("SELECT TransTime FROM Emp_ACTrans WHERE Emp_id = 45 ORDER BY TransTime"))
    End Sub

    <Fact>
    Public Sub ReadingPunchesTypedInAndOutLogsThemForTheEmployeeAndCountsDays()
        Employee(46, "461")
        Dim read As Page = ReadFile("6", "20260406,461,0800,1,0," & vbCrLf & "20260406,461,1600,1,1," & vbCrLf & "20260407,461,0805,1,0," & vbCrLf)
        Assert.Equal("20260406 480|20260406 960|20260407 485", Site.Rows("SELECT Trans_date, TransTime FROM Emp_ACTrans WHERE Emp_id = 46 ORDER BY Trans_date, TransTime"))
        Assert.Equal("2", read.Text("cDayCount"))
    End Sub

    <Fact>
    Public Sub AccessControlSetsTheChosenClockAndReadsAllTenUnlockGroups()
        For Each c As String() In {New String() {"21", "Front door", "4381"}, New String() {"22", "Back door", "4382"}}
            Site.Exec("INSERT INTO Clocks (Clock_ID, Terminal_ID, Clock_Name, Clock_Type, Connection_Type, Settings) VALUES (@p0, '1', @p1, 6, 2, @p2)", c(0), c(1), "IP=127.0.0.1" & vbCrLf & "Port=" & c(2) & vbCrLf & "User=" & vbCrLf & "Password=")
        Next
        Dim u As Browser = Site.Admin()
        Dim page As Page = u.PostBack(u.Open("Main/Operations/Access_Control.aspx"), "cmbType", "", "cmbType", "6")
        page = u.PostBack(u.Submit(page, "btnOk", "CmbClocks", "22"), "Menu1", "1")
        page = u.Submit(page, "cmdTzInfo", "txtTzIndex", "4", "txt7", "0700", "txt77", "1500")
        Dim groups As String() = {"txtGrp1", "1", "txtGrp2", "2", "txtGrp3", "3", "txtGrp4", "4", "txtGrp5", "5", "txtGrp6", "6", "txtGrp7", "7", "txtGrp8", "8", "txtGrp9", "9", "txtGrp10", "10"}
        Dim unlock As Page = u.Submit(u.Submit(page, "cmdSetUnlockGroups", groups), "cmdGetUnlockGrp")
        Assert.Contains("Groups 10 - 10", unlock.Html)
        Assert.Contains("0700-1500", u.Submit(unlock, "cmdTzInfo0", "txtTzIndex", "4").Html)
        Dim front As Page = u.Submit(u.Submit(unlock, "btnOk", "CmbClocks", "21"), "cmdTzInfo0", "txtTzIndex", "4")
        Assert.DoesNotContain("0700-1500", front.Html)
    End Sub

    ''' <summary>The page with a date typed into its date box.</summary>
    Private Shared Function OnDate(u As Browser, url As String, day As String) As Page
        Return u.PostBack(u.Open(url), "txtDate", "", "txtDate", day)
    End Function

    Private Function ReadFile(clockType As String, content As String) As Page
        Dim u As Browser = Site.Admin()
        Return u.Upload(u.Open("Main/Operations/GenTransRead.aspx"), "btnRead", "FileUploader", "punches.txt", content, "ddlClockType", clockType, "cbReadFromFile", "on")
    End Function

    Private Sub Employee(id As Integer, badge As String)
        Site.Exec("INSERT INTO Employees (Emp_id, Firm_id, Dur_id, Name_a, Name_e, Badge, Admin, YearPermissions) VALUES (@p0, 1, 1, @p1, @p2, @p3, 0, 5)", id, "موظف " & id, "Employee " & id, badge)
    End Sub

    ''' <summary>The name a grid's text box in its edit row is posted under.</summary>
    Private Shared Function Box(page As Page, id As String) As String
        Return Regex.Match(page.Html, "name=""([^""]*\$" & id & ")""").Groups(1).Value
    End Function
End Class
