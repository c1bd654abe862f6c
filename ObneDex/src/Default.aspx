<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.WebForm1" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>ObneDex System - نظام الحضور والانصراف</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <asp:Menu ID="Menu1" runat="server" Orientation="Vertical" StaticDisplayLevels="2">
            <Items>
                <asp:MenuItem Text="الإعدادات / Setup" Selectable="false">
                    <asp:MenuItem Text="Database setup wizard" NavigateUrl="~/Main/SetupForms/SetupDatabase.aspx" />
                    <asp:MenuItem Text="Departments" NavigateUrl="~/Main/SetupForms/DepartmentsTree.aspx" />
                    <asp:MenuItem Text="Employee groups" NavigateUrl="~/Main/SetupForms/GroupsList.aspx" />
                    <asp:MenuItem Text="Nationalities" NavigateUrl="~/Main/SetupForms/Nationals_lists.aspx" />
                    <asp:MenuItem Text="Program lists" NavigateUrl="~/Main/SetupForms/SetupList.aspx" />
                    <asp:MenuItem Text="Official holidays" NavigateUrl="~/Main/SetupForms/HolidaysList.aspx" />
                    <asp:MenuItem Text="Schedules (duration groups)" NavigateUrl="~/Main/SetupForms/DurationGroups.aspx" />
                    <asp:MenuItem Text="Schedule day times" NavigateUrl="~/Main/SetupForms/Schedules.aspx" />
                    <asp:MenuItem Text="Employees' schedule periods" NavigateUrl="~/Main/SetupForms/Dur_Emp_List.aspx" />
                    <asp:MenuItem Text="Employees' schedules by day" NavigateUrl="~/Main/SetupForms/Emp_Durations.aspx" />
                    <asp:MenuItem Text="Employees with no schedule" NavigateUrl="~/Main/SetupForms/Emp_No_Dur.aspx" />
                    <asp:MenuItem Text="Change schedule for a group" NavigateUrl="~/Main/SetupForms/Dur_Change.aspx" />
                    <asp:MenuItem Text="Employees" NavigateUrl="~/Main/SetupForms/Employees.aspx" />
                    <asp:MenuItem Text="Clocks" NavigateUrl="~/Main/SetupForms/Setup_Clock.aspx" />
                    <asp:MenuItem Text="Clocks programming" NavigateUrl="~/Main/SetupForms/Send_Config.aspx" />
                    <asp:MenuItem Text="Autopoll" NavigateUrl="~/Main/SetupForms/Full_Auto_Pull.aspx" />
                    <asp:MenuItem Text="Program options" NavigateUrl="~/Main/SetupForms/RecordOptions_Edit.aspx" />
                    <asp:MenuItem Text="Initialize data" NavigateUrl="~/Main/SetupForms/Init_settings.aspx" />
                    <asp:MenuItem Text="Contacts" NavigateUrl="~/Main/SetupForms/FormContacts.aspx" />
                </asp:MenuItem>
                <asp:MenuItem Text="العمليات / Operations" Selectable="false">
                    <asp:MenuItem Text="Read clocks" NavigateUrl="~/Main/Operations/GenTransRead.aspx" />
                    <asp:MenuItem Text="Browse transactions" NavigateUrl="~/Main/Operations/Trans_List.aspx" />
                    <asp:MenuItem Text="Uncomplete transactions" NavigateUrl="~/Main/Operations/UncompleteTrans.aspx" />
                    <asp:MenuItem Text="Delete uncomplete transactions" NavigateUrl="~/Main/Operations/Kill_Uncomplete_Trans.aspx" />
                    <asp:MenuItem Text="Access control transactions" NavigateUrl="~/Main/Operations/ACTrans_List.aspx" />
                    <asp:MenuItem Text="Access control devices" NavigateUrl="~/Main/Operations/Access_Control.aspx" />
                    <asp:MenuItem Text="Permissions" NavigateUrl="~/Main/Operations/Permissions_List.aspx" />
                    <asp:MenuItem Text="Employee vacations" NavigateUrl="~/Main/Operations/EmpVacations.aspx" />
                    <asp:MenuItem Text="Employee training" NavigateUrl="~/Main/Operations/EmpTraining.aspx" />
                    <asp:MenuItem Text="Employee business trips" NavigateUrl="~/Main/Operations/Emp_BuzTrip.aspx" />
                    <asp:MenuItem Text="Change previous shifts" NavigateUrl="~/Main/Operations/Change_Previous_Shifts.aspx" />
                    <asp:MenuItem Text="Correct shift" NavigateUrl="~/Main/Operations/Correct_Shift.aspx" />
                    <asp:MenuItem Text="Post transactions" NavigateUrl="~/Main/Operations/Trans_Post.aspx" />
                    <asp:MenuItem Text="Cancel posting" NavigateUrl="~/Main/Operations/PostTrans_Cancel.aspx" />
                    <asp:MenuItem Text="Delete photos" NavigateUrl="~/Main/Operations/Delete_Photos.aspx" />
                    <asp:MenuItem Text="Delete transactions" NavigateUrl="~/Main/Operations/EmptyDatabaseTransactions.aspx" />
                    <asp:MenuItem Text="Repair database" NavigateUrl="~/Main/Operations/Repair_DB.aspx" />
                </asp:MenuItem>
                <asp:MenuItem Text="التقارير / Reports" Selectable="false">
                    <asp:MenuItem Text="Departments (400)" NavigateUrl="~/Main/Reports/RepDepartments.aspx" />
                    <asp:MenuItem Text="Schedules (401)" NavigateUrl="~/Main/Reports/Repschedules.aspx" />
                    <asp:MenuItem Text="Employee lists (402)" NavigateUrl="~/Main/Reports/RepEmpLists.aspx" />
                    <asp:MenuItem Text="Uncomplete transactions (403)" NavigateUrl="~/Main/Reports/RepUnCompleteTrans.aspx" />
                    <asp:MenuItem Text="Absence (404/415)" NavigateUrl="~/Main/Reports/RepAbsence.aspx" />
                    <asp:MenuItem Text="Late (405)" NavigateUrl="~/Main/Reports/Rep405.aspx" />
                    <asp:MenuItem Text="Overtime (406)" NavigateUrl="~/Main/Reports/Rep406.aspx" />
                    <asp:MenuItem Text="Work in holidays (407)" NavigateUrl="~/Main/Reports/RepWorkInHolidays.aspx" />
                    <asp:MenuItem Text="Employees inside/outside (408)" NavigateUrl="~/Main/Reports/RepEmpInOutFirm.aspx" />
                    <asp:MenuItem Text="Time summary (409)" NavigateUrl="~/Main/Reports/Rep_Time_summary.aspx" />
                    <asp:MenuItem Text="Detailed time (410)" NavigateUrl="~/Main/Reports/Time_report_detailed_410.aspx" />
                    <asp:MenuItem Text="Official holidays (411)" NavigateUrl="~/Main/Reports/RepHolidays.aspx" />
                    <asp:MenuItem Text="Complete transactions (413)" NavigateUrl="~/Main/Reports/RepCompleteTrans.aspx" />
                    <asp:MenuItem Text="System control (416)" NavigateUrl="~/Main/Reports/control_system_416.aspx" />
                    <asp:MenuItem Text="Daily absent (417)" NavigateUrl="~/Main/Reports/RepDailyAbsent.aspx" />
                    <asp:MenuItem Text="Daily late start (418)" NavigateUrl="~/Main/Reports/RepDailyStartDayLate.aspx" />
                    <asp:MenuItem Text="Employee vacations (420)" NavigateUrl="~/Main/Reports/RepEmployeeVac.aspx" />
                    <asp:MenuItem Text="Day status (421)" NavigateUrl="~/Main/Reports/Day_Status_421.aspx" />
                    <asp:MenuItem Text="Salary summary (422)" NavigateUrl="~/Main/Reports/SalarySummary.aspx" />
                    <asp:MenuItem Text="Incorrect transactions (424)" NavigateUrl="~/Main/Reports/RepIncorrectTrans.aspx" />
                    <asp:MenuItem Text="Permissions (426)" NavigateUrl="~/Main/Reports/RepPermission_426.aspx" />
                    <asp:MenuItem Text="Day shifts (427)" NavigateUrl="~/Main/Reports/Day_shifts_427.aspx" />
                    <asp:MenuItem Text="Time summary detailed (428)" NavigateUrl="~/Main/Reports/Rep428-Time_summary_Detailed.aspx" />
                    <asp:MenuItem Text="Access control transactions (429)" NavigateUrl="~/Main/Reports/RepBrowseACTrans.aspx" />
                    <asp:MenuItem Text="Performance (430)" NavigateUrl="~/Main/Reports/Performace_430.aspx" />
                    <asp:MenuItem Text="Setup lists" NavigateUrl="~/Main/Reports/RepSetupLists.aspx" />
                </asp:MenuItem>
                <asp:MenuItem Text="الأمان / Security" Selectable="false">
                    <asp:MenuItem Text="Users and groups" NavigateUrl="~/Main/SecForm/Group_User_Details.aspx" />
                    <asp:MenuItem Text="Registration" NavigateUrl="~/Main/SecForm/App_Reg.aspx" />
                </asp:MenuItem>
                <asp:MenuItem Text="عام / General" Selectable="false">
                    <asp:MenuItem Text="Home" NavigateUrl="~/Default.aspx" />
                    <asp:MenuItem Text="Log in" NavigateUrl="~/FormLogin.aspx" />
                </asp:MenuItem>
            </Items>
        </asp:Menu>
    </form>
</body>
</html>
