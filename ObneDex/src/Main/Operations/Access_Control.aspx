<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Access_Control" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>التحكم في الأبواب / Access control</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label33" runat="server" Text="برمجة أجهزة التحكم في الأبواب / Access control devices" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label31" runat="server" Text="نوع الساعة / Clock type" /></td>
                <td><%-- Mono's DropDownList raises SelectedIndexChanged only, never TextChanged: the page's TextChanged handler is hung on it here. --%>
                    <asp:DropDownList ID="cmbType" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cmbType_TextChanged" /></td>
                <td><asp:Label ID="Label32" runat="server" Text="الساعة / Clock" /></td>
                <td><asp:DropDownList ID="CmbClocks" runat="server" /></td>
                <td><asp:Button ID="btnOk" runat="server" Text="اتصال / Connect" /></td>
            </tr>
        </table>
        <asp:Label ID="lberr" runat="server" ForeColor="Red" />
        <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
            <Items>
                <asp:MenuItem Text="DuoPass" Value="0" Selected="true" />
                <asp:MenuItem Text="ZKem" Value="1" />
            </Items>
        </asp:Menu>
        <asp:MultiView ID="MultiView1" runat="server" ActiveViewIndex="0">
            <asp:View ID="Tab1" runat="server">
                <asp:Label ID="Label10" runat="server" Text="الأبواب / Doors" />
                <p>
                    <asp:Button ID="Button1" runat="server" Text="فتح الباب / Open door" />
                    <asp:Button ID="Button3" runat="server" Text="إغلاق إجباري / Force close" />
                    <asp:Button ID="Button2" runat="server" Text="فتح إجباري / Force open" />
                    <asp:Button ID="Button4" runat="server" Text="حالة الباب / Door status" />
                    <asp:Button ID="Button5" runat="server" Text="ضبط وقت الفتح / Set door open time" />
                </p>
                <table>
                    <tr><td><asp:Label ID="Label4" runat="server" Text="من (ساعة:دقيقة) / From (h:m)" /></td>
                        <td><asp:TextBox ID="stH" runat="server" Width="40" /><asp:TextBox ID="stM" runat="server" Width="40" /></td></tr>
                    <tr><td><asp:Label ID="Label5" runat="server" Text="إلى (ساعة:دقيقة) / To (h:m)" /></td>
                        <td><asp:TextBox ID="endH" runat="server" Width="40" /><asp:TextBox ID="EndM" runat="server" Width="40" /></td></tr>
                </table>
            </asp:View>
            <asp:View ID="Tab2" runat="server">
                <table>
                    <tr><td style="vertical-align: top">
                    <asp:Label ID="Label11" runat="server" Text="المنطقة الزمنية / Time zone" />
                    <asp:Button ID="cmdTzInfo" runat="server" Text="ضبط / Set TZ" />
                    <asp:TextBox ID="txtTzIndex" runat="server" Width="40" />
                    <table>
                        <tr><td><asp:Label ID="Label7" runat="server" Text="الأحد / Sunday" /></td><td><asp:TextBox ID="txt7" runat="server" Width="50" /></td><td><asp:TextBox ID="txt77" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label1" runat="server" Text="الاثنين / Monday" /></td><td><asp:TextBox ID="txt1" runat="server" Width="50" /></td><td><asp:TextBox ID="txt11" runat="server" Width="50" /></td></tr>
                        <tr><td colspan="3"><asp:Button ID="cmdTzInfo0" runat="server" Text="قراءة / Get TZ" /></td></tr>
                        <tr><td><asp:Label ID="Label2" runat="server" Text="الثلاثاء / Tuesday" /></td><td><asp:TextBox ID="txt2" runat="server" Width="50" /></td><td><asp:TextBox ID="txt22" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label3" runat="server" Text="الأربعاء / Wednesday" /></td><td><asp:TextBox ID="txt3" runat="server" Width="50" /></td><td><asp:TextBox ID="txt33" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label6" runat="server" Text="الخميس / Thursday" /></td><td><asp:TextBox ID="txt4" runat="server" Width="50" /></td><td><asp:TextBox ID="txt44" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label12" runat="server" Text="الجمعة / Friday" /></td><td><asp:TextBox ID="txt5" runat="server" Width="50" /></td><td><asp:TextBox ID="txt55" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label13" runat="server" Text="السبت / Saturday" /></td><td><asp:TextBox ID="txt6" runat="server" Width="50" /></td><td><asp:TextBox ID="txt66" runat="server" Width="50" /></td></tr>
                    </table>
                    <asp:ListBox ID="lstTz" runat="server" Rows="7" />
                    </td><td style="vertical-align: top">
                    <asp:Button ID="cmdSetUserGroup" runat="server" Text="ضبط مجموعة المستخدم / Set user group" />
                    <asp:Button ID="cdmGUGroup" runat="server" Text="قراءة مجموعة المستخدم / Get user group" />
                    <br /><asp:Label ID="Label14" runat="server" Text="رقم المستخدم / User ID" />
                    <asp:TextBox ID="txtSUGID" runat="server" Width="60" />
                    <asp:ListBox ID="lsUserGroup" runat="server" />
                    <br /><asp:Label ID="Label15" runat="server" Text="المجموعة / Group" />
                    <asp:DropDownList ID="cmbGroupID" runat="server">
                        <asp:ListItem Value="1" Text="1" /><asp:ListItem Value="2" Text="2" /><asp:ListItem Value="3" Text="3" /><asp:ListItem Value="4" Text="4" /><asp:ListItem Value="5" Text="5" />
                    </asp:DropDownList>
                    <asp:Button ID="Button6" runat="server" Text="ضبط المجموعة لموظفيها / Set group of its employees" />
                    <br /><asp:Button ID="cmdOpenDoor" runat="server" Text="فتح الباب / Unlock door" />
                    </td></tr>
                    <tr><td style="vertical-align: top">
                    <asp:Button ID="cmdSetUnlockGroups" runat="server" Text="ضبط مجموعات الفتح / Set unlock groups" />
                    <table>
                        <tr><td><asp:Label ID="Label23" runat="server" Text="تركيبة 1 / Combination 1" /></td><td><asp:TextBox ID="txtGrp1" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label9" runat="server" Text="تركيبة 2 / Combination 2" /></td><td><asp:TextBox ID="txtGrp2" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label17" runat="server" Text="تركيبة 3 / Combination 3" /></td><td><asp:TextBox ID="txtGrp3" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label24" runat="server" Text="تركيبة 4 / Combination 4" /></td><td><asp:TextBox ID="txtGrp4" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label25" runat="server" Text="تركيبة 5 / Combination 5" /></td><td><asp:TextBox ID="txtGrp5" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label26" runat="server" Text="تركيبة 6 / Combination 6" /></td><td><asp:TextBox ID="txtGrp6" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label27" runat="server" Text="تركيبة 7 / Combination 7" /></td><td><asp:TextBox ID="txtGrp7" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label28" runat="server" Text="تركيبة 8 / Combination 8" /></td><td><asp:TextBox ID="txtGrp8" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label29" runat="server" Text="تركيبة 9 / Combination 9" /></td><td><asp:TextBox ID="txtGrp9" runat="server" Width="50" /></td></tr>
                        <tr><td><asp:Label ID="Label30" runat="server" Text="تركيبة 10 / Combination 10" /></td><td><asp:TextBox ID="txtGrp10" runat="server" Width="50" /></td></tr>
                    </table>
                    <asp:Button ID="cmdGetUnlockGrp" runat="server" Text="قراءة مجموعات الفتح / Get unlock groups" />
                    <asp:ListBox ID="lsUnlockGrp" runat="server" Rows="10" />
                    </td><td style="vertical-align: top">
                    <asp:Button ID="cmdSeuUserTzInfo" runat="server" Text="ضبط مناطق المستخدم / Set user TZs" />
                    <asp:TextBox ID="txtUserID" runat="server" Width="60" />
                    <table>
                        <tr><td><asp:Label ID="Label18" runat="server" Text="1" /></td><td><asp:TextBox ID="txtTZ1" runat="server" Width="40" /></td></tr>
                    </table>
                    <asp:Button ID="cmdGetUserTzInfo" runat="server" Text="قراءة مناطق المستخدم / Get user TZs" />
                    <table>
                        <tr><td><asp:Label ID="Label16" runat="server" Text="2" /></td><td><asp:TextBox ID="txtTZ2" runat="server" Width="40" /></td></tr>
                    </table>
                    <asp:ListBox ID="lsUserTZ" runat="server" />
                    <table>
                        <tr><td><asp:Label ID="Label22" runat="server" Text="3" /></td><td><asp:TextBox ID="txtTZ3" runat="server" Width="40" /></td></tr>
                    </table>
                    <asp:Button ID="cmdSetGroupStr" runat="server" Text="ضبط مناطق المجموعة / Set group TZs" />
                    <asp:Button ID="cmdGetGrpTZ" runat="server" Text="قراءة مناطق المجموعة / Get group TZs" />
                    <br /><asp:Label ID="Label19" runat="server" Text="المجموعة / Group" />
                    <asp:DropDownList ID="cmbSGroupID" runat="server">
                        <asp:ListItem Value="1" Text="1" /><asp:ListItem Value="2" Text="2" /><asp:ListItem Value="3" Text="3" /><asp:ListItem Value="4" Text="4" /><asp:ListItem Value="5" Text="5" />
                    </asp:DropDownList>
                    <asp:ListBox ID="lsGrpTZ" runat="server" />
                    <table>
                        <tr><td><asp:Label ID="Label20" runat="server" Text="1" /></td><td><asp:TextBox ID="txtGrpTZ1" runat="server" Width="40" /></td></tr>
                        <tr><td><asp:Label ID="Label21" runat="server" Text="2" /></td><td><asp:TextBox ID="txtGrpTZ2" runat="server" Width="40" /></td></tr>
                        <tr><td><asp:Label ID="Label8" runat="server" Text="3" /></td><td><asp:TextBox ID="txtGrpTZ3" runat="server" Width="40" /></td></tr>
                    </table>
                    </td></tr>
                </table>
            </asp:View>
        </asp:MultiView>
    </form>
</body>
</html>
