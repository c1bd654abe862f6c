<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepEmpLists" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>قوائم الموظفين / Employee lists</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="قوائم الموظفين / Employee lists" /></h2>
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Employees.Emp_id, Employees.Badge, Employees.Name_a, Employees.Name_e, Firms.Name_a AS FirmName_a, Firms.Name_e AS FirmName_e FROM Employees LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
