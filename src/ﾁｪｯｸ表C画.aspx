<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="ﾁｪｯｸ表C画.aspx.vb" Inherits="BRINOVAN.ﾁｪｯｸ表C画" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>ﾁｪｯｸ表C画</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="見出し" runat="server" /><br />
<asp:Label ID="STRYM" runat="server" /><br />
<asp:TextBox ID="ENDYM" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:TextBox ID="N901" runat="server" /><br />
<asp:Label ID="Text001" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label9" runat="server" /><br />
<asp:TextBox ID="N902" runat="server" /><br />
<asp:TextBox ID="N903" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:TextBox ID="N907" runat="server" /><br />
<asp:Label ID="Text002" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:TextBox ID="N908" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:TextBox ID="N909" runat="server" /><br />
<asp:Label ID="Label20" runat="server" /><br />
<asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" /><br />
<asp:Button ID="中止" runat="server" Text="中止" /><br />
</form>
</body>
</html>
