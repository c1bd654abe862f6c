<%@ Control Language="C#" AutoEventWireup="false" Inherits="ObneDex.Master" %>
<div class="header">
    <asp:Label ID="LblUserName" runat="server" />
    |
    <asp:LinkButton ID="btnHome" runat="server" Text="الرئيسية / Home" CausesValidation="false" />
    |
    <asp:LinkButton ID="LanguageEnglish" runat="server" Text="English" CausesValidation="false" />
    <asp:LinkButton ID="LanguageArabic" runat="server" Text="عربي" CausesValidation="false" />
</div>
<hr />
