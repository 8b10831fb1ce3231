<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TMENU.aspx.vb" Inherits="BRINOVAN.TMENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TMENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="NENDO" runat="server" /><br />
<asp:Label ID="TUKI" runat="server" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Button ID="連合" runat="server" Text="連合" /><br />
<asp:Button ID="月次" runat="server" Text="月次" /><br />
<asp:Button ID="年次" runat="server" Text="年次" /><br />
<asp:Button ID="算出" runat="server" Text="算出" /><br />
<asp:Button ID="更新" runat="server" Text="更新" /><br />
<asp:Button ID="集計" runat="server" Text="集計" /><br />
<asp:Button ID="マスタ" runat="server" Text="マスタ" /><br />
<asp:Button ID="削除" runat="server" Text="削除" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
<asp:Label ID="MSG1" runat="server" /><br />
<asp:Label ID="MSG2" runat="server" /><br />
<asp:Label ID="MSG3" runat="server" /><br />
<asp:Label ID="MSG4" runat="server" /><br />
<asp:Label ID="MSG5" runat="server" /><br />
<asp:Label ID="MSG6" runat="server" /><br />
<asp:Label ID="MSG7" runat="server" /><br />
<asp:Label ID="MSG8" runat="server" /><br />
<asp:Label ID="MSG9" runat="server" /><br />
<asp:Label ID="注意" runat="server" /><br />
</form>
</body>
</html>
