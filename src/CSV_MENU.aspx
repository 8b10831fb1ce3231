<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="CSV_MENU.aspx.vb" Inherits="BRINOVAN.CSV_MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>CSV_MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:RadioButton ID="集計表選択1" runat="server" Text="集計表選択1" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択2" runat="server" Text="集計表選択2" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択3" runat="server" Text="集計表選択3" AutoPostBack="True" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:Label ID="対象年度2" runat="server" /><br />
<asp:Label ID="対象年度4" runat="server" /><br />
<asp:Label ID="対象年度3" runat="server" /><br />
<asp:Label ID="対象年度H" runat="server" /><br />
<asp:Label ID="対象年度J" runat="server" /><br />
<asp:Label ID="対象年度K" runat="server" /><br />
<asp:Label ID="見出" runat="server" /><br />
<asp:RadioButton ID="被保険者区分1" runat="server" Text="被保険者区分1" /><br />
<asp:RadioButton ID="被保険者区分2" runat="server" Text="被保険者区分2" /><br />
<asp:RadioButton ID="被保険者区分3" runat="server" Text="被保険者区分3" /><br />
<asp:RadioButton ID="被保険者区分4" runat="server" Text="被保険者区分4" /><br />
<asp:RadioButton ID="被保険者区分5" runat="server" Text="被保険者区分5" /><br />
<asp:RadioButton ID="被保険者区分6" runat="server" Text="被保険者区分6" /><br />
<asp:Label ID="Label26" runat="server" /><br />
<asp:TextBox ID="FILE" runat="server" /><br />
<asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" /><br />
<asp:Button ID="CSVボタン" runat="server" Text="CSVボタン" /><br />
<asp:Button ID="終了ボタン" runat="server" Text="終了ボタン" /><br />
<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Label ID="Label33" runat="server" /><br />
<asp:Label ID="Label34" runat="server" /><br />
<asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Button ID="DummyButton" runat="server" Text="DummyButton" /><br />
<ajaxToolkit:ModalPopupExtender ID="実行中" runat="server" />
<asp:Panel ID="実行中Dialog" runat="server"></asp:Panel>
<asp:Panel ID="panel99" runat="server"></asp:Panel>
<asp:Image ID="Image2" runat="server" /><br />
<asp:Button ID="Button3" runat="server" Text="Button3" /><br />
<asp:HiddenField ID="userid" runat="server" />
<asp:HiddenField ID="menu" runat="server" />
<asp:HiddenField ID="年度_SV" runat="server" />
<asp:HiddenField ID="TCD_SV" runat="server" />
<asp:HiddenField ID="HCD_SV" runat="server" />
<asp:HiddenField ID="HNM_SV" runat="server" />
<asp:HiddenField ID="処理" runat="server" />
<asp:HiddenField ID="DWNAME" runat="server" />
<asp:HiddenField ID="DWPATH" runat="server" />
<asp:HiddenField ID="様式" runat="server" />
<asp:HiddenField ID="CSV" runat="server" />
<asp:HiddenField ID="MSG_STR" runat="server" />
<asp:HiddenField ID="MSG_KBN" runat="server" />
<asp:HiddenField ID="様式名称" runat="server" />
</form>
</body>
</html>
