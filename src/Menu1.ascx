<%@ Control Inherits="MiteDex.Menu1" AutoEventWireup="false" %>
