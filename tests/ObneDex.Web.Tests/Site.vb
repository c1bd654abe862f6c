Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' The web application as its users start it (002_ObneDex/start.sh, on free ports with an empty database
''' folder), set up once through the setup wizard as a user does it. The ini file the site writes to is put
''' back as it was when the site stops.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly SqlPort As Integer = FreePort()
    Public ReadOnly Property SqlServer As String
        Get
            Return "127.0.0.1," & SqlPort
        End Get
    End Property
    Public ReadOnly Property DbConnection As String
        Get
            Return "Data Source=" & SqlServer & ";Initial Catalog=Intime;User ID=sa;Password=Standin.1"
        End Get
    End Property

    ''' <summary>The wizard's pages: after the setup login, after its first step, after Finish.</summary>
    Public SetupLogin, WizardStep1, WizardFinish As Page

    Private ReadOnly Data As String = Path.Combine(Path.GetTempPath(), "obnedex-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly IniPath As String
    Private ReadOnly IniBytes As Byte()
    Private ReadOnly Server As Process

    Public Sub New()
        IniPath = Path.Combine(Root, "002_ObneDex", "src", "DBScript", "ObneDex.ini")
        IniBytes = File.ReadAllBytes(IniPath)
        Dim start As New ProcessStartInfo("bash", """" & Path.Combine(Root, "002_ObneDex", "start.sh") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("PORT") = Port.ToString()
        start.EnvironmentVariables("SQL_PORT") = SqlPort.ToString()
        start.EnvironmentVariables("DATA") = Data
        Server = Process.Start(start)
        Try
            Dim b As New Browser(Me)
            Dim deadline As Date = Date.Now.AddMinutes(3)
            Do
                Try
                    Using sql As New TcpClient()
                        sql.Connect(IPAddress.Loopback, SqlPort)
                    End Using
                    If b.Open("FormLogin.aspx").Html.Contains("txtUserName") Then Exit Do
                Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is HttpRequestException OrElse TypeOf ex Is AggregateException
                End Try
                If Date.Now > deadline OrElse Server.HasExited Then Throw New Exception("the site did not start")
                Thread.Sleep(1000)
            Loop
            SetupLogin = b.LogIn("setup", "admin")
            WizardStep1 = b.Submit(SetupLogin, "StartNextButton", New Dictionary(Of String, String) From {
                {"Wizard1$txtServer", SqlServer}, {"Wizard1$txtDBName", "Intime"},
                {"Wizard1$ddlAuthenticationMode", "0"}, {"Wizard1$txtUserID", "sa"}, {"Wizard1$txtPassword", "Standin.1"}})
            WizardFinish = b.Submit(WizardStep1, "FinishButton", Nothing)
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not Server.HasExited Then
                Process.Start("kill", "-TERM " & Server.Id).WaitForExit()
                Server.WaitForExit(30000)
            End If
        Finally
            File.WriteAllBytes(IniPath, IniBytes)
            If Directory.Exists(Data) Then Directory.Delete(Data, True)
        End Try
    End Sub

    Private Shared Function FindRoot() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(d, "002_ObneDex", "start.sh"))
            d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return d
    End Function

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function
End Class

''' <summary>A page as served: where the browser ended up after redirects, and its HTML.</summary>
Public Class Page
    Public Url As Uri
    Public Html As String

    ''' <summary>The text of the element with this id (a Label renders as a span).</summary>
    Public Function Text(id As String) As String
        Dim m As Match = Regex.Match(Html, "<span[^>]*id=""" & Regex.Escape(id) & """[^>]*>(.*?)</span>", RegexOptions.Singleline)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The value of the input with this name.</summary>
    Public Function Value(name As String) As String
        Return WebUtility.HtmlDecode(Attr(Regex.Match(Html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value, "value"))
    End Function

    Friend Shared Function Attr(tag As String, name As String) As String
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class

''' <summary>One browser session (its own cookies) that fills in and posts the pages' forms.</summary>
Public Class Browser
    Private ReadOnly Client As HttpClient
    Private ReadOnly Base As Uri

    Public Sub New(site As Site)
        Base = New Uri("http://127.0.0.1:" & site.Port & "/")
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = True}) With {.Timeout = TimeSpan.FromMinutes(2)}
    End Sub

    Public Function Open(url As String) As Page
        Return Read(Client.GetAsync(New Uri(Base, url)).Result)
    End Function

    Public Function LogIn(user As String, password As String) As Page
        Return Submit(Open("FormLogin.aspx"), "btnSinIn", New Dictionary(Of String, String) From {{"txtUserName", user}, {"txtUserPassword", password}})
    End Function

    ''' <summary>Posts the page's form as the button whose name ends with button does, with fields changed.</summary>
    Public Function Submit(page As Page, button As String, fields As Dictionary(Of String, String)) As Page
        Dim form As Dictionary(Of String, String) = Inputs(page)
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*type=""submit""[^>]*>")
            Dim name As String = Page.Attr(m.Value, "name")
            If name.EndsWith(button) Then form(name) = Page.Attr(m.Value, "value")
        Next
        Return Post(page, form, fields)
    End Function

    ''' <summary>Posts the page back as a click on the link button whose name ends with button does.</summary>
    Public Function Click(page As Page, button As String) As Page
        Dim target As Match = Regex.Match(page.Html, "__doPostBack\(&#39;([^&]*" & Regex.Escape(button) & ")&#39;")
        Dim form As Dictionary(Of String, String) = Inputs(page)
        form("__EVENTTARGET") = target.Groups(1).Value
        form("__EVENTARGUMENT") = ""
        Return Post(page, form, Nothing)
    End Function

    Private Function Post(page As Page, form As Dictionary(Of String, String), fields As Dictionary(Of String, String)) As Page
        If fields IsNot Nothing Then
            For Each f As KeyValuePair(Of String, String) In fields
                form(f.Key) = f.Value
            Next
        End If
        Dim action As String = WebUtility.HtmlDecode(Page.Attr(Regex.Match(page.Html, "<form[^>]*>").Value, "action"))
        Return Read(Client.PostAsync(New Uri(page.Url, action), New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>The values a browser sends for the form: hidden and text inputs, checked boxes, selected options.</summary>
    Private Shared Function Inputs(page As Page) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*>")
            Dim type As String = Page.Attr(m.Value, "type")
            If type = "submit" OrElse type = "image" OrElse ((type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked")) Then Continue For
            If Page.Attr(m.Value, "name") <> "" Then form(Page.Attr(m.Value, "name")) = WebUtility.HtmlDecode(Page.Attr(m.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(page.Html, "<select[^>]*>.*?</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(m.Value, "<option[^>]*selected[^>]*>")
            If selected.Success Then form(Page.Attr(m.Value, "name")) = WebUtility.HtmlDecode(Page.Attr(selected.Value, "value"))
        Next
        Return form
    End Function

    Private Function Read(response As HttpResponseMessage) As Page
        Dim page As New Page With {.Url = response.RequestMessage.RequestUri, .Html = response.Content.ReadAsStringAsync().Result}
        ' Mono's host now and then fails a plain GET (often the one that follows a redirect) with a
        ' ThreadAbort left over from an earlier Response.Redirect on its thread: a browser's reload.
        If response.RequestMessage.Method = HttpMethod.Get AndAlso page.Html.Contains("Unable to reset abort") Then
            Return Read2(Client.GetAsync(page.Url).Result)
        End If
        Return Read2(response, page)
    End Function

    Private Shared Function Read2(response As HttpResponseMessage, Optional page As Page = Nothing) As Page
        If page Is Nothing Then page = New Page With {.Url = response.RequestMessage.RequestUri, .Html = response.Content.ReadAsStringAsync().Result}
        ' The error page's exception, not only its status, tells what broke.
        If Not response.IsSuccessStatusCode Then Throw New HttpRequestException(CInt(response.StatusCode) & " " & page.Url.AbsolutePath & ": " &
            WebUtility.HtmlDecode(Regex.Match(page.Html, "<!--\s*(.{1,1500})", RegexOptions.Singleline).Groups(1).Value))
        Return page
    End Function
End Class
