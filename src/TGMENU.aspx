<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TGMENU.aspx.vb" Inherits="BRINOVAN.ExistenceMenuPage" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TGMENU</title></head>
<body>
<form id="form1" runat="server">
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
<asp:CheckBox ID="SEL_019" runat="server" Text="SEL_019" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_020" runat="server" Text="SEL_020" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_021" runat="server" Text="SEL_021" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_022" runat="server" Text="SEL_022" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_023" runat="server" Text="SEL_023" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_024" runat="server" Text="SEL_024" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_025" runat="server" Text="SEL_025" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_026" runat="server" Text="SEL_026" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_027" runat="server" Text="SEL_027" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_028" runat="server" Text="SEL_028" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_029" runat="server" Text="SEL_029" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_030" runat="server" Text="SEL_030" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_031" runat="server" Text="SEL_031" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_032" runat="server" Text="SEL_032" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_033" runat="server" Text="SEL_033" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_034" runat="server" Text="SEL_034" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_035" runat="server" Text="SEL_035" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_036" runat="server" Text="SEL_036" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_037" runat="server" Text="SEL_037" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_038" runat="server" Text="SEL_038" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_039" runat="server" Text="SEL_039" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_040" runat="server" Text="SEL_040" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_041" runat="server" Text="SEL_041" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_042" runat="server" Text="SEL_042" AutoPostBack="True" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="転記前プレC1" runat="server" Text="転記前プレC1" /><br />
<asp:Button ID="転記前プレC3" runat="server" Text="転記前プレC3" /><br />
<asp:Button ID="月報転記" runat="server" Text="月報転記" /><br />
<asp:Button ID="療養02" runat="server" Text="療養02" /><br />
<asp:Button ID="移送02" runat="server" Text="移送02" /><br />
<asp:Button ID="高額02" runat="server" Text="高額02" /><br />
<asp:Button ID="介護02" runat="server" Text="介護02" /><br />
<asp:Button ID="徴収03" runat="server" Text="徴収03" /><br />
<asp:Button ID="CTableButton03" runat="server" Text="CTableButton03" /><br />
<asp:Button ID="食事03" runat="server" Text="食事03" /><br />
<asp:Button ID="療養03" runat="server" Text="療養03" /><br />
<asp:Button ID="移送03" runat="server" Text="移送03" /><br />
<asp:Button ID="高額03" runat="server" Text="高額03" /><br />
<asp:Button ID="介護03" runat="server" Text="介護03" /><br />
<asp:Button ID="徴収04" runat="server" Text="徴収04" /><br />
<asp:Button ID="CTableButton04" runat="server" Text="CTableButton04" /><br />
<asp:Button ID="食事04" runat="server" Text="食事04" /><br />
<asp:Button ID="療養04" runat="server" Text="療養04" /><br />
<asp:Button ID="移送04" runat="server" Text="移送04" /><br />
<asp:Button ID="高額04" runat="server" Text="高額04" /><br />
<asp:Button ID="介護04" runat="server" Text="介護04" /><br />
<asp:Label ID="有無01" runat="server" /><br />
<asp:Label ID="有無02" runat="server" /><br />
<asp:Label ID="有無03" runat="server" /><br />
<asp:Label ID="有無04" runat="server" /><br />
<asp:Label ID="有無05" runat="server" /><br />
<asp:Label ID="有無06" runat="server" /><br />
<asp:Label ID="有無07" runat="server" /><br />
<asp:Label ID="有無11" runat="server" /><br />
<asp:Label ID="有無12" runat="server" /><br />
<asp:Label ID="有無13" runat="server" /><br />
<asp:Label ID="有無14" runat="server" /><br />
<asp:Label ID="有無15" runat="server" /><br />
<asp:Label ID="有無16" runat="server" /><br />
<asp:Label ID="有無17" runat="server" /><br />
<asp:Label ID="有無51" runat="server" /><br />
<asp:Label ID="有無52" runat="server" /><br />
<asp:Label ID="有無53" runat="server" /><br />
<asp:Label ID="有無54" runat="server" /><br />
<asp:Label ID="有無55" runat="server" /><br />
<asp:Label ID="有無56" runat="server" /><br />
<asp:Label ID="有無57" runat="server" /><br />
<asp:Label ID="有無21" runat="server" /><br />
<asp:Label ID="有無22" runat="server" /><br />
<asp:Label ID="有無23" runat="server" /><br />
<asp:Label ID="有無24" runat="server" /><br />
<asp:Label ID="有無25" runat="server" /><br />
<asp:Label ID="有無26" runat="server" /><br />
<asp:Label ID="有無27" runat="server" /><br />
<asp:Label ID="有無31" runat="server" /><br />
<asp:Label ID="有無32" runat="server" /><br />
<asp:Label ID="有無33" runat="server" /><br />
<asp:Label ID="有無34" runat="server" /><br />
<asp:Label ID="有無35" runat="server" /><br />
<asp:Label ID="有無36" runat="server" /><br />
<asp:Label ID="有無37" runat="server" /><br />
<asp:Label ID="有無41" runat="server" /><br />
<asp:Label ID="有無42" runat="server" /><br />
<asp:Label ID="有無43" runat="server" /><br />
<asp:Label ID="有無44" runat="server" /><br />
<asp:Label ID="有無45" runat="server" /><br />
<asp:Label ID="有無46" runat="server" /><br />
<asp:Label ID="有無47" runat="server" /><br />
<asp:CheckBox ID="SEL_001" runat="server" Text="SEL_001" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_002" runat="server" Text="SEL_002" AutoPostBack="True" /><br />
<asp:CheckBox ID="SEL_003" runat="server" Text="SEL_003" AutoPostBack="True" /><br />
<asp:Button ID="Ｃ表01" runat="server" Text="Ｃ表01" /><br />
<asp:Button ID="Ｃ表02" runat="server" Text="Ｃ表02" /><br />
<asp:Button ID="Ｃ表03" runat="server" Text="Ｃ表03" /><br />
<asp:Button ID="Ｃ表04" runat="server" Text="Ｃ表04" /><br />
<asp:Button ID="Ｃ表05" runat="server" Text="Ｃ表05" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label17" runat="server" /><br />
<asp:Label ID="Label93" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Label ID="Label94" runat="server" /><br />
<asp:Label ID="Label19" runat="server" /><br />
<asp:Label ID="Label95" runat="server" /><br />
<asp:Label ID="Label168" runat="server" /><br />
<asp:DropDownList ID="NenGetsuY" runat="server" AutoPostBack="True" /><br />
<asp:DropDownList ID="NenGetsuM" runat="server" AutoPostBack="True" /><br />
<asp:TextBox ID="PrefectureCodeBox" runat="server" /><br />
<asp:TextBox ID="TNM" runat="server" /><br />
<asp:TextBox ID="InsurerCodeBox" runat="server" /><br />
<asp:TextBox ID="InsurerNameBox" runat="server" /><br />
<asp:Label ID="CheckDateTimeLabel" runat="server" /><br />
<asp:Label ID="印刷日時" runat="server" /><br />
<asp:RadioButton ID="処理1" runat="server" Text="処理1" GroupName="処理" Checked="True" AutoPostBack="True" /><br />
<asp:RadioButton ID="処理2" runat="server" Text="処理2" GroupName="処理" AutoPostBack="True" /><br />
<asp:RadioButton ID="処理3" runat="server" Text="処理3" GroupName="処理" AutoPostBack="True" /><br />
<asp:TextBox ID="状況1" runat="server" /><br />
<asp:TextBox ID="状況2" runat="server" /><br />
<asp:TextBox ID="状況3" runat="server" /><br />
<asp:TextBox ID="矢1" runat="server" /><br />
<asp:TextBox ID="矢2" runat="server" /><br />
<asp:Button ID="徴収00" runat="server" Text="徴収00" /><br />
<asp:Button ID="CTableButton00" runat="server" Text="CTableButton00" /><br />
<asp:Button ID="食事00" runat="server" Text="食事00" /><br />
<asp:Button ID="療養00" runat="server" Text="療養00" /><br />
<asp:Button ID="移送00" runat="server" Text="移送00" /><br />
<asp:Button ID="高額00" runat="server" Text="高額00" /><br />
<asp:Button ID="介護00" runat="server" Text="介護00" /><br />
<asp:Button ID="徴収01" runat="server" Text="徴収01" /><br />
<asp:Button ID="CTableButton01" runat="server" Text="CTableButton01" /><br />
<asp:Button ID="食事01" runat="server" Text="食事01" /><br />
<asp:Button ID="療養01" runat="server" Text="療養01" /><br />
<asp:Button ID="移送01" runat="server" Text="移送01" /><br />
<asp:Button ID="高額01" runat="server" Text="高額01" /><br />
<asp:Button ID="介護01" runat="server" Text="介護01" /><br />
<asp:Button ID="徴収05" runat="server" Text="徴収05" /><br />
<asp:Button ID="CTableButton05" runat="server" Text="CTableButton05" /><br />
<asp:Button ID="食事05" runat="server" Text="食事05" /><br />
<asp:Button ID="療養05" runat="server" Text="療養05" /><br />
<asp:Button ID="移送05" runat="server" Text="移送05" /><br />
<asp:Button ID="高額05" runat="server" Text="高額05" /><br />
<asp:Button ID="介護05" runat="server" Text="介護05" /><br />
<asp:Button ID="徴収02" runat="server" Text="徴収02" /><br />
<asp:Button ID="CTableButton02" runat="server" Text="CTableButton02" /><br />
<asp:Button ID="食事02" runat="server" Text="食事02" /><br />
<asp:Button ID="月報C1プレ" runat="server" Text="月報C1プレ" /><br />
<asp:Button ID="月報C3プレ" runat="server" Text="月報C3プレ" /><br />
<asp:Button ID="一括処理" runat="server" Text="一括処理" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
