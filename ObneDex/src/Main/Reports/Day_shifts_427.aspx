<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Day_shifts_427" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ورديات اليوم / Day shifts</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="ورديات اليوم / Day shifts" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:CheckBox ID="cFirstShift" runat="server" Text="الوردية الأولى / First shift" />
        <asp:CheckBox ID="cSecondShift" runat="server" Text="الوردية الثانية / Second shift" />
        <asp:CheckBox ID="cThirdShift" runat="server" Text="الوردية الثالثة / Third shift" />
        <asp:CheckBox ID="cForthShift" runat="server" Text="الوردية الرابعة / Fourth shift" />
        <asp:CheckBox ID="cShowSelectOnly" runat="server" Text="المحدد فقط / Selected only" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnPrev" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_Days.Emp_id, Employees.Name_a, Employees.Name_e, Emp_Days.nDate, TrMaster.Time_in AS Time_in_1, TrMaster.Time_out AS Time_out_1, Trb.Time_in AS Time_in_2, Trb.Time_out AS Time_out_2, Trc.Time_in AS Time_in_3, Trc.Time_out AS Time_out_3, Trd.Time_in AS Time_in_4, Trd.Time_out AS Time_out_4 FROM ((((Emp_Days INNER JOIN Employees ON Emp_Days.Emp_id = Employees.Emp_id) LEFT JOIN Emp_Trans AS TrMaster ON TrMaster.Emp_id = Emp_Days.Emp_id AND TrMaster.Trans_date = Emp_Days.nDate AND TrMaster.Trans_id = @3) LEFT JOIN Emp_Trans AS Trb ON Trb.Emp_id = Emp_Days.Emp_id AND Trb.Trans_date = Emp_Days.nDate AND Trb.Trans_id = @4) LEFT JOIN Emp_Trans AS Trc ON Trc.Emp_id = Emp_Days.Emp_id AND Trc.Trans_date = Emp_Days.nDate AND Trc.Trans_id = @5) LEFT JOIN Emp_Trans AS Trd ON Trd.Emp_id = Emp_Days.Emp_id AND Trd.Trans_date = Emp_Days.nDate AND Trd.Trans_id = @6" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
