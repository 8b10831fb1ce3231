<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="事業登録.aspx.vb" Inherits="BRINOVAN.事業登録" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>事業登録</title></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:TextBox ID="BusinessCode01" runat="server" /><br />
<asp:TextBox ID="BusinessNo01" runat="server" /><br />
<asp:TextBox ID="事業名01" runat="server" /><br />
<asp:TextBox ID="BusinessCode02" runat="server" /><br />
<asp:TextBox ID="BusinessNo02" runat="server" /><br />
<asp:TextBox ID="事業名02" runat="server" /><br />
<asp:TextBox ID="BusinessCode03" runat="server" /><br />
<asp:TextBox ID="BusinessNo03" runat="server" /><br />
<asp:TextBox ID="事業名03" runat="server" /><br />
<asp:TextBox ID="BusinessCode04" runat="server" /><br />
<asp:TextBox ID="BusinessNo04" runat="server" /><br />
<asp:TextBox ID="事業名04" runat="server" /><br />
<asp:TextBox ID="BusinessCode05" runat="server" /><br />
<asp:TextBox ID="BusinessNo05" runat="server" /><br />
<asp:TextBox ID="事業名05" runat="server" /><br />
<asp:TextBox ID="BusinessCode06" runat="server" /><br />
<asp:TextBox ID="BusinessNo06" runat="server" /><br />
<asp:TextBox ID="事業名06" runat="server" /><br />
<asp:TextBox ID="BusinessCode07" runat="server" /><br />
<asp:TextBox ID="BusinessNo07" runat="server" /><br />
<asp:TextBox ID="事業名07" runat="server" /><br />
<asp:TextBox ID="BusinessCode08" runat="server" /><br />
<asp:TextBox ID="BusinessNo08" runat="server" /><br />
<asp:TextBox ID="事業名08" runat="server" /><br />
<asp:TextBox ID="BusinessCode09" runat="server" /><br />
<asp:TextBox ID="BusinessNo09" runat="server" /><br />
<asp:TextBox ID="事業名09" runat="server" /><br />
<asp:Label ID="Label30" runat="server" /><br />
<asp:Label ID="Label31" runat="server" /><br />
<asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" /><br />
<asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" /><br />
<asp:Label ID="PrefectureCodeLabel" runat="server" /><br />
<asp:Label ID="PrefectureNameLabel" runat="server" /><br />
<asp:Label ID="InsurerCodeLabel" runat="server" /><br />
<asp:Label ID="InsurerNameLabel" runat="server" /><br />
<asp:Label ID="Label38" runat="server" /><br />
<asp:Label ID="Label39" runat="server" /><br />
</form>
</body>
</html>
