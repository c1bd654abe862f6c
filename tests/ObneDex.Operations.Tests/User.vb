Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' The setup wizard's admin, logged in on the site in a browser session of its own: opens pages and posts
''' their forms back as a button, a link, a grid command or an auto-postback control does, optionally with a file.
''' </summary>
Public Class User
    Private ReadOnly Http As HttpClient
    Private ReadOnly Base As Uri

    Public Sub New(site As Site)
        Base = New Uri("http://127.0.0.1:" & site.Port & "/")
        Http = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.Timeout = TimeSpan.FromMinutes(2)}
        Click(Open("FormLogin.aspx"), "btnSinIn", "txtUserName", "admin", "txtUserPassword", "123")
    End Sub

    Public Function Open(url As String) As Page
        Return Read(Http.GetAsync(New Uri(Base, url)).Result)
    End Function

    ''' <summary>Posts the form as the submit button whose name ends with button does, with fields (name, value, ...) changed.</summary>
    Public Function Click(page As Page, button As String, ParamArray fields As String()) As Page
        Return Post(page, Form(page, fields, Submit(page, button)), Nothing)
    End Function

    ''' <summary>Posts the form back as __doPostBack(target, argument) does: a link, a grid command, an auto-postback control.</summary>
    Public Function PostBack(page As Page, target As String, argument As String, ParamArray fields As String()) As Page
        Return Post(page, Form(page, fields, "__EVENTTARGET", target, "__EVENTARGUMENT", argument), Nothing)
    End Function

    ''' <summary>Posts the form back as the link whose text holds text does.</summary>
    Public Function Follow(page As Page, text As String, ParamArray fields As String()) As Page
        Dim link As Match = Regex.Match(page.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;([^&]*)&#39;\)""[^>]*>[^<]*" & Regex.Escape(text))
        Return PostBack(page, link.Groups(1).Value, link.Groups(2).Value, fields)
    End Function

    ''' <summary>The value of the option of the list whose name ends with list that stands for the number n (money keys show as n.0000).</summary>
    Public Shared Function Choice(page As Page, list As String, n As Integer) As String
        Dim options As String = Regex.Match(page.Html, "<select[^>]*name=""[^""]*" & Regex.Escape(list) & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Match(options, "value=""(" & n & "(\.0+)?)""").Groups(1).Value
    End Function

    ''' <summary>Posts the form as button does, with a file chosen in the file box fileBox.</summary>
    Public Function Upload(page As Page, button As String, fileBox As String, fileName As String, content As String, ParamArray fields As String()) As Page
        Dim body As New MultipartFormDataContent()
        For Each f As KeyValuePair(Of String, String) In Form(page, fields, Submit(page, button))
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
    Private Shared Function Submit(page As Page, button As String) As String()
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*type=""submit""[^>]*>")
            If Page.Attr(m.Value, "name").EndsWith(button) Then Return {Page.Attr(m.Value, "name"), WebUtility.HtmlDecode(Page.Attr(m.Value, "value"))}
        Next
        Throw New ArgumentException("no button " & button & " on " & page.Url.ToString())
    End Function

    Private Function Post(page As Page, form As Dictionary(Of String, String), body As HttpContent) As Page
        Dim action As String = WebUtility.HtmlDecode(Page.Attr(Regex.Match(page.Html, "<form[^>]*>").Value, "action"))
        Return Read(Http.PostAsync(New Uri(page.Url, action), If(body, New FormUrlEncodedContent(form))).Result)
    End Function

    Private Shared Function Read(response As HttpResponseMessage) As Page
        Dim html As String = response.Content.ReadAsStringAsync().Result
        If Not response.IsSuccessStatusCode Then Throw New HttpRequestException(CInt(response.StatusCode) & " " & Regex.Match(Regex.Replace(WebUtility.HtmlDecode(html), "(<[^>]*>|\s)+", " "), "Application Exception.{0,600}").Value)
        Return New Page With {.Url = response.RequestMessage.RequestUri, .Html = html}
    End Function
End Class
