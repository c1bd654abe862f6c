<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Correct_Shift" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تصحيح الدوام / Correct shift</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="تصحيح الدوام للسجلات السابقة / Correct the shift of past records" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <p><asp:Label ID="Label7" runat="server" ForeColor="Red" /></p>
        <asp:Button ID="Button1" runat="server" Text="تحديث / Update" />
    </form>
</body>
</html>
