<%@ Control Language="C#" AutoEventWireup="false" Inherits="ObneDex.Search_CRI" %>
<table>
    <tr>
        <td><asp:CheckBox ID="ChDuration" runat="server" AutoPostBack="true" Text="الدوام / Schedule" /></td>
        <td><asp:DropDownList ID="cmbDuration" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="ChDepartment" runat="server" AutoPostBack="true" Text="القسم / Department" /></td>
        <td><asp:DropDownList ID="cmbDepartment" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="ChGroup" runat="server" AutoPostBack="true" Text="المجموعة / Group" /></td>
        <td><asp:DropDownList ID="cmbGroup" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="chEmpId" runat="server" AutoPostBack="true" Text="رقم الموظف / Employee ID" /></td>
        <td><asp:Panel ID="pnlEmpId" runat="server">
                <asp:Label ID="Label1" runat="server" Text="من / From" />
                <asp:TextBox ID="txtEmpIdFrom" runat="server" />
                <asp:Label ID="Label2" runat="server" Text="إلى / To" />
                <asp:TextBox ID="txtEmpIdTo" runat="server" />
            </asp:Panel></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="Chnationality" runat="server" AutoPostBack="true" Text="الجنسية / Nationality" /></td>
        <td><asp:DropDownList ID="cmbnationality" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="CReligion" runat="server" AutoPostBack="true" Text="الديانة / Religion" /></td>
        <td><asp:DropDownList ID="cmb_religion" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:CheckBox ID="CJob" runat="server" AutoPostBack="true" Text="الوظيفة / Job" /></td>
        <td><asp:DropDownList ID="cmb_job" runat="server" /></td>
    </tr>
</table>
