<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepEmpInOutFirm" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الموظفون داخل أو خارج المنشأة / Employees inside or outside the firm</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="الموظفون داخل أو خارج المنشأة / Employees inside or outside the firm" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <asp:Label ID="Label41" runat="server" Text="من الساعة / From time" />
        <asp:TextBox ID="txtFromTime" runat="server" />
        <asp:Label ID="Label42" runat="server" Text="إلى الساعة / To time" />
        <asp:TextBox ID="TxtToTime" runat="server" />
        <asp:RadioButtonList ID="rblInOut" runat="server" RepeatDirection="Horizontal">
            <asp:ListItem Value="0" Text="داخل المنشأة / Inside the firm" Selected="True" />
            <asp:ListItem Value="1" Text="خارج المنشأة / Outside the firm" />
        </asp:RadioButtonList>
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Button ID="btnOk" runat="server" Text="عرض / Show" />
        <asp:TextBox ID="txtSQL" runat="server" Visible="false" Text="SELECT Employees.Emp_id, Employees.Badge, Employees.Name_a, Employees.Name_e, Firms.Name_a AS FirmName_a, Firms.Name_e AS FirmName_e FROM Employees LEFT JOIN Firms ON Employees.Firm_id = Firms.Firm_id" />
        <asp:SqlDataSource ID="db" runat="server" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
