<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TG00画.aspx.vb" Inherits="BRINOVAN.TG00画" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TG00画</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:DropDownList ID="NenGetsuY" runat="server" AutoPostBack="True" /><br />
<asp:DropDownList ID="NenGetsuM" runat="server" AutoPostBack="True" /><br />
<asp:TextBox ID="PrefectureCodeBox" runat="server" /><br />
<asp:TextBox ID="PrefectureNameBox" runat="server" /><br />
<asp:TextBox ID="InsurerCodeBox" runat="server" /><br />
<asp:TextBox ID="InsurerNameBox" runat="server" /><br />
<asp:RadioButton ID="処理1" runat="server" Text="処理1" GroupName="処理" Checked="True" AutoPostBack="True" /><br />
<asp:RadioButton ID="処理2" runat="server" Text="処理2" GroupName="処理" AutoPostBack="True" /><br />
<asp:Button ID="一般" runat="server" Text="一般" /><br />
<asp:Button ID="前期" runat="server" Text="前期" /><br />
<asp:Button ID="一70" runat="server" Text="一70" /><br />
<asp:Button ID="現70" runat="server" Text="現70" /><br />
<asp:Button ID="未就" runat="server" Text="未就" /><br />
<asp:Label ID="有無01" runat="server" /><br />
<asp:Label ID="有無05" runat="server" /><br />
<asp:Label ID="有無02" runat="server" /><br />
<asp:Label ID="有無03" runat="server" /><br />
<asp:Label ID="有無04" runat="server" /><br />
<asp:CheckBox ID="SelectCheckBox1" runat="server" Text="SelectCheckBox1" AutoPostBack="True" /><br />
<asp:CheckBox ID="SelectCheckBox2" runat="server" Text="SelectCheckBox2" AutoPostBack="True" /><br />
<asp:CheckBox ID="SelectCheckBox3" runat="server" Text="SelectCheckBox3" AutoPostBack="True" /><br />
<asp:CheckBox ID="SelectCheckBox4" runat="server" Text="SelectCheckBox4" AutoPostBack="True" /><br />
<asp:CheckBox ID="SelectCheckBox5" runat="server" Text="SelectCheckBox5" AutoPostBack="True" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="データ入出力" runat="server" Text="データ入出力" /><br />
<asp:Button ID="一括処理" runat="server" Text="一括処理" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
</form>
</body>
</html>
