<%@ Page MasterPageFile="~/Temp1.Master" Inherits="MiteDex.frmRef1" AutoEventWireup="false" Title="MiteDex - Receipt" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3><asp:Label ID="tl" runat="server" /></h3>
    <table>
        <tr><td><asp:Label ID="tl1" runat="server" /></td><td><asp:Label ID="lb1" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl2" runat="server" /></td><td><asp:Label ID="lb2" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl3" runat="server" /></td><td><asp:Label ID="lb3" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl4" runat="server" /></td><td><asp:Label ID="lb4" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl5" runat="server" /></td><td><asp:Label ID="lb5" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl6" runat="server" /></td><td><asp:Label ID="lb6" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl7" runat="server" /></td><td><asp:Label ID="lb7" runat="server" /></td></tr>
        <tr><td><asp:Label ID="tl8" runat="server" /></td><td><asp:Label ID="lb8" runat="server" /></td></tr>
    </table>
    <asp:Button ID="btnClose" runat="server" Text="Close" />
</asp:Content>
