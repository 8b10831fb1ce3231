<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="補助MENU.aspx.vb" Inherits="BRINOVAN.補助MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>補助MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:TextBox ID="TUKI" runat="server" /><br />
<asp:TextBox ID="NENDO" runat="server" /><br />
<asp:TextBox ID="TCD" runat="server" /><br />
<asp:TextBox ID="TNM" runat="server" /><br />
<asp:TextBox ID="HCD" runat="server" /><br />
<asp:TextBox ID="HNM" runat="server" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="地単事業名" runat="server" Text="地単事業名" /><br />
<asp:Button ID="被保険者数" runat="server" Text="被保険者数" /><br />
<asp:Button ID="変更申請コード" runat="server" Text="変更申請コード" /><br />
<asp:Button ID="実績報告コード" runat="server" Text="実績報告コード" /><br />
<asp:Button ID="データ入出力" runat="server" Text="データ入出力" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
