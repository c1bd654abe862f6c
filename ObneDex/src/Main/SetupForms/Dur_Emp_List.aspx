<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Dur_Emp_List" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>موظفو الدوام / Employees of the schedule</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="موظفو الدوام / Employees of the schedule" /></h2>
        <table>
            <tr>
                <td valign="top"><asp:TreeView ID="TreeView1" runat="server" ShowLines="true" /></td>
                <td valign="top">
                    <asp:GridView ID="gvEmployees" runat="server" AutoGenerateColumns="false" AutoGenerateSelectButton="true">
                        <Columns>
                            <asp:BoundField DataField="Emp_id" HeaderText="الرقم / No." DataFormatString="{0:0.##}" />
                            <asp:BoundField DataField="Name_a" HeaderText="الاسم العربي / Arabic name" />
                            <asp:BoundField DataField="Name_e" HeaderText="الاسم الإنجليزي / English name" />
                        </Columns>
                    </asp:GridView>
                    <asp:Button ID="btn_Add" runat="server" Text="إضافة الموظف / Add the employee" />
                    <asp:Button ID="btnaddall" runat="server" Text="إضافة كل الموظفين / Add all employees" />
                    <asp:Button ID="btnAddAllEmployess" runat="server" Text="إضافة موظفي الإدارة / Add the department's employees" />
                    <asp:Button ID="btnClear" runat="server" Text="حذف الكل / Remove all" />
                </td>
            </tr>
        </table>
        <asp:GridView ID="gvTransList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" AllowSorting="true"
            OnRowDataBound="gvPerson_RowDataBound" OnRowUpdating="gvPerson_RowUpdating" OnRowDeleting="gvPerson_RowDeleting" OnSorting="gvPerson_Sorting">
            <Columns>
                <asp:CommandField ShowEditButton="true" EditText="تعديل / Edit" UpdateText="حفظ / Update" CancelText="إلغاء / Cancel" CausesValidation="false" />
                <asp:CommandField ShowDeleteButton="true" DeleteText="حذف / Delete" />
                <asp:TemplateField HeaderText="الرقم / No." SortExpression="Emp_id">
                    <ItemTemplate><asp:Label ID="lbEmp_id_" runat="server" Text='<%# Eval("Emp_id", "{0:0.##}") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="EmP_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Emp_id", "{0:0.##}") %>' /></EditItemTemplate>
                </asp:TemplateField>
                <asp:BoundField DataField="Name_a" HeaderText="الاسم العربي / Arabic name" ReadOnly="true" SortExpression="Name_a" />
                <asp:BoundField DataField="Name_e" HeaderText="الاسم الإنجليزي / English name" ReadOnly="true" SortExpression="Name_e" />
                <asp:TemplateField HeaderText="الدوام / Schedule">
                    <ItemTemplate><asp:Label ID="lbDur_id_" runat="server" Text='<%# Eval("Dur_id") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="txtDur_id" runat="server" ReadOnly="true" Text='<%# Eval("Dur_id") %>' /></EditItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="من تاريخ / Start date">
                    <ItemTemplate><asp:Label ID="lbStart_Date_" runat="server" Text='<%# Eval("Start_Date_") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="TxtStart_Date_" runat="server" Text='<%# Eval("Start_Date_") %>' />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="TxtStart_Date_" Format="dd/MM/yyyy" /></EditItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="إلى تاريخ / End date">
                    <ItemTemplate><asp:Label ID="lbEnd_Date_" runat="server" Text='<%# Eval("End_Date_") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="TxtEnd_Date_" runat="server" Text='<%# Eval("End_Date_") %>' />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="TxtEnd_Date_" Format="dd/MM/yyyy" /></EditItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
