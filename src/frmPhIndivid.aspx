<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.frmPhIndivid" AutoEventWireup="false" Title="Phone book: individuals" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Phone book: individuals</h3>
    <asp:Label ID="lblError" runat="server" ForeColor="Red" />
    <asp:Label ID="lb2" runat="server" />
    <br />
    <asp:LinkButton ID="lnkAddNew" runat="server">Add New</asp:LinkButton>
    <asp:LinkButton ID="lnkFile" runat="server">Upload file</asp:LinkButton>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:DataGrid ID="dgrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10"
                OnEditCommand="dgrid1_Edit" OnUpdateCommand="dgrid1_Update" OnCancelCommand="dgrid1_Cancel"
                OnDeleteCommand="dgrid1_Delete" OnPageIndexChanged="dgrid1_Page">
                <Columns>
                    <asp:TemplateColumn HeaderText="Name">
                        <ItemTemplate><%# Eval("name") %></ItemTemplate>
                        <EditItemTemplate><asp:TextBox ID="txtNo" runat="server" Text='<%# Eval("name") %>' /></EditItemTemplate>
                    </asp:TemplateColumn>
                    <asp:TemplateColumn HeaderText="Number">
                        <ItemTemplate><%# Eval("cell") %></ItemTemplate>
                        <EditItemTemplate><asp:TextBox ID="txtName" runat="server" Text='<%# Eval("cell") %>' /></EditItemTemplate>
                    </asp:TemplateColumn>
                    <asp:TemplateColumn>
                        <ItemTemplate>
                            <asp:LinkButton ID="Linkbutton5" runat="server" CommandName="Edit">Edit</asp:LinkButton>
                            <asp:LinkButton ID="lnkDelGroup" runat="server" CommandName="Delete">Delete</asp:LinkButton>
                        </ItemTemplate>
                        <EditItemTemplate>
                            <asp:LinkButton ID="Linkbutton8" runat="server" CommandName="Update">Update</asp:LinkButton>
                            <asp:LinkButton ID="Linkbutton10" runat="server" CommandName="Cancel">Cancel</asp:LinkButton>
                        </EditItemTemplate>
                    </asp:TemplateColumn>
                </Columns>
            </asp:DataGrid>
            <asp:TextBox ID="EditText1" runat="server" Visible="false" />
            <asp:TextBox ID="EditText2" runat="server" Visible="false" />
            <asp:TextBox ID="EditText3" runat="server" Visible="false" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
