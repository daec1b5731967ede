<%@ Page Language="vb" AutoEventWireup="false" Inherits="WebCalenderControl.WebForm1" %>
<%@ Register TagPrefix="cc1" Namespace="Syterex" Assembly="Syterex" %>
<html>
<body>
<form id="Form1" method="post" runat="server">
<cc1:Hitcalender id="Hitcalender1" style="left: 10px; top: 10px" runat="server"></cc1:Hitcalender>
<asp:TextBox id="TextBox1" style="position: absolute; left: 10px; top: 330px" runat="server" Width="300px"></asp:TextBox>
</form>
</body>
</html>
