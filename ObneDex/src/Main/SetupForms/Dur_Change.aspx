<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Dur_Change" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>تغيير دوام مجموعة / Change a group's schedule</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="تغيير دوام مجموعة / Change a group's schedule" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="مجموعة الموظفين / Employee group" /></td>
                <td><asp:DropDownList ID="ddlEmpGroup" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="الدوام الجديد / New schedule" /></td>
                <td><asp:DropDownList ID="ddlScheduleGroup" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="تغيير / Change" OnClientClick="return confirm('Are you sure to change duration?');" />
    </form>
</body>
</html>
