<%@ Page Inherits="MiteDex.frmReportPrint" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>MiteDex - Report</title></head>
<body>
    <form id="Form2" runat="server">
        <h3><asp:Label ID="Label2" runat="server" Text="MiteDex Report" /></h3>
        <p><asp:Label ID="lbTitle" runat="server" /></p>
        <p><asp:Label ID="LbPeriod" runat="server" /></p>
        <asp:Label ID="lblError" runat="server" ForeColor="Red" Visible="false" />
        <asp:DataGrid ID="dgReport" runat="server" />
        <p><asp:Label ID="lbTotal" runat="server" Text="Total:" /> <asp:TextBox ID="txtTotal" runat="server" ReadOnly="true" /></p>
    </form>
</body>
</html>
