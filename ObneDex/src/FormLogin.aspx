<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.FormLogin" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ObneDex System - نظام الحضور والانصراف</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2>تسجيل الدخول / Login</h2>
        <table>
            <tr>
                <td><asp:Label ID="Label20" runat="server" Text="اسم المستخدم / User name" /></td>
                <td><asp:TextBox ID="txtUserName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label19" runat="server" Text="كلمة السر / Password" /></td>
                <td><asp:TextBox ID="txtUserPassword" runat="server" TextMode="Password" /></td>
            </tr>
            <tr>
                <td></td>
                <td><asp:CheckBox ID="ch_EmpLog" runat="server" Text="دخول موظف / Employee login" /></td>
            </tr>
            <tr>
                <td></td>
                <td><asp:Button ID="btnSinIn" runat="server" Text="دخول / Sign in" /></td>
            </tr>
        </table>
        <asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
