<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Init_settings" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تهيئة البيانات / Initialize data</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="تهيئة البيانات / Initialize data" /></h2>
        <table>
            <tr>
                <td><asp:CheckBox ID="CheckBox1" runat="server" /></td>
                <td><asp:CheckBox ID="CheckBox8" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="CheckBox2" runat="server" /></td>
                <td><asp:CheckBox ID="CheckBox9" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="CheckBox3" runat="server" /></td>
                <td><asp:CheckBox ID="CheckBox10" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="CheckBox4" runat="server" /></td>
                <td><asp:CheckBox ID="CheckBox5" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="CheckBox6" runat="server" /></td>
                <td><asp:CheckBox ID="CheckBox7" runat="server" /></td>
            </tr>
        </table>
        <asp:Label ID="Label7" runat="server" ForeColor="Red" />
        <br />
        <asp:Button ID="Button1" runat="server" Text="حذف / Delete" OnClientClick="return confirm('هل أنت متأكد؟ / Are you sure?');" />
    </form>
</body>
</html>
