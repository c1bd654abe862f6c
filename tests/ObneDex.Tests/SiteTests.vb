Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports Xunit
Imports ObneDex

' What runs against the site folder: the ini (language, registration) and the module state that
' GlobalModule builds from Server.MapPath on first use.
Public Class SiteTests

    Private Class Request
        Inherits SimpleWorkerRequest
        Public Sub New()
            MyBase.New("/", Root, "Default.aspx", "", New StringWriter())
        End Sub
        Public Overrides Function MapPath(ByVal VirtualPath As String) As String
            Return Path.Combine(Root, VirtualPath.TrimStart("/"c))
        End Function
    End Class

    Private Shared ReadOnly Root As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Site") & "/"

    Shared Sub New()
        Directory.CreateDirectory(Root & "DBScript")
        AppDomain.CurrentDomain.SetData(".appPath", Root)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        HttpContext.Current = New HttpContext(New Request())
        Assert.Equal(Root & "DBScript/ObneDex.ini", IniPath())
    End Sub

    ' Mono may run GlobalModule's initializer when it compiles a method that reads it, so it is read
    ' only here, once the request is in place.
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function IniPath() As String
        Return GlobalModule.Defaultinipath
    End Function

    <Fact>
    Public Sub BiMsgFollowsTheUsersLanguage()
        T11_AdoDB.SaveLang(True)
        Assert.Equal("السبت", T11.BiMsg("السبت", "Sat"))
        T11_AdoDB.SaveLang(False)
        Assert.Equal("Sat", T11.BiMsg("السبت", "Sat"))
    End Sub

    <Fact>
    Public Sub EmployeeSeesOnlyOwnRows()
        Dim Cri As String = "(nDate > 0)"
        GlobalModule.EmployeeLogin = True
        GlobalModule.UserSec.secEmp_.ISManager = False
        GlobalModule.UserSec.secEmp_.Emp_ID = 15
        GlobalModule.SetEmpCRI(Cri, "E")
        GlobalModule.EmployeeLogin = False
        Assert.Equal("(nDate > 0) And (E.Emp_id = 15)", Cri)
    End Sub

    <Fact>
    Public Sub RegistrationCheckRefuses()
        Assert.False(GlobalModule.Registered)
        ' A key saved as App_Reg saves it is still checked against the generator, and refused.
        T11_AdoDB.SaveKeyINI(GlobalModule.SLGen.GetAccessKey(T11.GetAppSerial(), 3755243355L), "Owner")
        Dim Key As String = "", Owner As String = ""
        T11_AdoDB.GetKeyStr(Key, Owner)
        Assert.Equal("Owner", Owner)
        Assert.False(T11.IsRegistered())
    End Sub

End Class
