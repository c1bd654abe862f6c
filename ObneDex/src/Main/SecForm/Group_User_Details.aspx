<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Group_User_Details" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>المستخدمون والمجموعات / Users and groups</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <asp:Button ID="btnAddGroup" runat="server" Text="مجموعة جديدة / New group" CausesValidation="false" />
        <asp:Button ID="btnAddUser" runat="server" Text="مستخدم جديد / New user" CausesValidation="false" />
        <table>
            <tr>
                <td valign="top">
                    <asp:Label ID="Label1" runat="server" Text="المجموعات والمستخدمون / Groups and users" />
                    <asp:TreeView ID="TreeView1" runat="server" ShowLines="true" />
                </td>
                <td valign="top">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label2" runat="server" Text="الاسم / Name" /></td>
                            <td><asp:TextBox ID="xUser_name" runat="server" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="xUser_name" Display="Dynamic"
                                    ErrorMessage="الاسم مطلوب / The name is required" /></td>
                            <td><asp:Label ID="Label6" runat="server" Text="الهاتف / Phone" /></td>
                            <td><asp:TextBox ID="xPhone" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label3" runat="server" Text="المجموعة / Group" /></td>
                            <td><asp:TextBox ID="lbgroupName" runat="server" ReadOnly="true" /></td>
                            <td><asp:Label ID="Label7" runat="server" Text="البريد / Email" /></td>
                            <td><asp:TextBox ID="xEmail" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label4" runat="server" Text="كلمة السر / Password" /></td>
                            <td><asp:TextBox ID="xUser_pass" runat="server" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="xUser_pass" Display="Dynamic"
                                    ErrorMessage="كلمة السر مطلوبة / The password is required" /></td>
                            <td><asp:CheckBox ID="xExpired" runat="server" Text="منتهي / Expired" /></td>
                            <td><asp:CheckBox ID="xExpire_date" runat="server" Text="له تاريخ انتهاء / Expires" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label5" runat="server" Text="تأكيد كلمة السر / Confirm password" /></td>
                            <td><asp:TextBox ID="xpass" runat="server" />
                                <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="xpass" ControlToCompare="xUser_pass" Display="Dynamic"
                                    ErrorMessage="كلمتا السر غير متطابقتين / The passwords do not match" /></td>
                            <td><asp:Label ID="Label9" runat="server" Text="تاريخ الانتهاء / Expiry date" /></td>
                            <td><asp:TextBox ID="xExpire_date_" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:Label ID="Label10" runat="server" Text="صلاحيات المجموعة / Group rights" /><br />
                    <asp:CheckBox ID="xGAddUser" runat="server" Text="إضافة مستخدم / Add a user" />
                    <asp:CheckBox ID="xGGDelete" runat="server" Text="حذف مجموعة / Delete a group" />
                    <asp:CheckBox ID="xGGAdd" runat="server" Text="إضافة مجموعة / Add a group" /><br />
                    <asp:CheckBox ID="xGDeleteUser" runat="server" Text="حذف مستخدم / Delete a user" />
                    <asp:CheckBox ID="xGEditPerm" runat="server" Text="تعديل الصلاحيات / Edit rights" />
                    <asp:CheckBox ID="xGViewUserLog" runat="server" Text="سجل المستخدم / View the user log" /><br />
                    <asp:Button ID="btnSave" runat="server" Text="حفظ / Save" />
                    <asp:Button ID="btnCancel" runat="server" Text="تراجع / Cancel" CausesValidation="false" />
                    <asp:Button ID="btnDelete" runat="server" Text="حذف / Delete" CausesValidation="false" OnClientClick="return confirm('هل أنت متأكد؟ / Are you sure?');" />
                    <asp:Button ID="btnLog" runat="server" Text="السجل / Log" CausesValidation="false" />
                    <br />
                    <asp:Label ID="Label11" runat="server" Text="صلاحيات الشاشات / Screen rights" /><br />
                    <asp:CheckBox ID="ChOperateAll" runat="server" Text="فتح الكل / Open all" AutoPostBack="true" CausesValidation="false" />
                    <asp:CheckBox ID="ChAddAll" runat="server" Text="إضافة الكل / Add all" AutoPostBack="true" CausesValidation="false" />
                    <asp:CheckBox ID="ChEditAll" runat="server" Text="تعديل الكل / Edit all" AutoPostBack="true" CausesValidation="false" />
                    <asp:CheckBox ID="ChDeleteAll" runat="server" Text="حذف الكل / Delete all" AutoPostBack="true" CausesValidation="false" />
                    <asp:GridView ID="gvTransList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" OnRowUpdating="gvPerson_RowUpdating">
                        <Columns>
                            <asp:CommandField ShowEditButton="true" EditText="تعديل / Edit" UpdateText="حفظ / Update" CancelText="إلغاء / Cancel" CausesValidation="false" />
                            <asp:TemplateField HeaderText="الرقم / No.">
                                <ItemTemplate><asp:Label ID="lbSec_ID_" runat="server" Text='<%# Eval("Sec_ID") %>' /></ItemTemplate>
                                <EditItemTemplate><asp:TextBox ID="Sec_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Sec_ID") %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:BoundField DataField="Sec_name" HeaderText="المفتاح / Key" ReadOnly="true" />
                            <asp:BoundField DataField="FormNameA" HeaderText="الشاشة / Screen" ReadOnly="true" />
                            <asp:TemplateField HeaderText="فتح / Open">
                                <ItemTemplate><asp:CheckBox ID="cb_CanOperate_" runat="server" Enabled="false" Checked='<%# Eval("CanOperate") as bool? == true %>' /></ItemTemplate>
                                <EditItemTemplate><asp:CheckBox ID="cb_CanOperate" runat="server" Checked='<%# Eval("CanOperate") as bool? == true %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="إضافة / Add">
                                <ItemTemplate><asp:CheckBox ID="cb_CanAdd_" runat="server" Enabled="false" Checked='<%# Eval("CanAdd") as bool? == true %>' /></ItemTemplate>
                                <EditItemTemplate><asp:CheckBox ID="cb_CanAdd" runat="server" Checked='<%# Eval("CanAdd") as bool? == true %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="تعديل / Edit">
                                <ItemTemplate><asp:CheckBox ID="cb_CanEdit_" runat="server" Enabled="false" Checked='<%# Eval("CanEdit") as bool? == true %>' /></ItemTemplate>
                                <EditItemTemplate><asp:CheckBox ID="cb_CanEdit" runat="server" Checked='<%# Eval("CanEdit") as bool? == true %>' /></EditItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="حذف / Delete">
                                <ItemTemplate><asp:CheckBox ID="cb_CanDelete_" runat="server" Enabled="false" Checked='<%# Eval("CanDelete") as bool? == true %>' /></ItemTemplate>
                                <EditItemTemplate><asp:CheckBox ID="cb_CanDelete" runat="server" Checked='<%# Eval("CanDelete") as bool? == true %>' /></EditItemTemplate>
                            </asp:TemplateField>
                        </Columns>
                    </asp:GridView>
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
