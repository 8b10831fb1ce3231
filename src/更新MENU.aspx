<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="更新MENU.aspx.vb" Inherits="BRINOVAN.更新MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>更新MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Label ID="Label23" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label20" runat="server" /><br />
<asp:Label ID="Label26" runat="server" /><br />
<asp:TextBox ID="NENDO" runat="server" /><br />
<asp:TextBox ID="PrefectureCodeBox" runat="server" /><br />
<asp:TextBox ID="PrefectureNameBox" runat="server" /><br />
<asp:TextBox ID="InsurerCodeBox" runat="server" /><br />
<asp:TextBox ID="InsurerNameBox" runat="server" /><br />
<asp:Button ID="変更申請の附表へ更新" runat="server" Text="変更申請の附表へ更新" /><br />
<asp:Button ID="実績報告の附表へ更新" runat="server" Text="実績報告の附表へ更新" /><br />
<asp:Button ID="変更決定へ更新" runat="server" Text="変更決定へ更新" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Label ID="対象年度H" runat="server" /><br />
<asp:Label ID="対象年度J" runat="server" /><br />
<asp:Label ID="対象年度K" runat="server" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
