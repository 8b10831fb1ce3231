Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' 月次メニュー（TGMENU.aspx、クラス ExistenceMenuPage）と、そこから開く入力画面・TPRINT（P=TG）・
''' TKOUSHIN（P=TG,nn）・GC0 のプレビュー（GC0印61／53、_AK）・ヘルプ。データは db/30_monthly.sql の
''' 保険者 05-003（横手市）の 6 か月前の月（M6）。7 か月前の月（M7）はデータの無い月。
''' </summary>
Public Class MonthlyMenuTest

    ''' <summary>
    ''' M6 is the first day of the month six months before today's month. The day is reset to 1
    ''' before AddMonths, so a run on any day in March gives 1 September of the previous year. It is
    ''' computed once when the class loads.
    ''' </summary>
    Private Shared ReadOnly M6 As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-6)
    ''' <summary>
    ''' M7 is one month before M6. The tests use it as the month that has no rows; in the 有無 display
    ''' it shows 無.
    ''' </summary>
    Private Shared ReadOnly M7 As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-7)
    ''' <summary>
    ''' HCD value shared by the sign-in string and by Key, so the database checks look at the same
    ''' 保険者 the pages work on.
    ''' </summary>
    Private Const 横手市 As Integer = 3

    ''' <summary>その月で klparam を置き、TMENU から 月次 を押して月次メニューを開く。</summary>
    Private Shared Function OpenMenu(ByVal ym As Date) As WebSession
        Dim web As New WebSession
        ' The fourth field is the processing month as yyyy/MM/dd. The fifth is April 1 of the year
        ' that ym minus three months falls in: a February month goes back to November and gives
        ' the previous year's 04/01, while a May month gives the same year's 04/01.
        web.SignIn("user01,5," & 横手市 & "," & ym.ToString("yyyy/MM/dd") & "," & ym.AddMonths(-3).ToString("yyyy") & "/04/01,1,05,0,1")
        ' The 月次 postback is sent from the page last loaded, so TMENU has to be fetched first to
        ' give it a form to post back from.
        web.GetPage("/BRINOVAN/TMENU.aspx")
        web.PostBack("月次")
        Return web
    End Function

    ''' <summary>各ページの 1 行目（スタンドインの PDF ではレポート名）。</summary>
    Private Shared Function Titles(ByVal text As String) As List(Of String)
        ' Extracted PDF text separates pages with form feeds. Trailing form feeds and line feeds
        ' are trimmed first so the split does not yield an empty last page. For "A\nx\fB\ny\f\n"
        ' the result is A and B.
        Return text.TrimEnd(ChrW(12), ControlChars.Lf).Split(ChrW(12)).Select(Function(p) p.Split(ControlChars.Lf)(0)).ToList()
    End Function

    Private Shared Function Key(ByVal ym As Date) As String
        ' Returns a fragment that starts with a space, so callers append it directly after "...
        ' and" or "where". Every query in this file is therefore limited to the month, TCD 5 and
        ' HCD 3.
        Return " TUKI = '" & ym.ToString("yyyy-MM-dd") & "' and TCD = 5 and HCD = " & 横手市
    End Function

    <Fact>
    Public Sub 月次で月次メニューが年月と保険者と入力済みの有無を示して開く()
        Dim web As WebSession = OpenMenu(M6)
        Dim html As String = web.Html
        Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
        ' Alerts gives the empty string when the page raised no alert.
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Contains("value=""横手市""", html)
        Assert.Contains("value=""秋田県""", html)
        ' The selected month option uses the month number without zero padding, both as value and
        ' as text.
        Assert.Matches("<option selected=""selected"" value=""" & M6.Month & """>" & M6.Month & " 月</option>", html)
        ' The year dropdown's selected value is January 1 of the year, written as yyyy/01/01
        ' 0:00:00.
        Assert.Matches("<option selected=""selected"" value=""" & M6.Year & "/01/01 0:00:00" & """>", html)
        ' 徴収金（全体）は入力済み
        Assert.Matches("id=""有無01""[^>]*>有<", html)
        ' 初めは入力処理：入力ボタンは押せる
        Assert.Matches("name=""処理"" value=""処理1"" checked", html)
        ' A disabled attribute anywhere in the 徴収00 tag would mean the input button is locked.
        Assert.DoesNotMatch("name=""徴収00""[^>]*disabled", html)
        ' 状況ファイルの行（地単状況F DIV G）がある
        Assert.Equal(1, WebSession.Query("select * from 地単状況F where DIV = 'G' and" & Key(M6)).Rows.Count)
    End Sub

    <Fact>
    Public Sub セッションが無いと月次メニューはサインイン画面へ戻す()
        ' A new WebSession carries no cookies, so the menu has no session to read.
        Dim web As New WebSession
        web.GetPage("/BRINOVAN/TGMENU.aspx")
        Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
    End Sub

    ''' <summary>
    ''' Each row gives a button, the entry page it must reach, the table it must prepare and the DIV
    ''' of that row. CTableButton01 and 高額01 both use DIV 1, but in different tables.
    ''' </summary>
    <Theory>
    <InlineData("徴収00", "徴収金画.aspx", "徴収金", 0)>
    <InlineData("CTableButton01", "保険給付画.aspx", "保険給付", 1)>
    <InlineData("食事02", "食事差額画.aspx", "食事差額", 2)>
    <InlineData("療養03", "療養費画.aspx", "秋田療養費", 3)>
    <InlineData("移送04", "移送費画.aspx", "秋田移送費", 4)>
    <InlineData("高額01", "高額療養画.aspx", "高額療養", 1)>
    <InlineData("介護05", "高介合算画.aspx", "高介合算", 5)>
    Public Sub 入力処理のボタンは当月の行を用意して入力画面を開く(ByVal button As String, ByVal page As String, ByVal table As String, ByVal div As Integer)
        Dim web As WebSession = OpenMenu(M6)
        web.PostBack(button)
        web.Arrive(page)
        ' The count must be exactly one, so opening the entry page may prepare the month's row but
        ' must not add a second one.
        Assert.Equal(1, WebSession.Query("select * from " & table & " where DIV = " & div & " and" & Key(M6)).Rows.Count)
    End Sub

    <Fact>
    Public Sub 徴収金の全体分の印刷はTPRINTで徴収金等整理簿のPDFを出し印刷日時を示す()
        Dim web As WebSession = OpenMenu(M6)
        ' 処理3 switches the menu to printing, and the 徴収00 button must stay usable in that mode.
        web.SelectRadio("処理", "処理3")
        Assert.DoesNotMatch("name=""徴収00""[^>]*disabled", web.Html)
        Dim html As String = web.PostBack("徴収00")
        ' Opened lists the URLs the returned page opens in new windows; only the TPRINT call with
        ' P=TG is expected.
        Assert.Equal({"TPRINT.aspx?P=TG"}, WebSession.Opened(html).ToArray())
        ' TGSJ印：状況ファイルに印刷済みと日付
        Dim st As DataRow = WebSession.Query("select 印刷F, 印刷日付 from 地単状況F where DIV = 'G' and" & Key(M6)).Rows(0)
        Assert.Equal(1, CInt(st(0)))
        ' The print date stored in the status row is the run date.
        Assert.Equal(Today, CDate(st(1)))
        Assert.Matches("id=""印刷日時"">令和[^<]*" & Today.Month & "月" & Today.Day & "日", html)

        ' The print window shares the menu's cookies, so TPRINT prints for the same month and 保険者.
        Dim win As WebSession = web.OpenTPrint("TPRINT.aspx?P=TG")
        Assert.Equal("application/pdf", win.ContentType)
        Assert.Matches("/BRINOVAN/pdf/Pdfg003[0-9]+\.pdf$", win.Url)
        Dim text As String = win.PdfText()
        ' A single page title means only the 全体 section of 徴収金 was printed.
        Assert.Equal({"徴収金印"}, Titles(text).ToArray())
        Assert.Contains("4321000", text)
        Assert.Contains("横手市", text)
    End Sub

    <Fact>
    Public Sub 選択した項目だけを選択処理で印刷し選ばなければ一括処理になる()
        Dim web As WebSession = OpenMenu(M6)
        web.SelectRadio("処理", "処理3")
        ' The alternation accepts the id and value attributes in either order.
        Assert.Matches("id=""一括処理""[^>]*value=""一括処理""|value=""一括処理""[^>]*id=""一括処理""", web.Html)
        ' Ticking a box renames the button's value to 選択処理 while its name stays 一括処理, which is why
        ' the next postback still uses 一括処理.
        Dim html As String = web.SetCheckBox("SEL_001", True)
        Assert.Matches("value=""選択処理""", html)
        ' チェックされたボックスはブラウザと同じく "on" を送る
        html = web.PostBack("一括処理", New Dictionary(Of String, String) From {{"SEL_001", "on"}})
        Assert.Equal({"TPRINT.aspx?P=TG"}, WebSession.Opened(html).ToArray())
        Dim win As WebSession = web.OpenTPrint("TPRINT.aspx?P=TG")
        Assert.Equal("application/pdf", win.ContentType)
        Assert.Equal({"徴収金印"}, Titles(win.PdfText()).ToArray())
        ' 選択を外すと一括処理：全体分から未就学児分まで、入力のあるものすべて
        html = web.SetCheckBox("SEL_001", False)
        Assert.Matches("value=""一括処理""", html)
        ' No SEL_001 field is sent this time, so the page sees the box as unticked and prints
        ' every section that has input.
        web.PostBack("一括処理")
        win = web.OpenTPrint("TPRINT.aspx?P=TG")
        Dim printed As List(Of String) = Titles(win.PdfText())
        Assert.Equal("徴収金印", printed(0))
        ' The first page is still 徴収金印, followed by at least one more section.
        Assert.True(printed.Count > 1)
    End Sub

    <Fact>
    Public Sub データの無い月の一括印刷は印刷データが無いと告げる()
        Dim web As WebSession = OpenMenu(M7)
        web.SelectRadio("処理", "処理3")
        web.PostBack("一括処理")
        Dim win As WebSession = web.OpenTPrint("TPRINT.aspx?P=TG")
        ' With nothing to print, TPRINT answers with an HTML page carrying an alert instead of a
        ' PDF. The alert's title and message are joined by a line feed.
        Assert.StartsWith("text/html", win.ContentType)
        Assert.Equal("月次一括印刷\n印刷データが有りません。", WebSession.Alerts(win.Html))
    End Sub

    <Fact>
    Public Sub 更新処理の徴収金はTKOUSHINで全体分を計算し直して月次メニューへ戻る()
        ' Both columns are zeroed first, so the 7 and 4321000 checked at the end can only come
        ' from the recalculation.
        WebSession.Execute("update 徴収金 set T11 = 0, T12 = 0 where DIV = 0 and" & Key(M6))
        Dim web As WebSession = OpenMenu(M6)
        web.SelectRadio("処理", "処理2")
        web.PostBack("徴収00")
        ' The comma in the query is percent-encoded in the URL, so it is unescaped before
        ' comparison. The single button gives the suffix 01, while 一括処理 below gives 99.
        Assert.EndsWith("/BRINOVAN/TKOUSHIN.aspx?P=TG,01", Uri.UnescapeDataString(web.Url))
        Assert.Contains("更新処理実行中", web.Html)
        ' TKOUSHIN waits on a timer; RunUpdateTimer fires it so the update runs and the page
        ' redirects.
        web.RunUpdateTimer()
        Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
        Assert.Equal("", WebSession.Alerts(web.Html))
        ' 戻った月次メニューは更新処理のまま
        Assert.Matches("name=""処理"" value=""処理2"" checked", web.Html)
        Dim row As DataRow = WebSession.Query("select T11, T12 from 徴収金 where DIV = 0 and" & Key(M6)).Rows(0)
        Assert.Equal(7D, CDec(row(0)))
        Assert.Equal(4321000D, CDec(row(1)))
    End Sub

    <Fact>
    Public Sub TKOUSHINは区分だけのPでも待ち続けず月次メニューへ戻る()
        Dim web As WebSession = OpenMenu(M6)
        web.GetPage("/BRINOVAN/TKOUSHIN.aspx?P=TG")
        ' With only the category in P, the timer still has to end the wait and return to TGMENU.
        web.RunUpdateTimer()
        Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub TKOUSHINは知らない区分のPなら待ち続けずエラーを告げる()
        Dim web As WebSession = OpenMenu(M6)
        web.GetPage("/BRINOVAN/TKOUSHIN.aspx?P=TX")
        web.RunUpdateTimer()
        ' An unknown category must end in the error message query, not in an endless wait.
        Assert.EndsWith("?msg=一括更新処理,地単一括更新処理エラー", Uri.UnescapeDataString(web.Url))
    End Sub

    <Fact>
    Public Sub 更新処理が失敗すると月次メニューへ戻りその旨を告げる()
        ' 8 か月前の月：全体分へ足すと T12 が桁あふれする 2 行（徴収金全更が失敗する）
        Dim ym As Date = M7.AddMonths(-1)
        ' generate_series(1, 2) yields d = 1 and 2, so the two rows go to DIV 1 and 2. The 全体
        ' total into DIV 0 then has to add two 15-digit values.
        WebSession.Execute("insert into 徴収金 (TUKI, TCD, HCD, DIV, T12) select '" & ym.ToString("yyyy-MM-dd") & "', 5, " & 横手市 & ", d, 999999999999999 from generate_series(1, 2) as d")
        Try
            Dim web As WebSession = OpenMenu(ym)
            web.SelectRadio("処理", "処理2")
            web.PostBack("徴収00")
            web.RunUpdateTimer()
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx?msg=一括更新処理,地単一括更新処理エラー", Uri.UnescapeDataString(web.Url))
            Assert.Equal("一括更新処理\n地単一括更新処理エラー", WebSession.Alerts(web.Html))
        Finally
            ' Runs even when an assertion fails. Key(ym) covers every 徴収金 row of that month for
            ' TCD 5 and HCD 3, including any the update created.
            WebSession.Execute("delete from 徴収金 where" & Key(ym))
        End Try
    End Sub

    <Fact>
    Public Sub 一括更新で完了となり転記前プレビューがC表の見込みをPDFで示す()
        Dim web As WebSession = OpenMenu(M6)
        web.SelectRadio("処理", "処理2")
        web.PostBack("一括処理")
        ' 一括処理 in update mode passes 99 instead of a section number.
        Assert.EndsWith("/BRINOVAN/TKOUSHIN.aspx?P=TG,99", Uri.UnescapeDataString(web.Url))
        web.RunUpdateTimer()
        Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
        ' A completed batch update sets 完了F in the status row, and the menu then shows the
        ' read-only ▼ marker.
        Assert.Equal(1, CInt(WebSession.Query("select 完了F from 地単状況F where DIV = 'G' and" & Key(M6)).Rows(0)(0)))
        Assert.Contains("value=""▼"" readonly=""ReadOnly"" name=""矢1""", web.Html)

        ' The preview is built from the figures before 転記, so it works before 月報転記 has been run.
        Dim html As String = web.PostBack("転記前プレC1")
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Equal({"GC0印61_AK.aspx"}, WebSession.Opened(html).ToArray())
        Dim win As WebSession = web.OpenWindow("GC0印61_AK.aspx")
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Dim text As String = win.PdfText()
        Assert.Equal({"GC0印61_AK"}, Titles(text).ToArray())
        ' 前期高齢者分（GETUC05_AK）：食事差額 T114 と 秋田療養費 RK272
        Assert.Contains("56700", text)
        Assert.Contains("54321", text)

        html = web.PostBack("転記前プレC3")
        Assert.Equal({"GC0印53_AK.aspx"}, WebSession.Opened(html).ToArray())
        win = web.OpenWindow("GC0印53_AK.aspx")
        Assert.Equal({"GC0印53_AK"}, Titles(win.PdfText()).ToArray())
    End Sub

    <Fact>
    Public Sub 月報転記は事業月報C表へ転記し月報プレビューがPDFで示す()
        Dim web As WebSession = OpenMenu(M6)
        Dim html As String = web.PostBack("月報転記")
        Assert.Equal("転記完了\n事業月報Ｃ表への転記を行いました。", WebSession.Alerts(html))
        ' Each of the five C-table tables must hold exactly one row for the month.
        For Each t As String In {"GETUC0", "GETUC02", "GETUC03", "GETUC04", "GETUC05"}
            Assert.Equal(1, WebSession.Query("select * from " & t & " where" & Key(M6)).Rows.Count)
        Next
        Dim c5 As DataRow = WebSession.Query("select G0C540, G0C541, G0C544, G0C545 from GETUC05 where" & Key(M6)).Rows(0)
        ' ItemArray is converted to Decimal so the four database values compare as one array.
        Assert.Equal({2D, 56700D, 3D, 54321D}, c5.ItemArray.Select(Function(v) CDec(v)).ToArray())

        html = web.PostBack("月報C1プレ")
        Assert.Equal({"GC0印61.aspx"}, WebSession.Opened(html).ToArray())
        Dim win As WebSession = web.OpenWindow("GC0印61.aspx")
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Dim text As String = win.PdfText()
        Assert.Equal({"GC0印61"}, Titles(text).ToArray())
        Assert.Contains("56700", text)
        ' Whitespace is stripped because the extracted text can break the name across spaces or
        ' lines.
        Assert.Contains("横手市国保係", Regex.Replace(text, "\s", ""))

        html = web.PostBack("月報C3プレ")
        Assert.Equal({"GC0印53.aspx"}, WebSession.Opened(html).ToArray())
        win = web.OpenWindow("GC0印53.aspx")
        Assert.Equal({"GC0印53"}, Titles(win.PdfText()).ToArray())
    End Sub

    <Fact>
    Public Sub データの無い月はプレビューと一括更新を断りその旨を告げる()
        Dim web As WebSession = OpenMenu(M7)
        Assert.Matches("id=""有無01""[^>]*>無<", web.Html)
        Dim html As String = web.PostBack("月報C1プレ")
        ' Without 転記 for the month, the preview is refused with an alert and opens no window.
        Assert.Equal("注意\n「事業月報転記」が実行されていません！\n「事業月報転記」ボタンを実行して下さい。", WebSession.Alerts(html))
        Assert.Empty(WebSession.Opened(html))
        html = web.PostBack("月報C3プレ")
        Assert.Contains("「事業月報転記」が実行されていません！", WebSession.Alerts(html))
        html = web.PostBack("転記前プレC1")
        ' The pre-転記 preview needs a finished update, which M7 does not have.
        Assert.Equal("注意\n「更新処理」が終了していません！\n「更新処理」を行って下さい。", WebSession.Alerts(html))
        Assert.Empty(WebSession.Opened(html))
        web.SelectRadio("処理", "処理2")
        html = web.PostBack("一括処理")
        ' In update mode, 一括処理 stays on TGMENU instead of going to TKOUSHIN, because input is
        ' missing.
        Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
        Assert.Equal("入力処理が終了していません！\n入力処理を行って下さい。", WebSession.Alerts(html))
    End Sub

    <Fact>
    Public Sub 年月を選び直すとその月の有無を示す()
        Dim web As WebSession = OpenMenu(M6)
        Assert.Matches("id=""有無01""[^>]*>有<", web.Html)
        ' The empty button name with __EVENTTARGET set to NenGetsuM reproduces the month
        ' dropdown's automatic postback. The year is sent in the same format as its option value.
        Dim html As String = web.PostBack("", New Dictionary(Of String, String) From {
            {"NenGetsuY", M7.Year & "/01/01 0:00:00"}, {"NenGetsuM", M7.Month.ToString()}, {"__EVENTTARGET", "NenGetsuM"}})
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Matches("<option selected=""selected"" value=""" & M7.Month & """>", html)
        Assert.Matches("id=""有無01""[^>]*>無<", html)
        ' Choosing a month creates that month's 地単有無表 row for DIV 1, even for a month without
        ' data.
        Assert.Equal(1, WebSession.Query("select * from 地単有無表 where DIV = 1 and" & Key(M7)).Rows.Count)
    End Sub

    <Fact>
    Public Sub ヘルプは説明書のPDFを開き終了はTMENUへ戻る()
        Dim web As WebSession = OpenMenu(M6)
        Dim html As String = web.PostBack("ヘルプ")
        Assert.Equal({"PDF/HELP_PELNENIA01.pdf"}, WebSession.Opened(html).ToArray())
        Dim win As WebSession = web.OpenWindow("PDF/HELP_PELNENIA01.pdf")
        Assert.Equal(200, win.Status)
        Assert.Equal("application/pdf", win.ContentType)
        ' 終了 must return to TMENU still signed in to the same 保険者.
        web.PostBack("終了")
        Assert.EndsWith("/BRINOVAN/TMENU.aspx", web.Url)
        Assert.Contains("横手市", web.Html)
    End Sub

End Class
