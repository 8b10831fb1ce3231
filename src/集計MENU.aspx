<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="集計MENU.aspx.vb" Inherits="BRINOVAN.集計MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>集計MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:RadioButton ID="集計表選択0" runat="server" GroupName="集計表選択" Text="集計表選択0" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択1" runat="server" GroupName="集計表選択" Text="集計表選択1" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択2" runat="server" GroupName="集計表選択" Text="集計表選択2" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択3" runat="server" GroupName="集計表選択" Text="集計表選択3" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択4" runat="server" GroupName="集計表選択" Text="集計表選択4" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択5" runat="server" GroupName="集計表選択" Text="集計表選択5" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択6" runat="server" GroupName="集計表選択" Text="集計表選択6" AutoPostBack="True" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:RadioButton ID="集計範囲0" runat="server" GroupName="集計範囲" Text="集計範囲0" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計範囲1" runat="server" GroupName="集計範囲" Text="集計範囲1" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計範囲2" runat="server" GroupName="集計範囲" Text="集計範囲2" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計範囲3" runat="server" GroupName="集計範囲" Text="集計範囲3" AutoPostBack="True" /><br />
<asp:TextBox ID="開始月" runat="server" /><br />
<asp:Button ID="上B1" runat="server" Text="上B1" /><br />
<asp:Button ID="下B1" runat="server" Text="下B1" /><br />
<asp:Label ID="上01" runat="server" /><br />
<asp:Label ID="上02" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:TextBox ID="終了月" runat="server" /><br />
<asp:Button ID="上B2" runat="server" Text="上B2" /><br />
<asp:Button ID="下B2" runat="server" Text="下B2" /><br />
<asp:Label ID="下01" runat="server" /><br />
<asp:Label ID="下02" runat="server" /><br />
<asp:Label ID="Text001" runat="server" /><br />
<asp:Button ID="印刷ボタン" runat="server" Text="印刷ボタン" /><br />
<asp:Label ID="Label21" runat="server" /><br />
<asp:TextBox ID="選択CD1" runat="server" /><br />
<asp:TextBox ID="選択1" runat="server" /><br />
<asp:Button ID="選択ボタン1" runat="server" Text="選択ボタン1" /><br />
<asp:TextBox ID="選択CD2" runat="server" /><br />
<asp:TextBox ID="選択2" runat="server" /><br />
<asp:Button ID="選択ボタン2" runat="server" Text="選択ボタン2" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
<asp:TextBox ID="選択CD3" runat="server" /><br />
<asp:TextBox ID="選択3" runat="server" /><br />
<asp:Button ID="選択ボタン3" runat="server" Text="選択ボタン3" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
<asp:Label ID="Label37" runat="server" /><br />
<asp:Label ID="現在選択帳票" runat="server" /><br />
<asp:Label ID="合算開始月" runat="server" /><br />
</form>
</body>
</html>
