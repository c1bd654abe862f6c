<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Trans_Post" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ترحيل الحركات / Post transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="ترحيل الحركات / Post transactions" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="سجلات غير مرحلة / Unposted records" /></td>
                <td><asp:TextBox ID="Unpostedrecords" runat="server" ReadOnly="true" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="سجلات غير مكتملة / Uncompleted records" /></td>
                <td><asp:TextBox ID="Uncompletedrecords" runat="server" ReadOnly="true" /></td>
            </tr>
        </table>
        <asp:Button ID="btn_Ok" runat="server" Text="ترحيل / Post" Enabled="false" />
        <asp:Button ID="btn_Cancel" runat="server" Text="إلغاء / Cancel" PostBackUrl="~/Default.aspx" />
        <table>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="سجلات تأخير غير مرحلة / Unposted late records" /></td>
                <td><asp:TextBox ID="UnPostedDelayedRecords" runat="server" ReadOnly="true" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label5" runat="server" Text="سجلات إضافي غير مرحلة / Unposted overtime records" /></td>
                <td><asp:TextBox ID="UnPostedOveRecords" runat="server" ReadOnly="true" /></td>
            </tr>
        </table>
        <asp:Button ID="btn2_Ok" runat="server" Text="ترحيل للرواتب / Post to payroll" Enabled="false" />
        <asp:Button ID="btn2_Cancel" runat="server" Text="إلغاء / Cancel" Enabled="false" PostBackUrl="~/Default.aspx" />
    </form>
</body>
</html>
