<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.HolidaysList" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الإجازات الرسمية / Official holidays</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label5" runat="server" Text="الإجازات الرسمية / Official holidays" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="الرقم / No." /></td>
                <td><asp:TextBox ID="txtVacID" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="اليوم / Day" /></td>
                <td><asp:TextBox ID="txtDay" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="الشهر / Month" /></td>
                <td><asp:TextBox ID="txtMonth" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label6" runat="server" Text="الوصف / Description" /></td>
                <td><asp:TextBox ID="txtDesc" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="btnNew" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Edit" />
        <asp:Button ID="btnDel" runat="server" Text="حذف / Delete" />
        <asp:GridView ID="gvHolidays" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
    </form>
</body>
</html>
