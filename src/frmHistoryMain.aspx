<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmHistoryMain" AutoEventWireup="false" Title="MiteDex - History" %>
<%@ Register TagPrefix="uc" TagName="ctrlCalendar" Src="~/ctrlCalendar.ascx" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>History</h3>
    <asp:Label ID="lblInfo" runat="server" />
    <table>
        <tr><td><asp:Label ID="lbFrom0" runat="server" Text="Report" /></td>
            <td><asp:UpdatePanel ID="UpdatePanel9" runat="server"><ContentTemplate>
                <asp:DropDownList ID="lstReport" runat="server" AutoPostBack="true" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
        <tr><td></td>
            <td><asp:UpdatePanel ID="UpdatePanel8" runat="server"><ContentTemplate>
                <asp:DropDownList ID="dl" runat="server" />
                <asp:TextBox ID="txt" runat="server" />
                <asp:Button ID="btnAdd" runat="server" Text="Add" />
            </ContentTemplate></asp:UpdatePanel></td></tr>
    </table>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <table>
            <tr><td><asp:Label ID="lbFrom" runat="server" Text="From" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel6" runat="server"><ContentTemplate>
                    <uc:ctrlCalendar ID="ctrlFrom" runat="server" />
                </ContentTemplate></asp:UpdatePanel></td>
                <td><asp:DropDownList ID="lstH" runat="server" /><asp:Label ID="lb1" runat="server" Text=":" /><asp:DropDownList ID="lstM" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lbTo" runat="server" Text="To" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
                    <uc:ctrlCalendar ID="ctrlTo" runat="server" />
                </ContentTemplate></asp:UpdatePanel></td>
                <td><asp:DropDownList ID="lstHT" runat="server" /><asp:Label ID="lb" runat="server" Text=":" /><asp:DropDownList ID="lstMT" runat="server" /></td></tr>
        </table>
        <asp:Label ID="lblErr" runat="server" ForeColor="Red" />
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
        <asp:CheckBox ID="lnkAdv" runat="server" Text="Advanced" AutoPostBack="true" />
        <asp:Label ID="lbFromN" runat="server" Text="From number" /> <asp:TextBox ID="txtFromN" runat="server" />
        <asp:Label ID="lbSMS" runat="server" Text="SMS contains" /> <asp:TextBox ID="txtSMS" runat="server" />
    </ContentTemplate></asp:UpdatePanel>
    <asp:Button ID="btnReport" runat="server" Text="Report" />
    <asp:Button ID="btnClear" runat="server" Text="Clear" />
    <asp:Button ID="btnExcel" runat="server" Text="Excel" />
    <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
        <asp:Button ID="btnRandom" runat="server" Text="Random" /> <asp:TextBox ID="txtN" runat="server" Width="50" />
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
        <asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>Please wait...</ProgressTemplate></asp:UpdateProgress>
        <asp:Label ID="lbInfo" runat="server" />
        <asp:Label ID="lblError" runat="server" ForeColor="Red" />
        <asp:Panel ID="pnl1" runat="server">
            <asp:GridView ID="dgReport" runat="server" AllowPaging="true" AllowSorting="true" ShowFooter="true" PageSize="10" />
        </asp:Panel>
    </ContentTemplate></asp:UpdatePanel>
</asp:Content>
