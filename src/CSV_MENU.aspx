<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="CSV_MENU.aspx.vb" Inherits="BRINOVAN.CSV_MENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>CSV_MENU</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:RadioButton ID="集計表選択1" runat="server" Text="算出表Ａ（変更申請用）" GroupName="集計表選択" Checked="True" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択2" runat="server" Text="算出表Ｂ（変更決定用）" GroupName="集計表選択" AutoPostBack="True" /><br />
<asp:RadioButton ID="集計表選択3" runat="server" Text="算出表Ｃ（実績報告用）" GroupName="集計表選択" AutoPostBack="True" /><br />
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
<asp:RadioButton ID="被保険者区分1" runat="server" Text="一般分" GroupName="被保険者区分" Checked="True" /><br />
<asp:RadioButton ID="被保険者区分2" runat="server" Text="前期高齢" GroupName="被保険者区分" /><br />
<asp:RadioButton ID="被保険者区分3" runat="server" Text="70以上一般" GroupName="被保険者区分" /><br />
<asp:RadioButton ID="被保険者区分4" runat="server" Text="70以上現役" GroupName="被保険者区分" /><br />
<asp:RadioButton ID="被保険者区分5" runat="server" Text="未就学児" GroupName="被保険者区分" /><br />
<asp:RadioButton ID="被保険者区分6" runat="server" Text="ALL" GroupName="被保険者区分" /><br />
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
<asp:Button ID="DummyButton" runat="server" Text="DummyButton" style="display:none" />
<ajaxToolkit:ModalPopupExtender ID="実行中" runat="server" TargetControlID="DummyButton" PopupControlID="実行中Dialog" />
<asp:Panel ID="実行中Dialog" runat="server">ＣＳＶ出力中です。しばらくお待ちください。</asp:Panel>
<asp:Panel ID="panel99" runat="server"></asp:Panel>
<asp:Image ID="Image2" runat="server" /><br />
<asp:Button ID="Button3" runat="server" Text="Button3" style="display:none" />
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
<script type="text/javascript">
// CSVボタン leaves 処理 = 出力処理 (write the CSV) and Button3 then leaves 処理 = ダウンロード (send it):
// each step is one more Button3 postback; MSG_KBN 1 shows MSG_STR.
(function () {
    var kbn = document.getElementById('MSG_KBN'), msg = document.getElementById('MSG_STR');
    if (kbn.value == '1') { kbn.value = ''; alert(msg.value); }
    var p = document.getElementById('処理').value;
    if (p == '出力処理' || p == 'ダウンロード') {
        if (p == '出力処理') document.getElementById('実行中Dialog').style.display = 'block';
        document.getElementById('Button3').click();
    }
})();
</script>
</form>
</body>
</html>
