<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Time_report_detailed_410" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تقرير الوقت التفصيلي / Detailed time report</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="تقرير الوقت التفصيلي / Detailed time report" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:CheckBox ID="chkReptoals" runat="server" Text="إظهار المجاميع / Show totals" />
        <asp:CheckBox ID="CShowNoRecordDay" runat="server" Text="إظهار الأيام بدون حركات / Show days without records" />
        <asp:CheckBox ID="CShowUncomplete" runat="server" Text="إظهار الحركات غير المرحلة / Show unposted transactions" />
        <asp:CheckBox ID="CShowOverTime" runat="server" Text="الإضافي فقط / Overtime only" />
        <asp:CheckBox ID="CExpandTrans" runat="server" Text="تفصيل الحركات / Expand transactions" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="موافق / OK" />
        <eo:ProgressBar ID="ProgressBar2" runat="server" StartTaskText="حساب / Calculate" OnRunTask="ProgressBar1_RunTask" />
        <asp:LinkButton ID="btnStop" runat="server" Text="إيقاف / Stop" />
        <eo:CallbackPanel ID="CallbackPanel1" runat="server" OnExecute="CallbackPanel1_Execute">
            <asp:Label ID="Label1" runat="server" />
        </eo:CallbackPanel>
        <asp:Button ID="btnPrev" runat="server" Text="عرض التقرير / Show report" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Days.Dur_id, Emp_Days.nDate, TrMaster.Time_in AS Time_in_1, TrMaster.Time_out AS Time_out_1, Trb.Time_in AS Time_in_2, Trb.Time_out AS Time_out_2, TrC.Time_in AS Time_in_3, TrC.Time_out AS Time_out_3, TrD.Time_in AS Time_in_4, TrD.Time_out AS Time_out_4, Emp_Days.Total_duty, Emp_Days.Total_Late, Emp_Days.Total_Over, Emp_Days.Left_early FROM ((((Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id) @3 JOIN Emp_Trans AS TrMaster ON TrMaster.Emp_id = Emp_Days.Emp_id AND TrMaster.Trans_date = Emp_Days.nDate AND TrMaster.Trans_id = 1 @4) LEFT JOIN Emp_Trans AS Trb ON Trb.Emp_id = Emp_Days.Emp_id AND Trb.Trans_date = Emp_Days.nDate AND Trb.Trans_id = 2 @5) LEFT JOIN Emp_Trans AS TrC ON TrC.Emp_id = Emp_Days.Emp_id AND TrC.Trans_date = Emp_Days.nDate AND TrC.Trans_id = 3 @6) LEFT JOIN Emp_Trans AS TrD ON TrD.Emp_id = Emp_Days.Emp_id AND TrD.Trans_date = Emp_Days.nDate AND TrD.Trans_id = 4 @7" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
