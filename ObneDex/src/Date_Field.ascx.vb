' Holds a helper that turns a day-of-month string into its English ordinal suffix; the load and
' popup-click handlers do nothing.
Partial Class Date_Field
    Inherits System.Web.UI.UserControl

    Private Function GetSuffix(ByVal day As String) As String
        Dim thSuffix As String
        thSuffix = "th"
        ' Days 11 to 20 keep "th"; otherwise the last digit decides, so "22" gives "nd" and "31"
        ' gives "st". Non-numeric input makes Integer.Parse throw.
        If Integer.Parse(day) >= 11 AndAlso Integer.Parse(day) <= 20 Then
        Else
            day = day.ToCharArray()(day.ToCharArray().Length - 1).ToString()
            Select Case day
                Case "1"
                    thSuffix = "st"
                Case "2"
                    thSuffix = "nd"
                Case "3"
                    thSuffix = "rd"
                Case Else
            End Select
        End If

        Return thSuffix
    End Function
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click

    End Sub
End Class
