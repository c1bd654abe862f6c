Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' The web application as its users start it (ObneDex/start.sh, on free ports with an empty database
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
        IniPath = Path.Combine(Root, "ObneDex", "src", "DBScript", "ObneDex.ini")
        IniBytes = File.ReadAllBytes(IniPath)
        Dim start As New ProcessStartInfo("bash", """" & Path.Combine(Root, "ObneDex", "start.sh") & """") With {.UseShellExecute = False}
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
            WizardStep1 = b.Submit(SetupLogin, "StartNextButton", "Wizard1$txtServer", SqlServer, "Wizard1$txtDBName", "Intime",
                                   "Wizard1$ddlAuthenticationMode", "0", "Wizard1$txtUserID", "sa", "Wizard1$txtPassword", "Standin.1")
            WizardFinish = b.Submit(WizardStep1, "FinishButton")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>A browser session of the wizard's admin, logged in.</summary>
    Public Function Admin() As Browser
        Dim b As New Browser(Me)
        b.LogIn("admin", "123")
        Return b
    End Function

    ''' <summary>Runs a statement on the site's database, its values as @p0, @p1, ...</summary>
    Public Sub Exec(sql As String, ParamArray values As Object())
        Using conn As New SqlConnection(DbConnection), cmd As SqlCommand = Command(sql, conn, values)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The rows of a query (its values as @p0, @p1, ...), fields joined by spaces and rows by |.</summary>
    Public Function Rows(sql As String, ParamArray values As Object()) As String
        Dim result As New List(Of String)
        Using conn As New SqlConnection(DbConnection), cmd As SqlCommand = Command(sql, conn, values)
            conn.Open()
            Using r As SqlDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim fields(r.FieldCount - 1) As String
                    For i As Integer = 0 To r.FieldCount - 1
                        fields(i) = Convert.ToString(r(i), Globalization.CultureInfo.InvariantCulture)
                    Next
                    result.Add(String.Join(" ", fields))
                End While
            End Using
        End Using
        Return String.Join("|", result)
    End Function

    Private Shared Function Command(sql As String, conn As SqlConnection, values As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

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
        While Not File.Exists(Path.Combine(d, "ObneDex", "start.sh"))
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

    ''' <summary>The value of the option of the list that shows text.</summary>
    Public Function OptionValue(list As String, text As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Options(list), "<option[^>]*value=""([^""]*)""[^>]*>" & Regex.Escape(text) & "<").Groups(1).Value)
    End Function

    ''' <summary>The text of the list's selected option.</summary>
    Public Function Selected(list As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Options(list), "<option[^>]*selected[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Function Options(list As String) As String
        Return Regex.Match(Html, "<select[^>]*name=""" & Regex.Escape(list) & """.*?</select>", RegexOptions.Singleline).Value
    End Function

    Friend Shared Function Attr(tag As String, name As String) As String
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class

''' <summary>
''' One browser session (its own cookies): opens pages and posts their forms back as a button, a link, a grid
''' command or an auto-postback control does, optionally with a file.
''' </summary>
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
        Return Submit(Open("FormLogin.aspx"), "btnSinIn", "txtUserName", user, "txtUserPassword", password)
    End Function

    ''' <summary>Posts the form as the submit button whose name ends with button does, with fields (name, value, ...) changed.</summary>
    Public Function Submit(page As Page, button As String, ParamArray fields As String()) As Page
        Return Post(page, Form(page, fields, SubmitButton(page, button)), Nothing)
    End Function

    ''' <summary>Posts the form back as __doPostBack(target, argument) does: a link, a grid command, an auto-postback control.</summary>
    Public Function PostBack(page As Page, target As String, argument As String, ParamArray fields As String()) As Page
        Return Post(page, Form(page, fields, "__EVENTTARGET", target, "__EVENTARGUMENT", argument), Nothing)
    End Function

    ''' <summary>Posts the form as button does, with a file chosen in the file box fileBox.</summary>
    Public Function Upload(page As Page, button As String, fileBox As String, fileName As String, content As String, ParamArray fields As String()) As Page
        Dim body As New MultipartFormDataContent()
        For Each f As KeyValuePair(Of String, String) In Form(page, fields, SubmitButton(page, button))
            body.Add(New StringContent(f.Value), f.Key)
        Next
        body.Add(New ByteArrayContent(Text.Encoding.ASCII.GetBytes(content)), fileBox, fileName)
        Return Post(page, Nothing, body)
    End Function

    ''' <summary>What a browser sends for the form (hidden and text inputs, checked boxes, selected options), then the changes.</summary>
    Private Shared Function Form(page As Page, fields As String(), ParamArray more As String()) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*>")
            Dim type As String = Page.Attr(m.Value, "type")
            If type = "submit" OrElse type = "image" OrElse type = "file" OrElse m.Value.Contains("disabled") OrElse ((type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked")) Then Continue For
            If Page.Attr(m.Value, "name") <> "" Then values(Page.Attr(m.Value, "name")) = If(type = "checkbox", "on", WebUtility.HtmlDecode(Page.Attr(m.Value, "value")))
        Next
        For Each m As Match In Regex.Matches(page.Html, "<select[^>]*>.*?</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(m.Value, "<option[^>]*selected[^>]*>")
            If selected.Success Then values(Page.Attr(m.Value, "name")) = WebUtility.HtmlDecode(Page.Attr(selected.Value, "value"))
        Next
        For Each list As String() In {fields, more}
            For i As Integer = 0 To list.Length - 2 Step 2
                values(list(i)) = list(i + 1)
            Next
        Next
        Return values
    End Function

    ''' <summary>The name and value the submit button whose name ends with button sends.</summary>
    Private Shared Function SubmitButton(page As Page, button As String) As String()
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*type=""submit""[^>]*>")
            If Page.Attr(m.Value, "name").EndsWith(button) Then Return {Page.Attr(m.Value, "name"), WebUtility.HtmlDecode(Page.Attr(m.Value, "value"))}
        Next
        Throw New ArgumentException("no button " & button & " on " & page.Url.ToString())
    End Function

    Private Function Post(page As Page, form As Dictionary(Of String, String), body As HttpContent) As Page
        Dim action As String = WebUtility.HtmlDecode(Page.Attr(Regex.Match(page.Html, "<form[^>]*>").Value, "action"))
        Return Read(Client.PostAsync(New Uri(page.Url, action), If(body, New FormUrlEncodedContent(form))).Result)
    End Function

    Private Function Read(response As HttpResponseMessage) As Page
        Dim html As String = response.Content.ReadAsStringAsync().Result
        ' Mono's host now and then fails a plain GET (often the one that follows a redirect) with a
        ' ThreadAbort left over from an earlier Response.Redirect on its thread: a browser's reload.
        If response.RequestMessage.Method = HttpMethod.Get AndAlso html.Contains("Unable to reset abort") Then
            response = Client.GetAsync(response.RequestMessage.RequestUri).Result
            html = response.Content.ReadAsStringAsync().Result
        End If
        Dim page As New Page With {.Url = response.RequestMessage.RequestUri, .Html = html}
        ' The error page's exception, not only its status, tells what broke.
        If Not response.IsSuccessStatusCode Then Throw New HttpRequestException(CInt(response.StatusCode) & " " & page.Url.AbsolutePath & ": " &
            WebUtility.HtmlDecode(Regex.Match(html, "<!--\s*(.{1,1500})", RegexOptions.Singleline).Groups(1).Value))
        Return page
    End Function
End Class
