<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TFDMENU.aspx.vb" Inherits="BRINOVAN.TFDMENU" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TFDMENU</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<div id="bodyid" runat="server"></div>
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="年月" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:TextBox ID="TNAME" runat="server" /><br />
<asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Label ID="Label20" runat="server" /><br />
<asp:FileUpload ID="FileUp市" runat="server" /><br />
<asp:FileUpload ID="FileUp県" runat="server" /><br />
<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Label ID="Label9" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:TextBox ID="HNAME" runat="server" /><br />
<asp:Label ID="処理1" runat="server" /><br />
<asp:Label ID="Label24" runat="server" /><br />
<asp:TextBox ID="処理対象年月" runat="server" /><br />
<asp:Button ID="実行" runat="server" Text="実行" /><br />
<asp:Button ID="終了" runat="server" Text="終了" /><br />
<asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Button ID="DummyButton" runat="server" Text="DummyButton" /><br />
<ajaxToolkit:ModalPopupExtender ID="確認YesNo" runat="server" TargetControlID="DummyButton" PopupControlID="pnl確認YesNo" />
<ajaxToolkit:ModalPopupExtender ID="実行中" runat="server" TargetControlID="DummyButton" PopupControlID="実行中Dialog" />
<ajaxToolkit:ModalPopupExtender ID="終了確認" runat="server" TargetControlID="DummyButton" PopupControlID="pnl終了確認" />
<asp:Panel ID="Panel9" runat="server"></asp:Panel>
<asp:Panel ID="Panel5" runat="server"></asp:Panel>
<asp:Label ID="Label3" runat="server" /><br />
<asp:Panel ID="Panel7" runat="server"></asp:Panel>
<asp:Panel ID="pnl確認YesNo" runat="server">
<asp:Label ID="確認MES1" runat="server" /><br />
<asp:Label ID="確認MES2" runat="server" /><br />
<asp:Button ID="確認YES" runat="server" Text="確認YES" /><br />
<asp:Button ID="確認NO" runat="server" Text="確認NO" /><br />
<asp:Button ID="Button2" runat="server" Text="Button2" /><br />
<asp:Button ID="Button4" runat="server" Text="Button4" /><br />
</asp:Panel>
<asp:Panel ID="実行中Dialog" runat="server"></asp:Panel>
<asp:Panel ID="panel99" runat="server"></asp:Panel>
<asp:Image ID="Image2" runat="server" /><br />
<asp:Panel ID="pnl終了確認" runat="server"></asp:Panel>
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="確認MES21" runat="server" /><br />
<asp:Label ID="確認MES22" runat="server" /><br />
<asp:Button ID="Button1" runat="server" Text="Button1" /><br />
<asp:Button ID="Button3" runat="server" Text="Button3" /><br />
<asp:HiddenField ID="userid" runat="server" />
<asp:HiddenField ID="menu" runat="server" />
<asp:HiddenField ID="ｽｳﾁ16" runat="server" />
<asp:HiddenField ID="ｽｳﾁ21" runat="server" />
<asp:HiddenField ID="opt1" runat="server" />
<asp:HiddenField ID="運用" runat="server" />
<asp:HiddenField ID="ﾈｯﾄ選択" runat="server" />
<asp:HiddenField ID="NETWORK" runat="server" />
<asp:HiddenField ID="NETREPORT" runat="server" />
<asp:HiddenField ID="処理" runat="server" />
<asp:HiddenField ID="YES処理" runat="server" />
<asp:HiddenField ID="NO処理" runat="server" />
<asp:HiddenField ID="確認番号" runat="server" />
<asp:HiddenField ID="DWNAME" runat="server" />
<asp:HiddenField ID="DWPATH" runat="server" />
<asp:HiddenField ID="ﾌﾛｯﾋﾟｨF" runat="server" />
<asp:HiddenField ID="特ﾁｪｯｸF" runat="server" />
<asp:HiddenField ID="TCD_SV" runat="server" />
<asp:HiddenField ID="HCD_SV" runat="server" />
<asp:HiddenField ID="年度_SV" runat="server" />
<asp:HiddenField ID="DEL" runat="server" />
<asp:HiddenField ID="MSG_STR" runat="server" />
<asp:HiddenField ID="MSG_KBN" runat="server" />
</form>
<script type="text/javascript">
// The code leaves its message in MSG_STR and the next step in 処理, which Button3 runs (a download
// leaves this page as it is: the step is cleared once sent).
window.onload = function () {
    var msg = document.getElementById('MSG_STR');
    if (msg && msg.value !== '') { alert(msg.value); msg.value = ''; }
    var step = document.getElementById('処理');
    if (step && step.value !== '') { document.getElementById('Button3').click(); step.value = ''; }
};
</script>
</body>
</html>
