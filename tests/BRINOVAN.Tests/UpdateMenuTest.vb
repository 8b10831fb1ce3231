Imports BRINOVAN

''' <summary>
''' 更新MENU（TMENU の 更新 から）：変更申請の附表へ更新・実績報告の附表へ更新・変更決定へ更新 の各連鎖が
''' db/35_update.sql の元データ（保険者 001、事業 NO 4-6、調整率 変更 0.95 / 実績 0.9）から附表・様式を作ること、
''' 地単事業設定の無い年度では止まり何も消さないこと、ヘルプと終了。
''' </summary>
Public Class UpdateMenuTest

    ''' <summary>
    ''' The expression subtracts five months from today and truncates to January 1, so January to
    ''' May count toward the previous calendar year. For example, a day in March gives January 1 of
    ''' the previous year, and a day in June gives January 1 of the same year. It is spliced
    ''' unquoted into every query below, so the database computes the year itself.
    ''' </summary>
    Private Const 年度 As String = "date_trunc('year', current_date - interval '5 months')::date"

    ''' <summary>TMENU の 更新 から 更新MENU を開く。</summary>
    Private Shared Function OpenMenu(ByVal web As WebSession, ByVal hcd As Integer) As String
        ' The klparam cookie must be set before TMENU is loaded, and the 更新 button is then posted
        ' back from TMENU's own form. OpenFromTMENU also asserts that the final page is
        ' 更新MENU.aspx, so each test starts from the real menu HTML.
        Return web.OpenFromTMENU(hcd, "更新", "更新MENU.aspx")
    End Function

    <Fact>
    Public Sub 更新から開き対象年度と確認文を示す()
        Dim web As New WebSession
        Dim html As String = OpenMenu(web, 2)
        ' The page name is Japanese and reaches Url percent-encoded, so it is unescaped before the
        ' suffix check.
        Assert.EndsWith("/BRINOVAN/更新MENU.aspx", Uri.UnescapeDataString(web.Url))
        Assert.Contains("能代市", html)
        Assert.Contains("<span id=""対象年度H"">令和", html)
        ' Msg_Set：保険者 002 はコードが無く、実績年報Ｃ表(１) の集計も翌年5月の事業月報Ｂ表も無い
        Assert.Contains("・変更申請のコード及び調整率が設定されていません。", html)
        Assert.Contains("「実績年報Ｃ表(１) 」が集計処理されていない為", html)
        Assert.Contains("年5月の「事業月報Ｂ表（前年度） 」が作成されていない為", html)
        ' 保険者 001 はコードも集計も揃っている
        html = OpenMenu(New WebSession, 1)
        ' A fresh WebSession is used so that no cookie set during insurer 002's visit is sent with
        ' insurer 001's request.
        Assert.DoesNotContain("・変更申請のコード及び調整率が設定されていません。", html)
        Assert.DoesNotContain("が集計処理されていない為", html)
        Assert.DoesNotContain("が作成されていない為", html)
        Assert.Contains("変更決定への更新を行いますか", html)
    End Sub

    <Fact>
    Public Sub 変更申請の附表へ更新は算出表Aから附表を作り調整率を掛ける()
        Dim web As New WebSession
        OpenMenu(web, 1)
        ' The button is posted as name=value, and the whole update chain runs inside this one
        ' request, so the tables can be read as soon as it returns.
        Dim html As String = web.PostBack("変更申請の附表へ更新")
        Assert.Contains("変更申請への更新が完了しました。", html)
        ' The filter uses the same year expression and the insurer number the menu was opened
        ' with, so only rows written for insurer 001 are read.
        Dim w As String = " NENDO = " & 年度 & " And TCD = 5 And HCD = 1"
        ' 事業 NO 4（大CD 14 中CD 01 小CD 01）：保険給付の費用額 420000、附表事業名の調整率 0.95
        Assert.Equal("140101", WebSession.Scalar("select H0001 from HENY09F11 where" & w & " And DIV = 1"))
        Assert.Equal(420000D, CDec(WebSession.Scalar("select H0011 from HENY09F11 where" & w & " And DIV = 1")))
        Assert.Equal(0.95D, CDec(WebSession.Scalar("select H0017 from HENY09F11 where" & w & " And DIV = 1")))
        Assert.Equal(399000D, CDec(WebSession.Scalar("select H0018 from HENY09F11 where" & w & " And DIV = 1")))   ' 420000 × 0.95
        ' 附表の合計（DIV 1-15 の H0011）：420000 + 450000 + 480000
        Assert.Equal(1350000D, CDec(WebSession.Scalar("select H1501 from HENY09F12 where" & w)))
        ' The summary table HENY091 is expected to carry the same total as the annex's H1501.
        Assert.Equal(1350000D, CDec(WebSession.Scalar("select H0021 from HENY091 where" & w)))
        ' The check uses >= 1 rather than = 1 because log rows accumulate across runs and across
        ' the other update tests.
        Assert.True(CInt(WebSession.Scalar("select count(*) from log情報 where 業務 = '地単更新' And 動作内容 = '変更申請'")) >= 1)
    End Sub

    <Fact>
    Public Sub 実績報告の附表へ更新は算出表Cから附表を作り調整率を掛ける()
        Dim web As New WebSession
        OpenMenu(web, 1)
        Dim html As String = web.PostBack("実績報告の附表へ更新")
        Assert.Contains("実績報告への更新が完了しました。", html)
        Dim w As String = " NENDO = " & 年度 & " And TCD = 5 And HCD = 1"
        Assert.Equal("240101", WebSession.Scalar("select J0001 from JISY08F121 where" & w & " And DIV = 1"))
        Assert.Equal(420000D, CDec(WebSession.Scalar("select J0011 from JISY08F121 where" & w & " And DIV = 1")))
        ' The report side uses its own adjustment rate, so the same 420000 gives 378000 here
        ' rather than the 399000 of the change application.
        Assert.Equal(378000D, CDec(WebSession.Scalar("select J0018 from JISY08F121 where" & w & " And DIV = 1")))   ' 420000 × 0.9
        Assert.Equal(1350000D, CDec(WebSession.Scalar("select J1501 from JISY08F122 where" & w)))
        ' 実更B1転：翌年5月の事業月報Ｂ表 G0B114 2500000 − 食事差額 DIV 0（無し）
        Assert.Equal(2500000D, CDec(WebSession.Scalar("select J0011 from JISNB where" & w)))
        ' 実更C1転：6月-5月の GETUC0 G0C003 700000 + 800000、J1023 = J1021 500 − G0C183 (100 + 20)
        Assert.Equal(1500000D, CDec(WebSession.Scalar("select J1012 from JISNC11 where" & w)))
        Assert.Equal(380D, CDec(WebSession.Scalar("select J1023 from JISNC11 where" & w)))
        Assert.True(CInt(WebSession.Scalar("select count(*) from log情報 where 業務 = '地単更新' And 動作内容 = '実績報告'")) >= 1)
    End Sub

    <Fact>
    Public Sub 実績報告の附表へ更新は引用符を含む事業名も附表に写す()
        Dim web As New WebSession
        ' This selects the report-side project name row (区分 2) that feeds code 240101.
        Dim 事業 As String = " NENDO = " & 年度 & " And 区分 = 2 And CD = '240101'"
        ' The doubled quote is the SQL literal escape, so the stored name holds a single
        ' apostrophe. The test then shows that the chain copies the name into J0010 unchanged.
        WebSession.Execute("update 附表事業名 set 中名称 = 'ひとり親家庭医療（''24改正）' where" & 事業)
        Try
            OpenMenu(web, 1)
            Dim html As String = web.PostBack("実績報告の附表へ更新")
            Assert.Contains("実績報告への更新が完了しました。", html)
            Assert.Equal("ひとり親家庭医療（'24改正）", WebSession.Scalar("select J0010 from JISY08F121 where NENDO = " & 年度 & " And TCD = 5 And HCD = 1 And DIV = 1"))
        Finally
            ' Finally restores the seeded name even when an assertion fails, so the other tests
            ' still see 母子家庭等医療.
            WebSession.Execute("update 附表事業名 set 中名称 = '母子家庭等医療' where" & 事業)
        End Try
    End Sub

    <Fact>
    Public Sub 変更申請の附表へ更新はアポストロフィのある事業名も附表に写す()
        Dim w As String = " NENDO = " & 年度 & " And TCD = 5 And HCD = 1"
        ' 事業 NO 4 の 70現（小CD03・給付割合04）にも小CD 01 を付け、附表事業名 140101 の名称を Mother's 医療 にする
        WebSession.Execute("update 地単事業設定 set 変更申請_小CD03 = '01', 給付割合04 = 0.8 where" & w & " And NO = 4")
        WebSession.Execute("update 附表事業名 set 中名称 = 'Mother''s 医療' where NENDO = " & 年度 & " And 区分 = 1 And CD = '140101'")
        Try
            Dim web As New WebSession
            OpenMenu(web, 1)
            Assert.Contains("変更申請への更新が完了しました。", web.PostBack("変更申請の附表へ更新"))
            Assert.Equal("Mother's 医療", WebSession.Scalar("select H0010 from HENY09F11 where" & w & " And DIV = 1"))
            Assert.Equal("Mother's 医療", WebSession.Scalar("select H0010 from HENY09F31 where" & w & " And H0001 = '140101'"))
        Finally
            ' Both changed settings are put back inside Finally, so later tests run against the
            ' seeded project 4.
            WebSession.Execute("update 地単事業設定 set 変更申請_小CD03 = '', 給付割合04 = 0 where" & w & " And NO = 4")
            WebSession.Execute("update 附表事業名 set 中名称 = '母子家庭等医療' where NENDO = " & 年度 & " And 区分 = 1 And CD = '140101'")
        End Try
    End Sub

    <Fact>
    Public Sub 変更決定へ更新は算出表Bと事業設定から様式Yを作る()
        Dim web As New WebSession
        OpenMenu(web, 1)
        Dim html As String = web.PostBack("変更決定へ更新")
        Assert.Contains("変更決定への更新が完了しました。", html)
        ' The 様式Y tables key on 年度, 都道府県番号 and 保険者番号 instead of NENDO, TCD and HCD, but with the
        ' same values.
        Dim w As String = " 年度 = " & 年度 & " And 都道府県番号 = 5 And 保険者番号 = 1 And DIV = 1"
        ' 様式Y11 の事業行 3：事業 NO 4 の名称・地単被保険者数01 (4000)・給付割合01 (0.8)・費用額 420000
        Assert.Equal("母子家庭等医療", WebSession.Scalar("select Y300 from 様式Y11 where" & w))
        Assert.Equal(4000D, CDec(WebSession.Scalar("select Y301 from 様式Y11 where" & w)))
        Assert.Equal(0.8D, CDec(WebSession.Scalar("select Y306 from 様式Y11 where" & w)))
        Assert.Equal(420000D, CDec(WebSession.Scalar("select Y307 from 様式Y11 where" & w)))
        ' count(*) comes back as a 64-bit integer, so the value is compared as Long.
        Assert.Equal(1L, CLng(WebSession.Scalar("select count(*) from 様式Y21 where" & w)))
    End Sub

    <Fact>
    Public Sub 変更決定へ更新は他の保険者に様式Yの行があっても自分の様式Yを作る()
        Dim web As New WebSession
        Dim other As String = " 年度 = " & 年度 & " And 都道府県番号 = 5 And 保険者番号 = 2 And DIV = 1"
        ' A bare row for insurer 002 is planted first. The update for insurer 001 must still
        ' complete and fill its own row.
        WebSession.Execute("insert into 様式Y11 (年度, 都道府県番号, 保険者番号, DIV) values (" & 年度 & ", 5, 2, 1)")
        Try
            OpenMenu(web, 1)
            Assert.Contains("変更決定への更新が完了しました。", web.PostBack("変更決定へ更新"))
            Assert.Equal(420000D, CDec(WebSession.Scalar("select Y307 from 様式Y11 where 年度 = " & 年度 & " And 都道府県番号 = 5 And 保険者番号 = 1 And DIV = 1")))
        Finally
            ' Only the planted row is removed; insurer 001's rows written by the update stay.
            WebSession.Execute("delete from 様式Y11 where" & other)
        End Try
    End Sub

    <Fact>
    Public Sub 被保険者数等設定の無い年度では止まり附表を消さない()
        Dim web As New WebSession
        Dim where As String = " NENDO = " & 年度 & " And TCD = 5 And HCD = 3"
        ' The sentinel values 777 and 888 prove that a refused update deletes nothing. If the
        ' tables were cleared before the setting check, these rows would be gone.
        WebSession.Execute("insert into HENY09F11 (NENDO, TCD, HCD, DIV, H0011) values (" & 年度 & ", 5, 3, 1, 777)")
        WebSession.Execute("insert into JISY08F121 (NENDO, TCD, HCD, DIV, J0011) values (" & 年度 & ", 5, 3, 1, 888)")
        Try
            ' Insurer 003 is opened because it has no setting for this year.
            OpenMenu(web, 3)
            Dim html As String = web.PostBack("変更申請の附表へ更新")
            Assert.Contains("の被保険者数等設定が設定されていません。", html)
            Assert.DoesNotContain("更新が完了しました", html)
            Assert.Equal(777D, CDec(WebSession.Scalar("select H0011 from HENY09F11 where" & where)))
            ' The same session posts the second button from the page returned by the first
            ' refusal.
            html = web.PostBack("実績報告の附表へ更新")
            Assert.Contains("の被保険者数等設定が設定されていません。", html)
            Assert.Equal(888D, CDec(WebSession.Scalar("select J0011 from JISY08F121 where" & where)))
        Finally
            WebSession.Execute("delete from HENY09F11 where" & where)
            WebSession.Execute("delete from JISY08F121 where" & where)
        End Try
    End Sub

    <Fact>
    Public Sub ヘルプはPDFを開き終了はTMENUへ戻す()
        Dim web As New WebSession
        Dim html As String = OpenMenu(web, 1)
        html = web.PostBack("ヘルプ")
        ' Help is opened by a startup script in a new window, not by a redirect.
        Assert.Contains("window.open('PDF/HELP_PELNENIA03.pdf'", html)
        Dim help As New WebSession
        ' A new session with no cookies fetches the file, so the 200 status also shows that the
        ' PDF is served without the sign-in cookie.
        help.GetPage("/BRINOVAN/PDF/HELP_PELNENIA03.pdf")
        Assert.Equal(200, help.Status)
        ' The first four bytes must be the PDF file signature.
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(help.Body, 0, 4))
        html = web.PostBack("終了")
        ' Send follows redirects, so Url is the final address reached after 終了.
        Assert.Contains("/BRINOVAN/TMENU.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub セッションが無いとサインイン画面へ戻す()
        Dim web As New WebSession
        ' No SignIn is called, so no klparam cookie is sent and the page redirects to the sign-in
        ' screen.
        web.GetPage("/BRINOVAN/更新MENU.aspx")
        Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
    End Sub

End Class
