<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmCreditAcc" AutoEventWireup="false" Title="Credit / Debit" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Credit / Debit</h3>
    <asp:TextBox ID="txtUrl" runat="server" Visible="false" />
    <asp:TextBox ID="txtRef" runat="server" Visible="false" />
    <asp:Label ID="lblError" runat="server" />
    <table>
        <tr><td>Your credit</td><td><asp:TextBox ID="txtCredit" runat="server" ReadOnly="true" /></td></tr>
        <tr><td>User</td><td><asp:DropDownList ID="dlUsers" runat="server" AutoPostBack="true" />
            <asp:Label ID="lblUserErr" runat="server" /></td></tr>
        <tr><td colspan="2">
            <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
                <table>
                    <tr><td>Available credit</td><td><asp:Label ID="lblCredit" runat="server" /></td></tr>
                    <tr><td>Notify number</td><td><asp:TextBox ID="txtNot" runat="server" /></td></tr>
                </table>
            </ContentTemplate>
            <Triggers><asp:AsyncPostBackTrigger ControlID="dlUsers" EventName="SelectedIndexChanged" /></Triggers>
            </asp:UpdatePanel>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server" RenderMode="Inline"><ContentTemplate>
                <asp:TextBox ID="txtUserDetails" runat="server" TextMode="MultiLine" ReadOnly="true" />
            </ContentTemplate>
            <Triggers><asp:AsyncPostBackTrigger ControlID="dlUsers" EventName="SelectedIndexChanged" /></Triggers>
            </asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:RadioButton ID="RBtn1" runat="server" GroupName="dir" Checked="true" Text="Credit the user from your account" /><br />
            <asp:RadioButton ID="RBtn2" runat="server" GroupName="dir" Text="Debit the user into your account" /></td></tr>
        <tr><td><asp:Label ID="Label1" runat="server" Text="Amount to Transfer" /></td><td><asp:TextBox ID="txtUnits" runat="server" />
            <asp:Label ID="lblCrErr" runat="server" /></td></tr>
        <tr><td colspan="2"><asp:CheckBox ID="chNot" runat="server" Text="Send notification SMS" /></td></tr>
        <tr><td colspan="2"><asp:Button ID="btnTrans" runat="server" Text="Transfer" />
            <asp:Label ID="lblInfo2" runat="server" /></td></tr>
    </table>
</asp:Content>
