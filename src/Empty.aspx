<%@ Page MasterPageFile="~/Temp.Master" AutoEventWireup="false" Title="MiteDex" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Welcome to MiteDex</h3>
    <p>Choose a task from the menu.</p>
</asp:Content>
