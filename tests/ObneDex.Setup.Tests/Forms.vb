Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The started site with one department, the root of the departments tree the pages open on.</summary>
Public Class SetupSite
    Inherits Site

    Public Sub New()
        Try
            Exec("INSERT INTO Firms (Firm_id, Parent_id, Name_a, Name_e) VALUES (@p0, 0, @p1, @p2)", 1, "الإدارة العامة", "Head office")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>Runs a statement on the site's database, its values as @p0, @p1, ...</summary>
    Public Sub Exec(sql As String, ParamArray values As Object())
        Using conn As New SqlConnection(DbConnection), cmd As New SqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class

''' <summary>What the tests read from and do on the setup pages, as a browser shows and does it.</summary>
Public Module Forms
    ''' <summary>Posts the page back as a control's own link does: __doPostBack(target, argument).</summary>
    Public Function PostBack(b As Browser, page As Page, target As String, argument As String, Optional fields As Dictionary(Of String, String) = Nothing) As Page
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}}
        If fields IsNot Nothing Then
            For Each f As KeyValuePair(Of String, String) In fields
                form(f.Key) = f.Value
            Next
        End If
        Return b.Submit(page, "$no button$", form)
    End Function

    ''' <summary>Each row of the grid (header first) as its cells' text joined by "|"; none when the grid is not shown.</summary>
    Public Function Rows(page As Page, grid As String) As List(Of String)
        Dim table As Match = Regex.Match(page.Html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline)
        Dim result As New List(Of String)
        For Each tr As Match In Regex.Matches(table.Value, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim cells As New List(Of String)
            For Each td As Match In Regex.Matches(tr.Groups(1).Value, "<t[dh][^>]*>(.*?)</t[dh]>", RegexOptions.Singleline)
                cells.Add(WebUtility.HtmlDecode(Regex.Replace(td.Groups(1).Value, "<[^>]+>", "")).Trim())
            Next
            result.Add(String.Join("|", cells))
        Next
        Return result
    End Function

    ''' <summary>The index among the grid's data rows of the first row holding cell.</summary>
    Public Function RowIndex(page As Page, grid As String, cell As String) As Integer
        Return Rows(page, grid).Skip(1).ToList().FindIndex(Function(r) r.Split("|"c).Contains(cell))
    End Function

    ''' <summary>The value of the option of the list that shows text.</summary>
    Public Function OptionValue(page As Page, list As String, text As String) As String
        Dim sel As String = Regex.Match(page.Html, "<select[^>]*name=""" & Regex.Escape(list) & """.*?</select>", RegexOptions.Singleline).Value
        Return WebUtility.HtmlDecode(Regex.Match(sel, "<option[^>]*value=""([^""]*)""[^>]*>" & Regex.Escape(text) & "<").Groups(1).Value)
    End Function

    ''' <summary>The text of the list's selected option.</summary>
    Public Function Selected(page As Page, list As String) As String
        Dim sel As String = Regex.Match(page.Html, "<select[^>]*name=""" & Regex.Escape(list) & """.*?</select>", RegexOptions.Singleline).Value
        Return WebUtility.HtmlDecode(Regex.Match(sel, "<option[^>]*selected[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    ''' <summary>The postback argument of the tree node that shows text.</summary>
    Public Function Node(page As Page, text As String) As String
        Return Regex.Match(page.Html, "__doPostBack\(&#39;TreeView1&#39;,&#39;([^&]*)&#39;\)"">" & Regex.Escape(text) & "<").Groups(1).Value
    End Function

    ''' <summary>Clears the box whose name ends with name, as a click on it does.</summary>
    Public Sub Uncheck(page As Page, name As String)
        page.Html = Regex.Replace(page.Html, "(<input[^>]*name=""[^""]*" & Regex.Escape(name) & """[^>]*?) checked=""checked""", "$1")
    End Sub

    ''' <summary>The messages the page shows with alert().</summary>
    Public Function Alerts(page As Page) As List(Of String)
        Return Regex.Matches(page.Html, "alert\('([^']*)'\)").Cast(Of Match)().Select(Function(m) Regex.Unescape(m.Groups(1).Value)).ToList()
    End Function

    Public Function Fields(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function
End Module
