<%@ Control Language="C#" AutoEventWireup="false" Inherits="ObneDex.Date_From_TO" %>
<table>
    <tr>
        <td><asp:Label ID="Label1" runat="server" Text="من / From" /></td>
        <td><asp:TextBox ID="txtDate" runat="server" />
            <asp:ImageButton ID="imgPopup" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
            <asp:Calendar ID="Calendar1" runat="server" Visible="false" /></td>
        <td><asp:Label ID="Label2" runat="server" Text="هجري / Hijri" /></td>
        <td><asp:TextBox ID="txtDate0" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="Labe2l2" runat="server" Text="إلى / To" /></td>
        <td><asp:TextBox ID="txtTo" runat="server" />
            <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" />
            <asp:Calendar ID="Calendar2" runat="server" Visible="false" /></td>
        <td><asp:Label ID="Label3" runat="server" Text="هجري / Hijri" /></td>
        <td><asp:TextBox ID="txtTo0" runat="server" /></td>
    </tr>
</table>
