<%@ Control Inherits="MiteDex.MenuDefault" AutoEventWireup="false" %>
<table>
    <tr><td>User ID</td></tr>
    <tr><td><asp:TextBox ID="UserID" runat="server" /></td></tr>
    <tr><td>Password</td></tr>
    <tr><td><asp:TextBox ID="password" runat="server" TextMode="Password" /></td></tr>
    <tr><td id="td1" runat="server"><asp:Button ID="logon" runat="server" Text="Log in" /></td></tr>
    <tr><td><asp:Label ID="lblerror" runat="server" ForeColor="Red" /></td></tr>
    <tr><td><asp:LinkButton ID="LnkBtnContact" runat="server" CausesValidation="false">Contact Us</asp:LinkButton></td></tr>
</table>
