<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.GenTransRead" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>قراءة الحركات / Read transactions</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label1" runat="server" Text="قراءة الحركات من الساعات / Read transactions from clocks" /></h2>
        <table>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="نوع الساعة / Clock type" /></td>
                <td><%-- Mono's DropDownList raises SelectedIndexChanged only, never TextChanged: the page's TextChanged handler is hung on it here. --%>
                    <asp:DropDownList ID="ddlClockType" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlClockType_TextChanged" /></td>
                <td><asp:Label ID="Label6" runat="server" Text="عدد الأيام / Days" /></td>
                <td><asp:Label ID="cDayCount" runat="server" Text="0" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label5" runat="server" Text="الساعة / Clock" /></td>
                <td><asp:DropDownList ID="ddlClockid" runat="server" /></td>
                <td><asp:Label ID="Label7" runat="server" Text="الحركات المعالجة / Processed transactions" /></td>
                <td><asp:Label ID="cProcesedTrans" runat="server" Text="0" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cbReadFromFile" runat="server" AutoPostBack="true" Text="قراءة من ملف / Read from file" /></td>
                <td><asp:FileUpload ID="FileUploader" runat="server" Visible="false" /></td>
                <td><asp:Label ID="Label8" runat="server" Text="السجلات الخاطئة / Error records" /></td>
                <td><asp:Label ID="cErrorRecord" runat="server" Text="0" /></td>
            </tr>
            <tr>
                <td><asp:CheckBox ID="cbReadAll" runat="server" Text="قراءة كل الساعات / Read all clocks" /></td>
                <td colspan="3"><asp:CheckBox ID="cbIsmultimediafile" runat="server" Text="ملف ساعة متعددة الوسائط / Multimedia clock file" /></td>
            </tr>
        </table>
        <asp:Button ID="btnRead" runat="server" Text="قراءة / Read" />
        <asp:Button ID="Button3" runat="server" Text="اختيار الموظفين / Select employees" />
        <asp:Button ID="btnDwnloadAmano" runat="server" Text="تحميل الموظفين لأمانو / Download employees to Amano" />
        <asp:Button ID="btnGetFingersFromAmano" runat="server" Text="جلب البصمات من أمانو / Get fingerprints from Amano" />
        <asp:Button ID="btndownloadFingers" runat="server" Text="تحميل البصمات لأمانو / Download fingerprints to Amano" />
        <asp:Panel ID="pnlEmpCri" runat="server" Visible="false">
            <uc:Search_CRI ID="Search_CRI1" runat="server" />
            <asp:Button ID="Button2" runat="server" Text="إخفاء / Hide" />
        </asp:Panel>
    </form>
</body>
</html>
