<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmSendSMSList" AutoEventWireup="false" Title="Send SMS to a List" %>
<%@ Register TagPrefix="uc" TagName="ctrlCalendar" Src="~/ctrlCalendar.ascx" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<script type="text/javascript">
function countChars(t) {
    var n = 160 - t.value.length;
    document.getElementById('<%= txtChar.ClientID %>').value = n < 0 ? (-n) + ' Characters Too Many!!!' : n + ' Characters Left...';
}
function listChosen(source, args) {
    args.IsValid = document.getElementById('<%= lstRecip.ClientID %>').selectedIndex > 0;
}
</script>
<h3>Send SMS to a Distribution List</h3>
<asp:TextBox ID="txtUrl" runat="server" Visible="false" />
<asp:TextBox ID="txtCnt" runat="server" Visible="false" />
<asp:TextBox ID="txtDebits" runat="server" Visible="false" />
<asp:TextBox ID="txtTar" runat="server" Visible="false" />
<asp:UpdatePanel ID="UpdatePanel8" runat="server"><ContentTemplate><asp:Label ID="lblError" runat="server" ForeColor="Red" /></ContentTemplate></asp:UpdatePanel>
<table>
    <tr>
        <td>To list:</td>
        <td><asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
            <asp:RadioButton ID="rbown" runat="server" GroupName="lsOwner" Text="My lists" Checked="true" AutoPostBack="true" />
            <asp:RadioButton ID="rbmaster" runat="server" GroupName="lsOwner" Text="Owner's lists" AutoPostBack="true" OnCheckedChanged="rbmaster_CheckedChanged" /><br />
            <asp:DropDownList ID="lstRecip" runat="server" AutoPostBack="true" OnSelectedIndexChanged="lstRecip_SelectedIndexChanged" />
            <asp:Button ID="btnDeleteList" runat="server" Text="Delete List" CausesValidation="false" />
            <asp:CustomValidator ID="CustomValidator1" runat="server" ErrorMessage="Choose a list." Display="Dynamic" ControlToValidate="lstRecip" ClientValidationFunction="listChosen" />
            <asp:Label ID="Label1" runat="server" Text="(one number a line, *.lst)" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td>List:</td>
        <td><asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
            <asp:TextBox ID="txtViewList" runat="server" TextMode="MultiLine" Rows="6" Columns="30" />
            <asp:Button ID="btnView" runat="server" Text="View" ValidationGroup="View" />
            <asp:CustomValidator ID="CustomValidator3" runat="server" ErrorMessage="Choose a list to view." Display="Dynamic" ControlToValidate="lstRecip" ClientValidationFunction="listChosen" ValidationGroup="View" />
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
            <asp:Button ID="btnSave" runat="server" Text="Save List" CausesValidation="false" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td>Saved messages:</td>
        <td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
            <asp:DropDownList ID="lstmsg" runat="server" AutoPostBack="true" />
            <asp:Button ID="btnDeleteMsg" runat="server" Text="Delete Message" CausesValidation="false" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td>Message:</td>
        <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
            <textarea id="txtmsg" runat="server" rows="5" cols="40" onkeyup="countChars(this)"></textarea>
            <asp:Button ID="btnSaveMsg" runat="server" Text="Save Message" CausesValidation="false" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="txtmsg" ErrorMessage="Enter a message." Display="Dynamic" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td></td>
        <td><asp:UpdatePanel ID="UpdatePanel5" runat="server"><ContentTemplate>
            <input id="txtChar" runat="server" type="text" value="160 Characters Left..." readonly="readonly" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td>Send on (empty: now):</td>
        <td><asp:UpdatePanel ID="UpdatePanel6" runat="server"><ContentTemplate>
            <uc:ctrlCalendar ID="ctrlSched" runat="server" />
            <asp:DropDownList ID="lstH" runat="server" />
            <asp:Label ID="Label3" runat="server" Text=":" />
            <asp:DropDownList ID="lstM" runat="server" />
        </ContentTemplate></asp:UpdatePanel></td>
    </tr>
    <tr>
        <td></td>
        <td>
            <asp:Button ID="btnSend" runat="server" Text="Send" />
            <asp:Button ID="btnClear" runat="server" Text="Clear" CausesValidation="false" />
        </td>
    </tr>
</table>
</asp:Content>
