<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.FormContacts" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>اتصل بنا / Contacts</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="اتصل بنا / Contacts" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="الهاتف / Phone" /></td>
                <td><asp:Label ID="Label4" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label5" runat="server" Text="البريد / Email" /></td>
                <td><asp:Label ID="Label6" runat="server" /></td>
            </tr>
        </table>
        <asp:Label ID="Label2" runat="server" />
    </form>
</body>
</html>
