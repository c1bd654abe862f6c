<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepUnCompleteTrans" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الحركات الغير مكتملة / Uncomplete transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="الحركات الغير مكتملة / Uncomplete transactions" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Trans.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Trans.Trans_date, Emp_Trans.Trans_id, Emp_Trans.Time_in, Emp_Trans.Time_out, Emp_Trans.Dur_id FROM (Emp_Trans INNER JOIN Employees ON Emp_Trans.Emp_id = Employees.Emp_id AND Emp_Trans.Check_in != Emp_Trans.Check_out) LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
