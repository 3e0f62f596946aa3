<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmServVoteAdmin" AutoEventWireup="false" Title="MiteDex - Voting Services" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3><asp:Label ID="Label5" runat="server" Text="Voting Services" /></h3>
    <asp:Label ID="lblInfo" runat="server" />
    <asp:Label ID="lblError" runat="server" ForeColor="Red" /><br />
    <asp:LinkButton ID="lbtnAddNew" runat="server" Text="Add New" OnClick="dgrid1_Add" />
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <asp:DataGrid ID="dgrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10"
            OnPageIndexChanged="dgrid1_Page" OnEditCommand="dgrid1_Edit" OnUpdateCommand="dgrid1_Update"
            OnCancelCommand="dgrid1_Cancel" OnDeleteCommand="dgrid1_Delete">
            <Columns>
                <asp:TemplateColumn HeaderText="ID"><ItemTemplate><asp:Label ID="lbl1" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="UserID"><ItemTemplate><%# Eval("uid") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt0" runat="server" Text='<%# Eval("uid") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="VoteName"><ItemTemplate><%# Eval("VoteId") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt1" runat="server" Text='<%# Eval("VoteId") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="BeginDateTime"><ItemTemplate><%# Eval("begint") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt2" runat="server" Text='<%# Eval("begint") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="EndDateTime"><ItemTemplate><%# Eval("endt") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt3" runat="server" Text='<%# Eval("endt") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="SMSReply"><ItemTemplate><%# Eval("SMSreply") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt4" runat="server" Text='<%# Eval("SMSreply") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="ReplyIfNotInList"><ItemTemplate><%# Eval("ReplyIfNotInList") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txt5" runat="server" Text='<%# Eval("ReplyIfNotInList") %>' /></EditItemTemplate></asp:TemplateColumn>
                <asp:ButtonColumn CommandName="Delete" Text="Delete" />
                <asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
            </Columns>
        </asp:DataGrid>
    </ContentTemplate></asp:UpdatePanel>
    <h4><asp:Label ID="Label6" runat="server" Text="Voting Report" /></h4>
    <asp:DropDownList ID="dList1" runat="server" />
    <asp:Button ID="btnSelect" runat="server" Text="Select" />
    <asp:Button ID="btnExcel" runat="server" Text="Excel" />
    <asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
        <asp:Label ID="lblError1" runat="server" ForeColor="Red" />
        <asp:GridView ID="dgReport" runat="server" AllowPaging="true" ShowFooter="true" PageSize="10" />
    </ContentTemplate></asp:UpdatePanel>
</asp:Content>
