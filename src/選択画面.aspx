<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="選択画面.aspx.vb" Inherits="BRINOVAN.選択画面" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>選択画面</title></head>
<body>
<form id="form1" runat="server">
<asp:GridView ID="GridView1" runat="server" AutoGenerateSelectButton="True" /><br />
<asp:SqlDataSource ID="SqlDataSource1" runat="server" />
</form>
</body>
</html>
