<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Rep_Time_summary" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ملخص الحضور والانصراف / Time summary</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="ملخص الحضور والانصراف / Time summary" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:CheckBox ID="cDepSummary" runat="server" Text="ملخص حسب القسم / Summary by department" />
        <asp:Label ID="Label7" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Employees.Firm_id, Firms.Name_a AS FirmName_a, Firms.Name_e AS FirmName_e, Employees.Emp_id, Employees.Badge, Employees.Name_a, Employees.Name_e, Employees.National_id, LNational.Name_a AS NationalName_a, LNational.Name_e AS NationalName_e, Employees.Iqama_id, SUM(CASE WHEN Emp_Days.Total_duty = 0 THEN 0 ELSE 1 END) AS Work_Days, SUM(Emp_Days.Total_duty) AS Total_duty, SUM(Emp_Days.Total_Late) AS Total_Late, SUM(Emp_Days.Total_Over) AS Total_Over FROM ((Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id) LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id) LEFT JOIN LNational ON Employees.National_id = LNational.National_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
