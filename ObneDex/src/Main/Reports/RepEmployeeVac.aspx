<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepEmpVac" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>أجازات الموظفين / Employee vacations</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="أجازات الموظفين / Employee vacations" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Vac.Emp_ID, Employees.Name_a, Employees.Name_e, Emp_Vac.nDate, Emp_Vac.EDate, Emp_Vac.Days, Emp_Vac.Vac_Desc, Lists.Name_a AS VacType_a, Lists.Name_e AS VacType_e FROM ((Emp_Vac INNER JOIN Employees ON Emp_Vac.Emp_ID = Employees.Emp_id AND Emp_Vac.Trans_Type = 0) LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id) LEFT JOIN Lists ON Lists.List_id = 10 AND Lists.Item_id = Emp_Vac.Vac_Type" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
