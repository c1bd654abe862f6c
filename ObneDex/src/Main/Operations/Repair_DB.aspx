<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Repair_DB" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>إصلاح قاعدة البيانات / Repair database</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="إصلاح قاعدة البيانات / Repair database" /></h2>
        <asp:CheckBox ID="CheckBox1" runat="server" Text="الغاء الترحيل / Cancel Post" />
        <p><asp:Label ID="Label7" runat="server" Text="إلغاء الترحيل يحذف كل السجلات اليومية المرحلة / Cancelling posting deletes every posted daily record." /></p>
        <asp:Button ID="Button1" runat="server" Text="إصلاح / Repair" />
    </form>
</body>
</html>
