<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Emp_Durations" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>دوامات الموظفين اليومية / Employees' schedule per day</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="دوامات الموظفين اليومية / Employees' schedule per day" /></h2>
        <asp:Button ID="btn_Prev" runat="server" Text="&lt; السابق / Previous" />
        <asp:TextBox ID="txtDate" runat="server" AutoPostBack="true" />
        <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
        <asp:Button ID="btn_Next" runat="server" Text="التالي / Next &gt;" />
        <asp:Panel ID="pnlSelectDate" runat="server">
            <asp:Calendar ID="Calendar1" runat="server" Visible="false" />
        </asp:Panel>
        <asp:Label ID="Label43" runat="server" Text="رقم الموظف / Employee no." />
        <asp:TextBox ID="txtFEmpID" runat="server" />
        <asp:Button ID="btn_Jump" runat="server" Text="بحث / Find" />
        <table>
            <tr>
                <td valign="top"><asp:TreeView ID="TreeView1" runat="server" ShowLines="true" /></td>
                <td valign="top">
                    <asp:GridView ID="gvTransList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20">
                        <Columns>
                            <asp:BoundField DataField="nDate" HeaderText="التاريخ / Date" />
                            <asp:BoundField DataField="EmpNameA" HeaderText="الاسم العربي / Arabic name" />
                            <asp:BoundField DataField="EmpNameE" HeaderText="الاسم الإنجليزي / English name" />
                            <asp:TemplateField HeaderText="الرقم / No.">
                                <ItemTemplate><asp:Label ID="lbEmp_id_" runat="server" Text='<%# Eval("Emp_id", "{0:0.##}") %>' /></ItemTemplate>
                            </asp:TemplateField>
                            <asp:BoundField DataField="TotalDuty" HeaderText="ساعات العمل / Duty" />
                            <asp:BoundField DataField="TotalLate" HeaderText="التأخير / Late" />
                            <asp:BoundField DataField="TotalOver" HeaderText="الإضافي / Overtime" />
                            <asp:BoundField DataField="Remarks" HeaderText="ملاحظات / Remarks" />
                        </Columns>
                    </asp:GridView>
                    <asp:Panel ID="pnlAdd" runat="server" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
