<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TNMENU.aspx.vb" Inherits="BRINOVAN.MenuPage" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TNMENU</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label9" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Label ID="Label21" runat="server" /><br />
<asp:Label ID="Label43" runat="server" /><br />
<asp:Label ID="Label65" runat="server" /><br />
<asp:Label ID="Label89" runat="server" /><br />
<asp:TextBox ID="NENDO" runat="server" /><br />
<asp:TextBox ID="PrefectureCodeBox" runat="server" /><br />
<asp:TextBox ID="PrefectureNameBox" runat="server" /><br />
<asp:TextBox ID="InsurerCodeBox" runat="server" /><br />
<asp:TextBox ID="InsurerNameBox" runat="server" /><br />
<asp:Label ID="CheckDateLabel" runat="server" /><br />
<asp:Label ID="印刷日時" runat="server" /><br />
<asp:RadioButton ID="処理1" runat="server" Text="処理1" GroupName="処理" Checked="True" AutoPostBack="True" /><br />
<asp:RadioButton ID="処理2" runat="server" Text="処理2" GroupName="処理" AutoPostBack="True" /><br />
<asp:RadioButton ID="処理3" runat="server" Text="処理3" GroupName="処理" AutoPostBack="True" /><br />
<asp:TextBox ID="状況1" runat="server" /><br />
<asp:TextBox ID="状況2" runat="server" /><br />
<asp:TextBox ID="状況3" runat="server" /><br />
<asp:TextBox ID="矢1" runat="server" /><br />
<asp:TextBox ID="矢2" runat="server" /><br />
<asp:Button ID="退職00" runat="server" Text="退職00" /><br />
<asp:Button ID="退職01" runat="server" Text="退職01" /><br />
<asp:Button ID="退職05" runat="server" Text="退職05" /><br />
<asp:Button ID="退職02" runat="server" Text="退職02" /><br />
<asp:Button ID="退職03" runat="server" Text="退職03" /><br />
<asp:Button ID="退職04" runat="server" Text="退職04" /><br />
<asp:Button ID="徴収00" runat="server" Text="徴収00" /><br />
<asp:Button ID="徴収01" runat="server" Text="徴収01" /><br />
<asp:Button ID="徴収05" runat="server" Text="徴収05" /><br />
<asp:Button ID="徴収02" runat="server" Text="徴収02" /><br />
<asp:Button ID="徴収03" runat="server" Text="徴収03" /><br />
<asp:Button ID="徴収04" runat="server" Text="徴収04" /><br />
<asp:Button ID="合計00" runat="server" Text="合計00" /><br />
<asp:Button ID="合計01" runat="server" Text="合計01" /><br />
<asp:Button ID="合計05" runat="server" Text="合計05" /><br />
<asp:Button ID="合計02" runat="server" Text="合計02" /><br />
<asp:Button ID="合計03" runat="server" Text="合計03" /><br />
<asp:Button ID="合計04" runat="server" Text="合計04" /><br />
<asp:Label ID="有無01" runat="server" /><br />
<asp:Label ID="有無02" runat="server" /><br />
<asp:Label ID="有無06" runat="server" /><br />
<asp:Label ID="有無03" runat="server" /><br />
<asp:Label ID="有無04" runat="server" /><br />
<asp:Label ID="有無05" runat="server" /><br />
<asp:Label ID="有無07" runat="server" /><br />
<asp:Label ID="有無08" runat="server" /><br />
<asp:Label ID="有無12" runat="server" /><br />
<asp:Label ID="有無09" runat="server" /><br />
<asp:Label ID="有無10" runat="server" /><br />
<asp:Label ID="有無11" runat="server" /><br />
<asp:Label ID="有無13" runat="server" /><br />
<asp:Label ID="有無14" runat="server" /><br />
<asp:Label ID="有無18" runat="server" /><br />
<asp:Label ID="有無15" runat="server" /><br />
<asp:Label ID="有無16" runat="server" /><br />
<asp:Label ID="有無17" runat="server" /><br />
<asp:CheckBox ID="SEL_001" runat="server" Text="SEL_001" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_002" runat="server" Text="SEL_002" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_003" runat="server" Text="SEL_003" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_004" runat="server" Text="SEL_004" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_005" runat="server" Text="SEL_005" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_006" runat="server" Text="SEL_006" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_007" runat="server" Text="SEL_007" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_008" runat="server" Text="SEL_008" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_009" runat="server" Text="SEL_009" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_010" runat="server" Text="SEL_010" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_011" runat="server" Text="SEL_011" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_012" runat="server" Text="SEL_012" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_013" runat="server" Text="SEL_013" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_014" runat="server" Text="SEL_014" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_015" runat="server" Text="SEL_015" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_016" runat="server" Text="SEL_016" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_017" runat="server" Text="SEL_017" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_018" runat="server" Text="SEL_018" AutoPostBack="True" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="一括処理" runat="server" Text="一括処理" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
