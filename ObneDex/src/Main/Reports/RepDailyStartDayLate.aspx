<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepDailyStartDayLate" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>التأخير عن بداية الدوام اليومي / Daily start day late</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="التأخير عن بداية الدوام اليومي / Daily start day late" /></h2>
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Trans.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Trans.Time_in, Times_b.nStart_1, Emp_Trans.Time_in - Times_b.nStart_1 AS Late FROM (Emp_Trans INNER JOIN Employees ON Emp_Trans.Emp_id = Employees.Emp_id) INNER JOIN Times_b ON Times_b.Dur_id = Emp_Trans.Dur_id AND Times_b.Day_id = (Emp_Trans.Trans_date % 100 + 13 * (((Emp_Trans.Trans_date / 100 % 100 + 9) % 12) + 4) / 5 + (Emp_Trans.Trans_date / 10000 - ((Emp_Trans.Trans_date / 100 % 100 + 9) % 12) / 10) + (Emp_Trans.Trans_date / 10000 - ((Emp_Trans.Trans_date / 100 % 100 + 9) % 12) / 10) / 4 - (Emp_Trans.Trans_date / 10000 - ((Emp_Trans.Trans_date / 100 % 100 + 9) % 12) / 10) / 100 + (Emp_Trans.Trans_date / 10000 - ((Emp_Trans.Trans_date / 100 % 100 + 9) % 12) / 10) / 400) % 7 + 1" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
