Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>ObneDex over HTTP: setup wizard, login, registration, home menu, language switch.</summary>
Public Class WebTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One Site instance, created by xUnit through IClassFixture, serves every test in this class,
    ''' so the database and ini file it holds carry over from test to test.
    ''' </summary>
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub SetupLoginOpensTheWizard()
        ' A fresh site sends the setup login to the database wizard, whose database name box is
        ' prefilled with "Intime".
        Assert.EndsWith("/Main/SetupForms/SetupDatabase.aspx", Site.SetupLogin.Url.AbsolutePath)
        Assert.Contains("Wizard1$txtServer", Site.SetupLogin.Html)
        Assert.Equal("Intime", Site.SetupLogin.Value("Wizard1$txtDBName"))
    End Sub

    <Fact>
    Public Sub WizardCreatesTheDatabaseRunsTheScriptAndAddsTheAdmin()
        Assert.Contains("Database Created Successfully.", Site.WizardStep1.Html)
        Assert.Contains("alert('SQL Script Execute Successfully..')", Site.WizardStep1.Html)
        Assert.Contains("Wizard1$txtUserName", Site.WizardStep1.Html)
        Assert.EndsWith("/Default.aspx", Site.WizardFinish.Url.AbsolutePath)
        ' In each expected string, rows are joined by "|" and columns by a space, so the admin row
        ' reads "1 admin" under parent 0.
        Assert.Equal("0 Administrators الإدارة|1 admin", Site.Rows("SELECT Parent_id, User_name FROM secUsers ORDER BY User_id"))
        Assert.Equal("1 Fixed shift|2 Open shift", Site.Rows("SELECT Item_id, Name_e FROM Lists WHERE List_id = 7 ORDER BY Item_id"))
        Assert.Equal("9", Site.Rows("SELECT COUNT(*) FROM Clock_Types"))
    End Sub

    <Fact>
    Public Sub AdminLogsInAndTheUnregisteredCopyIsSentToRegistration()
        Dim page As Page = New Browser(Site).LogIn("admin", "123")
        ' The correct password lands on App_Reg instead of Default.aspx because this copy has no
        ' registration yet.
        Assert.EndsWith("/Main/SecForm/App_Reg.aspx", page.Url.AbsolutePath)
        ' F1 must start with four uppercase hex digits and a dash, for example "1A2B-".
        Assert.Matches("^[0-9A-F]{4}-", page.Text("F1"))
    End Sub

    <Fact>
    Public Sub RegistrationRefusesATypedKey()
        Dim b As New Browser(Site)
        Dim reg As Page = b.LogIn("admin", "123")
        ' Each name is followed by its value; an invented key in F3 is rejected and the browser
        ' stays on App_Reg.
        Dim page As Page = b.Submit(reg, "btnOk", "F2", "Owner", "F3", "1234-5678-9ABC")
        Assert.EndsWith("/Main/SecForm/App_Reg.aspx", page.Url.AbsolutePath)
        ' The leading space is part of the label text as the page renders it.
        Assert.Equal(" Error register", page.Text("Label22"))
    End Sub

    <Fact>
    Public Sub AWrongPasswordShowsTheErrorMessage()
        Dim page As Page = New Browser(Site).LogIn("admin", "wrong")
        Assert.EndsWith("/FormLogin.aspx", page.Url.AbsolutePath)
        Assert.Contains("alert('User name or password incorrect')", page.Html)
    End Sub

    <Fact>
    Public Sub TheHomePageMenuLinksThePages()
        Dim home As Page = Site.Admin().Open("Default.aspx")
        Assert.Equal("User Name : admin", home.Text("Master1_LblUserName"))
        Dim links As New HashSet(Of String)
        ' Only quoted hrefs ending in .aspx that contain no "#" or ":" match, which skips anchors
        ' and absolute URLs; each is resolved against the page URL, and the set removes
        ' duplicates.
        For Each m As Match In Regex.Matches(home.Html, "href=""([^""#:]*\.aspx)""")
            links.Add(New Uri(home.Url, m.Groups(1).Value).AbsolutePath)
        Next
        ' Adding or removing a menu page changes this count of distinct paths.
        Assert.Equal(66, links.Count)
        For Each url As String In {"/Default.aspx", "/FormLogin.aspx", "/Main/SecForm/App_Reg.aspx", "/Main/SetupForms/SetupDatabase.aspx",
                                   "/Main/SetupForms/DurationGroups.aspx", "/Main/SetupForms/Schedules.aspx", "/Main/SetupForms/Dur_Emp_List.aspx",
                                   "/Main/Operations/Permissions_List.aspx"}
            Assert.Contains(url, links)
        Next
    End Sub

    <Fact>
    Public Sub TheLanguageSwitchChangesThePageLanguage()
        ' The choice is kept in the ini for the user, whom the other tests share.
        Dim ini As Byte() = File.ReadAllBytes(Site.IniPath)
        ' Finally puts the saved ini bytes back even when an assertion fails.
        Try
            Dim b As Browser = Site.Admin()
            Dim arabic As Page = b.PostBack(b.Open("Default.aspx"), "Master1$LanguageArabic", "")
            ' This posts from the Arabic page, so the English label shows that the switch works in
            ' both directions.
            Dim english As Page = b.PostBack(arabic, "Master1$LanguageEnglish", "")
            Assert.EndsWith("/Default.aspx", arabic.Url.AbsolutePath)
            Assert.Equal("المستخدم : admin", arabic.Text("Master1_LblUserName"))
            Assert.Equal("User Name : admin", english.Text("Master1_LblUserName"))
        Finally
            File.WriteAllBytes(Site.IniPath, ini)
        End Try
    End Sub
End Class
