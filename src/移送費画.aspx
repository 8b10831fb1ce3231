<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="移送費画.aspx.vb" Inherits="BRINOVAN.移送費画" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>移送費画</title></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="NENDO" runat="server" /><br />
<asp:Label ID="TUKI" runat="server" /><br />
<asp:Label ID="支給決定月" runat="server" /><br />
<asp:Label ID="年月" runat="server" /><br />
<asp:Label ID="区分" runat="server" /><br />
<asp:Label ID="確認" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="支給決定月1" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label17" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Label ID="Label19" runat="server" /><br />
<asp:Label ID="Label20" runat="server" /><br />
<asp:TextBox ID="IK11" runat="server" /><br />
<asp:TextBox ID="IK12" runat="server" /><br />
<asp:TextBox ID="IK13" runat="server" /><br />
<asp:TextBox ID="IK14" runat="server" /><br />
<asp:TextBox ID="IK15" runat="server" /><br />
<asp:Label ID="支給決定月2" runat="server" /><br />
<asp:Label ID="Label27" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
<asp:Label ID="Label29" runat="server" /><br />
<asp:Label ID="Label30" runat="server" /><br />
<asp:Label ID="Label31" runat="server" /><br />
<asp:Label ID="Label32" runat="server" /><br />
<asp:Label ID="Label33" runat="server" /><br />
<asp:Label ID="Label34" runat="server" /><br />
<asp:Label ID="Label35" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
<asp:Label ID="Label37" runat="server" /><br />
<asp:Label ID="Label38" runat="server" /><br />
<asp:TextBox ID="IK21" runat="server" /><br />
<asp:TextBox ID="IK22" runat="server" /><br />
<asp:TextBox ID="IK23" runat="server" /><br />
<asp:TextBox ID="IK24" runat="server" /><br />
<asp:TextBox ID="IK25" runat="server" /><br />
<asp:Label ID="支給決定月3" runat="server" /><br />
<asp:Label ID="Label45" runat="server" /><br />
<asp:Label ID="Label46" runat="server" /><br />
<asp:Label ID="Label47" runat="server" /><br />
<asp:Label ID="Label48" runat="server" /><br />
<asp:Label ID="Label49" runat="server" /><br />
<asp:Label ID="Label50" runat="server" /><br />
<asp:Label ID="Label51" runat="server" /><br />
<asp:Label ID="Label52" runat="server" /><br />
<asp:Label ID="Label53" runat="server" /><br />
<asp:Label ID="Label54" runat="server" /><br />
<asp:Label ID="Label55" runat="server" /><br />
<asp:Label ID="Label56" runat="server" /><br />
<asp:TextBox ID="IK31" runat="server" /><br />
<asp:TextBox ID="IK32" runat="server" /><br />
<asp:TextBox ID="IK33" runat="server" /><br />
<asp:TextBox ID="IK34" runat="server" /><br />
<asp:TextBox ID="IK35" runat="server" /><br />
<asp:Label ID="Label62" runat="server" /><br />
<asp:Label ID="支給決定月4" runat="server" /><br />
<asp:Label ID="Label64" runat="server" /><br />
<asp:Label ID="年度4" runat="server" /><br />
<asp:Label ID="Label66" runat="server" /><br />
<asp:TextBox ID="IK41" runat="server" /><br />
<asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" /><br />
<asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Label ID="Label74" runat="server" /><br />
<asp:Label ID="Label75" runat="server" /><br />
</form>
</body>
</html>
