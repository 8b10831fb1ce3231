<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="実績設定01.aspx.vb" Inherits="BRINOVAN.実績設定01" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>実績設定01</title></head>
<body>
<form id="form1" runat="server">
<asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="NENDO" runat="server" /><br />
<asp:Label ID="NENDO_R" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label9" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label17" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:TextBox ID="CD01" runat="server" /><br />
<asp:TextBox ID="事業名01" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分01" runat="server" /><br />
<asp:TextBox ID="該当１号２号名01" runat="server" /><br />
<asp:Button ID="コード設定01" runat="server" Text="コード設定01" /><br />
<asp:TextBox ID="大CD01" runat="server" /><br />
<asp:TextBox ID="大区分名01" runat="server" /><br />
<asp:TextBox ID="中CD01" runat="server" /><br />
<asp:TextBox ID="中区分名01" runat="server" /><br />
<asp:Button ID="調整率設定01" runat="server" Text="調整率設定01" /><br />
<asp:TextBox ID="小CD101" runat="server" /><br />
<asp:TextBox ID="調整率101" runat="server" /><br />
<asp:TextBox ID="小CD201" runat="server" /><br />
<asp:TextBox ID="調整率201" runat="server" /><br />
<asp:TextBox ID="小CD301" runat="server" /><br />
<asp:TextBox ID="調整率301" runat="server" /><br />
<asp:TextBox ID="小CD401" runat="server" /><br />
<asp:TextBox ID="調整率401" runat="server" /><br />
<asp:TextBox ID="給付割合201" runat="server" /><br />
<asp:TextBox ID="給付割合301" runat="server" /><br />
<asp:TextBox ID="給付割合401" runat="server" /><br />
<asp:TextBox ID="給付割合101" runat="server" /><br />
<asp:TextBox ID="NO01" runat="server" /><br />
<asp:TextBox ID="CD02" runat="server" /><br />
<asp:TextBox ID="事業名02" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分02" runat="server" /><br />
<asp:TextBox ID="該当１号２号名02" runat="server" /><br />
<asp:Button ID="コード設定02" runat="server" Text="コード設定02" /><br />
<asp:TextBox ID="大CD02" runat="server" /><br />
<asp:TextBox ID="大区分名02" runat="server" /><br />
<asp:TextBox ID="中CD02" runat="server" /><br />
<asp:TextBox ID="中区分名02" runat="server" /><br />
<asp:Button ID="調整率設定02" runat="server" Text="調整率設定02" /><br />
<asp:TextBox ID="小CD102" runat="server" /><br />
<asp:TextBox ID="調整率102" runat="server" /><br />
<asp:TextBox ID="小CD202" runat="server" /><br />
<asp:TextBox ID="調整率202" runat="server" /><br />
<asp:TextBox ID="小CD302" runat="server" /><br />
<asp:TextBox ID="調整率302" runat="server" /><br />
<asp:TextBox ID="小CD402" runat="server" /><br />
<asp:TextBox ID="調整率402" runat="server" /><br />
<asp:TextBox ID="給付割合202" runat="server" /><br />
<asp:TextBox ID="給付割合302" runat="server" /><br />
<asp:TextBox ID="給付割合402" runat="server" /><br />
<asp:TextBox ID="給付割合102" runat="server" /><br />
<asp:TextBox ID="NO02" runat="server" /><br />
<asp:TextBox ID="CD03" runat="server" /><br />
<asp:TextBox ID="事業名03" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分03" runat="server" /><br />
<asp:TextBox ID="該当１号２号名03" runat="server" /><br />
<asp:Button ID="コード設定03" runat="server" Text="コード設定03" /><br />
<asp:TextBox ID="大CD03" runat="server" /><br />
<asp:TextBox ID="大区分名03" runat="server" /><br />
<asp:TextBox ID="中CD03" runat="server" /><br />
<asp:TextBox ID="中区分名03" runat="server" /><br />
<asp:Button ID="調整率設定03" runat="server" Text="調整率設定03" /><br />
<asp:TextBox ID="小CD103" runat="server" /><br />
<asp:TextBox ID="調整率103" runat="server" /><br />
<asp:TextBox ID="小CD203" runat="server" /><br />
<asp:TextBox ID="調整率203" runat="server" /><br />
<asp:TextBox ID="小CD303" runat="server" /><br />
<asp:TextBox ID="調整率303" runat="server" /><br />
<asp:TextBox ID="小CD403" runat="server" /><br />
<asp:TextBox ID="調整率403" runat="server" /><br />
<asp:TextBox ID="給付割合203" runat="server" /><br />
<asp:TextBox ID="給付割合303" runat="server" /><br />
<asp:TextBox ID="給付割合403" runat="server" /><br />
<asp:TextBox ID="給付割合103" runat="server" /><br />
<asp:TextBox ID="NO03" runat="server" /><br />
<asp:TextBox ID="CD04" runat="server" /><br />
<asp:TextBox ID="事業名04" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分04" runat="server" /><br />
<asp:TextBox ID="該当１号２号名04" runat="server" /><br />
<asp:Button ID="コード設定04" runat="server" Text="コード設定04" /><br />
<asp:TextBox ID="大CD04" runat="server" /><br />
<asp:TextBox ID="大区分名04" runat="server" /><br />
<asp:TextBox ID="中CD04" runat="server" /><br />
<asp:TextBox ID="中区分名04" runat="server" /><br />
<asp:Button ID="調整率設定04" runat="server" Text="調整率設定04" /><br />
<asp:TextBox ID="小CD104" runat="server" /><br />
<asp:TextBox ID="調整率104" runat="server" /><br />
<asp:TextBox ID="小CD204" runat="server" /><br />
<asp:TextBox ID="調整率204" runat="server" /><br />
<asp:TextBox ID="小CD304" runat="server" /><br />
<asp:TextBox ID="調整率304" runat="server" /><br />
<asp:TextBox ID="小CD404" runat="server" /><br />
<asp:TextBox ID="調整率404" runat="server" /><br />
<asp:TextBox ID="給付割合204" runat="server" /><br />
<asp:TextBox ID="給付割合304" runat="server" /><br />
<asp:TextBox ID="給付割合404" runat="server" /><br />
<asp:TextBox ID="給付割合104" runat="server" /><br />
<asp:TextBox ID="NO04" runat="server" /><br />
<asp:TextBox ID="CD05" runat="server" /><br />
<asp:TextBox ID="事業名05" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分05" runat="server" /><br />
<asp:TextBox ID="該当１号２号名05" runat="server" /><br />
<asp:Button ID="コード設定05" runat="server" Text="コード設定05" /><br />
<asp:TextBox ID="大CD05" runat="server" /><br />
<asp:TextBox ID="大区分名05" runat="server" /><br />
<asp:TextBox ID="中CD05" runat="server" /><br />
<asp:TextBox ID="中区分名05" runat="server" /><br />
<asp:Button ID="調整率設定05" runat="server" Text="調整率設定05" /><br />
<asp:TextBox ID="小CD105" runat="server" /><br />
<asp:TextBox ID="調整率105" runat="server" /><br />
<asp:TextBox ID="小CD205" runat="server" /><br />
<asp:TextBox ID="調整率205" runat="server" /><br />
<asp:TextBox ID="小CD305" runat="server" /><br />
<asp:TextBox ID="調整率305" runat="server" /><br />
<asp:TextBox ID="小CD405" runat="server" /><br />
<asp:TextBox ID="調整率405" runat="server" /><br />
<asp:TextBox ID="給付割合205" runat="server" /><br />
<asp:TextBox ID="給付割合305" runat="server" /><br />
<asp:TextBox ID="給付割合405" runat="server" /><br />
<asp:TextBox ID="給付割合406" runat="server" /><br />
<asp:TextBox ID="給付割合105" runat="server" /><br />
<asp:TextBox ID="NO05" runat="server" /><br />
<asp:TextBox ID="給付割合206" runat="server" /><br />
<asp:TextBox ID="給付割合306" runat="server" /><br />
<asp:TextBox ID="CD06" runat="server" /><br />
<asp:TextBox ID="事業名06" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分06" runat="server" /><br />
<asp:TextBox ID="該当１号２号名06" runat="server" /><br />
<asp:Button ID="コード設定06" runat="server" Text="コード設定06" /><br />
<asp:TextBox ID="大CD06" runat="server" /><br />
<asp:TextBox ID="大区分名06" runat="server" /><br />
<asp:TextBox ID="中CD06" runat="server" /><br />
<asp:TextBox ID="中区分名06" runat="server" /><br />
<asp:Button ID="調整率設定06" runat="server" Text="調整率設定06" /><br />
<asp:TextBox ID="小CD106" runat="server" /><br />
<asp:TextBox ID="調整率106" runat="server" /><br />
<asp:TextBox ID="小CD206" runat="server" /><br />
<asp:TextBox ID="調整率206" runat="server" /><br />
<asp:TextBox ID="小CD306" runat="server" /><br />
<asp:TextBox ID="調整率306" runat="server" /><br />
<asp:TextBox ID="小CD406" runat="server" /><br />
<asp:TextBox ID="調整率406" runat="server" /><br />
<asp:TextBox ID="給付割合106" runat="server" /><br />
<asp:TextBox ID="NO06" runat="server" /><br />
<asp:TextBox ID="給付割合207" runat="server" /><br />
<asp:TextBox ID="給付割合307" runat="server" /><br />
<asp:TextBox ID="給付割合407" runat="server" /><br />
<asp:TextBox ID="給付割合107" runat="server" /><br />
<asp:TextBox ID="CD07" runat="server" /><br />
<asp:TextBox ID="事業名07" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分07" runat="server" /><br />
<asp:TextBox ID="該当１号２号名07" runat="server" /><br />
<asp:Button ID="コード設定07" runat="server" Text="コード設定07" /><br />
<asp:TextBox ID="大CD07" runat="server" /><br />
<asp:TextBox ID="大区分名07" runat="server" /><br />
<asp:TextBox ID="中CD07" runat="server" /><br />
<asp:TextBox ID="中区分名07" runat="server" /><br />
<asp:Button ID="調整率設定07" runat="server" Text="調整率設定07" /><br />
<asp:TextBox ID="小CD107" runat="server" /><br />
<asp:TextBox ID="調整率107" runat="server" /><br />
<asp:TextBox ID="小CD207" runat="server" /><br />
<asp:TextBox ID="調整率207" runat="server" /><br />
<asp:TextBox ID="小CD307" runat="server" /><br />
<asp:TextBox ID="調整率307" runat="server" /><br />
<asp:TextBox ID="小CD407" runat="server" /><br />
<asp:TextBox ID="調整率407" runat="server" /><br />
<asp:TextBox ID="NO07" runat="server" /><br />
<asp:TextBox ID="給付割合208" runat="server" /><br />
<asp:TextBox ID="給付割合308" runat="server" /><br />
<asp:TextBox ID="給付割合408" runat="server" /><br />
<asp:TextBox ID="給付割合108" runat="server" /><br />
<asp:TextBox ID="CD08" runat="server" /><br />
<asp:TextBox ID="事業名08" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分08" runat="server" /><br />
<asp:TextBox ID="該当１号２号名08" runat="server" /><br />
<asp:Button ID="コード設定08" runat="server" Text="コード設定08" /><br />
<asp:TextBox ID="大CD08" runat="server" /><br />
<asp:TextBox ID="大区分名08" runat="server" /><br />
<asp:TextBox ID="中CD08" runat="server" /><br />
<asp:TextBox ID="中区分名08" runat="server" /><br />
<asp:Button ID="調整率設定08" runat="server" Text="調整率設定08" /><br />
<asp:TextBox ID="小CD108" runat="server" /><br />
<asp:TextBox ID="調整率108" runat="server" /><br />
<asp:TextBox ID="小CD208" runat="server" /><br />
<asp:TextBox ID="調整率208" runat="server" /><br />
<asp:TextBox ID="小CD308" runat="server" /><br />
<asp:TextBox ID="調整率308" runat="server" /><br />
<asp:TextBox ID="小CD408" runat="server" /><br />
<asp:TextBox ID="調整率408" runat="server" /><br />
<asp:TextBox ID="NO08" runat="server" /><br />
<asp:TextBox ID="給付割合209" runat="server" /><br />
<asp:TextBox ID="給付割合309" runat="server" /><br />
<asp:TextBox ID="給付割合409" runat="server" /><br />
<asp:TextBox ID="給付割合109" runat="server" /><br />
<asp:TextBox ID="CD09" runat="server" /><br />
<asp:TextBox ID="事業名09" runat="server" /><br />
<asp:TextBox ID="該当１号２号区分09" runat="server" /><br />
<asp:TextBox ID="該当１号２号名09" runat="server" /><br />
<asp:Button ID="コード設定09" runat="server" Text="コード設定09" /><br />
<asp:TextBox ID="大CD09" runat="server" /><br />
<asp:TextBox ID="大区分名09" runat="server" /><br />
<asp:TextBox ID="中CD09" runat="server" /><br />
<asp:TextBox ID="中区分名09" runat="server" /><br />
<asp:Button ID="調整率設定09" runat="server" Text="調整率設定09" /><br />
<asp:TextBox ID="小CD109" runat="server" /><br />
<asp:TextBox ID="調整率109" runat="server" /><br />
<asp:TextBox ID="小CD209" runat="server" /><br />
<asp:TextBox ID="調整率209" runat="server" /><br />
<asp:TextBox ID="小CD309" runat="server" /><br />
<asp:TextBox ID="調整率309" runat="server" /><br />
<asp:TextBox ID="小CD409" runat="server" /><br />
<asp:TextBox ID="調整率409" runat="server" /><br />
<asp:TextBox ID="NO09" runat="server" /><br />
<asp:Button ID="調整率設定11" runat="server" Text="調整率設定11" /><br />
<asp:Button ID="調整率設定12" runat="server" Text="調整率設定12" /><br />
<asp:Button ID="調整率設定13" runat="server" Text="調整率設定13" /><br />
<asp:Button ID="調整率設定14" runat="server" Text="調整率設定14" /><br />
<asp:Button ID="調整率設定21" runat="server" Text="調整率設定21" /><br />
<asp:Button ID="調整率設定22" runat="server" Text="調整率設定22" /><br />
<asp:Button ID="調整率設定23" runat="server" Text="調整率設定23" /><br />
<asp:Button ID="調整率設定24" runat="server" Text="調整率設定24" /><br />
<asp:Button ID="調整率設定31" runat="server" Text="調整率設定31" /><br />
<asp:Button ID="調整率設定32" runat="server" Text="調整率設定32" /><br />
<asp:Button ID="調整率設定33" runat="server" Text="調整率設定33" /><br />
<asp:Button ID="調整率設定34" runat="server" Text="調整率設定34" /><br />
<asp:Button ID="調整率設定41" runat="server" Text="調整率設定41" /><br />
<asp:Button ID="調整率設定42" runat="server" Text="調整率設定42" /><br />
<asp:Button ID="調整率設定43" runat="server" Text="調整率設定43" /><br />
<asp:Button ID="調整率設定44" runat="server" Text="調整率設定44" /><br />
<asp:Button ID="調整率設定51" runat="server" Text="調整率設定51" /><br />
<asp:Button ID="調整率設定52" runat="server" Text="調整率設定52" /><br />
<asp:Button ID="調整率設定53" runat="server" Text="調整率設定53" /><br />
<asp:Button ID="調整率設定54" runat="server" Text="調整率設定54" /><br />
<asp:Button ID="調整率設定61" runat="server" Text="調整率設定61" /><br />
<asp:Button ID="調整率設定62" runat="server" Text="調整率設定62" /><br />
<asp:Button ID="調整率設定63" runat="server" Text="調整率設定63" /><br />
<asp:Button ID="調整率設定64" runat="server" Text="調整率設定64" /><br />
<asp:Button ID="調整率設定71" runat="server" Text="調整率設定71" /><br />
<asp:Button ID="調整率設定72" runat="server" Text="調整率設定72" /><br />
<asp:Button ID="調整率設定73" runat="server" Text="調整率設定73" /><br />
<asp:Button ID="調整率設定74" runat="server" Text="調整率設定74" /><br />
<asp:Button ID="調整率設定81" runat="server" Text="調整率設定81" /><br />
<asp:Button ID="調整率設定82" runat="server" Text="調整率設定82" /><br />
<asp:Button ID="調整率設定83" runat="server" Text="調整率設定83" /><br />
<asp:Button ID="調整率設定84" runat="server" Text="調整率設定84" /><br />
<asp:Button ID="調整率設定91" runat="server" Text="調整率設定91" /><br />
<asp:Button ID="調整率設定92" runat="server" Text="調整率設定92" /><br />
<asp:Button ID="調整率設定93" runat="server" Text="調整率設定93" /><br />
<asp:Button ID="調整率設定94" runat="server" Text="調整率設定94" /><br />
<asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" /><br />
<asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" /><br />
<asp:Label ID="TCD" runat="server" /><br />
<asp:Label ID="TNM" runat="server" /><br />
<asp:Label ID="HCD" runat="server" /><br />
<asp:Label ID="HNM" runat="server" /><br />
<asp:Label ID="Label232" runat="server" /><br />
<asp:Label ID="Label233" runat="server" /><br />
</form>
</body>
</html>
