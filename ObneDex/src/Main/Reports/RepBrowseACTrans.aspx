<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepBrowseACTrans" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حركات التحكم في الدخول / Access-control transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حركات التحكم في الدخول / Access-control transactions" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Emp_ACTrans.Emp_id, Employees.Name_a, Employees.Name_e, Emp_ACTrans.Trans_date, Emp_ACTrans.TransTime, Emp_ACTrans.Check_in, Emp_ACTrans.Check_out, Emp_ACTrans.deviceId FROM Emp_ACTrans INNER JOIN Employees ON Emp_ACTrans.Emp_id = Employees.Emp_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
