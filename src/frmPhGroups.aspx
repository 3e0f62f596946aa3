<%@ Page MasterPageFile="~/Temp.Master" Inherits="MiteDex.PhGroups" AutoEventWireup="false" Title="Phone book: groups" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>Phone book: groups</h3>
    <asp:Label ID="lblError" runat="server" ForeColor="Red" />
    <asp:TextBox ID="txt" runat="server" Visible="false" />
    <asp:TextBox ID="EditText1" runat="server" Visible="false" />
    <asp:TextBox ID="EditText2" runat="server" Visible="false" />
    <asp:TextBox ID="EditText3" runat="server" Visible="false" />
    <asp:UpdatePanel ID="UpdatePanel4" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td>New group</td>
                    <td><asp:TextBox ID="txtAdd" runat="server" MaxLength="50" /></td>
                    <td><asp:Button ID="BtnNewGroup" runat="server" Text="Add group" ValidationGroup="NewGroup" /></td>
                    <td><asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtAdd" ValidationGroup="NewGroup" ErrorMessage="Enter a group name." /></td>
                </tr>
            </table>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel3" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td>Group</td>
                    <td><asp:DropDownList ID="dList1" runat="server" AutoPostBack="true" /></td>
                    <td><asp:Button ID="btnDelete" runat="server" Text="Delete group" ValidationGroup="DelGroup" /></td>
                    <td><asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="dList1" InitialValue="--Choose Group--" ValidationGroup="DelGroup" ErrorMessage="Choose a group." /></td>
                </tr>
            </table>
        </ContentTemplate>
        <Triggers><asp:PostBackTrigger ControlID="btnDelete" /></Triggers>
    </asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <asp:Label ID="lblErr2" runat="server" ForeColor="Red" />
            <asp:Label ID="lblInfo2" runat="server" />
            <asp:Label ID="lblInfo1" runat="server" Visible="false" />
            <br />
            <asp:LinkButton ID="lnkAddNew" runat="server" Visible="false">Add New</asp:LinkButton>
            <asp:LinkButton ID="lnkFile" runat="server" Visible="false">Upload file</asp:LinkButton>
        </ContentTemplate>
        <Triggers><asp:PostBackTrigger ControlID="lnkFile" /></Triggers>
    </asp:UpdatePanel>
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
                            <asp:LinkButton ID="lnkUpdate" runat="server" CommandName="Update">Update</asp:LinkButton>
                            <asp:LinkButton ID="lnkCancel" runat="server" CommandName="Cancel">Cancel</asp:LinkButton>
                        </EditItemTemplate>
                    </asp:TemplateColumn>
                </Columns>
            </asp:DataGrid>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
