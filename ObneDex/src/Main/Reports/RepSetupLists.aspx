<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepSetupLists" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>قوائم البرنامج / Setup lists</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="قوائم البرنامج / Setup lists" /></h2>
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" ReportDataSources="db" />
    </form>
</body>
</html>
