<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.RepAbsence" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>الغياب في فترة / Absence in a period</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="الغياب في فترة / Absence in a period" /></h2>
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:CheckBox ID="cbSumaryReport" runat="server" Text="تقرير ملخص / Summary report" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="موافق / OK" />
        <eo:ProgressBar ID="ProgressBar2" runat="server" StartTaskText="حساب / Calculate" OnRunTask="ProgressBar1_RunTask" />
        <asp:LinkButton ID="btnStop" runat="server" Text="إيقاف / Stop" />
        <eo:CallbackPanel ID="CallbackPanel1" runat="server" OnExecute="CallbackPanel1_Execute">
            <asp:Label ID="Label1" runat="server" />
        </eo:CallbackPanel>
        <asp:Button ID="btnPrevRep" runat="server" Text="عرض التقرير / Show report" Visible="false" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
