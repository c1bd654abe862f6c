<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.GroupsList" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>مجموعات الموظفين / Employee groups</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label5" runat="server" Text="مجموعات الموظفين / Employee groups" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="رقم المجموعة / Group no." /></td>
                <td><asp:TextBox ID="txtGroupID" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="الاسم العربي / Arabic name" /></td>
                <td><asp:TextBox ID="txtNameA" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="الاسم الإنجليزي / English name" /></td>
                <td><asp:TextBox ID="txtNameE" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="btnNew" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Edit" />
        <asp:Button ID="btnDel" runat="server" Text="حذف / Delete" />
        <asp:GridView ID="gvGroups" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
        <table>
            <tr>
                <td><asp:Label ID="Label6" runat="server" Text="موظفون بلا مجموعة / Employees with no group" /></td>
                <td><asp:Label ID="Label7" runat="server" Text="موظفو المجموعة / Employees of the group" />
                    <asp:Label ID="lGroupName" runat="server" /></td>
            </tr>
            <tr>
                <td valign="top"><asp:GridView ID="gvEmployees" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" /></td>
                <td valign="top"><asp:GridView ID="gvGroupEmps" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" /></td>
            </tr>
        </table>
    </form>
</body>
</html>
