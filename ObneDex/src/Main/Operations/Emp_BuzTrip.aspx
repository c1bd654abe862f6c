<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.EmpBusinessTrips" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>مهمات العمل / Employee business trips</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="مهمات العمل / Employee business trips" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="الموظف / Employee" /></td>
                <td><asp:DropDownList ID="ddlEmpName" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="من تاريخ / Start date" /></td>
                <td><asp:TextBox ID="txtStartDate" runat="server" />
                    <asp:Button ID="Button1" runat="server" Text="..." />
                    <asp:Calendar ID="Calendar1" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label7" runat="server" Text="إلى تاريخ / End date" /></td>
                <td><asp:TextBox ID="txtEndDate" runat="server" />
                    <asp:Button ID="btnToDate" runat="server" Text="..." />
                    <asp:Calendar ID="ToDate" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label4" runat="server" Text="المدة بالأيام / Period (days)" /></td>
                <td><asp:TextBox ID="txtPeriod" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label5" runat="server" Text="النوع / Type" /></td>
                <td><asp:DropDownList ID="ddlVacType" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label1" runat="server" Text="الوصف / Description" /></td>
                <td><asp:TextBox ID="txtDesc" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="btnAdd" runat="server" Text="إضافة / Add" />
        <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Update" />
        <asp:Button ID="btnDelete" runat="server" Text="حذف / Delete" OnClientClick="return confirm('Are you sure to delete this vacation and all related transactions ?');" />
        <p>
            <asp:RadioButton ID="rbID" runat="server" AutoPostBack="true" Text="رقم الموظف / Employee ID" />
            <asp:RadioButton ID="rbName" runat="server" AutoPostBack="true" Text="الوصف / Description" />
            <asp:TextBox ID="txtSearch" runat="server" />
            <asp:Button ID="btnSearch" runat="server" Text="بحث / Search" />
            <asp:Button ID="btnClearSearch" runat="server" Text="إلغاء البحث / Clear search" />
        </p>
        <asp:GridView ID="gvEmpVacs" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" AllowPaging="true" PageSize="20" />
        <asp:SqlDataSource ID="SqlDataSource1" runat="server" SelectCommand="SELECT * FROM [Emp_Vac] WHERE ([Trans_Type] = @Trans_Type)">
            <SelectParameters>
                <asp:Parameter Name="Trans_Type" Type="Int32" DefaultValue="2" />
            </SelectParameters>
        </asp:SqlDataSource>
    </form>
</body>
</html>
