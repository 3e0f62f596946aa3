<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmContactUs" AutoEventWireup="false" Title="MiteDex - Contact Us" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <%-- Mono indents a textarea's closing tag inside a Panel, which puts a tab into its value: the fields stay outside the panels. --%>
    <asp:Panel ID="Panel1" runat="server">
        <h3><asp:Label ID="Label1" runat="server" Text="Contact Us" /></h3>
        <asp:Label ID="lblInfo" runat="server" />
        <asp:Label ID="lblError" runat="server" ForeColor="Red" />
    </asp:Panel>
    <table>
        <tr><td>Name</td><td><asp:TextBox ID="txtName" runat="server" /></td><td><asp:Label ID="lbl1" runat="server" ForeColor="Red" /></td></tr>
        <tr><td>E-mail</td><td><asp:TextBox ID="txtEmail" runat="server" /></td><td><asp:Label ID="lbl2" runat="server" ForeColor="Red" /></td></tr>
        <tr><td>Subject</td><td><asp:TextBox ID="txtSub" runat="server" /></td><td><asp:Label ID="lbl3" runat="server" ForeColor="Red" /></td></tr>
        <tr><td>Message</td><td><asp:TextBox ID="txtMsg" runat="server" TextMode="MultiLine" Rows="6" Columns="40" /></td><td><asp:Label ID="lbl4" runat="server" ForeColor="Red" /></td></tr>
        <tr><td></td><td><asp:Button ID="btnSubmit" runat="server" Text="Submit" /> <asp:Button ID="btnReset" runat="server" Text="Reset" /></td><td></td></tr>
    </table>
    <asp:Panel ID="Panel2" runat="server" Visible="false">
        <asp:TextBox ID="txtTo" runat="server" />
        <asp:TextBox ID="txtFrom" runat="server" />
        <asp:TextBox ID="txtSubject" runat="server" />
        <asp:TextBox ID="txtBody" runat="server" />
    </asp:Panel>
</asp:Content>
