<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Delete_Photos" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حذف الصور / Delete photos</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حذف صور الحركات لفترة / Delete the transactions' photos of a period" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="حذف / Delete" />
    </form>
</body>
</html>
