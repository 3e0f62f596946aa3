<%@ Control Inherits="MiteDex.MenuSpec" AutoEventWireup="false" %>
<table>
    <tr><td><asp:Label ID="lblLogged" runat="server" /></td></tr>
    <tr><td><asp:Label ID="lblCredit" runat="server">Credit: <asp:Label ID="lblCredit1" runat="server" /><asp:Label ID="lblCredit2" runat="server" Text=" units" /></asp:Label></td></tr>
    <tr><td><asp:HyperLink ID="Hyp8" runat="server" NavigateUrl="~/frmCreditAcc.aspx">Credit / Debit</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp12" runat="server" NavigateUrl="~/frmHistoryMain.aspx">History</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp7" runat="server" NavigateUrl="~/frmUpdateUser.aspx">Account</asp:HyperLink></td></tr>
    <tr><td><asp:LinkButton ID="Link1" runat="server" CausesValidation="false">Log out</asp:LinkButton></td></tr>
</table>
