<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TPRINT.aspx.vb" Inherits="BRINOVAN.TPRINT" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TPRINT</title></head>
<body>
<form id="form1" runat="server">
<asp:TextBox ID="Param" runat="server" /><br />
<asp:Label ID="lbMess" runat="server" /><br />
<asp:TextBox ID="exeMess" runat="server" /><br />
<asp:Button ID="ExeBtn" runat="server" Text="ExeBtn" /><br />
</form>
</body>
</html>
