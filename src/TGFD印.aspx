<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="TGFD印.aspx.vb" Inherits="BRINOVAN.TGFD印" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>TGFD印</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<rsweb:ReportViewer ID="ReportViewer1" runat="server" />
<asp:ObjectDataSource ID="ObjectDataSource1" runat="server" />
<asp:Button ID="DummySubmitButton" runat="server" Text="DummySubmitButton" /><br />
</form>
</body>
</html>
