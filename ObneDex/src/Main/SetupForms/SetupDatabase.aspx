<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneDex.SetupDatabase" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <title>إعداد قاعدة البيانات / Database setup</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Wizard ID="Wizard1" runat="server" ActiveStepIndex="0" DisplaySideBar="true"
            StartNextButtonText="التالي / Next" FinishCompleteButtonText="إنهاء / Finish" FinishPreviousButtonText="السابق / Previous">
            <WizardSteps>
                <asp:WizardStep ID="WizardStep1" runat="server" Title="Database Configuration" StepType="Start">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label1" runat="server" Text="الخادم / Server" /></td>
                            <td><asp:TextBox ID="txtServer" runat="server" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtServer" ErrorMessage="*" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label2" runat="server" Text="قاعدة البيانات / Database" /></td>
                            <td><asp:TextBox ID="txtDBName" runat="server" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtDBName" ErrorMessage="*" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label5" runat="server" Text="طريقة الدخول / Authentication" /></td>
                            <td><asp:DropDownList ID="ddlAuthenticationMode" runat="server" AutoPostBack="true" CausesValidation="false">
                                    <asp:ListItem Value="0" Text="SQL Server Authentication" Selected="True" />
                                    <asp:ListItem Value="1" Text="Windows Authentication" />
                                </asp:DropDownList></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label3" runat="server" Text="المستخدم / User ID" /></td>
                            <td><asp:TextBox ID="txtUserID" runat="server" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="txtUserID" ErrorMessage="*" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label4" runat="server" Text="كلمة السر / Password" /></td>
                            <td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
                                <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" /></td>
                        </tr>
                    </table>
                </asp:WizardStep>
                <asp:WizardStep ID="WizardStep2" runat="server" Title="Add User And Main Group" StepType="Finish">
                    <table>
                        <tr>
                            <td><asp:Label ID="Label8" runat="server" Text="اسم المستخدم / User name" /></td>
                            <td><asp:TextBox ID="txtUserName" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label9" runat="server" Text="كلمة السر / Password" /></td>
                            <td><asp:TextBox ID="txtUserPassword" runat="server" /></td>
                        </tr>
                        <tr>
                            <td><asp:Label ID="Label10" runat="server" Text="المجموعة / Group name" /></td>
                            <td><asp:TextBox ID="txtGroupName" runat="server" /></td>
                        </tr>
                    </table>
                </asp:WizardStep>
            </WizardSteps>
        </asp:Wizard>
    </form>
</body>
</html>
