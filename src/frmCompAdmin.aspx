<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmServCompAdmin" AutoEventWireup="false" Title="MiteDex - Competitions" %>
<%@ Register TagPrefix="uc" TagName="ctrlCalendar" Src="~/ctrlCalendar.ascx" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3><asp:Label ID="Label5" runat="server" Text="Competition Services" /></h3>
    <asp:Label ID="lblInfo" runat="server" />
    <asp:Label ID="lblError" runat="server" ForeColor="Red" /><br />
    <asp:LinkButton ID="lbtnAddNew" runat="server" Text="Add New" />
    <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
        <asp:DataGrid ID="dgrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10"
            OnPageIndexChanged="dgrid1_Page" OnEditCommand="dgrid1_Edit" OnUpdateCommand="dgrid1_Update"
            OnCancelCommand="dgrid1_Cancel" OnDeleteCommand="dgrid1_Delete">
            <Columns>
                <asp:TemplateColumn HeaderText="ID"><ItemTemplate><asp:Label ID="lbl1" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="UserID"><ItemTemplate><%# Eval("uid") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt0" runat="server" Text='<%# Eval("uid") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="CompName"><ItemTemplate><%# Eval("CompName") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt1" runat="server" Text='<%# Eval("CompName") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="BeginDateTime"><ItemTemplate><%# Eval("begint") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt2" runat="server" Text='<%# Eval("begint") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="EndDateTime"><ItemTemplate><%# Eval("endt") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt3" runat="server" Text='<%# Eval("endt") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="SMSReply"><ItemTemplate><%# Eval("SMSreply") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt4" runat="server" Text='<%# Eval("SMSreply") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="SendRef"><ItemTemplate><%# Eval("SendRef") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt5" runat="server" Text='<%# Eval("SendRef") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:ButtonColumn CommandName="Delete" Text="Delete" />
                <asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
            </Columns>
        </asp:DataGrid>
    </ContentTemplate></asp:UpdatePanel>
    <h4><asp:Label ID="Label6" runat="server" Text="Competition Report" /></h4>
    <table>
        <tr><td><asp:Label ID="Label1" runat="server" Text="Competition" /></td><td><asp:DropDownList ID="dList1" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label2" runat="server" Text="Answer" /></td><td><asp:TextBox ID="txtAns" runat="server" /></td></tr>
    </table>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <asp:CheckBox ID="Ch1" runat="server" Text="Date range" AutoPostBack="true" />
        <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate>
            <table>
                <tr><td><asp:Label ID="Label3" runat="server" Text="From" /></td><td><uc:ctrlCalendar ID="CtrlFrom" runat="server" /></td></tr>
                <tr><td><asp:Label ID="Label4" runat="server" Text="To" /></td><td><uc:ctrlCalendar ID="CtrlTo" runat="server" /></td></tr>
            </table>
        </ContentTemplate></asp:UpdatePanel>
    </ContentTemplate></asp:UpdatePanel>
    <asp:Button ID="btnSelect" runat="server" Text="Select" />
    <asp:Button ID="btnExcel" runat="server" Text="Excel" />
    <asp:UpdatePanel ID="UpdatePanel5" runat="server"><ContentTemplate>
        <asp:Button ID="btnRandom" runat="server" Text="Random" /> <asp:TextBox ID="txtN" runat="server" Width="50" />
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
        <asp:Label ID="lblError1" runat="server" ForeColor="Red" />
        <asp:GridView ID="dgReport" runat="server" AllowPaging="true" ShowFooter="true" PageSize="10" />
    </ContentTemplate></asp:UpdatePanel>
</asp:Content>
