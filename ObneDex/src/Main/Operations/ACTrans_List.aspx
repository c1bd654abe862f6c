<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.ACTrans_List" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>حركات التحكم في الدخول / Access control transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <asp:Calendar ID="Calendar1" runat="server" Visible="false" />
        <h2><asp:Label ID="Label6" runat="server" Text="حركات التحكم في الدخول / Access control transactions" /></h2>
        <p>
            <asp:Button ID="btn_Prev" runat="server" Text="السابق / Previous" />
            <asp:TextBox ID="txtDate" runat="server" AutoPostBack="true" />
            <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
            <asp:Button ID="btn_Next" runat="server" Text="التالي / Next" />
        </p>
        <p>
            <asp:Label ID="Label43" runat="server" Text="رقم الموظف / Employee ID" />
            <asp:TextBox ID="txtFEmpID" runat="server" />
            <asp:Button ID="btn_Jump" runat="server" Text="انتقال / Jump" />
            <asp:Button ID="btn_Print" runat="server" Text="طباعة / Print" />
        </p>
        <table>
            <tr>
                <td style="vertical-align: top"><asp:TreeView ID="TreeView1" runat="server" /></td>
                <td style="vertical-align: top">
                    <asp:GridView ID="gvTransList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="50" AllowSorting="true"
                        OnRowUpdating="gvPerson_RowUpdating" OnRowDeleting="gvPerson_RowDeleting" OnSorting="gvPerson_Sorting" OnRowDataBound="gvPerson_RowDataBound">
                        <Columns>
                            <asp:CommandField ShowSelectButton="true" ShowEditButton="true" SelectText="اختيار / Select" EditText="تعديل / Edit" UpdateText="حفظ / Update" CancelText="إلغاء / Cancel" />
                            <asp:CommandField ShowDeleteButton="true" DeleteText="حذف / Delete" />
                            <asp:TemplateField HeaderText="م / No">
                                <ItemTemplate><asp:Label ID="lbTrans_ID_" runat="server" Text='<%# Eval("Trans_id") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="Trans_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Trans_id") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="رقم الموظف / Employee ID" SortExpression="Emp_id">
                                <ItemTemplate><asp:Label ID="lbEmp_id_" runat="server" Text='<%# Eval("Emp_id") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="EmP_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Emp_id") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:BoundField DataField="EmpNameA" HeaderText="الاسم" ReadOnly="true" />
                            <asp:BoundField DataField="EmpNameE" HeaderText="Name" ReadOnly="true" />
                            <asp:TemplateField HeaderText="الوقت / Time">
                                <ItemTemplate><asp:Label ID="lbTransTime_" runat="server" Text='<%# Eval("TransTime_") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="Txtime_IN_" runat="server" Text='<%# Eval("TransTime_") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="الخروج / Time out">
                                <EditItemTemplate><asp:TextBox ID="Txtime_Out_" runat="server" /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:CheckBoxField DataField="Check_in" HeaderText="دخول / In" ReadOnly="true" />
                            <asp:CheckBoxField DataField="Check_out" HeaderText="خروج / Out" ReadOnly="true" />
                            <asp:BoundField DataField="deviceId" HeaderText="الجهاز / Device" ReadOnly="true" />
                            <asp:CheckBoxField DataField="ManualEdit" HeaderText="تعديل يدوي / Manual" ReadOnly="true" />
                            <asp:BoundField DataField="Remarks" HeaderText="ملاحظات / Remarks" ReadOnly="true" />
                        </Columns>
                    </asp:GridView>
                </td>
            </tr>
        </table>
        <asp:Panel ID="pnlSelectDate" runat="server" Visible="false" />
    </form>
</body>
</html>
