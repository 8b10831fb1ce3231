<%@ Page Language="vb" AutoEventWireup="false" %>
<%--
  Stand-in for KLKYO's sign-in page (login.aspx of the KLKYO sign-in program, another program
  that is not rebuilt here). It asks for the values KLKYO hands to BRINOVAN, writes them into the
  cookie klparam = userid,TCD,HCD,年月(yyyy/MM/dd),年度(yyyy/MM/dd),div,ken,gap,SSCD (path "/"),
  the format TMENU.aspx reads, and sends the user to ../BRINOVAN/TMENU.aspx.
  ?mode=timeout (TMENU and the other pages send a user without session here) shows a timeout line.
--%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        タイムアウト.Visible = (Request.QueryString("mode") = "timeout")
        If Not IsPostBack Then
            ' 既定値は db/seed.sql の都道府県・保険者に合わせる
            Dim 今月 As Date = New Date(Today.Year, Today.Month, 1)
            Dim 年度開始 As Integer = If(Today.Month >= 4, Today.Year, Today.Year - 1)
            USERID.Text = "user01"
            TCD.Text = "05"
            HCD.Text = "001"
            年月.Text = 今月.ToString("yyyy/MM/dd")
            年度.Text = New Date(年度開始, 4, 1).ToString("yyyy/MM/dd")
            DIV.Text = "0"
            KEN.Text = "0"
            GAP.Text = "0"
            SSCD.Text = "1"
        End If
    End Sub

    Protected Sub ログイン_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim d As Date
        Dim n As Integer
        If USERID.Text.Trim() = "" OrElse USERID.Text.Contains(",") _
            OrElse Not Integer.TryParse(TCD.Text, n) OrElse Not Integer.TryParse(HCD.Text, n) _
            OrElse Not Date.TryParse(年月.Text, d) OrElse Not Date.TryParse(年度.Text, d) _
            OrElse Not Integer.TryParse(DIV.Text, n) OrElse Not Integer.TryParse(SSCD.Text, n) _
            OrElse KEN.Text.Contains(",") OrElse GAP.Text.Contains(",") Then
            エラー.Text = "入力内容に誤りがあります。"
            Return
        End If
        Dim klparam As String = String.Join(",", New String() {USERID.Text.Trim(), TCD.Text.Trim(), HCD.Text.Trim(),
            CDate(年月.Text).ToString("yyyy/MM/dd"), CDate(年度.Text).ToString("yyyy/MM/dd"),
            DIV.Text.Trim(), KEN.Text.Trim(), GAP.Text.Trim(), SSCD.Text.Trim()})
        Dim c As New HttpCookie("klparam", klparam)
        c.Path = "/"
        Response.Cookies.Add(c)
        Response.Redirect("../BRINOVAN/TMENU.aspx", False)
    End Sub
</script>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>KLKYO ログイン（代替）</title>
</head>
<body>
  <form id="form1" runat="server">
    <h1>ログイン</h1>
    <asp:Label ID="タイムアウト" runat="server" Text="タイムアウトしました。もう一度ログインしてください。" ForeColor="Red" />
    <table>
      <tr><td>利用者ID</td><td><asp:TextBox ID="USERID" runat="server" /></td></tr>
      <tr><td>都道府県番号</td><td><asp:TextBox ID="TCD" runat="server" /></td></tr>
      <tr><td>保険者番号</td><td><asp:TextBox ID="HCD" runat="server" /></td></tr>
      <tr><td>処理年月 (yyyy/MM/dd)</td><td><asp:TextBox ID="年月" runat="server" /></td></tr>
      <tr><td>年度 (yyyy/MM/dd)</td><td><asp:TextBox ID="年度" runat="server" /></td></tr>
      <tr><td>区分 (div)</td><td><asp:TextBox ID="DIV" runat="server" /></td></tr>
      <tr><td>ken</td><td><asp:TextBox ID="KEN" runat="server" /></td></tr>
      <tr><td>gap</td><td><asp:TextBox ID="GAP" runat="server" /></td></tr>
      <tr><td>SSCD</td><td><asp:TextBox ID="SSCD" runat="server" /></td></tr>
    </table>
    <asp:Button ID="ログイン" runat="server" Text="ログイン" OnClick="ログイン_Click" />
    <asp:Label ID="エラー" runat="server" ForeColor="Red" />
  </form>
</body>
</html>
