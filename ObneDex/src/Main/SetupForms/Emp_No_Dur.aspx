<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Emp_No_Dur" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>موظفون بلا دوام / Employees with no schedule</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="موظفون بلا دوام / Employees with no schedule" /></h2>
        <table>
            <tr>
                <td valign="top"><asp:GridView ID="gvEmployees" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" /></td>
                <td valign="top">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label2" runat="server" Text="رقم الموظف / Employee no." /></td>
                            <td><asp:TextBox ID="txtEmpID" runat="server" ReadOnly="true" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label6" runat="server" Text="رقم البطاقة / Badge" /></td>
                            <td><asp:TextBox ID="txtBadgeID" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label7" runat="server" Text="الاسم العربي / Arabic name" /></td>
                            <td><asp:TextBox ID="txtEmpNameA" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label3" runat="server" Text="الاسم الإنجليزي / English name" /></td>
                            <td><asp:TextBox ID="txtEmpNameE" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label4" runat="server" Text="الدوام / Schedule" /></td>
                            <td><asp:DropDownList ID="dlSchedule" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:CheckBox ID="cbAllowOvertime" runat="server" Text="يحسب له إضافي / Overtime" /><br />
                    <asp:CheckBox ID="cbAllowOvertimeHolidays" runat="server" Text="إضافي في العطلات / Overtime on holidays" /><br />
                    <asp:CheckBox ID="cbAllowBalancing" runat="server" Text="تعويض التأخير / Balance late time" /><br />
                    <asp:CheckBox ID="cbAutoCheckOut" runat="server" Text="خروج تلقائي / Automatic check-out" /><br />
                    <asp:Button ID="btnSave" runat="server" Text="حفظ / Save" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
