<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Repschedules" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>أوقات الدوام / Schedules</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="أوقات الدوام / Schedules" /></h2>
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Times_a.Dur_id, Times_a.Name_a, Times_a.Name_e, Times_b.Day_id, Times_b.Is_Vac, Times_b.nStart_1, Times_b.nEnd_1, Times_b.nStart_2, Times_b.nEnd_2, Times_b.Total_duty FROM Times_a INNER JOIN Times_b ON Times_a.Dur_id = Times_b.Dur_id ORDER BY Times_a.Dur_id, Times_b.Day_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
