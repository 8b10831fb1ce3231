<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FDDTDISP.aspx.vb" Inherits="BRINOVAN.FDDTDISP" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>FDDTDISP</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label3" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Table ID="tblData1" runat="server" />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
<asp:Button ID="前頁" runat="server" Text="前頁" /><br />
<asp:Button ID="次頁" runat="server" Text="次頁" /><br />
</form>
</body>
</html>
