<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.Salary_summary_422" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ملخص الرواتب / Salary summary</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <h2><asp:Label ID="Label6" runat="server" Text="ملخص الرواتب / Salary summary" /></h2>
        <asp:Localize ID="Localize1" runat="server" Text="حدد الفترة ومعايير البحث / Choose the period and the criteria" />
        <uc:Date_From_TO ID="Date_From_TO1" runat="server" />
        <uc:Search_CRI ID="Search_CRI1" runat="server" />
        <asp:Label ID="lblStatus" runat="server" ForeColor="Red" />
        <asp:Button ID="btnOk" runat="server" Text="موافق / OK" />
        <eo:ProgressBar ID="ProgressBar2" runat="server" StartTaskText="حساب / Calculate" />
        <asp:LinkButton ID="btnStop" runat="server" Text="إيقاف / Stop" />
        <eo:CallbackPanel ID="CallbackPanel1" runat="server" OnExecute="CallbackPanel1_Execute">
            <asp:Label ID="Label1" runat="server" />
        </eo:CallbackPanel>
        <asp:Button ID="btnPrev" runat="server" Text="عرض التقرير / Show report" />
        <fr:WebReport ID="Rep" runat="server" />
    </form>
</body>
</html>
