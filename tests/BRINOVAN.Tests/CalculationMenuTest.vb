Imports BRINOVAN

''' <summary>
''' 算出MENU（TMENU の 算出 から）：算出表Ａ・Ｃ・Ｂの計算と印刷（算出表A印・C印・B印）、チェックシート補助表Ａ・Ｂ・Ｃの
''' 作り直しと TPRINT での印刷、ﾁｪｯｸ表C画 の登録・入力チェック・中止、チェック表の印刷画面、CSV_MENU の CSV 出力、
''' ヘルプと終了。計算の元は保険者 05-001 の今年度（TMENU と同じく 1-5 月は前年）の月次の表（db/23_sanshutsu.sql ほか）。
''' </summary>
Public Class CalculationMenuTest

    ''' <summary>
    ''' 年度 is SQL text, not a value: the first day of the year that held the date five months ago.
    ''' It is pasted directly into the queries.
    ''' </summary>
    Private Const 年度 As String = "date_trunc('year', current_date - interval '5 months')::date"

    Private Shared Function Scalar(ByVal sql As String) As Decimal
        Dim v As Object = WebSession.Scalar(sql)
        ' Nothing or DBNull becomes 0, so a sum over no rows compares as zero instead of failing
        ' the conversion.
        If v Is Nothing OrElse IsDBNull(v) Then Return 0
        Return CDec(v)
    End Function

    ''' <summary>保険者 05-001 の月次の表 pSource の列 pCol を、年度の初めから pFrom～pTo か月目の月で DIV ごとに足した額。</summary>
    Private Shared Function 月次の和(ByVal pSource As String, ByVal pCol As String, ByVal pDiv As Integer, ByVal pFrom As Integer, ByVal pTo As Integer) As Decimal
        ' Both ends of between are inclusive. With 0 and 11 the range is January through December
        ' of 年度, and with 5 and 16 it is June through the following May.
        Return Scalar("select sum(" & pCol & ") from " & pSource & " where TCD = 5 and HCD = 1 and DIV = " & pDiv &
                      " and TUKI between " & 年度 & " + interval '" & pFrom & " months' and " & 年度 & " + interval '" & pTo & " months'")
    End Function

    ''' <summary>TMENU の 算出 から 算出MENU を開く。</summary>
    Private Shared Function OpenMenu(ByVal web As WebSession, Optional ByVal hcd As Integer = 1) As String
        Return web.OpenFromTMENU(hcd, "算出", "算出MENU.aspx")
    End Function

    ''' <summary>種別 n のラジオを押す（AutoPostBack）。</summary>
    Private Shared Function 種別(ByVal web As WebSession, ByVal n As Integer) As String
        ' The radio posts back by itself, so the returned HTML is the menu after the switch.
        Return web.SelectRadio("種別", "種別" & n)
    End Function

    ''' <summary>チェック（種別1）で開く ﾁｪｯｸ表C画 に数字を入れて登録し、閉じる前の親画面の再送信までを行う。</summary>
    Private Shared Function 補助表Cを登録(ByVal web As WebSession, ByVal n902 As String, ByVal n903 As String, ByVal n908 As String, ByVal n909 As String) As String
        OpenMenu(web)
        種別(web, 1)
        ' The menu page and its URL are kept, because ﾁｪｯｸ表C画 opens in a new window by script and
        ' is fetched directly here.
        Dim menu As String = web.PostBack("チェック")
        Dim menuUrl As String = web.Url
        Assert.Contains("ﾁｪｯｸ表C画.aspx", WebSession.Opened(menu))
        web.GetPage("/BRINOVAN/ﾁｪｯｸ表C画.aspx")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
            {"N902", n902}, {"N903", n903}, {"N908", n908}, {"N909", n909}})
        ' A successful save answers with the script that submits the opener and closes the popup.
        Assert.Contains("window.opener.form1.submit();window.close();", html)
        ' window.opener.form1.submit()：算出MENU の画面をそのまま送り返す
        web.Html = menu
        web.Url = menuUrl
        ' An empty button name replays the saved menu form, as the opener's submit would. The
        ' menu's reply to that post opens the C checklist print.
        Return web.PostBack("")
    End Function

    <Fact>
    Public Sub 算出から開き年度と保険者と種別を示す()
        Dim web As New WebSession
        Dim html As String = OpenMenu(web)
        Assert.Contains("秋田市", html)
        ' The year on the menu is shown in 令和 form inside a value attribute.
        Assert.Contains("value=""令和", html)
        Assert.Contains("算出表Ａ（変更申請用）の印刷を行いますか？", html)
        ' Switching to 種別 2 changes both the table prompt and the checklist prompt to the B
        ' wording.
        html = 種別(web, 2)
        Assert.Contains("算出表Ｂ（変更決定用）の印刷を行いますか？", html)
        Assert.Contains("チェックシート補助表Ｂ（変更決定用）の印刷を行いますか？", html)
    End Sub

    <Theory>
    <InlineData(0, "算出表A", "算出表A印.aspx", 0, 11)>
    <InlineData(1, "算出表C", "算出表C印.aspx", 5, 16)>
    <InlineData(2, "算出表B", "算出表B印.aspx", 0, 11)>
    Public Sub 算出表は月次の表から計算し印刷はその額をPDFにする(ByVal n As Integer, ByVal table As String, ByVal print As String, ByVal pFrom As Integer, ByVal pTo As Integer)
        Dim web As New WebSession
        OpenMenu(web)
        種別(web, n)
        Dim html As String = web.PostBack("算出表")
        Assert.Equal("", WebSession.Alerts(html))
        ' The calculation opens the print page right away, with no alert.
        Assert.Contains(print, WebSession.Opened(html))
        ' 一般（DIV 1）の 計 の費用額 T11 は保険給付 T53 の、70現（DIV 3）の療養費の費用額 T411 は秋田療養費 RK272 の、その月々の和
        Dim w As String = " from " & table & " where NENDO = " & 年度 & " and TCD = 5 and HCD = 1"
        ' T11 must be positive, so the equality below cannot pass on two empty sums.
        Dim t11 As Decimal = 月次の和("保険給付", "T53", 1, pFrom, pTo)
        Assert.True(t11 > 0)
        Assert.Equal(t11, Scalar("select T11" & w & " and DIV = 1"))
        Assert.Equal(月次の和("秋田療養費", "RK272", 3, pFrom, pTo), Scalar("select T411" & w & " and DIV = 3"))
        ' Five rows per table for the insurer and year, one per DIV.
        Assert.Equal(5, CInt(Scalar("select count(*)" & w)))
        Dim pdf As String = web.GetPdf(print)
        Assert.Contains(Replace(print, ".aspx", ""), pdf)
        ' CLng prints the amount as a whole number without separators, and the PDF text must
        ' contain it.
        Assert.Contains(CLng(t11).ToString(), pdf)
        Assert.Contains("秋田市", pdf)
        If n = 1 Then Assert.Contains(" 6月～", pdf)   ' 算出表Ｃは 6 月から翌年 5 月まで
    End Sub

    <Fact>
    Public Sub 算出表Bは退職被保険者振替整理簿が未入力なら断り計算しない()
        Dim web As New WebSession
        ' Insurer 3 has no 退職被保険者振替整理簿 rows, so the B calculation is refused. No print opens and
        ' no 算出表B rows are written.
        OpenMenu(web, 3)
        種別(web, 2)
        Dim html As String = web.PostBack("算出表")
        Assert.Contains("の「退職被保険者振替整理簿」が入力されておりません。確認してください。", WebSession.Alerts(html))
        Assert.Empty(WebSession.Opened(html))
        Assert.Equal(0, CInt(Scalar("select count(*) from 算出表B where TCD = 5 and HCD = 3")))
    End Sub

    <Theory>
    <InlineData(0, "算出表A", "ﾁｪｯｸ表A", "TPRINT.aspx?P=TCA", "ﾁｪｯｸ表A1印2")>
    <InlineData(2, "算出表B", "ﾁｪｯｸ表B", "TPRINT.aspx?P=TCB", "ﾁｪｯｸ表B1印2")>
    Public Sub チェックは補助表を算出表から作り直しTPRINTでPDFにする(ByVal n As Integer, ByVal table As String, ByVal check As String, ByVal print As String, ByVal report As String)
        Dim web As New WebSession
        OpenMenu(web)
        種別(web, n)
        ' The calculation table is computed first, because the checklist is rebuilt from it.
        web.PostBack("算出表")
        Dim html As String = web.PostBack("チェック")
        Assert.Equal("", WebSession.Alerts(html))
        Assert.Contains(print, WebSession.Opened(html))
        ' 補助表の T11 は算出表の T11 の全 DIV の和
        Dim w As String = " where NENDO = " & 年度 & " and TCD = 5 and HCD = 1"
        Dim t11 As Decimal = Scalar("select sum(T11) from " & table & w)
        Assert.True(t11 > 0)
        Assert.Equal(t11, Scalar("select T11 from " & check & w))
        ' TPRINT is opened with the P parameter, and its PDF must show the report name and the
        ' summed T11.
        Dim pdf As String = web.OpenTPrint(print).PdfText()
        Assert.Contains(report, pdf)
        Assert.Contains(CLng(t11).ToString(), pdf)
    End Sub

    <Fact>
    Public Sub チェックＡは算出表Ｃの後でも対象年度Ｈの補助表をPDFにする()
        ' 実績報告の年度（対象年度Ｊ）を 1 年前にし、算出表Ｃ の後にチェックＡ を押す：TPRINT は Param の年度で印刷する
        WebSession.Execute("update KLNENDO set KLJIS = KLJIS - 1")
        Try
            Dim web As New WebSession
            OpenMenu(web)
            ' A is calculated, then C, then the screen switches back to A, so C is the last
            ' calculation before チェック.
            web.PostBack("算出表")
            種別(web, 1)
            web.PostBack("算出表")
            種別(web, 0)
            Assert.Contains("TPRINT.aspx?P=TCA", WebSession.Opened(web.PostBack("チェック")))
            Dim t11 As Decimal = Scalar("select T11 from ﾁｪｯｸ表A where NENDO = " & 年度 & " and TCD = 5 and HCD = 1")
            Assert.True(t11 > 0)
            Dim pdf As String = web.OpenTPrint("TPRINT.aspx?P=TCA").PdfText()
            Assert.Contains(CLng(t11).ToString(), pdf)
        Finally
            WebSession.Execute("update KLNENDO set KLJIS = KLJIS + 1")
        End Try
    End Sub

    <Fact>
    Public Sub 補助表Cは減免額の振り分けを登録して作り直しTPRINTでPDFにする()
        Dim web As New WebSession
        OpenMenu(web)
        種別(web, 1)
        web.PostBack("算出表")
        ' ② is posted in full-width digits, and the others in half-width.
        Dim html As String = 補助表Cを登録(web, "１２３４", "5678", "91011", "1213")
        Dim k As String = " where NENDO = " & 年度 & " and TCD = 5 and HCD = 1"
        ' ﾁｪｯｸ表C画 の ②③⑥⑦ は ALL_WK に（全角の数字も半角に直して）、補助表Ｃには T902 ほかとして入る
        Assert.Equal(1234D, Scalar("select SUUJI01 from ALL_WK" & k & " and DIV = 0"))
        Assert.Equal(1213D, Scalar("select SUUJI04 from ALL_WK" & k & " and DIV = 0"))
        Assert.Contains("TPRINT.aspx?P=TCC", WebSession.Opened(html))
        Assert.Equal(1234D, Scalar("select T902 from ﾁｪｯｸ表C" & k))
        Assert.Equal(Scalar("select sum(T11) from 算出表C" & k), Scalar("select T11 from ﾁｪｯｸ表C" & k))
        Dim pdf As String = web.OpenTPrint("TPRINT.aspx?P=TCC").PdfText()
        Assert.Contains("ﾁｪｯｸ表C2印2", pdf)
        ' ⑥, posted as 91011, must appear in the C checklist PDF.
        Assert.Contains("91011", pdf)
    End Sub

    <Fact>
    Public Sub 補助表C画は数字でない額を断り保存しない()
        Dim web As New WebSession
        OpenMenu(web)
        種別(web, 1)
        web.PostBack("チェック")
        Dim html As String = web.GetPage("/BRINOVAN/ﾁｪｯｸ表C画.aspx")
        Assert.Contains("食事療養・生活療養費差額支給分（Ｃ表）", html)
        ' ① は食事差額 DIV 2 の T141 の 6 月～翌年 5 月の和
        Assert.Contains("value=""" & 月次の和("食事差額", "T141", 2, 5, 16).ToString("#,##0") & """", html)
        Dim before As Decimal = Scalar("select count(*) from ALL_WK where SUUJI03 = 777")
        ' The invalid ② refuses the whole save. The 777 posted for ⑥ is not written, and no close
        ' script is sent.
        html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"N902", "12x"}, {"N908", "777"}})
        Assert.Contains("入力内容を確認して下さい。", WebSession.Alerts(html))
        Assert.DoesNotContain("window.close()", html)
        Assert.Equal(before, Scalar("select count(*) from ALL_WK where SUUJI03 = 777"))
    End Sub

    <Fact>
    Public Sub 補助表C画の中止は何も印刷しない()
        Dim web As New WebSession
        OpenMenu(web)
        種別(web, 1)
        Dim menu As String = web.PostBack("チェック")
        Dim menuUrl As String = web.Url
        web.GetPage("/BRINOVAN/ﾁｪｯｸ表C画.aspx")
        ' 中止 answers with the same close script as a save, but replaying the menu then opens
        ' nothing.
        Dim html As String = web.PostBack("中止")
        Assert.Contains("window.opener.form1.submit();window.close();", html)
        web.Html = menu
        web.Url = menuUrl
        html = web.PostBack("")
        Assert.Empty(WebSession.Opened(html))
    End Sub

    <Theory>
    <InlineData(0, "ﾁｪｯｸ表A1印2", "ﾁｪｯｸ表A", "T11")>
    <InlineData(0, "ﾁｪｯｸ表A2印4", "ﾁｪｯｸ表A", "T91")>
    <InlineData(2, "CheckTableB2PrintPage", "ﾁｪｯｸ表B", "T91")>
    <InlineData(1, "ﾁｪｯｸ表C1印2", "ﾁｪｯｸ表C", "T11")>
    <InlineData(1, "CheckTablePrintPage2", "ﾁｪｯｸ表C", "T91")>
    <InlineData(1, "ﾁｪｯｸ表C3印", "ﾁｪｯｸ表C", "T221")>
    <InlineData(1, "CheckTableReportPage", "ﾁｪｯｸ表C", "T301")>
    Public Sub チェック表の印刷画面は補助表の額をPDFにする(ByVal n As Integer, ByVal page As String, ByVal check As String, ByVal col As String)
        Dim web As New WebSession
        ' The C checklist is built by registering the C screen with zeros. A and B are built by
        ' pressing チェック after the calculation.
        If n = 1 Then
            OpenMenu(web)
            種別(web, 1)
            web.PostBack("算出表")
            補助表Cを登録(web, "0", "0", "0", "0")
        Else
            OpenMenu(web)
            種別(web, n)
            web.PostBack("算出表")
            web.PostBack("チェック")
        End If
        Dim figure As Decimal = Scalar("select " & col & " from " & check & " where NENDO = " & 年度 & " and TCD = 5 and HCD = 1")
        ' The amount must be positive, so finding it in the PDF actually checks the printed
        ' figure.
        Assert.True(figure > 0)
        Dim pdf As String = web.GetPdf(page & ".aspx")
        Assert.Contains(CLng(figure).ToString(), pdf)
        Assert.Contains("秋田市", pdf)
    End Sub

    <Fact>
    Public Sub CSV出力は算出表を計算しその額の行をCSVで渡す()
        Dim web As New WebSession
        OpenMenu(web)
        web.PostBack("算出表ＣＳＶ出力へ")
        Assert.Contains("/BRINOVAN/CSV_MENU.aspx", web.Url)
        ' 集計表選択3（算出表Ｃ）と被保険者区分6（ALL）
        web.SelectRadio("集計表選択", "集計表選択3")
        ' The 被保険者区分 radio value is sent with the CSV button instead of by a separate postback.
        Dim html As String = web.PostBack("CSVボタン", New Dictionary(Of String, String) From {{"被保険者区分", "被保険者区分6"}})
        Assert.Contains("算出表Ｃ（実績報告用）のＣＳＶ出力を行いますか？", html)
        Assert.Contains("value=""出力処理""", html)
        ' 処理 が 出力処理 なら Button3 で書き出し、ダウンロード なら Button3 で送る（画面のスクリプトが押す）
        html = web.PostBack("Button3")
        Assert.Contains("value=""ダウンロード""", html)
        web.PostBack("Button3")
        Assert.Equal("application/octet-stream", web.ContentType)
        ' Splitting on CRLF and LF and dropping empty entries keeps a trailing newline from adding
        ' a line.
        Dim csv As String() = Encoding.GetEncoding("shift_jis").GetString(web.Body).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(6, csv.Length)   ' 見出し + DIV 1～5
        Dim t11 As Decimal = 月次の和("保険給付", "T53", 1, 5, 16)
        Dim 一般 As String = csv.First(Function(l) l.Contains("【一 般 分】"))
        ' The amount is matched with a comma after it, so a longer number that starts with the
        ' same digits cannot pass.
        Assert.Contains(",05,001,""秋田市"",""【一 般 分】""," & CLng(t11).ToString() & ",", 一般)
        Assert.Equal(t11, Scalar("select T11 from 算出表C where NENDO = " & 年度 & " and TCD = 5 and HCD = 1 and DIV = 1"))
    End Sub

    <Fact>
    Public Sub ヘルプは説明書を開き終了は元のメニューへ戻す()
        Dim web As New WebSession
        OpenMenu(web)
        Assert.Contains("PDF/HELP_PELNENIA03.pdf", WebSession.Opened(web.PostBack("ヘルプ")))
        web.PostBack("算出表ＣＳＶ出力へ")
        Assert.Contains("PDF/HELP_PELNENIA03.pdf", WebSession.Opened(web.PostBack("ヘルプ")))
        ' 終了ボタン on CSV_MENU leads back to 算出MENU, and 終了 there returns to TMENU.
        web.PostBack("終了ボタン")
        web.Arrive("算出MENU.aspx")
        web.PostBack("終了")
        Assert.Contains("/BRINOVAN/TMENU.aspx", web.Url)
        web.GetPage("/BRINOVAN/PDF/HELP_PELNENIA03.pdf")
        Assert.Equal("application/pdf", web.ContentType)
    End Sub

    <Theory>
    <InlineData("算出MENU.aspx")>
    <InlineData("CSV_MENU.aspx")>
    <InlineData("ﾁｪｯｸ表C画.aspx")>
    <InlineData("算出表A印.aspx")>
    Public Sub セッションが無いとサインイン画面へ戻す(ByVal page As String)
        Dim web As New WebSession
        ' No menu is opened, so each listed page, including the popup and print pages, must
        ' redirect to the timeout sign-in URL.
        web.GetPage("/BRINOVAN/" & page)
        Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
    End Sub

End Class
