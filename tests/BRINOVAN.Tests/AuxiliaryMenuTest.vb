Imports System.IO
Imports BRINOVAN

''' <summary>
''' 補助MENU（TMENU のマスタ）：事業登録、基本設定（前年転記）、変更設定01・実績設定01 と選択画面、
''' データ入出力 CSV_ATMN（LZH の出力と入力）。
''' 書き換えた行は各テストの終わりに元へ戻す（db/seed.sql・db/37_aux.sql の値）。
''' </summary>
Public Class AuxiliaryMenuTest

    ''' <summary>
    ''' 年度 is January 1 of the year that held the date five months ago, formatted as the NENDO text
    ''' used in the where clauses. From January to May it is the previous calendar year, and from
    ''' June on it is the current one.
    ''' </summary>
    Private Shared ReadOnly 年度 As String = New Date(Today.AddMonths(-5).Year, 1, 1).ToString("yyyy/MM/dd")
    Private Shared ReadOnly 前年度 As String = New Date(Today.AddMonths(-5).Year - 1, 1, 1).ToString("yyyy/MM/dd")

    ''' <summary>TMENU の マスタ から 補助MENU を開く。</summary>
    Private Shared Function 補助MENU(ByVal hcd As Integer) As WebSession
        ' Each call starts a new WebSession, so the returned session holds only the state
        ' OpenFromTMENU builds for the given insurer code.
        Dim web As New WebSession
        web.OpenFromTMENU(hcd, "マスタ", "補助MENU.aspx")
        Return web
    End Function

    ''' <summary>
    ''' Each button is pressed on a freshly opened menu, because a successful PostBack leaves the
    ''' session on the target page. The help button instead answers with a script that opens the
    ''' PDF, and the test then fetches that PDF directly.
    ''' </summary>
    <Fact>
    Public Sub マスタから補助MENUが開きボタンが各画面とヘルプとTMENUへ移る()
        ' Each pair is a button name and the page the session must land on. The URL is unescaped
        ' before matching so that percent-encoded page names compare equal to the literal names.
        For Each pair In {({"変更申請コード", "変更設定01.aspx"}), ({"実績報告コード", "実績設定01.aspx"}), ({"データ入出力", "CSV_ATMN.aspx"}), ({"終了", "TMENU.aspx"})}
            Dim web As WebSession = 補助MENU(1)
            Dim html As String = web.PostBack(pair(0))
            Assert.Contains("/BRINOVAN/" & pair(1), Uri.UnescapeDataString(web.Url))
            ' Every target page, including TMENU after 終了, must show insurer 1's name.
            Assert.Contains("秋田市", html)
        Next
        Dim help As WebSession = 補助MENU(1)
        Assert.Contains("window.open('PDF/HELP_PELNENIA05.pdf'", help.PostBack("ヘルプ"))
        ' The window.open target is relative, so it is requested under /BRINOVAN/ to check that
        ' the file is served with status 200 and a PDF content type.
        help.GetPage("/BRINOVAN/PDF/HELP_PELNENIA05.pdf")
        Assert.Equal(200, help.Status)
        Assert.Contains("pdf", help.ContentType)
    End Sub

    ''' <summary>
    ''' No menu is opened here, so every listed page, the settings screens as well as the menu
    ''' itself, must redirect to the timeout sign-in URL.
    ''' </summary>
    <Fact>
    Public Sub セッションが無いと補助MENUと設定画面はサインイン画面へ戻す()
        For Each page In {"補助MENU", "事業登録", "基本設定", "変更設定01", "実績設定01", "CSV_ATMN"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & page & ".aspx")
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

    <Fact>
    Public Sub 地単事業名と被保険者数は行の無い保険者に今年度の行を作ってから開く()
        ' The delete runs before the Try. The Finally rebuilds insurer 3's names and removes its
        ' settings rows whether or not the asserts pass, because the code-selection tests expect
        ' insurer 3 to have no current-year settings row.
        WebSession.Execute("delete from 地単事業名 where TCD = 5 and HCD = 3")
        Try
            Dim web As WebSession = 補助MENU(3)
            Dim html As String = web.PostBack("地単事業名")
            Assert.Contains("/BRINOVAN/事業登録.aspx", Uri.UnescapeDataString(web.Url))
            ' 事業M の 9 行から
            Assert.Equal(9, CInt(WebSession.Scalar("select count(*) from 地単事業名 where TCD = 5 and HCD = 3")))
            ' The first input shows the name copied into row NO 1 just now.
            Assert.Equal("高齢身体障害者医療", WebSession.InputValue(html, "事業名01"))
            ' The session returns to the menu first, because 被保険者数 is a button on 補助MENU and not
            ' on 事業登録.
            web.PostBack("戻るボタン")

            html = web.PostBack("被保険者数")
            Assert.Contains("/BRINOVAN/基本設定.aspx", Uri.UnescapeDataString(web.Url))
            ' 地単事業名の 9 行から、数は 0 で
            Assert.Equal(9, CInt(WebSession.Scalar("select count(*) from 地単事業設定 where TCD = 5 and HCD = 3 and NENDO = '" & 年度 & "'")))
            ' NO 3 has the same name in the table and in the input 事業名03, so the rows are built
            ' per NO from the name rows.
            Assert.Equal("乳幼児医療", WebSession.Scalar("select 事業名 from 地単事業設定 where TCD = 5 and HCD = 3 and NO = 3 and NENDO = '" & 年度 & "'"))
            Assert.Equal("乳幼児医療", WebSession.InputValue(html, "事業名03"))
        Finally
            ' 元の行（db/seed.sql と db/37_aux.sql：事業M と同じ名前）に戻す
            WebSession.Execute("delete from 地単事業設定 where TCD = 5 and HCD = 3")
            WebSession.Execute("delete from 地単事業名 where TCD = 5 and HCD = 3")
            ' One insert…select puts back all rows of 事業M with their codes and names for insurer
            ' 3.
            WebSession.Execute("insert into 地単事業名 (TCD, HCD, NO, CD, 事業名) select 5, 3, NO, CD, 事業名 from 事業M")
        End Try
    End Sub

    <Fact>
    Public Sub 事業登録は事業名を登録し数値でないコードは断る()
        Dim web As WebSession = 補助MENU(2)
        Try
            Dim html As String = web.PostBack("地単事業名")
            Assert.Contains("/BRINOVAN/事業登録.aspx", Uri.UnescapeDataString(web.Url))
            Assert.Equal("乳幼児医療", WebSession.InputValue(html, "事業名03"))

            ' The code is posted in full-width digits and stored as the integer 12, so the screen
            ' accepts full-width numerals as numeric.
            html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"BusinessCode03", "１２"}, {"事業名03", "子ども医療"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("子ども医療", WebSession.Scalar("select 事業名 from 地単事業名 where TCD = 5 and HCD = 2 and NO = 3"))
            Assert.Equal(12, CInt(WebSession.Scalar("select CD from 地単事業名 where TCD = 5 and HCD = 2 and NO = 3")))

            ' A non-numeric code refuses the whole registration: the alert asks for the input to
            ' be checked, and the NO 4 name keeps its seeded value instead of the typed one.
            html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"BusinessCode04", "ab"}, {"事業名04", "書かれない"}})
            Assert.Contains("入力内容を確認して下さい。", WebSession.Alerts(html))
            Assert.Equal("母子家庭等医療", WebSession.Scalar("select 事業名 from 地単事業名 where TCD = 5 and HCD = 2 and NO = 4"))

            web.PostBack("戻るボタン")
            Assert.Contains("/BRINOVAN/補助MENU.aspx", Uri.UnescapeDataString(web.Url))
        Finally
            ' Only NO 3 was changed, so only its code and name are restored.
            WebSession.Execute("update 地単事業名 set CD = 3, 事業名 = '乳幼児医療' where TCD = 5 and HCD = 2 and NO = 3")
        End Try
    End Sub

    <Fact>
    Public Sub 事業登録は九行揃わない保険者でも事業名を登録する()
        ' CSV の取り込み（AMST040IN）は CSV にある NO の行しか作らない
        WebSession.Execute("delete from 地単事業名 where TCD = 5 and HCD = 2 and NO = 9")
        Try
            Dim web As WebSession = 補助MENU(2)
            web.PostBack("地単事業名")
            ' Only 事業名03 is posted, and the other fields keep what the page rendered. The save
            ' must still succeed while insurer 2 has no NO 9 row.
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"事業名03", "子ども医療"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("子ども医療", WebSession.Scalar("select 事業名 from 地単事業名 where TCD = 5 and HCD = 2 and NO = 3"))
        Finally
            WebSession.Execute("update 地単事業名 set 事業名 = '乳幼児医療' where TCD = 5 and HCD = 2 and NO = 3")
            ' Puts the deleted NO 9 row back, so insurer 2 has nine rows again for the other
            ' tests.
            WebSession.Execute("insert into 地単事業名 (TCD, HCD, NO, CD, 事業名) values (5, 2, 9, 0, '')")
        End Try
    End Sub

    <Fact>
    Public Sub 基本設定は被保険者数を登録して給付割合を算出し数値でない数は断る()
        Dim web As WebSession = 補助MENU(2)
        Try
            Dim html As String = web.PostBack("被保険者数")
            Assert.Contains("/BRINOVAN/基本設定.aspx", Uri.UnescapeDataString(web.Url))

            ' Counts are posted with thousands separators, and the stored values 50000 and 1500
            ' show that the commas are stripped. The field 地単被保険者数101 lands in column 地単被保険者数01 of
            ' the NO 1 row.
            html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
                {"一般被保険者数", "50,000"}, {"地単被保険者数101", "1,500"}, {"現物償還区分01", "1"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal(50000, CInt(WebSession.Scalar("select 一般被保険者数 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 1 and NENDO = '" & 年度 & "'")))
            Assert.Equal(1500, CInt(WebSession.Scalar("select 地単被保険者数01 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 1 and NENDO = '" & 年度 & "'")))
            ' 1,500 / 50,000 × 100
            Assert.Equal(3D, CDec(WebSession.Scalar("select 地単給付割合 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 1 and NENDO = '" & 年度 & "'")))
            ' The recomputed ratio is shown on the page with three decimals, 3 becoming 3.000.
            Assert.Equal("3.000", WebSession.InputValue(html, "地単給付割合"))

            ' A non-numeric general count refuses the save, so the earlier 50000 stays in the
            ' table.
            html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"一般被保険者数", "abc"}})
            Assert.Contains("入力内容を確認して下さい。", WebSession.Alerts(html))
            Assert.Equal(50000, CInt(WebSession.Scalar("select 一般被保険者数 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 1 and NENDO = '" & 年度 & "'")))

            web.PostBack("戻るボタン")
            Assert.Contains("/BRINOVAN/補助MENU.aspx", Uri.UnescapeDataString(web.Url))
        Finally
            ' Zeroes every column this test can write, for all of insurer 2's current-year rows,
            ' so later tests start from zero counts.
            WebSession.Execute("update 地単事業設定 set 一般被保険者数 = 0, 地単被保険者数01 = 0, 地単給付割合 = 0, 現物償還区分 = 0, 該当１号２号区分 = 0 where TCD = 5 and HCD = 2 and NENDO = '" & 年度 & "'")
        End Try
    End Sub

    <Fact>
    Public Sub 前年転記は前年度の設定を今年度へ写し前年度が無ければ断る()
        Dim web As WebSession = 補助MENU(2)
        Try
            web.PostBack("被保険者数")
            Dim html As String = web.PostBack("前年転記")
            ' An empty alert string means the previous-year rows were found. The page then shows
            ' the copied counts with separators.
            Assert.Equal("", WebSession.Alerts(html))
            Assert.Equal("48,000", WebSession.InputValue(html, "一般被保険者数"))
            Assert.Equal("930", WebSession.InputValue(html, "地単被保険者数101"))
            ' The copied values are read back from the table: the general count 48000 on NO 9, 410
            ' in column 01 of NO 2, and the 変更申請 major code 01 of NO 1.
            Assert.Equal(48000, CInt(WebSession.Scalar("select 一般被保険者数 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 9 and NENDO = '" & 年度 & "'")))
            Assert.Equal(410, CInt(WebSession.Scalar("select 地単被保険者数01 from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 2 and NENDO = '" & 年度 & "'")))
            Assert.Equal("01", WebSession.Scalar("select 変更申請_大CD from 地単事業設定 where TCD = 5 and HCD = 2 and NO = 1 and NENDO = '" & 年度 & "'"))
        Finally
            ' Besides the counts, the copy also overwrites codes and ratios, so all of them are
            ' reset here.
            WebSession.Execute("update 地単事業設定 set 一般被保険者数 = 0, 地単被保険者数01 = 0, 地単被保険者数02 = 0, 地単給付割合 = 0, 変更申請_大CD = '', 変更申請_中CD = '', 実績報告_大CD = '', 実績報告_中CD = '', 該当１号２号区分 = 0, 給付割合01 = 0 where TCD = 5 and HCD = 2 and NENDO = '" & 年度 & "'")
        End Try

        ' This runs after the Finally, so insurer 2 is already restored. Insurer 1 has no
        ' previous-year settings, so the copy is refused with the not-created alert.
        Dim none As WebSession = 補助MENU(1)
        none.PostBack("被保険者数")
        Assert.Contains("前年度の「被保険者数等設定」が作成されておりません。", WebSession.Alerts(none.PostBack("前年転記")))
    End Sub

    ''' <summary>
    ''' Where clause for insurer 1's NO 4 row of the current 年度. It begins with a space so it can be
    ''' appended directly after a table name.
    ''' </summary>
    Private Shared ReadOnly 行4 As String = " where TCD = 5 and HCD = 1 and NO = 4 and NENDO = '" & 年度 & "'"

    ''' <summary>保険者 001 の今年度の行 4 のコード（column_大CD, column_中CD）を置き、終わったら元へ戻す。</summary>
    Private Shared Sub 行4で(ByVal column As String, ByVal 大CD As String, ByVal 中CD As String, ByVal body As Action)
        ' The major, middle and first minor codes are read before any change, so the Finally can
        ' put all three back. Only the first two are set here.
        Dim 元大 As String = CStr(WebSession.Scalar("select " & column & "_大CD from 地単事業設定" & 行4))
        Dim 元中 As String = CStr(WebSession.Scalar("select " & column & "_中CD from 地単事業設定" & 行4))
        Dim 元小 As String = CStr(WebSession.Scalar("select " & column & "_小CD01 from 地単事業設定" & 行4))
        Try
            ' Forcing only the major and middle codes makes the screen open with known values
            ' while the minor codes keep their seeded values.
            WebSession.Execute("update 地単事業設定 set " & column & "_大CD = '" & 大CD & "', " & column & "_中CD = '" & 中CD & "'" & 行4)
            body()
        Finally
            ' The restore runs even when body throws, so a failed assert does not leave row 4
            ' changed for the next test.
            WebSession.Execute("update 地単事業設定 set " & column & "_大CD = '" & 元大 & "', " & column & "_中CD = '" & 元中 & "', " & column & "_小CD01 = '" & 元小 & "'" & 行4)
        End Try
    End Sub

    ''' <summary>変更設定01（区分 1・変更申請_）と実績設定01（区分 2・実績報告_）：コード設定で選択画面から大区分、続けて中区分を選び、登録する。</summary>
    Private Shared Sub コードを選んで登録する(ByVal button As String, ByVal page As String, ByVal column As String)
        行4で(column, "01", "02",
            Sub()
                Dim web As WebSession = 補助MENU(1)
                Dim html As String = web.PostBack(button)
                Assert.Contains("/BRINOVAN/" & page, Uri.UnescapeDataString(web.Url))
                ' With codes 01 and 02 forced on row 4, the screen shows those codes together with
                ' their looked-up major and middle names.
                Assert.Equal("01", WebSession.InputValue(html, "大CD04"))
                Assert.Equal("療養の給付等", WebSession.InputValue(html, "大区分名04"))
                Assert.Equal("老人医療", WebSession.InputValue(html, "中区分名04"))

                web.PostBack("コード設定04")
                ' Entry 1 is the second line of the major-code list. ChooseOnSelectionScreen
                ' returns the list text, and the refreshed form is then read from web.Html.
                Dim list As String = web.ChooseOnSelectionScreen(1)
                Assert.Contains("療養の給付等", list)
                Assert.Contains("高額療養費", list)
                ' After the choice, row 4 on the form carries major code 02 and its name.
                Assert.Equal("02", WebSession.InputValue(web.Html, "大CD04"))
                Assert.Equal("高額療養費", WebSession.InputValue(web.Html, "大区分名04"))

                ' 大区分を選ぶと、その大区分の中区分の選択画面が続いて開く
                list = web.ChooseOnSelectionScreen(0)
                Assert.Contains("高額療養", list)
                Assert.Equal("01", WebSession.InputValue(web.Html, "中CD04"))
                Assert.Equal("高額療養", WebSession.InputValue(web.Html, "中区分名04"))

                ' Saving writes both chosen codes into the prefix columns of row 4, as the two
                ' selects below confirm.
                html = web.PostBack("登録ボタン")
                Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
                Assert.Equal("02", WebSession.Scalar("select " & column & "_大CD from 地単事業設定" & 行4))
                Assert.Equal("01", WebSession.Scalar("select " & column & "_中CD from 地単事業設定" & 行4))

                web.PostBack("戻るボタン")
                Assert.Contains("/BRINOVAN/補助MENU.aspx", Uri.UnescapeDataString(web.Url))
            End Sub)

        ' 今年度の設定行が無い保険者では、登録は更新する行が無いと断る
        Dim none As WebSession = 補助MENU(3)
        ' Insurer 3 has no current-year settings row, so the save finds nothing to update and
        ' shows the other-user message.
        none.PostBack(button)
        Assert.Contains("他のユーザが処理しました。メニューに戻ってください。", WebSession.Alerts(none.PostBack("登録ボタン")))
    End Sub

    ''' <summary>
    ''' Same flow as the 実績設定01 test, with the 変更申請 button, page and column prefix.
    ''' </summary>
    <Fact>
    Public Sub 変更設定01は選択画面で選んだコードを登録し行が無ければ断る()
        コードを選んで登録する("変更申請コード", "変更設定01.aspx", "変更申請")
    End Sub

    <Fact>
    Public Sub 実績設定01は選択画面で選んだコードを登録し行が無ければ断る()
        コードを選んで登録する("実績報告コード", "実績設定01.aspx", "実績報告")
    End Sub

    <Fact>
    Public Sub 設定画面は大区分を選んだあと中区分を選ばずに登録すると中区分を元のまま残す()
        ' The button name is the prefix followed by コード, so one loop covers both settings screens.
        For Each column In {"変更申請", "実績報告"}
            行4で(column, "01", "01",
                Sub()
                    Dim web As WebSession = 補助MENU(1)
                    web.PostBack(column & "コード")
                    web.PostBack("コード設定04")
                    web.ChooseOnSelectionScreen(1)
                    ' Only the major code has changed at this point. The middle-code list that
                    ' opens next is left without a choice.
                    Assert.Equal("02", WebSession.InputValue(web.Html, "大CD04"))
                    ' 続いて開く中区分の選択画面では選ばずに、登録する
                    Dim html As String = web.PostBack("登録ボタン")
                    Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
                    ' Saving without a middle choice keeps 01 on the page and in the table, so a
                    ' new major code does not clear the stored middle code.
                    Assert.Equal("01", WebSession.InputValue(html, "中CD04"))
                    Assert.Equal("01", WebSession.Scalar("select " & column & "_中CD from 地単事業設定" & 行4))
                End Sub)
        Next
    End Sub

    <Fact>
    Public Sub 選択画面の調整率は大中区分の一般分の小区分を示し選ぶと小区分と調整率を返す()
        行4で("変更申請", "01", "01",
            Sub()
                Dim web As WebSession = 補助MENU(1)
                web.PostBack("変更申請コード")
                web.PostBack("調整率設定41")
                ' 大CD 01・中CD 01 の小CD 01-10（db/37_aux.sql）、調整率の順
                Dim list As String = web.ChooseOnSelectionScreen(0)
                ' The list shows rates for the minor codes under major 01 and middle 01. 0.9910
                ' must be absent, which shows the list is limited to that code pair.
                Assert.Contains("0.9720", list)
                Assert.Contains("0.9860", list)
                Assert.DoesNotContain("0.9910", list)
                ' Choosing entry 0 fills 小CD104 with 02 and 調整率104 with 0.9720. Trim drops any
                ' spaces around the displayed rate.
                Assert.Equal("02", WebSession.InputValue(web.Html, "小CD104"))
                Assert.Equal("0.9720", WebSession.InputValue(web.Html, "調整率104").Trim())
            End Sub)
    End Sub

    <Fact>
    Public Sub 実績設定01の70歳現役は選択画面で選んだ小区分と調整率を登録する()
        行4で("実績報告", "01", "01",
            Sub()
                ' 行4で restores only the _小CD01 column, so this test clears 実績報告_小CD03 itself in
                ' its own Finally.
                Try
                    Dim web As WebSession = 補助MENU(1)
                    web.PostBack("実績報告コード")
                    ' 区分 2・大CD 01・中CD 01 の小CD 23-29（db/37_aux.sql）
                    Assert.Contains("0.9950", web.ChooseOnSelectionScreen(0, "調整率設定43"))
                    Assert.Equal("23", WebSession.InputValue(web.Html, "小CD304"))
                    Assert.Equal("0.9950", WebSession.InputValue(web.Html, "調整率304").Trim())
                    Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(web.PostBack("登録ボタン")))
                    ' The form field 小CD304 is saved into column 実績報告_小CD03.
                    Assert.Equal("23", WebSession.Scalar("select 実績報告_小CD03 from 地単事業設定" & 行4))
                Finally
                    WebSession.Execute("update 地単事業設定 set 実績報告_小CD03 = ''" & 行4)
                End Try
            End Sub)
    End Sub

    ' ---- CSV_ATMN ----

    Private Shared Function CSV_ATMN(ByVal hcd As Integer) As WebSession
        Dim web As WebSession = 補助MENU(hcd)
        web.PostBack("データ入出力")
        ' The screen opens in output mode, and the input tests later switch it with the 入出 radio.
        Assert.Contains("地単データの出力処理を行います。", web.Html)
        Return web
    End Function

    ''' <summary>確認（Button2）を、処理（hidden）が決まるまで押す。</summary>
    Private Shared Sub 確認する(ByVal web As WebSession, ByVal 処理 As String)
        ' Presses Button2 at most four times. Each press can move the hidden 処理 field forward, and
        ' the final assert reports the actual value if the wanted step never appears.
        For i As Integer = 1 To 4
            ' The check comes before the press, so nothing is pressed when the screen is already
            ' at the wanted step.
            If WebSession.InputValue(web.Html, "処理") = 処理 Then Return
            web.PostBack("Button2")
        Next
        Assert.Equal(処理, WebSession.InputValue(web.Html, "処理"))
    End Sub

    ''' <summary>出力：事業年報保険者 → 確認 → 実行（Button3）→ ダウンロード（Button3）。LZH の中身を返す。</summary>
    Private Shared Function 出力する(ByVal web As WebSession) As Byte()
        web.PostBack("事業年報保険者")
        Assert.Contains("出力してもよろしいですか", web.Html)
        確認する(web, "出力市町村")
        ' The first Button3 runs the export, leaves no message and sets 処理 to ダウンロード. The second
        ' Button3 then returns the archive as an octet-stream body.
        web.PostBack("Button3")
        Assert.Equal("", WebSession.InputValue(web.Html, "MSG_STR"))
        Assert.Equal("ダウンロード", WebSession.InputValue(web.Html, "処理"))
        web.PostBack("Button3")
        Assert.Equal("application/octet-stream", web.ContentType)
        Return web.Body
    End Function

    ''' <summary>LZH を展開して各ファイルの中身（Shift_JIS）を返す。</summary>
    Private Shared Function 展開(ByVal lzh As Byte()) As Dictionary(Of String, String)
        ' A unique temp folder per call keeps repeated extractions apart, and the Finally deletes
        ' it together with everything extracted.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "auxtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllBytes(Path.Combine(dir, "titan_data.lzh"), lzh)
            ' jlha must be on the path and runs in the temp folder, so the files it extracts land
            ' there. Its output streams are read to the end before waiting for it to exit.
            Dim psi As New ProcessStartInfo("jlha", "ef titan_data.lzh") With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Using p As Process = Process.Start(psi)
                p.StandardOutput.ReadToEnd()
                p.StandardError.ReadToEnd()
                p.WaitForExit()
            End Using
            Dim sjis As Encoding = Encoding.GetEncoding("shift_jis")
            ' Only *.CSV files are collected. They are keyed by bare file name and decoded as
            ' Shift_JIS.
            Return Directory.GetFiles(dir, "*.CSV").ToDictionary(Function(f) Path.GetFileName(f), Function(f) File.ReadAllText(f, sjis))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Function

    ''' <summary>入力：入出2 を選び、ファイルを付けて事業年報保険者を送る（ファイル付きのフォームは multipart/form-data）。</summary>
    Private Shared Sub 入力ファイルを送る(ByVal web As WebSession, ByVal fileName As String, ByVal data As Byte())
        ' Choosing 入出2 switches the screen to input mode by postback. The file is then sent in
        ' field FileUp市 together with the 事業年報保険者 button.
        web.SelectRadio("入出", "入出2")
        Assert.Contains("地単データの入力処理を行います。", web.Html)
        web.PostFile("事業年報保険者", Nothing, "FileUp市", fileName, "application/octet-stream", data)
    End Sub

    <Fact>
    Public Sub CSV_ATMNの出力は登録済みの行をCSVにしてLZHで渡す()
        Dim files As Dictionary(Of String, String) = 展開(出力する(CSV_ATMN(1)))
        Assert.Contains("AKICNTL.CSV", files.Keys)
        ' AKICNTL.CSV holds 年度 as a quoted eight-digit yyyyMMdd, followed by TCD 5 and the
        ' zero-padded insurer code.
        Assert.Contains("""" & 年度.Replace("/", "") & """,5,001", files("AKICNTL.CSV"))
        Assert.Contains("5,001,01,1,""高齢身体障害者医療""", files("AMST040.CSV"))
        Assert.Contains("""高齢身体障害者医療"",52000,1200", files("AMST030.CSV"))
    End Sub

    <Fact>
    Public Sub CSV_ATMNの入力は出力したLZHを読み込んで行を戻す()
        ' The export is taken before the rows are changed. Reading it back must therefore restore
        ' the seeded NO 7 name and the general count 52000.
        Dim lzh As Byte() = 出力する(CSV_ATMN(1))
        Try
            WebSession.Execute("update 地単事業名 set 事業名 = '書換え' where TCD = 5 and HCD = 1 and NO = 7")
            WebSession.Execute("update 地単事業設定 set 一般被保険者数 = 1 where TCD = 5 and HCD = 1 and NO = 1 and NENDO = '" & 年度 & "'")
            Dim web As WebSession = CSV_ATMN(1)
            入力ファイルを送る(web, "titan_data.lzh", lzh)
            ' No message after the upload means the file was accepted and the screen stays in
            ' input mode.
            Assert.Equal("", WebSession.InputValue(web.Html, "MSG_STR"))
            Assert.Contains("地単データの入力処理を行います。", web.Html)
            確認する(web, "読込処理")
            web.PostBack("Button3")
            Assert.Equal("「地単事業」データ入力処理が完了しました。", WebSession.InputValue(web.Html, "MSG_STR"))
            Assert.Equal("その他", WebSession.Scalar("select 事業名 from 地単事業名 where TCD = 5 and HCD = 1 and NO = 7"))
            Assert.Equal(52000, CInt(WebSession.Scalar("select 一般被保険者数 from 地単事業設定 where TCD = 5 and HCD = 1 and NO = 1 and NENDO = '" & 年度 & "'")))
        Finally
            ' Restores the same values the import should have written, in case the import failed
            ' midway.
            WebSession.Execute("update 地単事業名 set 事業名 = 'その他' where TCD = 5 and HCD = 1 and NO = 7")
            WebSession.Execute("update 地単事業設定 set 一般被保険者数 = 52000 where TCD = 5 and HCD = 1 and NO = 1 and NENDO = '" & 年度 & "'")
        End Try
    End Sub

    <Fact>
    Public Sub CSV_ATMNの入力は総数の空いた地単有無表の行をフラグと同じく0で読み込む()
        Dim lzh As Byte() = 出力する(CSV_ATMN(1))
        ' AMST010.CSV を総数1-3 の空いた行に差し替える
        Dim dir As String = Path.Combine(Path.GetTempPath(), "auxtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllBytes(Path.Combine(dir, "titan_data.lzh"), lzh)
            ' The replacement line leaves the last three fields empty and fills 90 fields with 1.
            ' The import must store the empty fields as 0.
            File.WriteAllText(Path.Combine(dir, "AMST010.CSV"), """20010101"",""        "",5,001,2" & String.Concat(Enumerable.Repeat(",1", 90)) & ",,," & vbCrLf)
            ' The archive command runs in the folder holding both files, so the new AMST010.CSV
            ' goes into titan_data.lzh in place of the exported one.
            Process.Start(New ProcessStartInfo("jlha", "a titan_data.lzh AMST010.CSV") With {.WorkingDirectory = dir, .UseShellExecute = False}).WaitForExit()
            ' The rebuilt archive is read back before the Finally deletes the folder.
            lzh = File.ReadAllBytes(Path.Combine(dir, "titan_data.lzh"))
        Finally
            Directory.Delete(dir, True)
        End Try
        Try
            Dim web As WebSession = CSV_ATMN(1)
            入力ファイルを送る(web, "titan_data.lzh", lzh)
            確認する(web, "読込処理")
            web.PostBack("Button3")
            Assert.Equal("「地単事業」データ入力処理が完了しました。", WebSession.InputValue(web.Html, "MSG_STR"))
            ' The row is found by the replacement's year, insurer 1 and a flag column of 1. Its
            ' TOTAL03, empty in the CSV, must be 0.
            Assert.Equal(0, CInt(WebSession.Scalar("select TOTAL03 from 地単有無表 where NENDO = '2001/01/01' and HCD = 1 and FLG0320 = 1")))
        Finally
            ' Removes the rows imported under the replacement's year.
            WebSession.Execute("delete from 地単有無表 where NENDO = '2001/01/01'")
        End Try
    End Sub

    <Fact>
    Public Sub CSV_ATMNの入力はLZHでないファイルと他の保険者のデータを断りButton4で送ったファイルを消す()
        Dim web As WebSession = CSV_ATMN(2)
        入力ファイルを送る(web, "titan_data.csv", {1, 2, 3})
        ' This file is refused at upload, before any confirm step. Because non-archive content
        ' under an .lzh name passes the upload further down, the upload check goes by file name.
        Assert.Equal("入力ファイルには、圧縮ファイル（拡張子：ＬＺＨ）を指定して下さい。", WebSession.InputValue(web.Html, "MSG_STR"))

        ' 保険者 001 の出力を 002 で読み込む
        Dim lzh As Byte() = 出力する(CSV_ATMN(1))
        web = CSV_ATMN(2)
        入力ファイルを送る(web, "titan_data.lzh", lzh)
        確認する(web, "読込処理")
        web.PostBack("Button3")
        ' Insurer 1's export unpacks under insurer 2 but is refused as data of another insurer.
        Assert.Equal("対象保険者のデータではありません。", WebSession.InputValue(web.Html, "MSG_STR"))

        ' LZH でない中身は展開できない
        web = CSV_ATMN(1)
        入力ファイルを送る(web, "titan_data.lzh", Encoding.ASCII.GetBytes("not an archive"))
        確認する(web, "読込処理")
        web.PostBack("Button3")
        ' Content under an .lzh name that is not an archive passes the upload but fails when it is
        ' unpacked.
        Assert.Equal("ファイルの解凍に失敗しました。", WebSession.InputValue(web.Html, "MSG_STR"))

        ' 送ったファイルを Button4 で消すと、読込処理は読むファイルが無い
        web = CSV_ATMN(1)
        入力ファイルを送る(web, "titan_data.lzh", lzh)
        ' Button4 removes the uploaded file, so the later read step finds nothing and answers with
        ' a message containing Nothing Session.
        web.PostBack("Button4")
        確認する(web, "読込処理")
        web.PostBack("Button3")
        Assert.Contains("Nothing Session", WebSession.InputValue(web.Html, "MSG_STR"))
    End Sub

    <Fact>
    Public Sub CSV_ATMNの終了は補助MENUへ戻る()
        Dim web As WebSession = CSV_ATMN(1)
        web.PostBack("終了")
        Assert.Contains("/BRINOVAN/補助MENU.aspx", Uri.UnescapeDataString(web.Url))
    End Sub

End Class
