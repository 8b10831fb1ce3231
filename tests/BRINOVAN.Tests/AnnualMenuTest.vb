Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' 年次メニュー（TNMENU.aspx、クラス MenuPage）と、そこから開く退職振替画・TPRINT（P=TN）・
''' TKOUSHIN（P=TN,99）・退職振替印。データは db/21_getsunen.sql の保険者 05-001 の退職振替
''' （KBN 1・2、DIV 1-5）を使う。
''' </summary>
Public Class AnnualMenuTest

    ''' <summary>TMENU から 年次 を押して年次メニューを開く。</summary>
    Private Shared Function OpenMenu(ByVal hcd As Integer) As WebSession
        Dim web As New WebSession
        web.OpenFromTMENU(hcd, "年次", "TNMENU.aspx")
        Return web
    End Function

    Private Shared Function Pages(ByVal text As String) As Integer
        ' Pages are counted by form-feed characters between them; trailing form feeds and line
        ' feeds are trimmed first so a final separator adds no empty page, e.g. "a", FF, "b", FF,
        ' LF gives 2, and empty text still gives 1.
        Return text.TrimEnd(ChrW(12), ControlChars.Lf).Split(ChrW(12)).Length
    End Function

    ''' <summary>保険者 05-hcd、今年度（TMENU と同じ：1-5 月は前年）の退職振替の列 col を KBN・DIV ごとに。</summary>
    Private Shared Function Figures(ByVal hcd As Integer, ByVal col As String) As Dictionary(Of String, Decimal)
        Dim r As New Dictionary(Of String, Decimal)
        ' The fiscal year is today minus five months truncated to 1 January, the same rule as
        ' TMENU (January to May belong to the previous year); col is spliced into the SQL as a
        ' column name.
        For Each row As DataRow In WebSession.Query("select KBN, DIV, " & col & " from 退職振替 where TCD = 5 and HCD = " & hcd &
                                         " and NENDO = date_trunc('year', current_date - interval '5 months')::date").Rows
            ' Keys are "KBN-DIV", e.g. KBN 1, DIV 2 gives "1-2"; a second row with the same pair
            ' would overwrite the first.
            r(row(0) & "-" & row(1)) = CDec(row(2))
        Next
        Return r
    End Function

    Private Shared Function Fig(ByVal f As Dictionary(Of String, Decimal), ByVal kbn As Integer, ByVal div As Integer) As Decimal
        ' A missing KBN/DIV row counts as 0, so sums over DIV 1 to 4 still work when a row is
        ' absent.
        Return If(f.ContainsKey(kbn & "-" & div), f(kbn & "-" & div), 0D)
    End Function

    <Fact>
    Public Sub 年次で年次メニューが保険者と年度と入力済みの有無を示して開く()
        Dim web As WebSession = OpenMenu(1)
        Dim html As String = web.Html
        Assert.EndsWith("/BRINOVAN/TNMENU.aspx", web.Url)
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Contains("value=""秋田市""", html)
        ' Same fiscal-year rule as Figures: in May 2025 this gives 2024, in June 2025 it gives
        ' 2025.
        Dim fy As Integer = Today.AddMonths(-5).Year
        Assert.Contains("value=""" & New ClsCommon().GetWareki(fy & "0101") & "年度""", html)
        ' 退職振替 KBN 1 DIV 1（一般）は入力済み
        Assert.Matches("id=""有無02""[^>]*>有<", html)
        ' 初めは入力処理：ボタンは押せて一括処理は押せない
        Assert.Matches("name=""処理"" value=""処理1"" checked", html)
        ' [^>]* keeps each match inside the one button's tag, so a disabled attribute on another
        ' element cannot satisfy or break the check.
        Assert.DoesNotMatch("name=""退職03""[^>]*disabled", html)
        Assert.Matches("name=""一括処理""[^>]*disabled", html)
    End Sub

    <Fact>
    Public Sub 入力処理の区分ボタンは退職振替画にその区分の数字を示す()
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("退職03")
        web.Arrive("退職振替画.aspx")
        Dim html As String = web.Html
        Assert.Contains("１．退　職　振　替　分", html)
        Assert.Contains("【７０歳以上現役並み所得者分】", html)
        ' The alternation accepts name before or after value within the tag; the page shows
        ' figures with thousands separators.
        Assert.Matches("name=""Row1Input1""[^>]*value=""30,000""|value=""30,000""[^>]*name=""Row1Input1""", html)
        Assert.Matches("name=""Row1Input3""[^>]*value=""24,000""|value=""24,000""[^>]*name=""Row1Input3""", html)
        web.PostBack("戻るボタン")
        Assert.EndsWith("/BRINOVAN/TNMENU.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub 退職振替画の登録は数字を保存し退職振替分から徴収金等を引いた行も直す()
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("退職02")
        web.Arrive("退職振替画.aspx")
        ' The posted value mixes full-width digits with an ASCII comma and is expected to be
        ' stored as the plain number 54321.
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Row1Input1", "５４,３２１"}})
        Assert.Contains("データ登録\n入力したデータを登録しました。", WebSession.Alerts(html))
        Dim f As Dictionary(Of String, Decimal) = Figures(1, "T11")
        Assert.Equal(54321D, Fig(f, 1, 2))
        ' KBN 3 is expected to be KBN 1 minus KBN 2 for the same DIV, and DIV 0 of KBN 1 the sum
        ' of DIV 1 to 4.
        Assert.Equal(54321D - Fig(f, 2, 2), Fig(f, 3, 2))
        Assert.Equal(Enumerable.Range(1, 4).Sum(Function(d) Fig(f, 1, d)), Fig(f, 1, 0))
    End Sub

    <Fact>
    Public Sub 退職振替画は数字でない入力を断り保存しない()
        ' The stored value is read before the attempt so the test can show that the rejected input
        ' left it unchanged.
        Dim before As Decimal = Fig(Figures(1, "T12"), 2, 3)
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("徴収03")
        web.Arrive("退職振替画.aspx")
        Assert.Contains("２．徴　収　金　等", web.Html)
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Row1Input2", "abc"}})
        Assert.Contains("データチェック\n入力内容を確認して下さい。", WebSession.Alerts(html))
        Assert.DoesNotContain("入力したデータを登録しました", html)
        Assert.Equal(before, Fig(Figures(1, "T12"), 2, 3))
    End Sub

    <Fact>
    Public Sub 合計00は全体分を各区分の和にし退職振替分から徴収金等を引いた全体分を作る()
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("徴収00")
        web.Arrive("退職振替画.aspx")
        ' The menu is fetched again directly rather than through 戻るボタン before 合計00 is posted.
        web.GetPage("/BRINOVAN/TNMENU.aspx")
        web.PostBack("合計00")
        web.Arrive("退職振替画.aspx")
        Assert.Contains("３．退職振替分－徴収金等", web.Html)
        Assert.Contains("【全 体 分】", web.Html)
        ' For each column, DIV 0 of KBN 1 and of KBN 2 must be the sums of DIV 1 to 4, KBN 2's
        ' total must be non-zero so that the subtraction is really exercised, and KBN 3 DIV 0 must
        ' be their difference.
        For Each col As String In {"T11", "T13", "T101"}
            Dim f As Dictionary(Of String, Decimal) = Figures(1, col)
            Assert.True(f.ContainsKey("3-0"), col)
            Assert.Equal(Enumerable.Range(1, 4).Sum(Function(d) Fig(f, 1, d)), Fig(f, 1, 0))
            Assert.Equal(Enumerable.Range(1, 4).Sum(Function(d) Fig(f, 2, d)), Fig(f, 2, 0))
            Assert.NotEqual(0D, Fig(f, 2, 0))
            Assert.Equal(Fig(f, 1, 0) - Fig(f, 2, 0), Fig(f, 3, 0))
        Next
    End Sub

    <Fact>
    Public Sub 印刷処理の区分ボタンはTPRINTでその区分の整理簿をPDFにし印刷日時を残す()
        Dim web As WebSession = OpenMenu(1)
        web.SelectRadio("処理", "処理3")
        Dim html As String = web.PostBack("退職03")
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Contains("TPRINT.aspx?P=TN", WebSession.Opened(html))
        ' After printing, the 印刷日時 label must hold text, and the 印刷F flag of the annual row (DIV
        ' 'N') in 地単状況F is expected to be 1.
        Assert.NotEqual("", Regex.Match(html, "id=""印刷日時"">([^<]*)<").Groups(1).Value)
        Assert.Equal(1, CInt(WebSession.Query("select 印刷F from 地単状況F where TCD = 5 and HCD = 1 and DIV = 'N'").Rows(0)(0)))
        Dim win As WebSession = web.OpenTPrint("TPRINT.aspx?P=TN")
        Assert.StartsWith("application/pdf", win.ContentType.ToLower)
        Dim text As String = win.PdfText()
        ' The PDF text shows figures without separators; 30000 and 24000 are the 退職03 figures that
        ' 退職振替画 showed as 30,000 and 24,000.
        Assert.Contains("30000 300 24000", text)
        Assert.Contains("秋田市", text)
        Assert.Equal(1, Pages(text))
    End Sub

    <Fact>
    Public Sub 選択した帳票だけを選択処理で印刷し選ばなければ一括で全帳票を印刷する()
        Dim web As WebSession = OpenMenu(1)
        web.SelectRadio("処理", "処理3")
        Dim html As String = web.SetCheckBox("SEL_002", True)
        ' Checking one form's box is expected to relabel the batch button 選択処理; unchecking it
        ' restores 一括処理.
        Assert.Matches("name=""一括処理"" value=""選択処理""", html)
        html = web.PostBack("一括処理", New Dictionary(Of String, String) From {{"SEL_002", "on"}})
        Assert.Contains("TPRINT.aspx?P=TN", WebSession.Opened(html))
        Dim text As String = web.OpenTPrint("TPRINT.aspx?P=TN").PdfText()
        Assert.Equal(1, Pages(text))
        ' Only the one chosen form is printed, on a single page.
        Assert.Contains("10000 100 8000", text)

        html = web.SetCheckBox("SEL_002", False)
        Assert.Matches("name=""一括処理"" value=""一括処理""", html)
        html = web.PostBack("一括処理")
        Assert.Contains("TPRINT.aspx?P=TN", WebSession.Opened(html))
        ' 一括は 18 帳票すべてを選ぶ。行の無い区分の帳票は作られない
        Dim rows As Integer = WebSession.Query("select KBN from 退職振替 where TCD = 5 and HCD = 1 and KBN between 1 and 3 and DIV between 0 and 5" &
                                    " and NENDO = date_trunc('year', current_date - interval '5 months')::date").Rows.Count
        Assert.True(rows >= 10)
        ' Each KBN 1 to 3, DIV 0 to 5 row yields one page, so the page count must equal the row
        ' count; the lower bound of 10 keeps the check from passing on a nearly empty table.
        Assert.Equal(rows, Pages(web.OpenTPrint("TPRINT.aspx?P=TN").PdfText()))
    End Sub

    <Fact>
    Public Sub 更新処理の一括処理はTKOUSHINで年度の退職振替を作り直し完了にしてメニューへ戻る()
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("退職04")
        web.Arrive("退職振替画.aspx")
        ' Saving with no changed fields is expected to count as finished input; compare insurer 2,
        ' whose update is refused because nothing was saved.
        Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(web.PostBack("登録ボタン")))
        web.PostBack("戻るボタン")
        Assert.EndsWith("/BRINOVAN/TNMENU.aspx", web.Url)
        web.SelectRadio("処理", "処理2")
        web.PostBack("一括処理")
        ' The URL is unescaped before the check because the comma in P=TN,99 may arrive
        ' percent-encoded.
        Assert.Contains("/BRINOVAN/TKOUSHIN.aspx?P=TN,99", Uri.UnescapeDataString(web.Url))
        web.RunUpdateTimer()
        ' Once the update page's timer has run, the session is expected to be back on TNMENU with
        ' 完了F set to 1 for the annual row.
        Assert.EndsWith("/BRINOVAN/TNMENU.aspx", web.Url)
        Assert.Equal(1, CInt(WebSession.Query("select 完了F from 地単状況F where TCD = 5 and HCD = 1 and DIV = 'N'").Rows(0)(0)))
        Dim f As Dictionary(Of String, Decimal) = Figures(1, "T11")
        Assert.Equal(Enumerable.Range(1, 4).Sum(Function(d) Fig(f, 2, d)), Fig(f, 2, 0))
        ' After the rebuild every DIV from 0 to 5 must have a KBN 3 row equal to KBN 1 minus KBN
        ' 2.
        For d As Integer = 0 To 5
            Assert.True(f.ContainsKey("3-" & d), "KBN 3 DIV " & d)
            Assert.Equal(Fig(f, 1, d) - Fig(f, 2, d), Fig(f, 3, d))
        Next
    End Sub

    <Fact>
    Public Sub 入力が済まないうちの更新処理は断る()
        ' Insurer 2 is used because its input step is expected to be unfinished, so 一括処理 must stay
        ' on the menu and alert.
        Dim web As WebSession = OpenMenu(2)
        web.SelectRadio("処理", "処理2")
        Dim html As String = web.PostBack("一括処理")
        Assert.EndsWith("/BRINOVAN/TNMENU.aspx", web.Url)
        Assert.Contains("入力処理が終了していません！\n入力処理を行って下さい。", WebSession.Alerts(html))
    End Sub

    <Fact>
    Public Sub 退職振替印は選んだ区分の整理簿をPDFで返す()
        Dim web As WebSession = OpenMenu(1)
        web.SelectRadio("処理", "処理3")
        web.PostBack("退職01")
        web.GetPage("/BRINOVAN/退職振替印.aspx")
        Assert.StartsWith("application/pdf", web.ContentType.ToLower)
        ' Choosing 退職01 in print mode is expected to make the report page give 10000 100 8000, the
        ' same figures as printing SEL_002.
        Assert.Contains("10000 100 8000", web.PdfText())
    End Sub

    <Fact>
    Public Sub ヘルプは年次の説明書を開く()
        Dim web As WebSession = OpenMenu(1)
        Dim html As String = web.PostBack("ヘルプ")
        Assert.Contains("PDF/HELP_PELNENIA02.pdf", WebSession.Opened(html))
        web.GetPage("/BRINOVAN/PDF/HELP_PELNENIA02.pdf")
        Assert.StartsWith("application/pdf", web.ContentType.ToLower)
    End Sub

    <Fact>
    Public Sub 終了はTMENUへ戻す()
        Dim web As WebSession = OpenMenu(1)
        web.PostBack("終了")
        Assert.EndsWith("/BRINOVAN/TMENU.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub セッションが無いと年次の画面はサインイン画面へ戻す()
        ' Each annual page, including the update page with its query string, fetched by a new
        ' session without sign-in must land on the login page with mode=timeout.
        For Each page As String In {"TNMENU.aspx", "退職振替画.aspx", "退職振替印.aspx", "TKOUSHIN.aspx?P=TN,99"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & page)
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
