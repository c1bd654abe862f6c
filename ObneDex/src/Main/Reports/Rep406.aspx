<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepOverTime" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ساعات العمل الإضافي / Overtime</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="ساعات العمل الإضافي / Overtime" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Days.nDate, Emp_Days.Total_duty, Emp_Days.Total_Late, Emp_Days.Total_Over FROM (Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id) LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
