<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.OptionsSetup" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>خيارات البرنامج / Program options</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Master ID="Master1" runat="server" />
        <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
            <Items>
                <asp:MenuItem Value="0" Text="Firm setup" />
                <asp:MenuItem Value="1" Text="General options" />
                <asp:MenuItem Value="2" Text="Clock options" />
                <asp:MenuItem Value="3" Text="Badge options" />
                <asp:MenuItem Value="4" Text="Mail sender" />
            </Items>
        </asp:Menu>
        <asp:MultiView ID="MultiView1" runat="server" ActiveViewIndex="0">
            <asp:View ID="Tab1" runat="server">
                <h3><asp:Label ID="Label10" runat="server" Text="بيانات المنشأة / Firm setup" /></h3>
                <table>
                    <tr>
                        <td><asp:Label ID="Label1" runat="server" Text="اسم المنشأة / Firm name" /></td>
                        <td><asp:TextBox ID="txtFirmName" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label2" runat="server" Text="العنوان / Address" /></td>
                        <td><asp:TextBox ID="txtAddress" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label3" runat="server" Text="الهاتف / Phone" /></td>
                        <td><asp:TextBox ID="txtPhone" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label4" runat="server" Text="الفاكس / Fax" /></td>
                        <td><asp:TextBox ID="txtFax" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label5" runat="server" Text="تذييل التقارير / Report footer" /></td>
                        <td><asp:TextBox ID="txtFooter" runat="server" /></td>
                    </tr>
                </table>
            </asp:View>
            <asp:View ID="Tab2" runat="server">
                <h3><asp:Label ID="Label11" runat="server" Text="خيارات عامة / General options" /></h3>
                <table>
                    <tr>
                        <td><asp:Label ID="Label6" runat="server" Text="وحدة الإضافي (دقيقة) / Overtime unit (min)" /></td>
                        <td><asp:TextBox ID="txtOverTimeUnit" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label7" runat="server" Text="معامل الإضافي / Overtime scale" /></td>
                        <td><asp:TextBox ID="txtOverTimeScale" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label8" runat="server" Text="معامل إضافي العطلات / Holiday overtime scale" /></td>
                        <td><asp:TextBox ID="txtHOverTimeScale" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label9" runat="server" Text="عدد أسطر الجداول / Grid rows" /></td>
                        <td><asp:TextBox ID="txtGrowCount" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label28" runat="server" Text="خصم دخول صباحي / Discount in AM" /></td>
                        <td><asp:TextBox ID="txtHDiscINAM" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label29" runat="server" Text="خصم خروج صباحي / Discount out AM" /></td>
                        <td><asp:TextBox ID="txtHDiscOUTAM" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label30" runat="server" Text="خصم دخول مسائي / Discount in PM" /></td>
                        <td><asp:TextBox ID="txtHDiscINPM" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label31" runat="server" Text="خصم خروج مسائي / Discount out PM" /></td>
                        <td><asp:TextBox ID="txtHDiscOUTPM" runat="server" /></td>
                    </tr>
                </table>
                <asp:CheckBox ID="cbLeaveEarly" runat="server" Text="احتساب الخروج المبكر / Count leaving early" /><br />
                <asp:CheckBox ID="cbIgnoreEarlyTime" runat="server" Text="تجاهل الحضور المبكر / Ignore early time" /><br />
                <asp:CheckBox ID="cbUseHijri" runat="server" Text="التاريخ الهجري / Hijri dates" /><br />
                <asp:CheckBox ID="cbTimeAM_PM" runat="server" Text="الوقت ص/م / AM-PM time" /><br />
                <asp:CheckBox ID="cbExcludeWeekEndFromEmpVac" runat="server" Text="استثناء العطلة الأسبوعية من الإجازات / Exclude weekends from vacations" /><br />
                <asp:CheckBox ID="cbCalcAfterPermitionTime" runat="server" Text="الاحتساب بعد وقت الإذن / Calculate after permission time" /><br />
            </asp:View>
            <asp:View ID="Tab3" runat="server">
                <h3><asp:Label ID="Label12" runat="server" Text="خيارات الساعات / Clock options" /></h3>
                <table>
                    <tr>
                        <td><asp:Label ID="Label13" runat="server" Text="الفاصل بين الحركات (دقيقة) / Time gap (min)" /></td>
                        <td><asp:TextBox ID="txtTimeGap" runat="server" /></td>
                    </tr>
                </table>
                <asp:CheckBox ID="cbIgnoreInBefore" runat="server" Text="تجاهل الحركات قبل / Ignore punches before" />
                <asp:TextBox ID="txtIgnoreTransbefTime" runat="server" /><br />
                <asp:CheckBox ID="cbClockReset" runat="server" Text="مسح الساعة بعد القراءة / Clear the clock after reading" /><br />
                <asp:CheckBox ID="cbKeepTransFile" runat="server" Text="الاحتفاظ بملف الحركات / Keep the punches file" /><br />
                <asp:CheckBox ID="cbSecondCheckOut" runat="server" Text="الحركة الثانية خروج / Second punch is check-out" /><br />
                <asp:CheckBox ID="cbUseSerialAmano" runat="server" Text="رقم أمانو التسلسلي / Amano serial" /><br />
                <asp:CheckBox ID="cbUseBeginEndShifts" runat="server" Text="بداية ونهاية الدوام / Use shift begin and end" /><br />
            </asp:View>
            <asp:View ID="Tab4" runat="server">
                <h3><asp:Label ID="Label15" runat="server" Text="خيارات البطاقة / Badge options" /></h3>
                <asp:Label ID="Label14" runat="server" Text="ترقيم البطاقات / Badge numbering" />
                <asp:RadioButtonList ID="rblBadgeNumber" runat="server">
                    <asp:ListItem Value="0" Text="يدوي / Manual" Selected="True" />
                    <asp:ListItem Value="1" Text="تسلسلي يبدأ من / Sequence starting at" />
                </asp:RadioButtonList>
                <asp:TextBox ID="txtBabgeseqStart" runat="server" /><br />
                <asp:CheckBox ID="cbAlphaNumericBabge" runat="server" Text="بطاقة بحروف وأرقام / Alphanumeric badge" /><br />
                <table>
                    <tr>
                        <td><asp:Label ID="Label16" runat="server" Text="عدد الأرقام / Badge digits" /></td>
                        <td><asp:TextBox ID="txtBadgeDigits" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label17" runat="server" Text="أقصى عدد أرقام / Max badge digits" /></td>
                        <td><asp:TextBox ID="txtMaxBadgeDigits" runat="server" /></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="Label18" runat="server" Text="بداية الرقم / Badge offset" /></td>
                        <td><asp:TextBox ID="txtBadgeOffset" runat="server" /></td>
                    </tr>
                </table>
            </asp:View>
            <asp:View ID="Tab5" runat="server">
                <h3><asp:Label ID="Label19" runat="server" Text="مرسل البريد / Mail sender" /></h3>
                <asp:CheckBox ID="cbAllowMailSender" runat="server" Text="تفعيل إرسال البريد / Allow the mail sender" />
                <asp:Panel ID="Panel1" runat="server">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label20" runat="server" Text="الخادم / Host" /></td>
                            <td><asp:TextBox ID="txtHost" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label21" runat="server" Text="المنفذ / Port" /></td>
                            <td><asp:TextBox ID="txtPort" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label22" runat="server" Text="المرسل / From" /></td>
                            <td><asp:TextBox ID="txtFrom" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label23" runat="server" Text="كلمة السر / Password" /></td>
                            <td><asp:TextBox ID="txtPassword" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label24" runat="server" Text="نسخة / CC" /></td>
                            <td><asp:TextBox ID="txtCC" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label25" runat="server" Text="نسخة مخفية / BCC" /></td>
                            <td><asp:TextBox ID="txtBcc" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label26" runat="server" Text="أيام الغياب / Absence days" /></td>
                            <td><asp:TextBox ID="txtAbsenceDays" runat="server" /></td>
                        </tr>
                    </table>
                    <asp:CheckBox ID="cbAllowAutomaticMail" runat="server" Text="إرسال تلقائي / Automatic mail" /><br />
                    <asp:Label ID="Label27" runat="server" Text="يوم الإرسال من الشهر / Day of the month" />
                    <asp:DropDownList ID="ddlDayNumber" runat="server">
                        <asp:ListItem Value="1" Text="1" />
                        <asp:ListItem Value="2" Text="2" />
                        <asp:ListItem Value="3" Text="3" />
                        <asp:ListItem Value="4" Text="4" />
                        <asp:ListItem Value="5" Text="5" />
                        <asp:ListItem Value="6" Text="6" />
                        <asp:ListItem Value="7" Text="7" />
                        <asp:ListItem Value="8" Text="8" />
                        <asp:ListItem Value="9" Text="9" />
                        <asp:ListItem Value="10" Text="10" />
                        <asp:ListItem Value="11" Text="11" />
                        <asp:ListItem Value="12" Text="12" />
                        <asp:ListItem Value="13" Text="13" />
                        <asp:ListItem Value="14" Text="14" />
                        <asp:ListItem Value="15" Text="15" />
                        <asp:ListItem Value="16" Text="16" />
                        <asp:ListItem Value="17" Text="17" />
                        <asp:ListItem Value="18" Text="18" />
                        <asp:ListItem Value="19" Text="19" />
                        <asp:ListItem Value="20" Text="20" />
                        <asp:ListItem Value="21" Text="21" />
                        <asp:ListItem Value="22" Text="22" />
                        <asp:ListItem Value="23" Text="23" />
                        <asp:ListItem Value="24" Text="24" />
                        <asp:ListItem Value="25" Text="25" />
                        <asp:ListItem Value="26" Text="26" />
                        <asp:ListItem Value="27" Text="27" />
                        <asp:ListItem Value="28" Text="28" />
                        <asp:ListItem Value="29" Text="29" />
                        <asp:ListItem Value="30" Text="30" />
                        <asp:ListItem Value="31" Text="31" />
                    </asp:DropDownList><br />
                    <asp:CheckBox ID="cbAllowAttachPrevMonthReport" runat="server" Text="إرفاق تقرير الشهر السابق / Attach the previous month's report" />
                </asp:Panel>
            </asp:View>
        </asp:MultiView>
        <asp:Button ID="btnOk" runat="server" Text="حفظ / Save" />
    </form>
</body>
</html>
