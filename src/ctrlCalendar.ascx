<%@ Control Inherits="MiteDex.ctrlCalendar" AutoEventWireup="false" %>
<asp:TextBox ID="lblDate" runat="server" Width="100" />
<asp:ImageButton ID="Image1" runat="server" ImageUrl="~/calendar.gif" AlternateText="Calendar" CausesValidation="false" />
<asp:Calendar ID="calendar" runat="server" Visible="false" />
