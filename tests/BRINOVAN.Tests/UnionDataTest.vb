Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' 連合（TMENU の 連合 → TG00画）：区分ボタンの作成（TFPDDATA の行）と TGFD画 の登録・入力チェック・戻る、
''' TPRINT（P=TR）と TGFD印 の PDF、データ入出力（TFDMENU）の連合会データ読込（data/TFPD_sample.csv）、
''' 読み込んだデータの一覧 FDDTDISP。保険者 05-003（横手市）を使う：db/34_union.sql が今月の一般分
''' （DIV 1：T11 7、T12 14、T13 777000）を入れている。
''' </summary>
Public Class UnionDataTest

    Private Shared ReadOnly ThisMonth As Date = New Date(Today.Year, Today.Month, 1)

    ''' <summary>TMENU から 連合 を押して TG00画 を開く。</summary>
    Private Shared Function OpenTG00(Optional ByVal hcd As Integer = 3) As WebSession
        Dim web As New WebSession
        ' OpenFromTMENU signs in for hcd, loads TMENU, presses 連合 and waits for TG00画.
        web.OpenFromTMENU(hcd, "連合", "TG00画.aspx")
        Return web
    End Function

    Private Shared Function Tfpd(ByVal tuki As Date, ByVal div As Integer, Optional ByVal hcd As Integer = 3) As DataTable
        ' TUKI is compared as a yyyy-MM-dd literal, so tuki must be the first of the month to
        ' match stored rows.
        Return WebSession.Query("SELECT * FROM TFPDDATA WHERE TCD = 5 AND HCD = " & hcd & " AND DIV = " & div & " AND TUKI = '" & tuki.ToString("yyyy-MM-dd") & "'")
    End Function

    ''' <summary>別ウィンドウ（同じクッキー）で TPRINT を開き、PDF のテキストを返す。</summary>
    Private Shared Function PrintText(ByVal web As WebSession, ByVal target As String) As String
        ' The window shares the caller's cookies, so TPRINT prints for the same session.
        Dim win As WebSession = web.OpenTPrint(target)
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Return win.PdfText()
    End Function

    '---------------------------------------------------------------------------------------------
    ' TFDMENU：ファイルの送信（WebSession.PostFile）
    '---------------------------------------------------------------------------------------------

    ''' <summary>テストの dll の場所（xunit は影のコピーから動かすので CodeBase）：bin/Debug/net48。</summary>
    Private Shared ReadOnly BinDir As String = IO.Path.GetDirectoryName(New Uri(GetType(UnionDataTest).Assembly.CodeBase).LocalPath)
    ''' <summary>
    ''' BinDir is bin/Debug/net48 under the test project; three levels up reach the project folder
    ''' holding data.
    ''' </summary>
    Private Shared ReadOnly SampleFile As String = IO.Path.Combine(BinDir, "..", "..", "..", "data", "TFPD_sample.csv")
    ''' <summary>WorkPath（scripts/start.sh：どの実行でも リポジトリの run/work）。</summary>
    Private Shared ReadOnly WorkDir As String = IO.Path.Combine(BinDir, "..", "..", "..", "..", "..", "run", "work")

    ''' <summary>TG00画 の データ入出力 から TFDMENU を開く。</summary>
    Private Shared Function OpenTFDMENU() As WebSession
        Dim web As WebSession = OpenTG00()
        web.PostBack("データ入出力")
        web.Arrive("TFDMENU.aspx")
        Return web
    End Function

    ''' <summary>処理年月と、その年月の名前（TG + 県 + 保険者 + 年月 + .CSV）で見本ファイルを送って 実行 を押す。</summary>
    Private Shared Function Upload(ByVal web As WebSession, ByVal tuki As Date, Optional ByVal fileName As String = Nothing) As String
        ' The default name is TG05003 followed by the year and two-digit month of tuki, so it
        ' always matches the month sent in 処理対象年月.
        If fileName Is Nothing Then fileName = "TG05003" & tuki.ToString("yyyyMM") & ".CSV"
        ' The month goes as yyyy/MM in a form field, and the sample CSV goes in the FileUp市 file
        ' field.
        Return web.PostFile("実行", New Dictionary(Of String, String) From {{"処理対象年月", tuki.ToString("yyyy/MM")}},
                            "FileUp市", fileName, "text/csv", IO.File.ReadAllBytes(SampleFile))
    End Function

    ''' <summary>
    ''' 確認の「はい」（Button2）と、その後ブラウザが続けて押す Button3（処理 の段階：入力済確認 → 入力市町村）。
    ''' 読込済みなら上書きの確認で止まる。
    ''' </summary>
    Private Shared Function Confirm(ByVal web As WebSession) As String
        web.PostBack("Button2")
        web.PostBack("Button3")
        ' The second Button3 is pressed only when the hidden 処理 field has moved on to 入力市町村.
        If WebSession.InputValue(web.Html, "処理") = "入力市町村" Then web.PostBack("Button3")
        Return web.Html
    End Function

    ''' <summary>見本ファイルをその年月で読み込む（読込済みでも上書きする）。</summary>
    Private Shared Sub Import(ByVal web As WebSession, ByVal tuki As Date)
        Upload(web, tuki)
        Confirm(web)
        ' 確認番号 3 with the reread question means the month was already imported, so a second
        ' confirmation overwrites it.
        If WebSession.InputValue(web.Html, "確認番号") = "3" AndAlso web.Html.Contains("再度、読み込んでもよろしいですか") Then Confirm(web)
        Assert.Equal("「連合会」データ入力処理が完了しました。", WebSession.InputValue(web.Html, "MSG_STR"))
    End Sub

    '---------------------------------------------------------------------------------------------
    ' TG00画
    '---------------------------------------------------------------------------------------------

    <Fact>
    Public Sub 連合から開くTG00画は保険者と入力有無を示し前期の作成で行を作ってTGFD画を開く()
        Dim web As WebSession = OpenTG00()
        Assert.Contains("横手市", web.Html)
        Assert.Matches("id=""有無01""[^>]*>有<", web.Html)
        Assert.Matches("id=""処理1""[^>]*checked", web.Html)

        ' 前期 creates the DIV 5 row for the current month before opening TGFD画.
        Dim html As String = web.PostBack("前期")
        web.Arrive("TGFD画.aspx")
        Dim row As DataTable = Tfpd(ThisMonth, 5)
        Assert.Equal(1, row.Rows.Count)
        ' NENDO is January 1 of the fiscal year. Months June to December keep their year, and
        ' January to May take the previous year, so a May month gives the year before.
        Assert.Equal(New Date(If(ThisMonth.Month > 5, ThisMonth.Year, ThisMonth.Year - 1), 1, 1), CDate(row.Rows(0)("NENDO")))
        Assert.Contains("横手市", web.Html)
        ' 地単有無表（DIV 0）の前期（FLG0105）が立つ
        web.GetPage("/BRINOVAN/TG00画.aspx")
        Assert.Equal(1, CInt(WebSession.Query("SELECT FLG0105 FROM 地単有無表 WHERE TCD = 5 AND HCD = 3 AND DIV = 0 AND TUKI = '" & ThisMonth.ToString("yyyy-MM-dd") & "'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub 年と月を選び直すと一般の作成はその月の行を作る()
        Dim tuki As Date = ThisMonth.AddMonths(-6)
        Dim web As WebSession = OpenTG00()
        ' The year option is located by its yyyy/01/01 prefix and its whole value is captured.
        ' HtmlDecode turns it back into the form the postback sends.
        Dim year As Match = Regex.Match(web.Html, "<option[^>]*value=""(" & tuki.Year & "/01/01[^""]*)""")
        Assert.True(year.Success)
        ' The empty button with __EVENTTARGET NenGetsuM reproduces the month dropdown's automatic
        ' postback.
        web.PostBack("", New Dictionary(Of String, String) From {{"NenGetsuY", WebUtility.HtmlDecode(year.Groups(1).Value)}, {"NenGetsuM", CStr(tuki.Month)}, {"__EVENTTARGET", "NenGetsuM"}})
        Assert.Matches("id=""有無01""[^>]*>無<", web.Html)
        web.PostBack("一般")
        web.Arrive("TGFD画.aspx")
        ' 一般 creates the DIV 1 row for the newly chosen month.
        Dim row As DataTable = Tfpd(tuki, 1)
        Assert.Equal(1, row.Rows.Count)
        Assert.Equal(New Date(If(tuki.Month > 5, tuki.Year, tuki.Year - 1), 1, 1), CDate(row.Rows(0)("NENDO")))
    End Sub

    <Fact>
    Public Sub ヘルプとデータ入出力と終了はそれぞれの行き先を開く()
        Dim web As WebSession = OpenTG00()
        Dim html As String = web.PostBack("ヘルプ")
        Assert.Contains("PDF/HELP_PELNENIA06.pdf", WebSession.Opened(html))
        Dim help As New WebSession
        ' The help PDF is fetched by a session that never signed in, and it still returns 200.
        help.GetPage("/BRINOVAN/PDF/HELP_PELNENIA06.pdf")
        Assert.Equal(200, help.Status)
        ' The first four bytes of a PDF file are %PDF.
        Assert.Equal("%PDF", Encoding.ASCII.GetString(help.Body, 0, 4))

        web.PostBack("データ入出力")
        web.Arrive("TFDMENU.aspx")
        Assert.Contains("横手市", web.Html)
        ' 終了 goes back one level at a time: TFDMENU returns to TG00画, and TG00画 to TMENU.
        web.PostBack("終了")
        web.Arrive("TG00画.aspx")
        web.PostBack("終了")
        web.Arrive("TMENU.aspx")
    End Sub

    <Fact>
    Public Sub 印刷処理の一般はTPRINTのP_TRで一般分の電算リストをPDFにしTGFD印も同じ数字を示す()
        Dim web As WebSession = OpenTG00()
        web.SelectRadio("処理", "処理2")
        ' 印刷処理では入力の無い区分のボタンは押せない
        Assert.Matches("name=""未就""[^>]*disabled", web.Html)
        Dim html As String = web.PostBack("一般")
        Assert.Contains("TPRINT.aspx?P=TR", WebSession.Opened(html))
        ' 777000 is the seeded T13 of the 一般 row.
        Assert.Contains("777000", PrintText(web, "TPRINT.aspx?P=TR"))

        ' TGFD印 opens in the same cookie session and shows the same figure as the TPRINT list.
        Dim win As WebSession = web.OpenWindow("TGFD印.aspx")
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Assert.Contains("777000", win.PdfText())
    End Sub

    <Fact>
    Public Sub 事業名にアポストロフィのある保険者もTPRINTとTGFD印で事業名を印刷する()
        ' NENDO is January 1 of the year of today minus five months, matching the fiscal-year rule
        ' used for NENDO above. The doubled quote stores a single apostrophe.
        WebSession.Execute("INSERT INTO 地単事業設定 (TCD, HCD, NENDO, NO, CD, 事業名) VALUES (5, 3, date_trunc('year', current_date - interval '5 months')::date, 1, 1, 'Kid''s医療')")
        Try
            Dim web As WebSession = OpenTG00()
            web.SelectRadio("処理", "処理2")
            web.PostBack("一般")
            Assert.Contains("Kid's医療", PrintText(web, "TPRINT.aspx?P=TR"))
            Dim win As WebSession = web.OpenWindow("TGFD印.aspx")
            Assert.Equal("application/pdf", win.ContentType.ToLower)
            Assert.Contains("Kid's医療", win.PdfText())
        Finally
            ' Removes every 地単事業設定 row for TCD 5 and HCD 3, whether or not the assertions passed.
            WebSession.Execute("DELETE FROM 地単事業設定 WHERE TCD = 5 AND HCD = 3")
        End Try
    End Sub

    <Fact>
    Public Sub 印刷処理で区分を選ぶと一括処理が選択処理になり印のない一括処理は全区分を印刷する()
        Dim web As WebSession = OpenTG00()
        web.SelectRadio("処理", "処理2")
        Assert.Matches("name=""一括処理"" value=""一括処理""", web.Html)
        Assert.Contains("一括印刷処理を行いますか", web.Html)
        web.SetCheckBox("SelectCheckBox1", True)
        ' Ticking a section changes only the value of the 一括処理 button, to 選択処理; unticking restores
        ' it.
        Assert.Matches("name=""一括処理"" value=""選択処理""", web.Html)

        web.SetCheckBox("SelectCheckBox1", False)
        ' With no box ticked, 一括処理 prints every section that has input, including the seeded 一般
        ' row.
        Dim html As String = web.PostBack("一括処理")
        Assert.Contains("TPRINT.aspx?P=TR", WebSession.Opened(html))
        Assert.Contains("777000", PrintText(web, "TPRINT.aspx?P=TR"))
    End Sub

    '---------------------------------------------------------------------------------------------
    ' TGFD画
    '---------------------------------------------------------------------------------------------

    <Fact>
    Public Sub TGFD画の登録は全角の数字も半角にして保存し合計を計算し戻るでTG00画へ帰る()
        Dim web As WebSession = OpenTG00()
        ' 一70 opens the DIV 2 row.
        web.PostBack("一70")
        web.Arrive("TGFD画.aspx")
        ' The full-width １２ is saved as 12. The totals add down the columns: T51 = T11 12 + T21 3
        ' = 15, and T52 = T12 1 + T42 4 = 5.
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Item11Input", "１２"}, {"Item21Input", "3"}, {"Item13Input", "1234567"}, {"Item12Input", "1"}, {"Item42Input", "4"}})
        Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
        ' The redisplayed amount gets thousands separators, while the database keeps 1234567.
        Assert.Equal("1,234,567", WebSession.InputValue(html, "Item13Input"))
        Dim row As DataRow = Tfpd(ThisMonth, 2).Rows(0)
        Assert.Equal(12D, CDec(row("T11")))
        Assert.Equal(15D, CDec(row("T51")))
        Assert.Equal(5D, CDec(row("T52")))
        Assert.Equal(1234567D, CDec(row("T13")))
        ' Saving stamps UPDCHK, which the later test relies on to detect another user's save.
        Assert.NotEqual("", CStr(row("UPDCHK")))

        web.PostBack("戻るボタン")
        web.Arrive("TG00画.aspx")
        Assert.Equal(1, Tfpd(ThisMonth, 2).Rows.Count)
        Assert.Matches("id=""有無02""[^>]*>有<", web.Html)
    End Sub

    <Fact>
    Public Sub TGFD画は数字でない値やDecimalに収まらない値を拒み0に戻して保存しない()
        Dim web As WebSession = OpenTG00()
        ' 現70 opens the DIV 3 row.
        web.PostBack("現70")
        web.Arrive("TGFD画.aspx")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
            {"Item11Input", "9"}, {"Item12Input", "abc"}, {"Item13Input", New String("9"c, 30)}})
        Assert.Contains("データチェック\n入力内容を確認して下さい。", WebSession.Alerts(html))
        Assert.Equal("0", WebSession.InputValue(html, "Item12Input"))
        Assert.Equal("0", WebSession.InputValue(html, "Item13Input"))
        Dim row As DataRow = Tfpd(ThisMonth, 3).Rows(0)
        ' T11 stays 0 even though 9 was valid, so one bad field rejects the whole save.
        Assert.Equal(0D, CDec(row("T11")))
        Assert.Equal("", CStr(row("UPDCHK")))
    End Sub

    <Fact>
    Public Sub TGFD画は開いた後に他で登録された行を上書きしない()
        Dim web As WebSession = OpenTG00()
        web.PostBack("前期")
        web.Arrive("TGFD画.aspx")
        ' Changing UPDCHK after the page has opened makes the row look saved by someone else, so
        ' the next save must be refused.
        WebSession.Execute("UPDATE TFPDDATA SET UPDCHK = 'other' WHERE TCD = 5 AND HCD = 3 AND DIV = 5 AND TUKI = '" & ThisMonth.ToString("yyyy-MM-dd") & "'")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Item11Input", "8"}})
        Assert.Contains("他のユーザが処理しました。メニューに戻ってください。", WebSession.Alerts(html))
        Dim row As DataRow = Tfpd(ThisMonth, 5).Rows(0)
        Assert.Equal(0D, CDec(row("T11")))
        Assert.Equal("other", CStr(row("UPDCHK")))
    End Sub

    <Fact>
    Public Sub TGFD画を登録せずに戻ると作った行を消す()
        Dim web As WebSession = OpenTG00()
        ' 未就 opens the DIV 4 row; leaving with 戻る without saving must delete it.
        web.PostBack("未就")
        web.Arrive("TGFD画.aspx")
        Assert.Equal(1, Tfpd(ThisMonth, 4).Rows.Count)
        web.PostBack("戻るボタン")
        web.Arrive("TG00画.aspx")
        Assert.Equal(0, Tfpd(ThisMonth, 4).Rows.Count)
    End Sub

    '---------------------------------------------------------------------------------------------
    ' TFDMENU / FDDTDISP
    '---------------------------------------------------------------------------------------------

    <Fact>
    Public Sub TFDMENUは見本ファイルを読み込み一般分の数字と区分の行を作り二度目は上書きを確かめる()
        Dim tuki As Date = ThisMonth.AddMonths(-1)
        Dim web As WebSession = OpenTFDMENU()
        Upload(web, tuki)
        Assert.Contains("「連合会」データ入力処理を行います。", web.Html)
        Confirm(web)
        Assert.Equal("「連合会」データ入力処理が完了しました。", WebSession.InputValue(web.Html, "MSG_STR"))
        Dim row As DataRow = Tfpd(tuki, 1).Rows(0)
        ' 見本の 1～4 行目が T1x～T4x、T5x はその合計
        Assert.Equal(3D, CDec(row("T11")))
        Assert.Equal(1D, CDec(row("T21")))
        Assert.Equal(92000D, CDec(row("T53")))
        Assert.Equal(92000D, CDec(row("T283")))
        ' Importing the 一般 data also creates the DIV 2 to 5 rows for the month.
        For div As Integer = 2 To 5
            Assert.Equal(1, Tfpd(tuki, div).Rows.Count)
        Next

        ' 二度目：読込済みなので上書きの確認を出し、はいで消してから読み直す
        WebSession.Execute("UPDATE TFPDDATA SET T11 = 99 WHERE TCD = 5 AND HCD = 3 AND DIV = 1 AND TUKI = '" & tuki.ToString("yyyy-MM-dd") & "'")
        Upload(web, tuki)
        Confirm(web)
        Assert.Contains("連合会データが既に読み込まれています。", web.Html)
        Assert.Equal("3", WebSession.InputValue(web.Html, "確認番号"))
        Confirm(web)
        Assert.Equal("「連合会」データ入力処理が完了しました。", WebSession.InputValue(web.Html, "MSG_STR"))
        Assert.Equal(3D, CDec(Tfpd(tuki, 1).Rows(0)("T11")))
        ' Still exactly one row after rereading, with no duplicate.
        Assert.Equal(1, Tfpd(tuki, 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub TFDMENUはファイルの無いときと年月の違う名前を拒む()
        Dim web As WebSession = OpenTFDMENU()
        ' 実行 without a file must be refused before anything is sent.
        web.PostBack("実行")
        Assert.Equal("入力ファイルを選択して下さい。", WebSession.InputValue(web.Html, "MSG_STR"))
        ' 199901 in the file name does not match the selected month.
        Upload(web, ThisMonth.AddMonths(-3), "TG05003199901.CSV")
        Assert.Equal("指定した年月のＣＳＶファイルを選択して下さい。", WebSession.InputValue(web.Html, "MSG_STR"))
        ' A .txt name is refused as not being a CSV.
        Upload(web, ThisMonth.AddMonths(-3), "TG05003.txt")
        Assert.Equal("ＣＳＶファイルを選択して下さい。", WebSession.InputValue(web.Html, "MSG_STR"))
        Assert.Equal(0, Tfpd(ThisMonth.AddMonths(-3), 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub TFDMENUの確認で取り消すと送ったファイルを消し何も読み込まない()
        Dim tuki As Date = ThisMonth.AddMonths(-4)
        Dim web As WebSession = OpenTFDMENU()
        ' The saved file name changes only once per second, so the wait keeps this upload apart
        ' from files listed earlier.
        Threading.Thread.Sleep(1100) ' 送ったファイルの名前は秒単位
        Dim before As String() = IO.Directory.GetFiles(WorkDir, "DATA_05003_*")
        Upload(web, tuki)
        ' Except(before) leaves only the file this upload wrote.
        Dim sent As String() = IO.Directory.GetFiles(WorkDir, "DATA_05003_*").Except(before).ToArray()
        Assert.Single(sent)
        ' Button4 cancels the confirmation, and the sent file must be deleted.
        web.PostBack("Button4")
        Assert.False(IO.File.Exists(sent(0)))
        Assert.Equal(0, Tfpd(tuki, 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub FDDTDISPは読み込んだ連合会データの作業行を示す()
        Dim tuki As Date = ThisMonth.AddMonths(-2)
        Dim web As WebSession = OpenTFDMENU()
        Import(web, tuki)
        Dim nendo As String = New Date(If(tuki.Month > 5, tuki.Year, tuki.Year - 1), 1, 1).ToString("yyyy/MM/dd")

        Dim html As String = web.GetPage("/BRINOVAN/FDDTDISP.aspx")
        Assert.Equal(200, web.Status)
        Assert.Contains("ＦＤ年月", html)
        Assert.Matches(">" & nendo & "</td><td[^>]*>" & tuki.ToString("yyyy/MM/dd") & "</td><td[^>]*>横手市</td><td[^>]*>月　報</td>", html)

        ' 頁行数（20 行）ずつ：作業行を 25 行足し、次頁で残りの行、前頁で最初の 20 行
        WebSession.Execute("INSERT INTO SRTWKDSP (TCD, HCD, KIND, YMKIND, 年度, 年月) SELECT '5', '3', '頁', '1', '頁', '頁' FROM generate_series(1, 25)")
        Try
            Dim total As Integer = CInt(WebSession.Scalar("SELECT count(*) FROM SRTWK"))
            ' Counts the table rows drawn at height 30px, which are the data rows.
            Dim rows As Func(Of String, Integer) = Function(h) Regex.Matches(h, "<tr[^>]*height:30px").Count
            Assert.Equal(20, rows(web.GetPage("/BRINOVAN/FDDTDISP.aspx")))
            ' Page two shows what is left after 20, capped at 20: 27 rows in SRTWK would give 7,
            ' and 45 or more would give 20.
            Assert.Equal(Math.Min(20, total - 20), rows(web.PostBack("次頁")))
            Assert.Equal(20, rows(web.PostBack("前頁")))
        Finally
            ' Removes only the rows this test added, even when an assertion failed.
            WebSession.Execute("DELETE FROM SRTWKDSP WHERE KIND = '頁'")
        End Try
    End Sub

    <Fact>
    Public Sub FDDTDISPの終了は連合の画面へ戻る()
        Dim web As WebSession = OpenTFDMENU()
        web.GetPage("/BRINOVAN/FDDTDISP.aspx")
        web.PostBack("終了")
        ' FDDTDISP returns to TG00画, not to TFDMENU.
        web.Arrive("TG00画.aspx")
    End Sub

    <Fact>
    Public Sub セッションが無いと連合の画面はサインイン画面へ戻す()
        For Each page As String In {"TG00画.aspx", "TGFD画.aspx", "TFDMENU.aspx", "FDDTDISP.aspx", "TGFD印.aspx"}
            Dim web As New WebSession
            ' The page names contain Japanese characters, so they are percent-encoded into the
            ' URL.
            web.GetPage("/BRINOVAN/" & Uri.EscapeDataString(page))
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
