Imports System.Text.RegularExpressions

''' <summary>
''' 集計MENU：TMENU の 集計 から開き、選択画面で選んだ区分で ClsKousin集計 が集計し、月印・電算集計表印を開くこと。
''' 数字は db/32_reports.sql の保険者 05-002（能代市）、DIV 1（一般分）の行。
''' </summary>
Public Class AggregationMenuTest

    ''' <summary>年度の1月1日の年（TMENU の計算：1-5月は前年）。</summary>
    Private Shared ReadOnly NendoYear As Integer = If(Today.Month <= 5, Today.Year - 1, Today.Year)

    Friend Shared Function OpenMenu(ByVal hcd As Integer) As WebSession
        Dim web As New WebSession
        web.SignIn(TMENUTest.KlParam(hcd))
        web.GetPage("/BRINOVAN/TMENU.aspx")
        web.PostBack("集計")
        ' Response.Redirect の Location は UTF-8 のまま送られ（ブラウザは UTF-8 として読む）、WebSession は
        ' それを読み違える：日本語のページ名で 404 なら開き直す。
        Assert.EndsWith("MENU.aspx", web.Url)
        If web.Status = 404 Then web.GetPage("/BRINOVAN/集計MENU.aspx")
        Assert.Equal(200, web.Status)
        Return web
    End Function

    Friend Shared Function InputValue(ByVal html As String, ByVal name As String) As String
        For Each m As Match In Regex.Matches(html, "<input[^>]*>")
            If m.Value.Contains("name=""" & name & """") Then
                Return WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>直前の応答が window.open で開くページ。</summary>
    Friend Shared Function Opened(ByVal web As WebSession) As String
        Dim m As Match = Regex.Match(web.Html, "window\.open\('([^']*)'")
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    ''' <summary>選択ボタンで選択画面を開き、row 行目を選び、選択画面の送り返す opener のフォームを送り返す。</summary>
    Friend Shared Sub Pick(ByVal web As WebSession, ByVal button As String, ByVal row As Integer)
        web.PostBack(button)
        Assert.Equal("選択画面.aspx", Opened(web))
        Dim menuHtml As String = web.Html, menuUrl As String = web.Url
        web.GetPage("/BRINOVAN/選択画面.aspx")
        web.PostBack("", New Dictionary(Of String, String) From {{"__EVENTTARGET", "GridView1"}, {"__EVENTARGUMENT", "Select$" & row}})
        Assert.Contains("window.opener.form1.submit()", web.Html)
        web.Html = menuHtml
        web.Url = menuUrl
        web.PostBack("")
    End Sub

    ''' <summary>集計表選択n をクリックする（AutoPostBack）。</summary>
    Friend Shared Sub ChooseTable(ByVal web As WebSession, ByVal n As Integer)
        web.PostBack("", New Dictionary(Of String, String) From {{"集計表選択", "集計表選択" & n}, {"__EVENTTARGET", "集計表選択" & n}})
    End Sub

    <Fact>
    Public Sub 集計から開くと保険者と年度の集計範囲を示す()
        Dim web As WebSession = OpenMenu(2)
        Assert.Contains("能代市", web.Html)
        Assert.Equal(NendoYear & "/06", InputValue(web.Html, "開始月"))
        Assert.Equal((NendoYear + 1) & "/01", InputValue(web.Html, "終了月"))
        Assert.Equal("全体", InputValue(web.Html, "選択1"))
        Assert.Equal("合計", InputValue(web.Html, "選択3"))
    End Sub

    <Fact>
    Public Sub 選択画面で選んだ区分をメニューに示す()
        Dim web As WebSession = OpenMenu(2)
        Pick(web, "選択ボタン1", 1)
        Assert.Equal("1", InputValue(web.Html, "選択CD1"))
        Assert.Equal("一般分", InputValue(web.Html, "選択1"))
        ChooseTable(web, 2)
        Pick(web, "選択ボタン2", 1)
        Pick(web, "選択ボタン3", 0)
        Assert.Equal("07", InputValue(web.Html, "選択CD3"))
        Assert.Equal("出納計算書単月支出額", InputValue(web.Html, "選択3"))
    End Sub

    <Fact>
    Public Sub 電算集計表は集計範囲の月を合計したPDFを開く()
        Dim web As WebSession = OpenMenu(2)
        Pick(web, "選択ボタン1", 1)
        ChooseTable(web, 5)
        Assert.Equal("電算集計表", InputValue(web.Html, "選択2"))
        web.PostBack("印刷ボタン")
        Assert.Equal("電算集計表印.aspx", Opened(web))
        Dim text As String = ReportPagesTest.GetPdf(web, "電算集計表印.aspx")
        ' 6月 123450 + 9月 234560（4月の 500000 は範囲外）
        Assert.Contains("358010", text)
        Assert.DoesNotContain("858010", text)
    End Sub

    <Fact>
    Public Sub 内訳を選び直して小区分が空のまま印刷すると条件エラーを示す()
        Dim web As WebSession = OpenMenu(2)
        Pick(web, "選択ボタン2", 1)
        Assert.Equal("", InputValue(web.Html, "選択CD3"))
        web.PostBack("印刷ボタン")
        Assert.Contains("事業別選択条件を入力して下さい。", web.Html)
        Assert.Equal("", Opened(web))
    End Sub

    <Fact>
    Public Sub 任意の範囲は上下ボタンで月を動かしデータの無い範囲では該当なしを示す()
        Dim web As WebSession = OpenMenu(2)
        web.PostBack("", New Dictionary(Of String, String) From {{"集計範囲", "集計範囲2"}, {"__EVENTTARGET", "集計範囲2"}})
        Assert.Equal(NendoYear & "/03", InputValue(web.Html, "開始月"))
        Assert.Equal((NendoYear + 1) & "/02", InputValue(web.Html, "終了月"))
        Assert.DoesNotContain("name=""上B1""", web.Html)
        web.PostBack("", New Dictionary(Of String, String) From {{"集計範囲", "集計範囲3"}, {"__EVENTTARGET", "集計範囲3"}})
        web.PostBack("上B1")
        Assert.Equal(NendoYear & "/04", InputValue(web.Html, "開始月"))
        web.PostBack("下B2")
        Assert.Equal((NendoYear + 1) & "/01", InputValue(web.Html, "終了月"))
        web.PostBack("印刷ボタン", New Dictionary(Of String, String) From {{"開始月", "2001/01"}, {"終了月", "2001/03"}})
        Assert.Contains("該当データがありません。", web.Html)
        Assert.Equal("", Opened(web))
    End Sub

    <Fact>
    Public Sub ヘルプはHELP_PELNENIA04を開き終了はTMENUへ戻す()
        Dim web As WebSession = OpenMenu(2)
        web.PostBack("ヘルプ")
        Assert.Equal("PDF/HELP_PELNENIA04.pdf", Opened(web))
        Dim menuHtml As String = web.Html, menuUrl As String = web.Url
        web.GetPage("/BRINOVAN/PDF/HELP_PELNENIA04.pdf")
        Assert.Equal(200, web.Status)
        Assert.Equal("application/pdf", web.ContentType.ToLower)
        web.Html = menuHtml
        web.Url = menuUrl
        web.PostBack("終了")
        Assert.Contains("/BRINOVAN/TMENU.aspx", web.Url)
    End Sub

End Class
