<%@ Control Inherits="MiteDex.MenuAdmin" AutoEventWireup="false" %>
<table>
    <tr><td><asp:Label ID="lblLogged" runat="server" /></td></tr>
    <tr><td><asp:Label ID="lblCredit" runat="server" Text="Credit:" /> <asp:Label ID="lblCredit1" runat="server" /> <asp:Label ID="lblCredit2" runat="server" Text="units" /></td></tr>
    <tr><td><asp:HyperLink ID="Hyp1" runat="server" NavigateUrl="~/frmSendSMSInd.aspx">Send SMS</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp2" runat="server" NavigateUrl="~/frmSendSMSGroup.aspx">Send SMS to Group</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp3" runat="server" NavigateUrl="~/frmSendSMSList.aspx">Send SMS to List</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp4" runat="server" NavigateUrl="~/frmPhIndivid.aspx">Individuals</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp5" runat="server" NavigateUrl="~/frmPhGroups.aspx">Groups</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp6" runat="server" NavigateUrl="~/frmSendSMSList.aspx">Distribution Lists</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp7" runat="server" NavigateUrl="~/frmUpdateUser.aspx">Account</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp8" runat="server" NavigateUrl="~/frmCreditAcc.aspx">Credit / Debit</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp12" runat="server" NavigateUrl="~/frmHistoryMain.aspx">History</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp9" runat="server" NavigateUrl="~/frmContactUs.aspx">Contact Us</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp10" runat="server" NavigateUrl="~/frmNewUser.aspx">New User</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp11" runat="server" NavigateUrl="~/frmCompAdmin.aspx">Competitions</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp14" runat="server" NavigateUrl="~/frmServVoteAdmin.aspx">Voting Services</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp15" runat="server" NavigateUrl="~/frmUploadGroup.aspx">Upload Group</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp16" runat="server" NavigateUrl="~/frmUploadInd.aspx">Upload Individuals</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp17" runat="server" NavigateUrl="~/frmReportPrint.aspx?Period=NOT">Print Report</asp:HyperLink></td></tr>
    <tr><td><asp:HyperLink ID="Hyp18" runat="server" NavigateUrl="~/Empty.aspx">Home</asp:HyperLink></td></tr>
    <tr><td><asp:LinkButton ID="Link1" runat="server" CausesValidation="false">Log out</asp:LinkButton></td></tr>
</table>
