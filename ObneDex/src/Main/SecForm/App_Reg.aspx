<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.App_Reg" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تسجيل البرنامج / Application registration</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="Label21" runat="server" Text="تسجيل البرنامج / Application registration" Font-Bold="true" />
        <asp:TextBox ID="TextBox1" runat="server" Visible="false" />
        <table>
            <tr>
                <td><asp:Label ID="Label1" runat="server" Text="الرقم التسلسلي" /></td>
                <td><asp:Label ID="F1" runat="server" /></td>
                <td><asp:Label ID="Label9" runat="server" Text="Serial No." /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="اسم المالك" /></td>
                <td><asp:TextBox ID="F2" runat="server" /></td>
                <td><asp:Label ID="Label15" runat="server" Text="Owner name" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="مفتاح التسجيل" /></td>
                <td><asp:TextBox ID="F3" runat="server" /></td>
                <td><asp:Label ID="Label16" runat="server" Text="Access key" /></td>
            </tr>
        </table>
        <asp:Label ID="Label17" runat="server" Text="أرسل الرقم التسلسلي إلى المورد للحصول على مفتاح التسجيل" />
        <br />
        <asp:Label ID="Label18" runat="server" Text="Send the serial number to your supplier to get the access key." />
        <br />
        <asp:Button ID="btnOk" runat="server" Text="تسجيل / Register" />
        <asp:Button ID="btnCancel" runat="server" Text="إلغاء / Cancel" />
        <br />
        <asp:Label ID="Label22" runat="server" ForeColor="Red" />
        <br />
        <asp:Label ID="Label20" runat="server" Text="ObneDex System" />
        <asp:Label ID="Label19" runat="server" Text="نظام الحضور والانصراف" />
    </form>
</body>
</html>
