<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.TransList" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الحركات / Transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="حركات الموظفين / Employees' transactions" /></h2>
        <p>
            <asp:Label ID="Label43" runat="server" Text="رقم الموظف / Employee ID" />
            <asp:TextBox ID="txtFEmpID" runat="server" />
            <asp:Button ID="btn_Jump" runat="server" Text="انتقال / Jump" />
        </p>
        <p>
            <asp:Button ID="btn_Prev" runat="server" Text="السابق / Previous" />
            <asp:TextBox ID="txtDate" runat="server" AutoPostBack="true" />
            <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
            <asp:Button ID="btn_Next" runat="server" Text="التالي / Next" />
            <asp:Button ID="btn_AddTrans" runat="server" Text="إضافة حركة / Add transaction" />
            <asp:Button ID="btn_Print" runat="server" Text="طباعة / Print" />
            <asp:Button ID="btnChangeAll" runat="server" Text="تغيير تاريخ الكل / Change date of all" />
            <asp:Button ID="btnAddPermission" runat="server" Text="إضافة إذن / Add permission" />
        </p>
        <asp:Calendar ID="Calendar1" runat="server" Visible="false" />
        <asp:Calendar ID="Calendar2" runat="server" Visible="false" />
        <p>
            <asp:Button ID="mniAddPermitionorder1" runat="server" Text="طلب إذن / Permission order" Visible="false" />
            <asp:Button ID="mniAddStartofdayPermission1" runat="server" Text="إذن بداية اليوم / Start of day permission" Visible="false" />
            <asp:Button ID="mniAddEndofdayPermission1" runat="server" Text="إذن نهاية اليوم / End of day permission" Visible="false" />
        </p>
        <asp:Panel ID="pnlPerm" runat="server" Visible="false">
            <table>
                <tr>
                    <td colspan="2"><asp:Label ID="Label1" runat="server" Text="إذن / Permission" />
                        <asp:RadioButton ID="rbstartday" runat="server" GroupName="PermDay" Text="بداية اليوم / Start of day" />
                        <asp:RadioButton ID="rbDayEnd" runat="server" GroupName="PermDay" Text="نهاية اليوم / End of day" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="الموظف / Employee" /></td>
                    <td><asp:DropDownList ID="DLEmpPermistion" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="التاريخ / Date" /></td>
                    <td><asp:TextBox ID="txtdatePrem" runat="server" />
                        <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                        <asp:CheckBox ID="CAccepted" runat="server" Text="مقبول / Accepted" />
                        <asp:Calendar ID="Calendar3" runat="server" Visible="false" />
                        <asp:CheckBox ID="cbWholeDay" runat="server" Text="يوم كامل / Whole day" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="من الساعة / Time in" /></td>
                    <td><asp:TextBox ID="txttimeinPerm" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label8" runat="server" Text="إلى الساعة / Time out" /></td>
                    <td><asp:TextBox ID="txttimeOutPerm" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label9" runat="server" Text="السبب / Reason" /></td>
                    <td><asp:TextBox ID="txtRemPerm" runat="server" /></td>
                </tr>
            </table>
            <asp:Button ID="btnAddPermn" runat="server" Text="إضافة / Add" />
            <asp:Button ID="btnCancelPerm" runat="server" Text="إلغاء / Cancel" />
        </asp:Panel>
        <asp:Label ID="LblError" runat="server" ForeColor="Red" />
        <asp:Panel ID="pnlSelectDate" runat="server" Visible="false">
            <asp:Label ID="Label44" runat="server" Text="التاريخ الجديد / New date" />
            <asp:TextBox ID="txtDateChangeAll" runat="server" AutoPostBack="true" />
            <asp:ImageButton ID="imgPopup3" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
            <asp:Button ID="Button1" runat="server" Text="تغيير / Change" OnClientClick="return confirm('سيتم تغيير كل تاريخ الحركات / Transactions date will be changed. Are you sure ?');" />
        </asp:Panel>
        <asp:Panel ID="pnlAdd" runat="server" Visible="false">
            <table>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="الموظف / Employee" /></td>
                    <td><asp:TextBox ID="txtEmpID" runat="server" AutoPostBack="true" />
                        <asp:DropDownList ID="ddlEmpName" runat="server" AutoPostBack="true" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="التاريخ / Date" /></td>
                    <td><asp:TextBox ID="txtDate2" runat="server" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtDate2" PopupButtonID="imgPopup1" Format="dd/MM/yyyy" />
                        <asp:ImageButton ID="imgPopup1" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label41" runat="server" Text="وقت الدخول / Time in" /></td>
                    <td><asp:TextBox ID="txttimeIN" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label42" runat="server" Text="وقت الخروج / Time out" /></td>
                    <td><asp:TextBox ID="TxtTimeOut" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Labelw4" runat="server" Text="ملاحظات / Remarks" /></td>
                    <td><asp:TextBox ID="txtRemarks" runat="server" /></td>
                </tr>
            </table>
            <asp:LinkButton ID="lbtnSubmit" runat="server" Text="حفظ / Submit" />
            <asp:LinkButton ID="lbtnCancel" runat="server" Text="إلغاء / Cancel" />
        </asp:Panel>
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
                            <asp:TemplateField HeaderText="الدخول / Time in">
                                <ItemTemplate><asp:Label ID="lbTime_IN_" runat="server" Text='<%# Eval("TimeIn") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="Txtime_IN_" runat="server" Text='<%# Eval("TimeIn") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="الخروج / Time out">
                                <ItemTemplate><asp:Label ID="lbTime_Out_" runat="server" Text='<%# Eval("TimeOut") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="Txtime_Out_" runat="server" Text='<%# Eval("TimeOut") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:CheckBoxField DataField="Check_in" HeaderText="دخول / In" ReadOnly="true" />
                            <asp:CheckBoxField DataField="Check_out" HeaderText="خروج / Out" ReadOnly="true" />
                            <asp:CheckBoxField DataField="Posted" HeaderText="مرحل / Posted" ReadOnly="true" />
                            <asp:CheckBoxField DataField="ManualEdit" HeaderText="تعديل يدوي / Manual" ReadOnly="true" />
                            <asp:BoundField DataField="Remarks" HeaderText="ملاحظات / Remarks" ReadOnly="true" />
                        </Columns>
                    </asp:GridView>
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
