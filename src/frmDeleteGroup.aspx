<%@ Page MasterPageFile="~/Temp1.Master" Inherits="MiteDex.frmDeletegroup" AutoEventWireup="false" Title="Delete group" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Delete group</h3>
    <table>
        <tr><td>Group</td><td><asp:Label ID="lbl1" runat="server" /></td></tr>
        <tr><td colspan="2"><asp:Label ID="lblInfo" runat="server" Text="What becomes of the group's members?" /></td></tr>
        <tr><td colspan="2"><asp:RadioButton ID="RBtn1" runat="server" GroupName="members" AutoPostBack="true" Text="Delete its members" /></td></tr>
        <tr><td colspan="2"><asp:RadioButton ID="RBtn2" runat="server" GroupName="members" AutoPostBack="true" Checked="true" Text="Keep them as individuals" /></td></tr>
        <tr>
            <td><asp:Button ID="btnDelete" runat="server" Text="Delete" /></td>
            <td><asp:Button ID="btnCancel" runat="server" Text="Cancel" /></td>
        </tr>
        <tr><td colspan="2"><asp:Label ID="lblError" runat="server" ForeColor="Red" /></td></tr>
    </table>
</asp:Content>
