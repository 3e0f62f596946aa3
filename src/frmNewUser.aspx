<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmNewUser" AutoEventWireup="false" Title="New User" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>New User</h3>
    <asp:TextBox ID="txtUrl" runat="server" Visible="false" />
    <asp:TextBox ID="txtRef" runat="server" Visible="false" />
    <asp:Label ID="lblError" runat="server" />
    <table>
        <tr><td>UserID</td><td><asp:TextBox ID="txtUserID" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtUserID" ErrorMessage="Required" />
            <asp:Label ID="lblUserErr" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label1" runat="server" Text="Password" /></td><td><asp:TextBox ID="txtPwd" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="txtPwd" ErrorMessage="Required" />
            <asp:Label ID="lblPassErr" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label2" runat="server" Text="Confirm password" /></td><td><asp:TextBox ID="txtPwdConf" runat="server" TextMode="Password" />
            <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="txtPwdConf" ControlToCompare="txtPwd" ErrorMessage="Passwords differ" /></td></tr>
        <tr><td>E-mail</td><td><asp:TextBox ID="txtEmailAddr" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtEmailAddr" ErrorMessage="Required" /></td></tr>
        <tr><td>Source address</td><td><asp:TextBox ID="txtSrcAddr" runat="server" />
            <asp:Label ID="lblSourceAddrErr" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label3" runat="server" Text="Originator name" /></td><td><asp:TextBox ID="txtSMOrigAddr" runat="server" /></td></tr>
        <tr><td>Max SMS allowed</td><td><asp:TextBox ID="txtMaxAllowed" runat="server" Text="1" /></td></tr>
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
            <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
                <asp:RadioButton ID="rbown" runat="server" GroupName="acc" Checked="true" AutoPostBack="true" />
                <asp:RadioButton ID="rbmaster" runat="server" GroupName="acc" AutoPostBack="true" OnCheckedChanged="rbmaster_CheckedChanged" />
                <asp:RadioButton ID="rbown1" runat="server" GroupName="acc1" Visible="false" />
                <asp:RadioButton ID="rbmaster1" runat="server" GroupName="acc1" Visible="false" />
                <asp:Button ID="btnAdv" runat="server" Text="Advanced" CausesValidation="false" />
            </ContentTemplate></asp:UpdatePanel>
            <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
                <asp:Label ID="LbUnits" runat="server" Text="Units" />
                <asp:TextBox ID="txtUnits" runat="server" />
                <asp:Label ID="lblCrErr" runat="server" />
            </ContentTemplate></asp:UpdatePanel>
            <asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
                <asp:UpdatePanel ID="UpdatePanel6" runat="server" UpdateMode="Conditional" Visible="false"><ContentTemplate>
                    <asp:Label ID="lb3" runat="server" /><br />
                    <asp:CheckBox ID="Ch1" runat="server" /><br />
                    <asp:CheckBox ID="Ch2" runat="server" /><br />
                    <asp:CheckBox ID="Ch3" runat="server" /><br />
                    <asp:CheckBox ID="Ch4" runat="server" /><br />
                    <asp:CheckBox ID="Ch5" runat="server" /><br />
                    <asp:CheckBox ID="ch6" runat="server" />
                </ContentTemplate></asp:UpdatePanel>
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
                <asp:CheckBox ID="chNot" runat="server" Text="Send notification SMS" AutoPostBack="true" OnCheckedChanged="chNot_CheckedChanged" />
                <asp:Label ID="LbMSISDN" runat="server" Text="MSISDN" />
                <asp:TextBox ID="txtMSISDN" runat="server" />
                <asp:Label ID="lblhelp" runat="server" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td colspan="2">
            <asp:Button ID="btnAdd" runat="server" Text="Add" />
            <asp:Button ID="btnReset" runat="server" Text="Reset" CausesValidation="false" /></td></tr>
    </table>
</asp:Content>
