<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmUpdateUser" AutoEventWireup="false" Title="Update User" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Update User</h3>
    <asp:TextBox ID="txtUser" runat="server" Visible="false" />
    <asp:TextBox ID="txtRef" runat="server" Visible="false" />
    <asp:TextBox ID="txtUrl" runat="server" Visible="false" />
    <asp:UpdatePanel ID="UpdatePanel3" runat="server" RenderMode="Inline"><ContentTemplate>
    <asp:Label ID="lblInfo" runat="server" />
    <table>
        <tr><td>User</td><td><asp:DropDownList ID="dlUsers" runat="server" AutoPostBack="true" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="dlUsers" InitialValue="--Select User--" ErrorMessage="Select User" />
            <asp:Label ID="lblError" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label1" runat="server" Text="Units" /></td><td><asp:TextBox ID="txtCredits" runat="server" ReadOnly="true" />
            <asp:Label ID="lblCr" runat="server" /></td></tr>
        <tr><td>Password</td><td><asp:TextBox ID="txtPwd" runat="server" TextMode="Password" />
            <asp:Button ID="btnReset" runat="server" Text="Reset password" CausesValidation="false" /></td></tr>
        <tr><td>Confirm password</td><td><asp:TextBox ID="txtPwdConf" runat="server" TextMode="Password" />
            <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="txtPwdConf" ControlToCompare="txtPwd" ErrorMessage="Passwords differ" /></td></tr>
        <tr><td>E-mail</td><td><asp:TextBox ID="txtEmailAddr" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtEmailAddr" ErrorMessage="Required" />
            <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtEmailAddr" ValidationExpression="\S+@\S+" ErrorMessage="Not an e-mail address" /></td></tr>
        <tr><td>Source address</td><td><asp:TextBox ID="txtSrcAddr" runat="server" />
            <asp:TextBox ID="txtHidden" runat="server" Visible="false" /></td></tr>
        <tr><td>Originator name</td><td><asp:TextBox ID="txtSMOrigAddr" runat="server" /></td></tr>
        <tr><td>Max SMS allowed</td><td><asp:TextBox ID="txtMaxAllowed" runat="server" /></td></tr>
        <tr><td>Details</td><td><asp:TextBox ID="txtUserDetails" runat="server" TextMode="MultiLine" /></td></tr>
        <tr><td>Access</td><td>
            <asp:UpdatePanel ID="UpdatePanel11" runat="server"><ContentTemplate>
                <asp:DropDownList ID="lstAccess" runat="server" AutoPostBack="true" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:UpdatePanel ID="UpdatePanel8" runat="server" RenderMode="Inline"><ContentTemplate>
                <asp:UpdatePanel ID="UpdatePanel9" runat="server" UpdateMode="Conditional" Visible="false"><ContentTemplate>
                    <asp:Label ID="Lbl3" runat="server" Text="Service numbers (one a line)" />
                </ContentTemplate></asp:UpdatePanel>
                <asp:UpdatePanel ID="UpdatePanel10" runat="server" RenderMode="Inline" UpdateMode="Conditional" Visible="false"><ContentTemplate>
                    <asp:TextBox ID="txtnum" runat="server" TextMode="MultiLine" />
                </ContentTemplate></asp:UpdatePanel>
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
                <asp:UpdatePanel ID="UpdatePanel6" runat="server" UpdateMode="Conditional" Visible="false"><ContentTemplate>
                    <asp:Label ID="lb3" runat="server" /><br />
                    <asp:CheckBox ID="Ch1" runat="server" /><br />
                    <asp:CheckBox ID="Ch2" runat="server" /><br />
                    <asp:CheckBox ID="Ch3" runat="server" /><br />
                    <asp:CheckBox ID="Ch4" runat="server" /><br />
                    <asp:CheckBox ID="Ch5" runat="server" /><br />
                    <asp:CheckBox ID="Ch6" runat="server" />
                </ContentTemplate></asp:UpdatePanel>
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
                <asp:CheckBox ID="chNot" runat="server" Text="Send notification SMS" AutoPostBack="true" />
                <asp:Label ID="lbMSISDN" runat="server" Text="MSISDN" />
                <asp:TextBox ID="txtMSISDN" runat="server" />
                <asp:Label ID="lblhelp" runat="server" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:Button ID="btnEdit" runat="server" Text="Update" />
            <asp:UpdatePanel ID="UpdatePanel12" runat="server" RenderMode="Inline"><ContentTemplate>
                <asp:Button ID="btnDelete" runat="server" Text="Delete" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
    </table>
    </ContentTemplate></asp:UpdatePanel>
</asp:Content>
