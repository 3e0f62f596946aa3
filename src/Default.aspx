<%@ Page MasterPageFile="~/Temp.Master" AutoEventWireup="false" Title="MiteDex" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Welcome to MiteDex</h3>
    <p>Send SMS to a number, a group or a distribution list, keep your phone book and read your history. Log in with the box on the left.</p>
</asp:Content>
