''' <summary>
''' 集計MENU：TMENU の 集計 から開き、選択画面で選んだ区分で ClsKousin集計 が集計し、月印・電算集計表印を開くこと。
''' 数字は db/32_reports.sql の保険者 05-002（能代市）、DIV 1（一般分）の行。
''' </summary>
Public Class AggregationMenuTest

    ''' <summary>年度の1月1日の年（TMENU の計算：1-5月は前年）。</summary>
    Private Shared ReadOnly NendoYear As Integer = If(Today.Month <= 5, Today.Year - 1, Today.Year)

    ''' <summary>TMENU から 集計 を押して集計MENU を開く。</summary>
    Private Shared Function OpenMenu(ByVal hcd As Integer) As WebSession
        Dim web As New WebSession
        web.OpenFromTMENU(hcd, "集計", "集計MENU.aspx")
        Return web
    End Function

    <Fact>
    Public Sub 集計から開くと保険者と年度の集計範囲を示す()
        Dim web As WebSession = OpenMenu(2)
        Assert.Contains("能代市", web.Html)
        ' With the whole-year range the menu should offer June of the fiscal year through January
        ' of the next; opened in March 2025, NendoYear is 2024, so the range is 2024/06 to
        ' 2025/01.
        Assert.Equal(NendoYear & "/06", WebSession.InputValue(web.Html, "開始月"))
        Assert.Equal((NendoYear + 1) & "/01", WebSession.InputValue(web.Html, "終了月"))
        ' Before any choice is made, the first category shows 全体 and the third shows 合計.
        Assert.Equal("全体", WebSession.InputValue(web.Html, "選択1"))
        Assert.Equal("合計", WebSession.InputValue(web.Html, "選択3"))
    End Sub

    <Fact>
    Public Sub 選択画面で選んだ区分をメニューに示す()
        Dim web As WebSession = OpenMenu(2)
        ' Choosing index 1 through 選択ボタン1 is expected to fill the first code with 1 and the name
        ' 一般分, the DIV the summary's figures belong to.
        web.ChooseOnSelectionScreen(1, "選択ボタン1")
        Assert.Equal("1", WebSession.InputValue(web.Html, "選択CD1"))
        Assert.Equal("一般分", WebSession.InputValue(web.Html, "選択1"))
        web.SelectRadio("集計表選択", "集計表選択2")
        web.ChooseOnSelectionScreen(1, "選択ボタン2")
        ' Index 0 on the third selection, made after 集計表選択2 and a second choice, is expected to
        ' give code 07 and its name.
        web.ChooseOnSelectionScreen(0, "選択ボタン3")
        Assert.Equal("07", WebSession.InputValue(web.Html, "選択CD3"))
        Assert.Equal("出納計算書単月支出額", WebSession.InputValue(web.Html, "選択3"))
    End Sub

    <Fact>
    Public Sub 電算集計表は集計範囲の月を合計したPDFを開く()
        Dim web As WebSession = OpenMenu(2)
        web.ChooseOnSelectionScreen(1, "選択ボタン1")
        web.SelectRadio("集計表選択", "集計表選択5")
        ' 集計表選択5 is expected to fill the second category with 電算集計表 with no selection screen in
        ' between.
        Assert.Equal("電算集計表", WebSession.InputValue(web.Html, "選択2"))
        web.PostBack("印刷ボタン")
        ' Printing does not navigate; the menu is expected to ask for 電算集計表印.aspx to be opened,
        ' and the PDF is then fetched on its own.
        Assert.Equal("電算集計表印.aspx", WebSession.Opened(web.Html).FirstOrDefault())
        Dim text As String = web.GetPdf("電算集計表印.aspx")
        ' 6月 123450 + 9月 234560（4月の 500000 は範囲外）
        Assert.Contains("358010", text)
        ' 858010 would be 358010 plus April's 500000, so its absence shows the total stops at the
        ' start month and leaves April out.
        Assert.DoesNotContain("858010", text)
    End Sub

    <Fact>
    Public Sub 食事差額の減免額は他の内訳と同じく二月前を開始月とする()
        Dim web As WebSession = OpenMenu(2)
        web.ChooseOnSelectionScreen(1, "選択ボタン1")
        web.SelectRadio("集計表選択", "集計表選択1")
        web.ChooseOnSelectionScreen(1, "選択ボタン2")
        web.ChooseOnSelectionScreen(0, "選択ボタン3")
        web.PostBack("印刷ボタン")
        Dim text As String = web.GetPdf("食事差額月印減.aspx")
        ' 6月の行の TUKI_S は 4月（食事差額分00-10 と同じ二月前）
        Assert.Contains("4100", text)
        ' The PDF is expected to print the start month as 4月, two months before the June row, the
        ' same offset the other breakdowns use.
        Assert.Contains("年 4月", text)
    End Sub

    <Fact>
    Public Sub 内訳を選び直して小区分が空のまま印刷すると条件エラーを示す()
        Dim web As WebSession = OpenMenu(2)
        web.ChooseOnSelectionScreen(1, "選択ボタン2")
        ' After a new second choice the third code is expected to be empty, so printing should be
        ' refused with the condition message and nothing opened.
        Assert.Equal("", WebSession.InputValue(web.Html, "選択CD3"))
        web.PostBack("印刷ボタン")
        Assert.Contains("事業別選択条件を入力して下さい。", web.Html)
        Assert.Empty(WebSession.Opened(web.Html))
    End Sub

    <Fact>
    Public Sub 任意の範囲は上下ボタンで月を動かしデータの無い範囲では該当なしを示す()
        Dim web As WebSession = OpenMenu(2)
        web.SelectRadio("集計範囲", "集計範囲2")
        ' 集計範囲2 is expected to move the range to March through the next February and to leave out
        ' the up button 上B1.
        Assert.Equal(NendoYear & "/03", WebSession.InputValue(web.Html, "開始月"))
        Assert.Equal((NendoYear + 1) & "/02", WebSession.InputValue(web.Html, "終了月"))
        Assert.DoesNotContain("name=""上B1""", web.Html)
        web.SelectRadio("集計範囲", "集計範囲3")
        web.PostBack("上B1")
        ' With 集計範囲3 the buttons are present; after 上B1 the start is expected to be April of
        ' NendoYear, and after 下B2 the end January of the next year.
        Assert.Equal(NendoYear & "/04", WebSession.InputValue(web.Html, "開始月"))
        web.PostBack("下B2")
        Assert.Equal((NendoYear + 1) & "/01", WebSession.InputValue(web.Html, "終了月"))
        ' The posted months override the range with 2001, where the test data is expected to hold
        ' no rows, so the no-data message shows and nothing opens.
        web.PostBack("印刷ボタン", New Dictionary(Of String, String) From {{"開始月", "2001/01"}, {"終了月", "2001/03"}})
        Assert.Contains("該当データがありません。", web.Html)
        Assert.Empty(WebSession.Opened(web.Html))
    End Sub

    <Fact>
    Public Sub 任意の範囲で正しくない月のまま上下ボタンを押すと日付エラーを示す()
        Dim web As WebSession = OpenMenu(2)
        web.SelectRadio("集計範囲", "集計範囲3")
        web.PostBack("上B1", New Dictionary(Of String, String) From {{"開始月", "2024/13"}})
        ' A month such as 2024/13 must not fail the request: status 200 and a date-error alert
        ' instead.
        Assert.Equal(200, web.Status)
        Assert.Equal("日付エラー\n正しい開始年月を入力して下さい。", WebSession.Alerts(web.Html))
    End Sub

    <Fact>
    Public Sub ヘルプはHELP_PELNENIA04を開き終了はTMENUへ戻す()
        Dim web As WebSession = OpenMenu(2)
        web.PostBack("ヘルプ")
        Assert.Equal("PDF/HELP_PELNENIA04.pdf", WebSession.Opened(web.Html).FirstOrDefault())
        ' Fetching the help PDF replaces the session's current page, so the menu's HTML and URL
        ' are kept and put back before the 終了 postback is made from the menu form.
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
