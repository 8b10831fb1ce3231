<%@ Page Language="vb" AutoEventWireup="false" %>
<%--
  Stand-in for KLKYO's menu page (KLMENU.aspx of the KLKYO sign-in program, another program that
  is not rebuilt here). BRINOVAN's TMENU 終了 hands the klparam cookie back and sends the user
  here: this page shows the cookie it got, field by field, and links back to the sign-in page.
--%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim c As HttpCookie = Request.Cookies("klparam")
        If c Is Nothing Then
            COOKIE.Text = "(klparam なし)"
            Return
        End If
        COOKIE.Text = Server.HtmlEncode(c.Value)
        Dim 項目() As String = {"userid", "TCD", "HCD", "年月", "年度", "div", "ken", "gap", "SSCD"}
        Dim 値() As String = c.Value.Split(","c)
        Dim sb As New System.Text.StringBuilder()
        For i As Integer = 0 To 値.Length - 1
            sb.Append("<tr><td>" & If(i < 項目.Length, 項目(i), "") & "</td><td>" & Server.HtmlEncode(値(i)) & "</td></tr>")
        Next
        明細.Text = sb.ToString()
    End Sub
</script>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>KLKYO メニュー（代替）</title>
</head>
<body>
  <form id="form1" runat="server">
    <h1>KLKYO メニュー</h1>
    <p>klparam: <asp:Label ID="COOKIE" runat="server" /></p>
    <table><asp:Literal ID="明細" runat="server" /></table>
    <p><a href="login.aspx">ログインへ戻る</a></p>
  </form>
</body>
</html>
