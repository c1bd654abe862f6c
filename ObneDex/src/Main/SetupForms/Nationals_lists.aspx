<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.NationalsList" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الجنسيات / Nationalities</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="الجنسيات / Nationalities" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="رقم الجنسية / Nationality no." /></td>
                <td><asp:TextBox ID="txtNationalID" runat="server" /></td>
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
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
        <asp:SqlDataSource ID="ds" runat="server" />
    </form>
</body>
</html>
