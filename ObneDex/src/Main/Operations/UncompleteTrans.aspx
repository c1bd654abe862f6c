<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.UncompleteTrans" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الحركات غير المكتملة / Uncomplete transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="الحركات غير المكتملة / Uncomplete transactions" /></h2>
        <asp:RadioButtonList ID="rblInOut" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
            <asp:ListItem Value="0" Text="دخول صباحي بدون خروج / Morning in without out" />
            <asp:ListItem Value="1" Text="خروج صباحي بدون دخول / Morning out without in" />
            <asp:ListItem Value="2" Text="دخول مسائي بدون خروج / Evening in without out" />
            <asp:ListItem Value="3" Text="خروج مسائي بدون دخول / Evening out without in" />
            <asp:ListItem Value="4" Text="الكل / All" />
        </asp:RadioButtonList>
        <p>
            <asp:Button ID="btn_Prev" runat="server" Text="الشهر السابق / Previous month" />
            <asp:Button ID="btnMonth" runat="server" Text="عرض الشهر / Show month" />
            <asp:Button ID="btn_Next" runat="server" Text="الشهر التالي / Next month" />
        </p>
        <asp:Panel ID="Panel1" runat="server">
            <asp:Label ID="lblMonth" runat="server" Text="الشهر / Month" />
            <asp:TextBox ID="txtMonth" runat="server" Width="40" />
            <asp:Label ID="lblYear" runat="server" Text="السنة / Year" />
            <asp:TextBox ID="txtYear" runat="server" Width="60" />
        </asp:Panel>
        <p><asp:Label ID="lDate" runat="server" /></p>
        <asp:Button ID="Button4" runat="server" Text="إكمال الحركة المختارة / Complete the selected transaction" />
        <asp:Button ID="Button5" runat="server" Text="إكمال كل الحركات / Complete all transactions" />
        <asp:GridView ID="gvUncompleteTrans" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="50">
            <Columns>
                <asp:CommandField ShowSelectButton="true" ShowEditButton="true" ShowDeleteButton="true" SelectText="اختيار / Select" EditText="تعديل / Edit" UpdateText="حفظ / Update" CancelText="إلغاء / Cancel" DeleteText="حذف / Delete" />
                <asp:TemplateField HeaderText="التاريخ / Date">
                    <ItemTemplate><asp:Label ID="lbTrans_Date_" runat="server" Text='<%# Eval("TransDate") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="Trans_Date_" runat="server" ReadOnly="true" Text='<%# Eval("Trans_date") %>' /></EditItemTemplate>
                </asp:TemplateField>
                <asp:TemplateField HeaderText="رقم الموظف / Employee ID">
                    <ItemTemplate><asp:Label ID="lbEmp_id_" runat="server" Text='<%# Eval("Emp_id") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="EmP_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Emp_id") %>' /></EditItemTemplate>
                </asp:TemplateField>
                <asp:BoundField DataField="EmpNameA" HeaderText="الاسم" ReadOnly="true" />
                <asp:BoundField DataField="EmpNameE" HeaderText="Name" ReadOnly="true" />
                <asp:BoundField DataField="FirmNameA" HeaderText="القسم" ReadOnly="true" />
                <asp:BoundField DataField="FirmNameE" HeaderText="Department" ReadOnly="true" />
                <asp:TemplateField HeaderText="م / No">
                    <ItemTemplate><asp:Label ID="lbTrans_ID_" runat="server" Text='<%# Eval("Trans_id") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="Trans_ID_" runat="server" ReadOnly="true" Text='<%# Eval("Trans_id") %>' /></EditItemTemplate>
                </asp:TemplateField>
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
                <asp:TemplateField HeaderText="ملاحظات / Remarks">
                    <ItemTemplate><asp:Label ID="lbRemarks_" runat="server" Text='<%# Eval("Remarks") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:TextBox ID="TxRemarks_" runat="server" Text='<%# Eval("Remarks") %>' /></EditItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
