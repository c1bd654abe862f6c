Imports System.Linq
Imports System.Text.RegularExpressions
Imports Xunit

' The entry pages' Update of a selected row, whose date boxes then hold the stored yyyymmdd.
Partial Public Class OperationsTests

    ''' <summary>
    ''' Each case uses its own ids, 40+transType for the employee, 400+transType for the badge and
    ''' 900+transType for the row, so the three pages never share data. For example, EmpTraining
    ''' uses employee 41, badge 401 and row 901.
    ''' </summary>
    <Theory>
    <InlineData("EmpVacations.aspx", 0)>
    <InlineData("EmpTraining.aspx", 1)>
    <InlineData("Emp_BuzTrip.aspx", 2)>
    Public Sub UpdatingASelectedEntryKeepsItsIdAndDates(url As String, transType As Integer)
        Employee(40 + transType, CStr(400 + transType))
        ' The row is written directly with the dates 20260405 to 20260407 and 3 days. The
        ' assertion below can then show that an update changing only the description leaves those
        ' values as they were.
        Site.Exec("INSERT INTO Emp_Vac (Vac_ID, Emp_ID, Vac_Desc, nDate, EDate, Days, V_Days, Vac_Type, Trans_Type) VALUES (@p0, @p1, @p2, 20260405, 20260407, 3, '', 2, @p3)",
                  900 + transType, 40 + transType, "Before " & url, transType)
        Dim u As Browser = Site.Admin()
        Dim open As Page = u.Open("Main/Operations/" & url)
        ' The row is selected by its description text, not by a fixed index, because rows left by
        ' other tests may also be in the grid. Only txtDesc is overwritten before btnUpdate, so
        ' the date boxes post whatever the selection filled in.
        u.Submit(u.PostBack(open, "gvEmpVacs", SelectOf(open, "Before " & url)), "btnUpdate", "txtDesc", "After")
        Assert.Equal("20260405 20260407 3 After", Site.Rows("SELECT nDate, EDate, Days, Vac_Desc FROM Emp_Vac WHERE Vac_ID = @p0", 900 + transType))
    End Sub

    <Fact>
    Public Sub ASelectedPermissionShowsItsReasonAndKeepsItsDateWhenEdited()
        Employee(43, "431")
        Site.Exec("INSERT INTO Table_03 (Trans_id, Emp_id, Trans_date, Time_in, Time_out, Whole_Day, Remarks, Posted, Is_Accepted, User_id) VALUES (900, 43, 20260405, 600, 660, 0, 'Doctor', 0, 1, 0)")
        Dim u As Browser = Site.Admin()
        Dim open As Page = u.Open("Main/Operations/Permissions_List.aspx")
        Dim selected As Page = u.PostBack(open, "gvPermissions", SelectOf(open, "Doctor"))
        Assert.Equal("Doctor", selected.Value("txtRemarks"))
        ' The regex picks out the CAccepted input tag, and "checked" in it shows the stored
        ' Is_Accepted 1 came through the selection.
        Assert.Contains("checked", Regex.Match(selected.Html, "<input[^>]*name=""CAccepted""[^>]*>").Value)
        u.Submit(selected, "btn_Edit", "txtRemarks", "Dentist")
        ' Times are minutes from midnight, so 600 and 660 are 10:00 and 11:00. Editing only the
        ' reason must leave the date, the times and the acceptance untouched.
        Assert.Equal("20260405 600 660 Dentist True", Site.Rows("SELECT Trans_date, Time_in, Time_out, Remarks, Is_Accepted FROM Table_03 WHERE Trans_id = 900"))
    End Sub

    ''' <summary>The postback argument that selects the grid row showing text.</summary>
    Private Shared Function SelectOf(page As Page, text As String) As String
        ' Takes the first table row whose markup contains the text. First throws if no row
        ' matches, so a missing row fails the test here rather than at the assertion. The return
        ' is that row's Select$n argument, or empty if the row has no such link.
        Dim row As Match = Regex.Matches(page.Html, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().First(Function(r) r.Value.Contains(text))
        Return Regex.Match(row.Value, "Select\$\d+").Value
    End Function
End Class
