<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Permissions_List" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الأذونات / Permissions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="أذونات الموظفين / Employees' permissions" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="الموظف / Employee" /></td>
                <td><asp:DropDownList ID="ddlEmpName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="التاريخ / Date" /></td>
                <td><asp:TextBox ID="txtDate" runat="server" />
                    <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDate" PopupButtonID="imgPopup" Format="dd/MM/yyyy" />
                    <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="CAccepted" runat="server" Text="مقبول / Accepted" /></td>
                <td><asp:CheckBox ID="cbWholeDay" runat="server" Text="يوم كامل / Whole day" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label41" runat="server" Text="من الساعة / Time in" /></td>
                <td><asp:TextBox ID="txttimeIN" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label42" runat="server" Text="إلى الساعة / Time out" /></td>
                <td><asp:TextBox ID="TxtTimeOut" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Labelw4" runat="server" Text="السبب / Reason" /></td>
                <td><asp:TextBox ID="txtRemarks" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="btn_Add" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btn_Edit" runat="server" Text="تعديل / Edit" />
        <asp:Button ID="btn_Del" runat="server" Text="حذف / Delete" OnClientClick="return confirm('Are you sure to delete this permission ?');" />
        <asp:Button ID="btn_Post" runat="server" Text="اعتماد / Post" OnClientClick="return confirm('سيتم اعتماد هذه الحركة / This Record Will be Posted. Are you sure ?');" />
        <asp:GridView ID="gvPermissions" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" />
    </form>
</body>
</html>
