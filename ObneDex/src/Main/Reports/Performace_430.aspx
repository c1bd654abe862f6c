<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Performace_430" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الأداء / Performance</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="الأداء / Performance" /></h2>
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
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a AS Emp_NameA, Employees.Name_e AS EmpNameE, SUM(Emp_Days.Total_duty) AS Total_duty, SUM(Emp_Days.Total_Late) AS Total_Late, SUM(Emp_Days.Total_Over) AS ToTal_Over FROM Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
