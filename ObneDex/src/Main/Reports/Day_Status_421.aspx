<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Day_Status_421" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حالة اليوم / Day status</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حالة اليوم / Day status" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="موافق / OK" />
        <eo:ProgressBar ID="ProgressBar2" runat="server" StartTaskText="حساب / Calculate" OnRunTask="ProgressBar1_RunTask" />
        <asp:LinkButton ID="btnStop" runat="server" Text="إيقاف / Stop" />
        <eo:CallbackPanel ID="CallbackPanel1" runat="server" OnExecute="CallbackPanel1_Execute">
            <asp:Label ID="Label1" runat="server" />
        </eo:CallbackPanel>
        <asp:Button ID="btnPrevRep" runat="server" Text="عرض التقرير / Show report" Visible="false" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Days.nDate, Emp_Days.Total_duty, Emp_Days.Total_Late, Emp_Days.Total_Over, Emp_Days.Left_early FROM Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
