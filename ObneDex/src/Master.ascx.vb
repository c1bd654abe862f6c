' Shows the logged-in user's name and switches the interface language. SetCulture stores the
' language in Session and sets the thread cultures. The language buttons store the choice in
' Session and through SaveLang, then reload the same address so the page is rebuilt in that
' language.
#Region "Imports"
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


#End Region


Public Class Master
    Inherits System.Web.UI.UserControl

#Region "cultures"

    Public Sub SetCulture(ByVal languageId As String)
        ' save selected language to session
        Session("Language") = languageId

        ' set current thread culture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(languageId)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(languageId)

    End Sub

    Protected Sub InitializeCulture()
        If T11_AdoDB.IsArabic = True Then
            SetCulture("Ar")
        Else
            SetCulture("en-US")
        End If
    End Sub


#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a login, only a prompt is shown and the name line is skipped.
        If Not (UserSec.IsLogIn) Then
            LblUserName.Text = T11.BiMsg("من فضلك قم بادخال المستخدم أولا .....", "Please Login first.....")
            Exit Sub
        End If


        ' The user name is joined into both language variants.
        LblUserName.Text = T11.BiMsg("المستخدم : " + UserSec.UserData.User_name, "User Name : " + UserSec.UserData.User_name)


    End Sub


    Protected Sub LanguageEnglish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageEnglish.Click
        Session("Language") = "en-US"
        T11_AdoDB.SaveLang(False)
        ' Redirecting to the current address starts a fresh request instead of continuing this
        ' postback.
        Response.Redirect(Request.Url.ToString)
    End Sub

    Protected Sub LanguageArabic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageArabic.Click
        Session("Language") = "Ar"
        T11_AdoDB.SaveLang(True)
        Response.Redirect(Request.Url.ToString)
    End Sub

    Protected Sub btnHome_Click(sender As Object, e As EventArgs) Handles btnHome.Click
        ' Passing True ends this response immediately.
        Response.Redirect(DefaultPage, True)

    End Sub
End Class
