<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Send_Config" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>برمجة الساعات / Clocks programming</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2>برمجة الساعات / Clocks programming</h2>
    </form>
</body>
</html>
