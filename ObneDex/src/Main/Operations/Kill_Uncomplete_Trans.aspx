<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Kill_Uncomplete_Trans" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حذف الحركات غير المكتملة / Delete uncomplete transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حذف الحركات غير المكتملة / Delete uncomplete transactions" /></h2>
        <p><asp:Label ID="Label7" runat="server" Text="سيتم حذف كل حركة ينقصها دخول أو خروج / Every transaction missing an in or an out will be deleted." /></p>
        <asp:Button ID="Button1" runat="server" Text="حذف / Delete" />
    </form>
</body>
</html>
