<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.EmptyDatabaseTransactions" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حذف الحركات / Delete transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حذف حركات فترة / Delete the transactions of a period" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <p><asp:Label ID="Label7" runat="server" /></p>
        <asp:Button ID="Button1" runat="server" Text="حذف / Delete" />
    </form>
</body>
</html>
