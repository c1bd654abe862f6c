<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Full_Auto_Pull" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>السحب التلقائي / Autopoll</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2>السحب التلقائي / Autopoll</h2>
    </form>
</body>
</html>
