Imports System.Collections.Generic
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>What the tests read from and do on the setup pages, as a browser shows and does it.</summary>
Public Module Forms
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
End Module
