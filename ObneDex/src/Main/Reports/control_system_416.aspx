<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Control_system_416" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>مراقبة الدخول والخروج / In and out control</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="مراقبة الدخول والخروج / In and out control" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnPrev" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Trans.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Trans.Trans_date, Emp_Trans.Trans_id, Emp_Trans.Time_in, Emp_Trans.Time_out, Emp_Trans.in_deviceId, Emp_Trans.out_deviceId FROM Emp_Trans INNER JOIN Employees ON Emp_Trans.Emp_id = Employees.Emp_id" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
