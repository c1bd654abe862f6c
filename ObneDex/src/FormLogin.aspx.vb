Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Resources
Imports System.Configuration

Public Class FormLogin
    Inherits BasForm
    
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' SignOut runs only on the first GET, so opening the login page ends any earlier forms
        ' login. Postbacks skip it so a sign-in click is not undone.
        If IsPostBack Then Return

        FormsAuthentication.SignOut()

    End Sub

    Protected Sub btnSinIn_Click(sender As Object, e As EventArgs) Handles btnSinIn.Click


        Dim EmpCRI As String = ""
        Dim Empname As String = ""
        Dim DeptCRI As String = ""


        Dim ISManager As Boolean = False
        Dim DepID As Double
        Dim GR, UserID As Integer


        Dim SetupUser As String = ConfigurationManager.AppSettings("SetupUserName")
        Dim SetupPass As String = ConfigurationManager.AppSettings("SetupPassword")
        ' Both settings must be non-empty, so missing configuration disables this setup sign-in.
        If Not String.IsNullOrEmpty(SetupUser) AndAlso Not String.IsNullOrEmpty(SetupPass) AndAlso txtUserName.Text = SetupUser AndAlso txtUserPassword.Text = SetupPass Then
            FormsAuthentication.RedirectFromLoginPage("setup", False)
            Session("UserName") = txtUserName.Text
            Session("Pass") = txtUserPassword.Text
            ' Response.Redirect with one argument ends the response, so the login branches below
            ' never run for the setup account.
            Response.Redirect("~/Main/SetupForms/SetupDatabase.aspx")
        End If

        ' The checkbox selects employee login instead of application-user login.
        If ch_EmpLog.Checked Then


      
            ' After success, the ISManager, GR, DepID and DeptCRI values passed in are copied into
            ' UserSec.secEmp_.
            If (UserSec.Login_Employee(txtUserName.Text, txtUserPassword.Text, ISManager, GR, DepID, DeptCRI)) Then


                EmployeeLogin = True
                UserSec.secEmp_.ISManager = ISManager
                UserSec.secEmp_.ManagedGroupID = GR
                UserSec.secEmp_.Manage_Dept_ID = DepID
                ' The employee ID comes from converting the typed user name with T11.StrToCurr.
                UserSec.secEmp_.Emp_ID = T11.StrToCurr(txtUserName.Text)
                UserSec.secEmp_.DeptCRI = DeptCRI
                UserSec.ReadOptions(1)

                SaveSetting(AppNameE, "Login", "Emp ID", txtUserName.Text)
                FormsAuthentication.RedirectFromLoginPage(txtUserName.Text, False)

                Session("UserName") = txtUserName.Text
                ' This branch keeps T11.EncryptStr output in Session("Pass"), while the user
                ' branch keeps the typed text.
                Session("Pass") = T11.EncryptStr(txtUserPassword.Text)

                If T11.IsRegistered() = False Then Response.Redirect("~/Main/SecForm/App_Reg.aspx")
                ' A successful login always redirects and ends the response, so the error below is
                ' reached only when Login_Employee returns False.
                Response.Redirect("~/Default.aspx")
            End If
            RaiseError(T11.BiMsg("خطأ اسم المستخدم او كلمة السر", "User name or password incorrect"))

        Else
            If UserSec.Login_User(txtUserName.Text, txtUserPassword.Text, UserID) Then
                EmployeeLogin = False
                ' GetUserInfo fills UserSec.UserData, whose User_id then selects the options; the
                ' employee branch reads options for 1.
                UserSec.GetUserInfo(UserID, UserSec.UserData)
                SaveSetting(AppNameE, "Login", "User name", txtUserName.Text)
                UserSec.ReadOptions(UserSec.UserData.User_id)
                FormsAuthentication.RedirectFromLoginPage(txtUserName.Text, False)
                Session("UserName") = txtUserName.Text
                Session("Pass") = txtUserPassword.Text

                ' This branch checks Registered, not T11.IsRegistered, before choosing the
                ' registration page.
                If Not Registered Then Response.Redirect("~/Main/SecForm/App_Reg.aspx")
                Response.Redirect("~/Default.aspx")
            End If
            RaiseError(T11.BiMsg("خطأ اسم المستخدم او كلمة السر", "User name or password incorrect"))

            End If

    End Sub
    ''' <summary>
    ''' Loads the CommonResource set from the App_GlobalResources assembly and puts its
    ''' "HelloString" entry on the sign-in button.
    ''' </summary>
    Public Sub SetLabelText()
        ' Set the text of the label 
        ' from the resource file.
        Dim myResourceManager As ResourceManager
        myResourceManager = New _
        System.Resources.ResourceManager _
        ("Resources.CommonResource", _
            System.Reflection.Assembly.Load("App_GlobalResources"))
        btnSinIn.Text = myResourceManager.GetString("HelloString")
    End Sub 'SetLabelText

    
End Class
