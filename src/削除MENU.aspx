<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="削除MENU.aspx.vb" Inherits="BRINOVAN.削除MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>削除MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="NENDO" runat="server" /><br />
<asp:Label ID="TUKI" runat="server" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="月全選択ボタン" runat="server" Text="月全選択ボタン" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:TextBox ID="連合会電算リスト" runat="server" /><br />
<asp:TextBox ID="Text11" runat="server" /><br />
<asp:CheckBox ID="CHK_01" runat="server" Text="CHK_01" /><br />
<asp:CheckBox ID="CHK_11" runat="server" Text="CHK_11" AutoPostBack="True" /><br />
<asp:TextBox ID="徴収金等整理簿分" runat="server" /><br />
<asp:TextBox ID="Text12" runat="server" /><br />
<asp:CheckBox ID="CHK_02" runat="server" Text="CHK_02" /><br />
<asp:CheckBox ID="CHK_12" runat="server" Text="CHK_12" /><br />
<asp:Button ID="月全解除ボタン" runat="server" Text="月全解除ボタン" /><br />
<asp:TextBox ID="保険給付状況" runat="server" /><br />
<asp:TextBox ID="Text13" runat="server" /><br />
<asp:CheckBox ID="CHK_03" runat="server" Text="CHK_03" /><br />
<asp:CheckBox ID="CHK_13" runat="server" Text="CHK_13" /><br />
<asp:TextBox ID="食事療養差額支給" runat="server" /><br />
<asp:TextBox ID="Text14" runat="server" /><br />
<asp:CheckBox ID="CHK_04" runat="server" Text="CHK_04" /><br />
<asp:CheckBox ID="CHK_14" runat="server" Text="CHK_14" /><br />
<asp:TextBox ID="療養費" runat="server" /><br />
<asp:TextBox ID="Text15" runat="server" /><br />
<asp:CheckBox ID="CHK_05" runat="server" Text="CHK_05" /><br />
<asp:CheckBox ID="CHK_15" runat="server" Text="CHK_15" /><br />
<asp:TextBox ID="移送費" runat="server" /><br />
<asp:TextBox ID="Text16" runat="server" /><br />
<asp:CheckBox ID="CHK_06" runat="server" Text="CHK_06" /><br />
<asp:CheckBox ID="CHK_16" runat="server" Text="CHK_16" /><br />
<asp:TextBox ID="高額療養費" runat="server" /><br />
<asp:TextBox ID="Text17" runat="server" /><br />
<asp:CheckBox ID="CHK_07" runat="server" Text="CHK_07" /><br />
<asp:CheckBox ID="CHK_17" runat="server" Text="CHK_17" /><br />
<asp:TextBox ID="高額介護合算" runat="server" /><br />
<asp:TextBox ID="Text18" runat="server" /><br />
<asp:CheckBox ID="CHK_08" runat="server" Text="CHK_08" /><br />
<asp:CheckBox ID="CHK_18" runat="server" Text="CHK_18" /><br />
<asp:TextBox ID="Text09" runat="server" /><br />
<asp:TextBox ID="Text19" runat="server" /><br />
<asp:CheckBox ID="CHK_09" runat="server" Text="CHK_09" /><br />
<asp:CheckBox ID="CHK_19" runat="server" Text="CHK_19" /><br />
<asp:TextBox ID="Text10" runat="server" /><br />
<asp:TextBox ID="Text20" runat="server" /><br />
<asp:CheckBox ID="CHK_10" runat="server" Text="CHK_10" /><br />
<asp:CheckBox ID="CHK_20" runat="server" Text="CHK_20" /><br />
<asp:Label ID="Label57" runat="server" /><br />
<asp:Label ID="Label58" runat="server" /><br />
<asp:Label ID="Label59" runat="server" /><br />
<asp:TextBox ID="SYM" runat="server" /><br />
<asp:Label ID="Label61" runat="server" /><br />
<asp:TextBox ID="EYM" runat="server" /><br />
<asp:Label ID="Label63" runat="server" /><br />
<asp:TextBox ID="SYY" runat="server" /><br />
<asp:Label ID="Label65" runat="server" /><br />
<asp:TextBox ID="EYY" runat="server" /><br />
<asp:Label ID="Label67" runat="server" /><br />
<asp:Label ID="Label68" runat="server" /><br />
<asp:Button ID="地単月報データ削除処理の実行" runat="server" Text="地単月報データ削除処理の実行" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
