<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Change_Previous_Shifts" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تغيير الدوام السابق / Change previous shifts</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="تغيير دوام السجلات السابقة / Change the shift of previous records" /></h2>
        <asp:Calendar ID="CalFrom" runat="server" />
        <asp:Calendar ID="CalTo" runat="server" />
        <table>
            <tr>
                <td><asp:Label ID="Label5" runat="server" Text="من تاريخ / From date" /></td>
                <td><asp:TextBox ID="txtFromDate" runat="server" />
                    <asp:Button ID="btnFromDate" runat="server" Text="..." CausesValidation="false" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="إلى تاريخ / To date" /></td>
                <td><asp:TextBox ID="txtToDate" runat="server" />
                    <asp:Button ID="btnToDate" runat="server" Text="..." CausesValidation="false" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label6" runat="server" Text="الدوام الجديد / New schedule" /></td>
                <td><asp:DropDownList ID="ddlScheduleGroup" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cbDepartment" runat="server" AutoPostBack="true" Text="القسم / Department" /></td>
                <td><asp:DropDownList ID="ddlDepartment" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cbGroup" runat="server" AutoPostBack="true" Text="المجموعة / Group" /></td>
                <td><asp:DropDownList ID="ddlEmpGroup" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cbEmpRange" runat="server" AutoPostBack="true" Text="رقم الموظف من / Employee number from" /></td>
                <td><asp:TextBox ID="txtEmpFrom" runat="server" />
                    <asp:Label ID="lblTo" runat="server" Text="إلى / To" />
                    <asp:TextBox ID="txtEmpTo" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="تغيير / Change" OnClientClick="return confirm('Are you sure to change previous shift?');" />
    </form>
</body>
</html>
