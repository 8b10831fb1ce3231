<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="CheckTableB2PrintPage.aspx.vb" Inherits="BRINOVAN.CheckTableB2PrintPage" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>CheckTableB2PrintPage</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<rsweb:ReportViewer ID="ReportViewer1" runat="server" />
<asp:ObjectDataSource ID="ObjectDataSource1" runat="server" />
</form>
</body>
</html>
