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
        web.SignIn(TMENUTest.KlParam(hcd))
        web.GetPage("/BRINOVAN/TMENU.aspx")
        web.PostBack("連合")
        Arrive(web, "TG00画.aspx")
        Return web
    End Function

    ''' <summary>
    ''' 日本語のページ名へのリダイレクトの Location は UTF-8 のまま届く（ブラウザは UTF-8 として読む）。
    ''' そのページに着いていなければ開き直す。
    ''' </summary>
    Private Shared Sub Arrive(ByVal web As WebSession, ByVal page As String)
        If Not Uri.UnescapeDataString(web.Url).EndsWith("/" & page, StringComparison.Ordinal) Then web.GetPage("/BRINOVAN/" & page)
        Assert.Equal(200, web.Status)
        Assert.EndsWith("/" & page, Uri.UnescapeDataString(web.Url), StringComparison.Ordinal)
    End Sub

    Private Shared Function Opened(ByVal html As String) As List(Of String)
        Return Regex.Matches(html, "window\.open\('([^']*)'").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Private Shared Function Alerts(ByVal html As String) As String
        Return String.Join("|", Regex.Matches(html, "alert\('([^']*)'\)").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared Function InputValue(ByVal html As String, ByVal name As String) As String
        For Each m As Match In Regex.Matches(html, "<input[^>]*>")
            If Regex.IsMatch(m.Value, "\sname=""" & Regex.Escape(name) & """") Then
                Dim v As Match = Regex.Match(m.Value, "\svalue=""([^""]*)""")
                Return If(v.Success, WebUtility.HtmlDecode(v.Groups(1).Value), "")
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function Query(ByVal sql As String) As DataTable
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            Return db.ExecuteSql3(sql, -1).Tables(0)
        Finally
            db.Disconnect()
        End Try
    End Function

    Private Shared Sub Exec(ByVal sql As String)
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            db.ExecuteSql5(sql, -1)
        Finally
            db.Disconnect()
        End Try
    End Sub

    Private Shared Function Tfpd(ByVal tuki As Date, ByVal div As Integer, Optional ByVal hcd As Integer = 3) As DataTable
        Return Query("SELECT * FROM TFPDDATA WHERE TCD = 5 AND HCD = " & hcd & " AND DIV = " & div & " AND TUKI = '" & tuki.ToString("yyyy-MM-dd") & "'")
    End Function

    ''' <summary>別ウィンドウ（同じクッキー）で TPRINT を開き、PDF のテキストを返す。</summary>
    Private Shared Function PrintText(ByVal web As WebSession, ByVal target As String) As String
        Dim win As New WebSession
        For Each kv In web.Cookies : win.Cookies(kv.Key) = kv.Value : Next
        win.GetPage("/BRINOVAN/" & target)
        Dim action As Match = Regex.Match(win.Html, "\.action = ""([^""]*)""")
        Assert.True(action.Success, win.Html)
        win.Html = Regex.Replace(win.Html, "(<form[^>]*action="")[^""]*", "${1}" & action.Groups(1).Value)
        win.PostBack("")
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Return PdfText(win.Body)
    End Function

    Private Shared Function PdfText(ByVal pdf As Byte()) As String
        Dim psi As New ProcessStartInfo("pdftotext", "- -") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Encoding.UTF8}
        Using p As Process = Process.Start(psi)
            p.StandardInput.BaseStream.Write(pdf, 0, pdf.Length)
            p.StandardInput.Close()
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>処理区分のラジオボタン（GroupName 処理）を選ぶ（AutoPostBack）。</summary>
    Private Shared Function SelectMode(ByVal web As WebSession, ByVal mode As String) As String
        Return web.PostBack("", New Dictionary(Of String, String) From {{"処理", mode}, {"__EVENTTARGET", mode}})
    End Function

    '---------------------------------------------------------------------------------------------
    ' TFDMENU：ファイルの送信（multipart/form-data、ブラウザの FileUpload と同じ）
    '---------------------------------------------------------------------------------------------

    ''' <summary>テストの dll の場所（xunit は影のコピーから動かすので CodeBase）：bin/Debug/net48。</summary>
    Private Shared ReadOnly BinDir As String = IO.Path.GetDirectoryName(New Uri(GetType(UnionDataTest).Assembly.CodeBase).LocalPath)
    Private Shared ReadOnly SampleFile As String = IO.Path.Combine(BinDir, "..", "..", "..", "data", "TFPD_sample.csv")
    ''' <summary>WorkPath（scripts/start.sh：どの実行でも リポジトリの run/work）。</summary>
    Private Shared ReadOnly WorkDir As String = IO.Path.Combine(BinDir, "..", "..", "..", "..", "..", "run", "work")

    ''' <summary>直前のページのフォームを、項目値・ボタン・1つのファイルと共に multipart で送る。</summary>
    Private Shared Function PostFile(ByVal web As WebSession, ByVal button As String, ByVal values As Dictionary(Of String, String),
                                     ByVal fileField As String, ByVal fileName As String, ByVal content As Byte()) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(web.Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name As Match = Regex.Match(m.Value, "\sname=""([^""]*)""")
            If Not name.Success Then Continue For
            Dim type As String = Regex.Match(m.Value, "\stype=""([^""]*)""").Groups(1).Value.ToLower
            If type = "submit" OrElse type = "button" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked") Then Continue For
            fields(name.Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(m.Value, "\svalue=""([^""]*)""").Groups(1).Value)
        Next
        For Each kv In values : fields(kv.Key) = kv.Value : Next
        fields(button) = button
        Dim boundary As String = "----union" & Guid.NewGuid().ToString("N")
        Dim body As New IO.MemoryStream
        Dim put = Sub(s As String)
                      Dim b As Byte() = Encoding.UTF8.GetBytes(s)
                      body.Write(b, 0, b.Length)
                  End Sub
        For Each kv In fields
            put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
        Next
        put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf &
            "Content-Type: text/csv" & vbCrLf & vbCrLf)
        body.Write(content, 0, content.Length)
        put(vbCrLf & "--" & boundary & "--" & vbCrLf)

        Dim form As Match = Regex.Match(web.Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Dim target As New Uri(New Uri(web.Url), WebUtility.HtmlDecode(form.Groups(1).Value))
        Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        req.Method = "POST"
        req.ContentType = "multipart/form-data; boundary=" & boundary
        req.Headers("Cookie") = String.Join("; ", web.Cookies.Select(Function(kv) kv.Key & "=" & kv.Value))
        req.AllowAutoRedirect = False
        Dim data As Byte() = body.ToArray()
        Using s = req.GetRequestStream() : s.Write(data, 0, data.Length) : End Using
        Using res As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
            web.Status = CInt(res.StatusCode)
            Using r As New IO.StreamReader(res.GetResponseStream(), Encoding.UTF8)
                web.Html = r.ReadToEnd()
            End Using
        End Using
        web.Url = target.AbsoluteUri
        Return web.Html
    End Function

    ''' <summary>TG00画 の データ入出力 から TFDMENU を開く。</summary>
    Private Shared Function OpenTFDMENU() As WebSession
        Dim web As WebSession = OpenTG00()
        web.PostBack("データ入出力")
        Arrive(web, "TFDMENU.aspx")
        Return web
    End Function

    ''' <summary>処理年月と、その年月の名前（TG + 県 + 保険者 + 年月 + .CSV）で見本ファイルを送って 実行 を押す。</summary>
    Private Shared Function Upload(ByVal web As WebSession, ByVal tuki As Date, Optional ByVal fileName As String = Nothing) As String
        If fileName Is Nothing Then fileName = "TG05003" & tuki.ToString("yyyyMM") & ".CSV"
        Return PostFile(web, "実行", New Dictionary(Of String, String) From {{"処理対象年月", tuki.ToString("yyyy/MM")}},
                        "FileUp市", fileName, IO.File.ReadAllBytes(SampleFile))
    End Function

    ''' <summary>
    ''' 確認の「はい」（Button2）と、その後ブラウザが続けて押す Button3（処理 の段階：入力済確認 → 入力市町村）。
    ''' 読込済みなら上書きの確認で止まる。
    ''' </summary>
    Private Shared Function Confirm(ByVal web As WebSession) As String
        web.PostBack("Button2")
        web.PostBack("Button3")
        If InputValue(web.Html, "処理") = "入力市町村" Then web.PostBack("Button3")
        Return web.Html
    End Function

    ''' <summary>見本ファイルをその年月で読み込む（読込済みでも上書きする）。</summary>
    Private Shared Sub Import(ByVal web As WebSession, ByVal tuki As Date)
        Upload(web, tuki)
        Confirm(web)
        If InputValue(web.Html, "確認番号") = "3" AndAlso web.Html.Contains("再度、読み込んでもよろしいですか") Then Confirm(web)
        Assert.Equal("「連合会」データ入力処理が完了しました。", InputValue(web.Html, "MSG_STR"))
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

        Dim html As String = web.PostBack("前期")
        Arrive(web, "TGFD画.aspx")
        Dim row As DataTable = Tfpd(ThisMonth, 5)
        Assert.Equal(1, row.Rows.Count)
        Assert.Equal(New Date(If(ThisMonth.Month > 5, ThisMonth.Year, ThisMonth.Year - 1), 1, 1), CDate(row.Rows(0)("NENDO")))
        Assert.Contains("横手市", web.Html)
        ' 地単有無表（DIV 0）の前期（FLG0105）が立つ
        web.GetPage("/BRINOVAN/TG00画.aspx")
        Assert.Equal(1, CInt(Query("SELECT FLG0105 FROM 地単有無表 WHERE TCD = 5 AND HCD = 3 AND DIV = 0 AND TUKI = '" & ThisMonth.ToString("yyyy-MM-dd") & "'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub 年と月を選び直すと一般の作成はその月の行を作る()
        Dim tuki As Date = ThisMonth.AddMonths(-6)
        Dim web As WebSession = OpenTG00()
        Dim year As Match = Regex.Match(web.Html, "<option[^>]*value=""(" & tuki.Year & "/01/01[^""]*)""")
        Assert.True(year.Success)
        web.PostBack("", New Dictionary(Of String, String) From {{"NenGetsuY", WebUtility.HtmlDecode(year.Groups(1).Value)}, {"NenGetsuM", CStr(tuki.Month)}, {"__EVENTTARGET", "NenGetsuM"}})
        Assert.Matches("id=""有無01""[^>]*>無<", web.Html)
        web.PostBack("一般")
        Arrive(web, "TGFD画.aspx")
        Dim row As DataTable = Tfpd(tuki, 1)
        Assert.Equal(1, row.Rows.Count)
        Assert.Equal(New Date(If(tuki.Month > 5, tuki.Year, tuki.Year - 1), 1, 1), CDate(row.Rows(0)("NENDO")))
    End Sub

    <Fact>
    Public Sub ヘルプとデータ入出力と終了はそれぞれの行き先を開く()
        Dim web As WebSession = OpenTG00()
        Dim html As String = web.PostBack("ヘルプ")
        Assert.Contains("PDF/HELP_PELNENIA06.pdf", Opened(html))
        Dim help As New WebSession
        help.GetPage("/BRINOVAN/PDF/HELP_PELNENIA06.pdf")
        Assert.Equal(200, help.Status)
        Assert.Equal("%PDF", Encoding.ASCII.GetString(help.Body, 0, 4))

        web.PostBack("データ入出力")
        Arrive(web, "TFDMENU.aspx")
        Assert.Contains("横手市", web.Html)
        web.PostBack("終了")
        Arrive(web, "TG00画.aspx")
        web.PostBack("終了")
        Arrive(web, "TMENU.aspx")
    End Sub

    <Fact>
    Public Sub 印刷処理の一般はTPRINTのP_TRで一般分の電算リストをPDFにしTGFD印も同じ数字を示す()
        Dim web As WebSession = OpenTG00()
        SelectMode(web, "処理2")
        ' 印刷処理では入力の無い区分のボタンは押せない
        Assert.Matches("name=""未就""[^>]*disabled", web.Html)
        Dim html As String = web.PostBack("一般")
        Assert.Contains("TPRINT.aspx?P=TR", Opened(html))
        Assert.Contains("777000", PrintText(web, "TPRINT.aspx?P=TR"))

        Dim win As New WebSession
        For Each kv In web.Cookies : win.Cookies(kv.Key) = kv.Value : Next
        win.GetPage("/BRINOVAN/TGFD印.aspx")
        Assert.Equal("application/pdf", win.ContentType.ToLower)
        Assert.Contains("777000", PdfText(win.Body))
    End Sub

    <Fact>
    Public Sub 印刷処理で区分を選ぶと一括処理が選択処理になり印のない一括処理は全区分を印刷する()
        Dim web As WebSession = OpenTG00()
        SelectMode(web, "処理2")
        Assert.Matches("name=""一括処理"" value=""一括処理""", web.Html)
        Assert.Contains("一括印刷処理を行いますか", web.Html)
        web.PostBack("", New Dictionary(Of String, String) From {{"SelectCheckBox1", "on"}, {"__EVENTTARGET", "SelectCheckBox1"}})
        Assert.Matches("name=""一括処理"" value=""選択処理""", web.Html)

        web.PostBack("", New Dictionary(Of String, String) From {{"SelectCheckBox1", Nothing}, {"__EVENTTARGET", "SelectCheckBox1"}})
        Dim html As String = web.PostBack("一括処理")
        Assert.Contains("TPRINT.aspx?P=TR", Opened(html))
        Assert.Contains("777000", PrintText(web, "TPRINT.aspx?P=TR"))
    End Sub

    '---------------------------------------------------------------------------------------------
    ' TGFD画
    '---------------------------------------------------------------------------------------------

    <Fact>
    Public Sub TGFD画の登録は全角の数字も半角にして保存し合計を計算し戻るでTG00画へ帰る()
        Dim web As WebSession = OpenTG00()
        web.PostBack("一70")
        Arrive(web, "TGFD画.aspx")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Item11Input", "１２"}, {"Item21Input", "3"}, {"Item13Input", "1234567"}})
        Assert.Contains("入力したデータを登録しました。", Alerts(html))
        Assert.Equal("1,234,567", InputValue(html, "Item13Input"))
        Dim row As DataRow = Tfpd(ThisMonth, 2).Rows(0)
        Assert.Equal(12D, CDec(row("T11")))
        Assert.Equal(15D, CDec(row("T51")))
        Assert.Equal(1234567D, CDec(row("T13")))
        Assert.NotEqual("", CStr(row("UPDCHK")))

        web.PostBack("戻るボタン")
        Arrive(web, "TG00画.aspx")
        Assert.Equal(1, Tfpd(ThisMonth, 2).Rows.Count)
        Assert.Matches("id=""有無02""[^>]*>有<", web.Html)
    End Sub

    <Fact>
    Public Sub TGFD画は数字でない値を拒み0に戻して保存しない()
        Dim web As WebSession = OpenTG00()
        web.PostBack("現70")
        Arrive(web, "TGFD画.aspx")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Item11Input", "9"}, {"Item12Input", "abc"}})
        Assert.Contains("データチェック\n入力内容を確認して下さい。", Alerts(html))
        Assert.Equal("0", InputValue(html, "Item12Input"))
        Dim row As DataRow = Tfpd(ThisMonth, 3).Rows(0)
        Assert.Equal(0D, CDec(row("T11")))
        Assert.Equal("", CStr(row("UPDCHK")))
    End Sub

    <Fact>
    Public Sub TGFD画は開いた後に他で登録された行を上書きしない()
        Dim web As WebSession = OpenTG00()
        web.PostBack("前期")
        Arrive(web, "TGFD画.aspx")
        Exec("UPDATE TFPDDATA SET UPDCHK = 'other' WHERE TCD = 5 AND HCD = 3 AND DIV = 5 AND TUKI = '" & ThisMonth.ToString("yyyy-MM-dd") & "'")
        Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Item11Input", "8"}})
        Assert.Contains("他のユーザが処理しました。メニューに戻ってください。", Alerts(html))
        Dim row As DataRow = Tfpd(ThisMonth, 5).Rows(0)
        Assert.Equal(0D, CDec(row("T11")))
        Assert.Equal("other", CStr(row("UPDCHK")))
    End Sub

    <Fact>
    Public Sub TGFD画を登録せずに戻ると作った行を消す()
        Dim web As WebSession = OpenTG00()
        web.PostBack("未就")
        Arrive(web, "TGFD画.aspx")
        Assert.Equal(1, Tfpd(ThisMonth, 4).Rows.Count)
        web.PostBack("戻るボタン")
        Arrive(web, "TG00画.aspx")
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
        Assert.Equal("「連合会」データ入力処理が完了しました。", InputValue(web.Html, "MSG_STR"))
        Dim row As DataRow = Tfpd(tuki, 1).Rows(0)
        ' 見本の 1～4 行目が T1x～T4x、T5x はその合計
        Assert.Equal(3D, CDec(row("T11")))
        Assert.Equal(1D, CDec(row("T21")))
        Assert.Equal(92000D, CDec(row("T53")))
        Assert.Equal(92000D, CDec(row("T283")))
        For div As Integer = 2 To 5
            Assert.Equal(1, Tfpd(tuki, div).Rows.Count)
        Next

        ' 二度目：読込済みなので上書きの確認を出し、はいで消してから読み直す
        Exec("UPDATE TFPDDATA SET T11 = 99 WHERE TCD = 5 AND HCD = 3 AND DIV = 1 AND TUKI = '" & tuki.ToString("yyyy-MM-dd") & "'")
        Upload(web, tuki)
        Confirm(web)
        Assert.Contains("連合会データが既に読み込まれています。", web.Html)
        Assert.Equal("3", InputValue(web.Html, "確認番号"))
        Confirm(web)
        Assert.Equal("「連合会」データ入力処理が完了しました。", InputValue(web.Html, "MSG_STR"))
        Assert.Equal(3D, CDec(Tfpd(tuki, 1).Rows(0)("T11")))
        Assert.Equal(1, Tfpd(tuki, 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub TFDMENUはファイルの無いときと年月の違う名前を拒む()
        Dim web As WebSession = OpenTFDMENU()
        web.PostBack("実行")
        Assert.Equal("入力ファイルを選択して下さい。", InputValue(web.Html, "MSG_STR"))
        Upload(web, ThisMonth.AddMonths(-3), "TG05003199901.CSV")
        Assert.Equal("指定した年月のＣＳＶファイルを選択して下さい。", InputValue(web.Html, "MSG_STR"))
        Upload(web, ThisMonth.AddMonths(-3), "TG05003.txt")
        Assert.Equal("ＣＳＶファイルを選択して下さい。", InputValue(web.Html, "MSG_STR"))
        Assert.Equal(0, Tfpd(ThisMonth.AddMonths(-3), 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub TFDMENUの確認で取り消すと送ったファイルを消し何も読み込まない()
        Dim tuki As Date = ThisMonth.AddMonths(-4)
        Dim web As WebSession = OpenTFDMENU()
        Threading.Thread.Sleep(1100) ' 送ったファイルの名前は秒単位
        Dim before As String() = IO.Directory.GetFiles(WorkDir, "DATA_05003_*")
        Upload(web, tuki)
        Dim sent As String() = IO.Directory.GetFiles(WorkDir, "DATA_05003_*").Except(before).ToArray()
        Assert.Single(sent)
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
        html = web.PostBack("次頁")
        Assert.Equal(200, web.Status)
        html = web.PostBack("前頁")
        Assert.Equal(200, web.Status)
    End Sub

    <Fact>
    Public Sub セッションが無いと連合の画面はサインイン画面へ戻す()
        For Each page As String In {"TG00画.aspx", "TGFD画.aspx", "TFDMENU.aspx", "FDDTDISP.aspx", "TGFD印.aspx"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & Uri.EscapeDataString(page))
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
