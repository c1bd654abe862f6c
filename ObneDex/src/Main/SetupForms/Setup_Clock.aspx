<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.ClockSetup" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الساعات / Clocks</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <asp:Panel ID="Panel1" runat="server">
            <h2><asp:Label ID="Label1" runat="server" Text="تعريف الساعات / Clock definitions" /></h2>
            <table>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="رقم الساعة / Clock no." /></td>
                    <td><asp:TextBox ID="txtClockID" runat="server" /></td>
                    <td><asp:CheckBox ID="cbAutoPoll" runat="server" Text="سحب تلقائي / Autopoll" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="رقم الطرفية / Terminal no." /></td>
                    <td><asp:TextBox ID="txtTerminalID" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="اسم الساعة / Clock name" /></td>
                    <td><asp:TextBox ID="txtClockname" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="طريقة الاتصال / Connection" /></td>
                    <td><asp:DropDownList ID="ddlConnType" runat="server" AutoPostBack="true">
                            <asp:ListItem Value="Serial" Text="Serial" Selected="True" />
                            <asp:ListItem Value="Modem" Text="Modem" />
                            <asp:ListItem Value="TCP/IP" Text="TCP/IP" />
                        </asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label6" runat="server" Text="نوع الساعة / Clock type" /></td>
                    <td><asp:DropDownList ID="ddlClocktype" runat="server" /></td>
                </tr>
            </table>
            <asp:Button ID="btnAdd" runat="server" Text="إضافة / Add" />
            <asp:Button ID="btnUpdate" runat="server" Text="تعديل / Edit" />
            <asp:Button ID="btnDelete" runat="server" Text="حذف / Delete" OnClientClick="return confirm('Are you sure to delete this clock setting ?');" />
        </asp:Panel>
        <asp:Panel ID="PSerial" runat="server">
            <h3><asp:Label ID="Label11" runat="server" Text="منفذ تسلسلي / Serial port" /></h3>
            <asp:Label ID="Label12" runat="server" Text="إعدادات الاتصال / Connection settings" />
            <table>
                <tr>
                    <td><asp:Label ID="Label13" runat="server" Text="المنفذ / COM" /></td>
                    <td><asp:TextBox ID="txtSerialCOM" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label14" runat="server" Text="السرعة / Baud rate" /></td>
                    <td><asp:TextBox ID="txtSerialBaud" runat="server" /></td>
                </tr>
            </table>
        </asp:Panel>
        <asp:Panel ID="PModem" runat="server">
            <h3><asp:Label ID="Label15" runat="server" Text="مودم / Modem" /></h3>
            <asp:Label ID="Label16" runat="server" Text="إعدادات الاتصال / Connection settings" />
            <table>
                <tr>
                    <td><asp:Label ID="Label17" runat="server" Text="المنفذ / COM" /></td>
                    <td><asp:TextBox ID="txtModemCOM" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label18" runat="server" Text="السرعة / Baud rate" /></td>
                    <td><asp:TextBox ID="txtModemBaud" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label19" runat="server" Text="الانتظار / Wait" /></td>
                    <td><asp:TextBox ID="txtModemWAIT" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label20" runat="server" Text="أمر التهيئة / Init string" /></td>
                    <td><asp:TextBox ID="txtModemInitStr" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label21" runat="server" Text="طريقة الطلب / Dial mode" /></td>
                    <td><asp:TextBox ID="txtModemDialMode" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label22" runat="server" Text="رقم الهاتف / Phone no." /></td>
                    <td><asp:TextBox ID="txtModemPhone" runat="server" /></td>
                </tr>
            </table>
        </asp:Panel>
        <asp:Panel ID="PTCPIP" runat="server">
            <h3><asp:Label ID="Label23" runat="server" Text="شبكة / TCP/IP" /></h3>
            <asp:Label ID="Label24" runat="server" Text="إعدادات الاتصال / Connection settings" />
            <table>
                <tr>
                    <td><asp:Label ID="Label25" runat="server" Text="عنوان IP / IP address" /></td>
                    <td><asp:TextBox ID="txtTCPIPAddress" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label26" runat="server" Text="المنفذ / TCP port" /></td>
                    <td><asp:TextBox ID="txtTCPPort" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label27" runat="server" Text="المستخدم / User name" /></td>
                    <td><asp:TextBox ID="txtTCPUserName" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label28" runat="server" Text="كلمة السر / Password" /></td>
                    <td><asp:TextBox ID="txtTCPPassword" runat="server" /></td>
                </tr>
            </table>
        </asp:Panel>
        <asp:GridView ID="gvClocks" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" />
    </form>
</body>
</html>
