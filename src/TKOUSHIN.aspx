<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TKOUSHIN.aspx.vb" Inherits="BRINOVAN.TKOUSHIN" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TKOUSHIN</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<asp:Label ID="lbMess" runat="server" /><br />
<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Timer ID="Timer1" runat="server" Interval="1000" />
<asp:Label ID="lbMess2" runat="server" /><br />
</form>
</body>
</html>
