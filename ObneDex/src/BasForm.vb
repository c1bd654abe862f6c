Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Pages derive from this class to get a per-request culture and helpers that register browser
''' alert and confirm scripts.
''' </summary>
Public Class BasForm
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds a specific culture from languageId and sets its calendar from Setupdata.UseHijri. It
    ''' applies the culture to the current thread and remembers languageId in Session("Language").
    ''' </summary>
    Public Sub SetCulture(languageId As String)
        Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(languageId)
        Dim myUmAlQuraCal As New System.Globalization.UmAlQuraCalendar
        Dim myGregCal As New System.Globalization.GregorianCalendar()
        Try
            If (Setupdata.UseHijri = True) Then
                culture.DateTimeFormat.Calendar = myUmAlQuraCal
            Else
                culture.DateTimeFormat.Calendar = myGregCal
            End If
        Catch ex As ArgumentOutOfRangeException
            ' Mono's culture data lists fewer calendars than Windows' (ar-SA: UmAlQura only); a
            ' calendar the culture does not list leaves the culture's own.
        End Try
        ' CurrentCulture drives date and number formatting, while CurrentUICulture drives resource
        ' lookup, so both are set for the request.
        System.Threading.Thread.CurrentThread.CurrentCulture = culture
        System.Threading.Thread.CurrentThread.CurrentUICulture = culture
        Me.Session("Language") = languageId
    End Sub
    ''' <summary>
    ''' ASP.NET calls InitializeCulture before controls are created, so the culture set here covers
    ''' the whole request; CreateSpecificCulture turns the neutral "Ar" into a specific Arabic
    ''' culture.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        If T11_AdoDB.IsArabic() Then
            SetCulture("Ar")
        Else
            SetCulture("en-US")
        End If
        MyBase.InitializeCulture()
    End Sub
    ''' <summary>
    ''' Callers treat an empty return as "no connection"; the alert has already been queued for the
    ''' browser.
    ''' </summary>
    Public Function GetConnectionStr() As String
        Dim C As String = T11_AdoDB.GetConnectionString()
        If C = "" Then Me.Show_msg("No db connection", "alert") : Return ""

        Return C
    End Function
    Public Sub Show_msg(message As String, Optional Key As String = "")
        ' JavaScriptStringEncode escapes quotes and line breaks, so the message stays inside the
        ' alert string literal. The key is always "lnk", so only the first message registered in a
        ' request is emitted.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "lnk", "<script type = 'text/javascript'>alert('" & HttpUtility.JavaScriptStringEncode(message) & "');</script>")

    End Sub
    Public Sub ShowMessage(message As String)
        Show_msg(message)
    End Sub
    Public Sub RaiseError(message As String)
        Show_msg(message)
    End Sub
    Public Sub RaiseErrr(message As String)
        Show_msg(message)
    End Sub
    Public Sub Sure(Message As String)
        ' The message is joined to ".Are you sure ?"; the fixed key "Confirm" means one confirm
        ' script per request.
        Dim Script As String = "<script>if (!confirm('" + HttpUtility.JavaScriptStringEncode(Message) + ".Are you sure ?')) return false;</script>"
        ClientScript.RegisterStartupScript(Me.GetType, "Confirm", Script)


    End Sub

End Class
