<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.DepartmentsTree" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الإدارات / Departments</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="شجرة الإدارات / Departments tree" /></h2>
        <table>
            <tr>
                <td valign="top"><asp:TreeView ID="TreeView1" runat="server" ShowLines="true" /></td>
                <td valign="top">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label2" runat="server" Text="رقم الإدارة / Department no." /></td>
                            <td><asp:TextBox ID="txtFirmID" runat="server" /></td>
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
                    <asp:GridView ID="gvDepartments" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
