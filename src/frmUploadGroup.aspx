<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmUpload" AutoEventWireup="false" Title="Upload a file" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Upload to the group: a file of "number,name" lines</h3>
    <table>
        <tr>
            <td><asp:FileUpload ID="FileUpload1" runat="server" /></td>
            <td><asp:Button ID="btnUpload" runat="server" Text="Upload" /></td>
        </tr>
        <tr><td colspan="2"><asp:Label ID="lblError" runat="server" ForeColor="Red" /></td></tr>
    </table>
</asp:Content>
