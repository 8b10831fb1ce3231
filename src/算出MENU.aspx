<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="算出MENU.aspx.vb" Inherits="BRINOVAN.算出MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>算出MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:Label ID="Label19" runat="server" /><br />
<asp:Label ID="Label22" runat="server" /><br />
<asp:Label ID="Label25" runat="server" /><br />
<asp:Label ID="Label21" runat="server" /><br />
<asp:TextBox ID="NENDO" runat="server" /><br />
<asp:TextBox ID="TCD" runat="server" /><br />
<asp:TextBox ID="TNM" runat="server" /><br />
<asp:TextBox ID="HCD" runat="server" /><br />
<asp:TextBox ID="HNM" runat="server" /><br />
<asp:RadioButton ID="種別0" runat="server" Text="変更申請用（Ａ）" GroupName="種別" Checked="True" AutoPostBack="True" /><br />
<asp:RadioButton ID="種別1" runat="server" Text="実績報告用（Ｃ）" GroupName="種別" AutoPostBack="True" /><br />
<asp:RadioButton ID="種別2" runat="server" Text="変更決定用（Ｂ）" GroupName="種別" AutoPostBack="True" /><br />
<asp:Button ID="算出表" runat="server" Text="算出表" /><br />
<asp:Button ID="チェック" runat="server" Text="チェック" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="算出表ＣＳＶ出力へ" runat="server" Text="算出表ＣＳＶ出力へ" /><br />
<asp:Label ID="対象年度2" runat="server" /><br />
<asp:Label ID="対象年度3" runat="server" /><br />
<asp:Label ID="対象年度4" runat="server" /><br />
<asp:Label ID="対象年度H" runat="server" /><br />
<asp:Label ID="対象年度J" runat="server" /><br />
<asp:Label ID="対象年度K" runat="server" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
