<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Schedules" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>أوقات الدوام / Schedule day times</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label5" runat="server" Text="أوقات الدوام / Schedule day times" /></h2>
        <asp:SqlDataSource ID="SqlDataSource1" runat="server" />
        <asp:Button ID="btnsat" runat="server" Text="السبت / Sat" />
        <asp:Button ID="btnSun" runat="server" Text="الأحد / Sun" />
        <asp:Button ID="Btnmon" runat="server" Text="الاثنين / Mon" />
        <asp:Button ID="Btntue" runat="server" Text="الثلاثاء / Tue" />
        <asp:Button ID="Btnwed" runat="server" Text="الأربعاء / Wed" />
        <asp:Button ID="Btnthr" runat="server" Text="الخميس / Thu" />
        <asp:Button ID="Btnfri" runat="server" Text="الجمعة / Fri" />
        <h3><asp:Label ID="LbDayName" runat="server" /></h3>
        <table>
            <tr>
                <td></td>
                <td><asp:Label ID="Labl13" runat="server" Text="بداية الدخول / Begin in" /></td>
                <td><asp:Label ID="Labl6" runat="server" Text="الدخول / In" /></td>
                <td><asp:Label ID="Labl14" runat="server" Text="نهاية الدخول / End in" /></td>
                <td><asp:Label ID="Labl8" runat="server" Text="بداية الخروج / Begin out" /></td>
                <td><asp:Label ID="Labl9" runat="server" Text="الخروج / Out" /></td>
                <td><asp:Label ID="Labl10" runat="server" Text="نهاية الخروج / End out" /></td>
                <td><asp:Label ID="Labl11" runat="server" Text="سماح التأخير / Late (min)" /></td>
                <td><asp:Label ID="Labl12" runat="server" Text="سماح المبكر / Early (min)" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Labe1" runat="server" Text="1" /></td>
                <td><asp:TextBox ID="txtStartIN_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtIN_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndIn_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtStartOut_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtOut_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndOut_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtLate_1" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEarly_1" runat="server" Width="60" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Lael2" runat="server" Text="2" /></td>
                <td><asp:TextBox ID="txtStartIN_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtIN_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndIN_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtStartOut_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtOut_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndOut_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtLate_2" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEarly_2" runat="server" Width="60" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Lbel3" runat="server" Text="3" /></td>
                <td><asp:TextBox ID="txtStartIN_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtIN_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndIN_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtStartOut_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtOut_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndOut_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtLate_3" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEarly_3" runat="server" Width="60" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Lael4" runat="server" Text="4" /></td>
                <td><asp:TextBox ID="txtStartIN_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtIN_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndIN_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtStartOut_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtOut_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEndOut_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtLate_4" runat="server" Width="60" /></td>
                <td><asp:TextBox ID="txtEarly_4" runat="server" Width="60" /></td>
            </tr>
        </table>
        <asp:CheckBox ID="cbHliday" runat="server" Text="يوم عطلة / Day off" AutoPostBack="true" />
        <asp:CheckBox ID="overlapshift" runat="server" Text="دوام ليلي / Overnight shift" AutoPostBack="true" />
        <br />
        <asp:HyperLink ID="HyperLink1" runat="server" Text="نهاية الدوام في اليوم التالي / End on the next day" Visible="false" />
        <asp:TextBox ID="FOpenShiftEndDay" runat="server" Visible="false" />
        <asp:HyperLink ID="HyperLink2" runat="server" Text="مجموع ساعات العمل / Total duty" />
        <asp:TextBox ID="OpenShiftTotalduty" runat="server" />
        <br />
        <asp:Button ID="Button8" runat="server" Text="حفظ / Save" />
        <asp:Button ID="btnRepeat" runat="server" Text="تكرار لباقي الأيام / Repeat for the other days" />
        <asp:Button ID="btnDurrations" runat="server" Text="الدوامات / Schedules" />
    </form>
</body>
</html>
