<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Time_summary_Detailed_428" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ملخص الوقت التفصيلي / Time summary detailed</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="ملخص الوقت التفصيلي / Time summary detailed" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="موافق / OK" />
        <eo:ProgressBar ID="ProgressBar2" runat="server" StartTaskText="حساب / Calculate" />
        <asp:LinkButton ID="btnStop" runat="server" Text="إيقاف / Stop" />
        <eo:CallbackPanel ID="CallbackPanel1" runat="server" OnExecute="CallbackPanel1_Execute">
            <asp:Label ID="Label1" runat="server" />
        </eo:CallbackPanel>
        <asp:Button ID="btnPrev" runat="server" Text="عرض التقرير / Show report" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Days.Dur_id, Times_a.Name_e AS DurNameE, Times_a.Name_a AS DurNamea, Employees.Firm_id, Firms.Name_e AS FirmNameE, Firms.Name_a AS FirmNameA, Emp_Days.nDate, Emp_Days.Total_duty, Emp_Days.Total_Late, ISNULL(Times_b.Is_Vac, 0) AS Is_Vac, CASE WHEN EXISTS (SELECT * FROM Emp_Vac WHERE Emp_Vac.Emp_ID = Emp_Days.Emp_id AND Emp_Days.nDate BETWEEN Emp_Vac.nDate AND Emp_Vac.EDate) THEN 1 ELSE 0 END AS ISEMpVac, CASE WHEN EXISTS (SELECT * FROM Table_01 WHERE Table_01.Month_id = Emp_Days.nDate / 100 % 100 AND Table_01.Day_id = Emp_Days.nDate % 100) THEN 1 ELSE 0 END AS ISHoliday FROM (((Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id) LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id) LEFT JOIN Times_a ON Times_a.Dur_id = Emp_Days.Dur_id) LEFT JOIN Times_b ON Times_b.Dur_id = Emp_Days.Dur_id AND Times_b.Day_id = (Emp_Days.nDate % 100 + 13 * (((Emp_Days.nDate / 100 % 100 + 9) % 12) + 4) / 5 + (Emp_Days.nDate / 10000 - ((Emp_Days.nDate / 100 % 100 + 9) % 12) / 10) + (Emp_Days.nDate / 10000 - ((Emp_Days.nDate / 100 % 100 + 9) % 12) / 10) / 4 - (Emp_Days.nDate / 10000 - ((Emp_Days.nDate / 100 % 100 + 9) % 12) / 10) / 100 + (Emp_Days.nDate / 10000 - ((Emp_Days.nDate / 100 % 100 + 9) % 12) / 10) / 400) % 7 + 1" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
