<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.DurationGroups" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الدوامات / Schedules</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="مجموعات الدوام / Schedule groups" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="رقم الدوام / Schedule no." /></td>
                <td><asp:TextBox ID="txtDur_id" runat="server" /></td>
                <td><asp:Button ID="btnDurDetails" runat="server" Text="أوقات الدوام / Day times" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="الاسم العربي / Arabic name" /></td>
                <td><asp:TextBox ID="txtNameA" runat="server" /></td>
                <td><asp:Button ID="btnDurDetails0" runat="server" Text="موظفو الدوام / Employees" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="الاسم الإنجليزي / English name" /></td>
                <td><asp:TextBox ID="txtNameE" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label11" runat="server" Text="نوع الدوام / Shift type" /></td>
                <td><asp:DropDownList ID="dlShifttype" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label7" runat="server" Text="من تاريخ / Start date" /></td>
                <td><asp:TextBox ID="txtstDate" runat="server" />
                    <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
                    <asp:Calendar ID="Calendar2" runat="server" Visible="false" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label8" runat="server" Text="إلى تاريخ / End date" /></td>
                <td><asp:TextBox ID="txtenddate" runat="server" />
                    <asp:ImageButton ID="imgPopup0" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
                    <asp:Calendar ID="Calendar3" runat="server" Visible="false" /></td>
            </tr>
        </table>
        <asp:Button ID="btnNew" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Edit" />
        <asp:Button ID="btnDel" runat="server" Text="حذف / Delete" />
        <asp:Label ID="LblError" runat="server" ForeColor="Red" />
        <asp:GridView ID="gvDurGroups" runat="server" AutoGenerateColumns="false" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20">
            <Columns>
                <asp:BoundField DataField="Dur_id" HeaderText="الرقم / No." />
                <asp:BoundField DataField="Name_a" HeaderText="الاسم العربي / Arabic name" />
                <asp:BoundField DataField="Name_e" HeaderText="الاسم الإنجليزي / English name" />
                <asp:BoundField DataField="TypeName_e" HeaderText="النوع / Type" />
                <asp:BoundField DataField="DutyStr" HeaderText="ساعات العمل / Duty" />
                <asp:BoundField DataField="Start_dateStr" HeaderText="من / From" />
                <asp:BoundField DataField="End_dateStr" HeaderText="إلى / To" />
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
