' Registration screen: first load shows the application serial plus any stored key and name; OK
' derives the expected key from the serial, and on a match saves it, sets the global registered
' flag and moves to login.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class App_Reg
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Filling only on first load keeps text typed before a postback.
        If Not IsPostBack Then
            F1.Text = T11.GetAppSerial()
            Dim key As String = ""
            Dim regname As String = ""
            ' Both strings are filled through ByRef arguments.
            T11_AdoDB.GetKeyStr(key, regname)
            F2.Text = regname
            F3.Text = key
        End If

    End Sub

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim Ser As String = GlobalModule.SLGen.GetAccessKey(Me.F1.Text, 3755243355L)
        ' An exact, case-sensitive match is needed.
        If F3.Text = Ser Then
            T11_AdoDB.SaveKeyINI(F3.Text, F2.Text)
            Me.Label22.Text = " Register Is ok "
            GlobalModule.Registered = True
            ' Redirect ends the response, so the success label is never shown.
            Response.Redirect("~/FormLogin.aspx")
        Else
            Me.Label22.Text = " Error register"
        End If
    End Sub

    Protected Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Redirect("~/FormLogin.aspx")
    End Sub
End Class
