' Handles a page's buttons, each of which ties together one set of _monthlyUpdater steps, one edit
' page and one print slot, grouped by the number passed to Prs_ParamSet (2, 3 or 4). Every handler
' first calls Prs_処理Ctrl and then Prs_ParamSet, and only afterwards reads fiscalYear, yearMonth,
' prefectureCode, insurerCode and _division, which it hands on to _monthlyUpdater, tan and
' _common. A checked 処理1 opens _monthlyUpdater, copies those values onto it, runs its step
' methods, closes it in a Finally block and redirects to the matching edit page. A checked 処理2,
' handled only by the three C-table buttons, logs and redirects to TKOUSHIN.aspx, while a checked
' 処理3 selects a print slot, opens TPRINT.aspx, calls tan.TGSJ印, logs and ends with Prs_状況Set.
Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Because Response.Redirect(url) ends the ASP.NET response by default, the three options act
    ''' as a priority chain: a checked 処理1 redirects before 処理2 or 処理3 is tested, a checked 処理2
    ''' redirects before 処理3, and printing happens only when neither of the first two is checked.
    ''' </summary>
    Protected Sub InsuranceTableBatch2Click(sender As Object, e As EventArgs) Handles CTableButton02.Click

        ' Every handler here calls this first and Prs_ParamSet second, before any 処理 option is
        ' read; a new handler should keep that order.
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        ' The argument 2 selects the first set, and the set-3 and set-4 handlers pass 3 and 4;
        ' fiscalYear, yearMonth, prefectureCode, insurerCode and _division are read only after
        ' this call.
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'Ｃ表データ更新処理 EDIT
            _monthlyUpdater.Open()
            ' Open is called before Try, so a failure inside Open skips Close; from here on, Close
            ' in Finally runs whether the steps succeed or throw.
            Try
                ' The values are assigned after Open and before any step, so every step works on
                ' this request's values; _division is both stored in gdiv and passed as the
                ' argument of each step.
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                ' The three C-table steps run in this fixed order; if one throws, the later ones
                ' are skipped, Close still runs, and the exception leaves the handler without
                ' redirecting.
                _monthlyUpdater.保険給付前(_division)
                _monthlyUpdater.保険給付作1(_division)
                _monthlyUpdater.保険給付作2(_division)
            Finally
                _monthlyUpdater.Close()
            End Try
            ' Reached only after all three steps have returned and Close has run; the target is
            ' the step name with 前 swapped for 画, a pattern that every 処理1 branch here follows.
            Response.Redirect("保険給付画.aspx")

        End If


        If 処理2.Checked = True Then
            Dim PageId As String = ""
            ' The number is joined onto the P value rather than added as its own parameter, so the
            ' URL becomes TKOUSHIN.aspx?P=TG,22 and the receiving page sees P as "TG,22"; set 3
            ' uses 32 and set 4 uses 42.
            PageId = PageId & "TKOUSHIN.aspx?P=TG"  ',このPGの格納場所がTG
            PageId = PageId & ",22"

            ' Written before the redirect because the redirect ends the request, so a Log_Put
            ' placed after it would never run.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（70一）", "")

            Response.Redirect(PageId)

        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(23)
            ' PriSelSet(23) above picks this button's print slot; the numbers run 23 to 28 in set
            ' 2, 29 to 35 in set 3 and 36 to 40 in set 4, one per handler with no repeats.
            Call Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表保険給付状況")
            ' Receives the same yearMonth, prefectureCode and insurerCode that the updater and the
            ' log use, and is called after the print window call.
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（70一）", "")

            ' The print branch does not redirect, so the handler returns normally and this call
            ' runs last, after printing and logging.
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Same shape as the C-table handler, but with one _monthlyUpdater step and no 処理2 branch, so
    ''' with only 処理2 checked this handler does nothing past the two setup calls.
    ''' </summary>
    Protected Sub 食事02_Click(sender As Object, e As EventArgs) Handles 食事02.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '食事差額（70一）データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                ' Only one step runs here; an exception from it still reaches Close in Finally and
                ' then skips the redirect.
                _monthlyUpdater.食事差額前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            ' Ending the request here means the 処理3 print branch is not tested when 処理1 was
            ' checked.
            Response.Redirect("食事差額画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(24)
            ' Slot 24 is chosen above; the TPRINT.aspx?P=TG address is shared by all print
            ' branches, and only the window title and slot number vary.
            Call Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（70一）", "")

            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Handles the 療養費 button for set 2: step 療養費前, page 療養費画.aspx, print slot 25 and the （70一） log
    ''' suffix shared by every set-2 handler.
    ''' </summary>
    Protected Sub 療養02_Click(sender As Object, e As EventArgs) Handles 療養02.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.療養費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            ' Ends the request, so a checked 処理3 is ignored on the same click.
            Response.Redirect("療養費画.aspx")
        End If


        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(25)
            ' Slot 25; the 療養費 handlers of sets 3 and 4 reuse this window title with slots 32 and
            ' 39.
            Call Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（70一）", "")

            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as 療養02_Click, with step 移送費前, page 移送費画.aspx and print slot 26, and likewise no
    ''' 処理2 branch.
    ''' </summary>
    Protected Sub 移送02_Click(sender As Object, e As EventArgs) Handles 移送02.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.移送費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("移送費画.aspx")
        End If


        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(26)
            ' Slot 26; the set-3 and set-4 移送費 handlers reuse this title with slots 33 and 40.
            Call Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（70一）", "")
            Call Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' Set-2 高額療養 handler: runs 高額療養前 and redirects to 高額療養画.aspx, or prints with slot 27.
    ''' </summary>
    Protected Sub 高額02_Click(sender As Object, e As EventArgs) Handles 高額02.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.高額療養前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("高額療養画.aspx")
        End If
        ' Placed directly after the 処理1 block; because that block ends the request with its
        ' redirect, this test only matters when 処理1 is not checked.
        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(27)
            Call Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（70一）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-2 handler for the 高介合算前 step and the 高介合算画.aspx page, printing with slot 28, the last
    ''' slot of set 2.
    ''' </summary>
    Protected Sub 介護02_Click(sender As Object, e As EventArgs) Handles 介護02.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(2) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.高介合算前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("高介合算画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(28)
            Call Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（70一）", "")

            Call Prs_状況Set()

        End If


    End Sub

    ''' <summary>
    ''' First handler of set 3: it passes 3 to Prs_ParamSet, runs 徴収金前, redirects to 徴収金画.aspx, and
    ''' prints with slot 29 and the （70現） log suffix that all set-3 handlers use.
    ''' </summary>
    Protected Sub 徴収03_Click(sender As Object, e As EventArgs) Handles 徴収03.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            '徴収金データセット処理
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                ' Runs one step only, and unlike the C-table handlers there is no 処理2 branch here.
                _monthlyUpdater.徴収金前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("徴収金画.aspx")

        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(29)
            ' Slot 29 is chosen above; 徴収04_Click reuses this title with slot 36.
            Call Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（70現）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-3 copy of InsuranceTableBatch2Click with the same three steps, edit page and window
    ''' title; it differs only in the Prs_ParamSet argument, the TKOUSHIN suffix 32, print slot 30
    ''' and the （70現） log text.
    ''' </summary>
    Protected Sub InsuranceTableBatch3Click(sender As Object, e As EventArgs) Handles CTableButton03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'Ｃ表データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                ' Same fixed order as in set 2; a throw skips the remaining steps and the
                ' redirect, but not Close.
                _monthlyUpdater.保険給付前(_division)
                _monthlyUpdater.保険給付作1(_division)
                _monthlyUpdater.保険給付作2(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("保険給付画.aspx")

        End If
        If 処理2.Checked = True Then

            Dim PageId As String = ""
            PageId = PageId & "TKOUSHIN.aspx?P=TG"  ',このPGの格納場所がTG
            ' Gives TKOUSHIN.aspx?P=TG,32, with the comma and digits inside the P value.
            PageId = PageId & ",32"


            ' Logged before Response.Redirect, which ends the request.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（70現）", "")

            Response.Redirect(PageId)

        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(30)
            Call Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表保険給付状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（70現）", "")

            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Set-3 食事差額 handler with print slot 31; the flow matches 食事02_Click.
    ''' </summary>
    Protected Sub 食事03_Click(sender As Object, e As EventArgs) Handles 食事03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            '食事差額データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.食事差額前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("食事差額画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(31)
            Call Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（70現）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-3 療養費 handler with print slot 32, otherwise the same as 療養02_Click.
    ''' </summary>
    Protected Sub 療養03_Click(sender As Object, e As EventArgs) Handles 療養03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '療養費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.療養費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("療養費画.aspx")
        End If


        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(32)
            Call Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（70現）", "")
            Call Prs_状況Set()

        End If
    End Sub

    ''' <summary>
    ''' Set-3 移送費 handler with print slot 33, otherwise the same as 移送02_Click.
    ''' </summary>
    Protected Sub 移送03_Click(sender As Object, e As EventArgs) Handles 移送03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '移送費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.移送費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("移送費画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(33)
            Call Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")

            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（70現）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-3 高額療養 handler with print slot 34, otherwise the same as 高額02_Click.
    ''' </summary>
    Protected Sub 高額03_Click(sender As Object, e As EventArgs) Handles 高額03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '高額療養費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.高額療養前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("高額療養画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(34)
            Call Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（70現）", "")

            Call Prs_状況Set()

        End If
    End Sub

    ''' <summary>
    ''' Set-3 高介合算 handler with print slot 35, the last slot of set 3.
    ''' </summary>
    Protected Sub 介護03_Click(sender As Object, e As EventArgs) Handles 介護03.Click

        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(3) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '高額合算療養費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.高介合算前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("高介合算画.aspx")
        End If
        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(35)
            Call Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")

            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（70現）", "")

            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' First set-4 handler: Prs_ParamSet(4), step 徴収金前, print slot 36 and the （未就） log suffix
    ''' shared by all set-4 handlers.
    ''' </summary>
    Protected Sub 徴収04_Click(sender As Object, e As EventArgs) Handles 徴収04.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(4) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            '徴収金データセット処理
            'EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.徴収金前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("徴収金画.aspx")

        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(36)
            Call Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（未就）", "")

            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-4 C-table handler: the same three steps as in sets 2 and 3, TKOUSHIN suffix 42 and print
    ''' slot 37.
    ''' </summary>
    Protected Sub InsuranceTableBatch4Click(sender As Object, e As EventArgs) Handles CTableButton04.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(4) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            'Ｃ表データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.保険給付前(_division)
                _monthlyUpdater.保険給付作1(_division)
                _monthlyUpdater.保険給付作2(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("保険給付画.aspx")

        End If

        If 処理2.Checked = True Then

            Dim PageId As String = ""
            PageId = PageId & "TKOUSHIN.aspx?P=TG"
            ' Yields TKOUSHIN.aspx?P=TG,42.
            PageId = PageId & ",42"

            ' Must come before the redirect below, since the request ends there.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（未就）", "")

            Response.Redirect(PageId)

        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(37)
            Call Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表保険給付状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)

            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（未就）", "")

            Call Prs_状況Set()
        End If


    End Sub

    ''' <summary>
    ''' Set-4 食事差額 handler with print slot 38.
    ''' </summary>
    Protected Sub 食事04_Click(sender As Object, e As EventArgs) Handles 食事04.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(4) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            '食事差額データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.食事差額前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("食事差額画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(38)
            Call Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（未就）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-4 療養費 handler with print slot 39.
    ''' </summary>
    Protected Sub 療養04_Click(sender As Object, e As EventArgs) Handles 療養04.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(4) '共通パラメータセット処理（事業所と年月を取得）

        If 処理1.Checked = True Then
            '療養費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.療養費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("療養費画.aspx")
        End If


        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(39)
            Call Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（未就）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Set-4 移送費 handler; its print slot 40 is the highest number used here.
    ''' </summary>
    Protected Sub 移送04_Click(sender As Object, e As EventArgs) Handles 移送04.Click
        'セット
        Prs_処理Ctrl() '処理Ctrl即時設定処理
        Prs_ParamSet(4) '共通パラメータセット処理（事業所と年月を取得）


        If 処理1.Checked = True Then
            '移送費データ更新処理 EDIT
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                ' The single step runs inside Try, so Close still follows if it throws, and the
                ' redirect below is then skipped.
                _monthlyUpdater.移送費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try

            Response.Redirect("移送費画.aspx")
        End If

        If 処理3.Checked = True Then
            '印刷処理
            Call PriSelSet(40)
            Call Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")

            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            'Log出力
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（未就）", "")

            ' Runs after printing and logging, as in every print branch here.
            Call Prs_状況Set()
        End If

    End Sub

End Class
