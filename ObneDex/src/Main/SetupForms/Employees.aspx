<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Employeesaspx" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الموظفون / Employees</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label18" runat="server" Text="بيانات الموظفين / Employees" /></h2>
        <asp:Button ID="btnAdd" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Edit" />
        <asp:Button ID="btnDelete" runat="server" Text="حذف / Delete" OnClientClick="return confirm('Are you sure to delete this employee and all related transactions ?');" />
        <asp:CheckBox ID="cbReadFromFile" runat="server" Text="استيراد من ملف Excel / Import from an Excel file" AutoPostBack="true" />
        <asp:FileUpload ID="FileUploader" runat="server" Visible="false" />
        <asp:Button ID="btnImport" runat="server" Text="استيراد / Import" Visible="false" />
        <table>
            <tr>
                <td valign="top"><asp:TreeView ID="TreeView1" runat="server" ShowLines="true" /></td>
                <td valign="top">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label1" runat="server" Text="رقم الموظف / Employee no." /></td>
                            <td><asp:TextBox ID="txtEmpID" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label6" runat="server" Text="رقم البطاقة / Badge" /></td>
                            <td><asp:TextBox ID="txtBadgeID" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label2" runat="server" Text="الاسم العربي / Arabic name" /></td>
                            <td><asp:TextBox ID="txtEmpNameA" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label7" runat="server" Text="رقم الإقامة / Iqama no." /></td>
                            <td><asp:TextBox ID="txtIqamaID" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label3" runat="server" Text="الاسم الإنجليزي / English name" /></td>
                            <td><asp:TextBox ID="txtEmpNameE" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label8" runat="server" Text="الديانة / Religion" /></td>
                            <td><asp:DropDownList ID="dlReligion" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label4" runat="server" Text="الدوام / Schedule" /></td>
                            <td><asp:DropDownList ID="dlSchedule" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label9" runat="server" Text="الجنسية / Nationality" /></td>
                            <td><asp:DropDownList ID="dlNational" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label5" runat="server" Text="الوظيفة / Job" /></td>
                            <td><asp:DropDownList ID="dlJob" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label12" runat="server" Text="المهمة / Task" /></td>
                            <td><asp:DropDownList ID="dlTask" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label10" runat="server" Text="الإدارة / Department" /></td>
                            <td><asp:DropDownList ID="dlDepartment" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label17" runat="server" Text="البريد / Email" /></td>
                            <td><asp:TextBox ID="txtEmail" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:CheckBox ID="cbAllowLoging" runat="server" Text="السماح بالدخول / Allow login" />
                    <table>
                        <tr>
                            <td><asp:Label ID="Label13" runat="server" Text="كلمة السر / Password" /></td>
                            <td><asp:TextBox ID="txtPassword" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:CheckBox ID="cbIsManager" runat="server" Text="مدير / Manager" />
                    <table>
                        <tr>
                            <td><asp:Label ID="Label14" runat="server" Text="الإدارة التي يديرها / Managed department" /></td>
                            <td><asp:DropDownList ID="dlManagedDepart" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label15" runat="server" Text="المجموعة / Group" /></td>
                            <td><asp:DropDownList ID="dlManagedGroup" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:CheckBox ID="cbAllowOvertime" runat="server" Text="يحسب له إضافي / Overtime" /><br />
                    <asp:CheckBox ID="cbAllowOvertimeHolidays" runat="server" Text="إضافي في العطلات / Overtime on holidays" /><br />
                    <asp:CheckBox ID="CheckBox1" runat="server" Text="إضافي بالساعة / Hourly overtime" /><br />
                    <asp:CheckBox ID="cbAllowBalancing" runat="server" Text="تعويض التأخير / Balance late time" /><br />
                    <asp:CheckBox ID="cbAutoCheckOut" runat="server" Text="خروج تلقائي / Automatic check-out" /><br />
                    <asp:CheckBox ID="cbIgnoreTrans" runat="server" Text="تجاهل الحركات داخل الدوام / Ignore punches within the shift" /><br />
                    <asp:CheckBox ID="cbEmpAccessControl" runat="server" Text="التحكم في الدخول / Access control" /><br />
                    <asp:CheckBox ID="cbAllowPermission" runat="server" Text="يسمح له بالأذونات / Allow permissions" AutoPostBack="true" />
                    <asp:Label ID="Label16" runat="server" Text="أذونات السنة / Permissions a year" Visible="false" />
                    <asp:TextBox ID="txtPermission" runat="server" Visible="false" />
                </td>
            </tr>
        </table>
        <asp:RadioButton ID="rbID" runat="server" Text="بالرقم / By no." GroupName="SearchBy" Checked="true" />
        <asp:RadioButton ID="rbName" runat="server" Text="بالاسم / By name" GroupName="SearchBy" />
        <asp:TextBox ID="txtSearch" runat="server" />
        <asp:Button ID="btnSearch" runat="server" Text="بحث / Search" />
        <asp:Button ID="btnClearSearch" runat="server" Text="إلغاء البحث / Clear search" />
        <asp:GridView ID="gvEmployees" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
    </form>
</body>
</html>
