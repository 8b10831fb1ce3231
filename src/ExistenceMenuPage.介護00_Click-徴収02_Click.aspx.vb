' Handles the buttons of a monthly menu page, where each click runs up to three actions chosen by
' the 処理1, 処理2 and 処理3 check boxes. Every handler first calls Prs_処理Ctrl and then Prs_ParamSet
' with its group number. For 処理1 it loads the selection values into the shared _monthlyUpdater,
' runs its calls between Open and Close, and redirects to an entry page. For 処理2, where present,
' it logs and redirects to TKOUSHIN.aspx with a suffix. For 処理3 it sets a print selection, opens
' TPRINT.aspx, calls tan.TGSJ印, logs and ends with Prs_状況Set.
Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This is the only handler that passes group 0 to Prs_ParamSet. It is also the only one whose
    ''' 処理1 path ends with 高介合算全更 rather than 高介合算一更.
    ''' </summary>
    Protected Sub 介護00_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 介護00.Click

        ' Both setup calls run on every click before any check box is read, so they have already
        ' run whichever branch follows.
        Prs_処理Ctrl()
        Prs_ParamSet(0)

        ' The three check boxes are tested in separate If blocks, not ElseIf, so more than one may
        ' be ticked. A Response.Redirect in an earlier block ends the request, though, so the
        ' later blocks then never run.
        If 処理1.Checked = True Then

            ' Open is called before Try, so the Finally that calls Close is entered only after
            ' Open has returned. If Open throws, the exception leaves the handler without a Close
            ' call.
            _monthlyUpdater.Open()

            Try
                ' The five selection values are copied onto the updater before any processing
                ' call, in the same order in every handler. _division is also passed directly to
                ' the preparation call.
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                ' The preparation call runs first and the whole-group update second. If either
                ' throws, Finally still closes the updater, the exception propagates, and the
                ' redirect below is never reached.
                _monthlyUpdater.高介合算前(_division)

                _monthlyUpdater.高介合算全更()
            Finally
                _monthlyUpdater.Close()
            End Try
            ' Redirect sits after the Try block, so the updater is already closed when the
            ' response ends.
            Response.Redirect("高介合算画.aspx")
        End If

        If 処理2.Checked = True Then

            ' Builds TKOUSHIN.aspx?P=TG,07. The suffix is appended to the P value after a comma;
            ' it is not a separate query parameter.
            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            url = url + ",07"
            ' Logging comes before Redirect because Redirect ends the response, so a call placed
            ' after it would not run.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　高額介護（全体）", "")
            Response.Redirect(url)
        End If
        If 処理3.Checked = True Then

            ' Each handler passes its own PriSelSet value, from 7 here up to 22 in 徴収02_Click,
            ' rising by one per handler in declaration order. The value is set before the print
            ' window is opened.
            PriSelSet(7)
            Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            ' Every Log_Put call on this page passes the insurer's displayed name from
            ' InsurerNameBox.Text rather than insurerCode. The category string is the same
            ' throughout, and the last argument is always an empty string.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（全体）", "")
            ' This path never redirects, so the handler returns normally, and Prs_状況Set is the
            ' final step of the click.
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' This handler uses group 1 but has no 処理2 branch. Ticking only 処理2 therefore does nothing
    ''' beyond the two setup calls.
    ''' </summary>
    Protected Sub 徴収01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 徴収01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                ' The 処理1 path makes a single preparation call with no follow-up update call
                ' before Close.
                _monthlyUpdater.徴収金前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("徴収金画.aspx")
        End If

        If 処理3.Checked = True Then

            PriSelSet(8)
            Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（一般）", "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' This handler serves CTableButton01 under group 1.
    ''' </summary>
    Protected Sub ReportCInsuranceGeneralClick(ByVal sender As Object, ByVal e As EventArgs) Handles CTableButton01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                ' The three calls run in a fixed order: 保険給付前, then 保険給付作1, then 保険給付作2, each
                ' given _division. If 保険給付前 throws, both 作 calls are skipped. A failure in a later
                ' call leaves the earlier calls already run; either way Finally still closes the
                ' updater.
                _monthlyUpdater.保険給付前(_division)
                _monthlyUpdater.保険給付作1(_division)
                _monthlyUpdater.保険給付作2(_division)
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("保険給付画.aspx")
        End If

        If 処理2.Checked = True Then

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            ' Yields TKOUSHIN.aspx?P=TG,12. The group 5 counterpart in ReportCInsurancePriorClick
            ' uses ,52 instead.
            url = url + ",12"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（一般）", "")
            Response.Redirect(url)

        End If
        If 処理3.Checked = True Then

            PriSelSet(9)
            Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表保険給付状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（一般）", "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' As in 徴収01_Click, only the 処理1 and 処理3 branches exist here. 処理1 makes just the 食事差額前 call
    ''' before redirecting to 食事差額画.aspx.
    ''' </summary>
    Protected Sub 食事01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 食事01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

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

            PriSelSet(10)
            Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（一般）", "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' This group 1 handler follows 療養費前 with 療養費一更 on the 処理1 path. 療養05_Click stops after 療養費前.
    ''' </summary>
    Protected Sub 療養01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 療養01.Click
        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.療養費前(_division)

                _monthlyUpdater.療養費一更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("療養費画.aspx")
        End If

        If 処理2.Checked = True Then

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            ' Yields TKOUSHIN.aspx?P=TG,14 for the update screen.
            url = url + ",14"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　療養費（一般）", "")
            Response.Redirect(url)
        End If
        If 処理3.Checked = True Then

            PriSelSet(11)
            Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（一般）", "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' On the 処理1 path this handler runs 移送費前 then 移送費一更. It uses the update suffix ,15 and print
    ''' selection 12.
    ''' </summary>
    Protected Sub 移送01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 移送01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.移送費前(_division)
                ' 移送費一更 takes no arguments and runs only after 移送費前 has returned without throwing.
                _monthlyUpdater.移送費一更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("移送費画.aspx")
        End If

        If 処理2.Checked = True Then

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            url = url + ",15"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　移送費（一般）", "")
            Response.Redirect(url)
        End If
        If 処理3.Checked = True Then

            PriSelSet(12)
            Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（一般）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' On the 処理1 path this handler runs 高額療養前 then 高額療養一更. It uses the update suffix ,16 and print
    ''' selection 13.
    ''' </summary>
    Protected Sub 高額01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 高額01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division

                _monthlyUpdater.高額療養前(_division)
                _monthlyUpdater.高額療養一更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("高額療養画.aspx")
        End If

        If 処理2.Checked = True Then

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            url = url + ",16"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　高額療養（一般）", "")
            Response.Redirect(url)
        End If
        If 処理3.Checked = True Then

            PriSelSet(13)
            Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（一般）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This handler shares the 高介合算前 call and the 高介合算画.aspx target with 介護00_Click. It differs by
    ''' calling 高介合算一更 afterwards, using group 1, and using the update suffix ,17 instead of ,07.
    ''' </summary>
    Protected Sub 介護01_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 介護01.Click

        Prs_処理Ctrl()
        Prs_ParamSet(1)

        If 処理1.Checked = True Then

            _monthlyUpdater.Open()

            Try
                _monthlyUpdater.FiscalYear = fiscalYear
                _monthlyUpdater.YearMonth = yearMonth
                _monthlyUpdater.PrefectureCode = prefectureCode
                _monthlyUpdater.InsurerNumber = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.高介合算前(_division)

                _monthlyUpdater.高介合算一更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("高介合算画.aspx")
        End If

        If 処理2.Checked = True Then

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            url = url + ",17"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　高額介護（一般）", "")
            Response.Redirect(url)
        End If
        If 処理3.Checked = True Then

            PriSelSet(14)
            Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（一般）", "")
            Prs_状況Set()
        End If

    End Sub


    ''' <summary>
    ''' This is the group 5 version of 徴収01_Click: the updater call and redirect target are the
    ''' same. Only the PriSelSet value (15) and the log text differ.
    ''' </summary>
    Protected Sub 徴収05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 徴収05.Click
        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(15)
            Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（前期）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This handler runs the same three-call 保険給付 sequence as ReportCInsuranceGeneralClick, but
    ''' after Prs_ParamSet(5). Its update suffix is ,52 and its print selection is 16.
    ''' </summary>
    Protected Sub ReportCInsurancePriorClick(ByVal sender As Object, ByVal e As EventArgs) Handles CTableButton05.Click
        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            Dim url As String
            url = ""
            url = url + "TKOUSHIN.aspx?P=TG"
            ' Yields TKOUSHIN.aspx?P=TG,52. This is the only 処理2 branch in a group 5 handler.
            url = url + ",52"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（前期）", "")
            Response.Redirect(url)

        End If
        If 処理3.Checked = True Then

            PriSelSet(16)
            Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表保険給付状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（前期）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This is the group 5 version of 食事01_Click, with print selection 17. It has the same single
    ''' 食事差額前 call and the same redirect target.
    ''' </summary>
    Protected Sub 食事05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 食事05.Click
        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(17)
            Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（前期）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' Unlike 療養01_Click, 処理1 here runs only 療養費前 with no follow-up update call. There is also no
    ''' 処理2 branch.
    ''' </summary>
    Protected Sub 療養05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 療養05.Click
        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(18)
            Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（前期）", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' Unlike 移送01_Click, 処理1 here stops after 移送費前, and the update-screen branch is absent. Print
    ''' selection is 19.
    ''' </summary>
    Protected Sub 移送05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 移送05.Click
        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(19)
            Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（前期）", "")
            Prs_状況Set()
        End If

    End Sub


    ''' <summary>
    ''' Unlike 高額01_Click, 処理1 here runs only 高額療養前 and there is no 処理2 branch. Both handlers still
    ''' redirect to 高額療養画.aspx.
    ''' </summary>
    Protected Sub 高額05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 高額05.Click

        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(20)
            Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（前期）", "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' This is the group 5 counterpart of 介護01_Click. 処理1 runs only 高介合算前 before redirecting, and
    ''' print selection is 21.
    ''' </summary>
    Protected Sub 介護05_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 介護05.Click

        Prs_処理Ctrl()
        Prs_ParamSet(5)

        If 処理1.Checked = True Then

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

            PriSelSet(21)
            Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（前期）", "")

            ' Prs_状況Set stays after the print and log calls, matching every other 処理3 branch on
            ' this page.
            Prs_状況Set()
        End If

    End Sub


    ''' <summary>
    ''' This is the only handler that passes group 2 to Prs_ParamSet. Otherwise it follows
    ''' 徴収01_Click and 徴収05_Click, and its print selection of 22 is the highest PriSelSet value on
    ''' the page.
    ''' </summary>
    Protected Sub 徴収02_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 徴収02.Click
        Prs_処理Ctrl()
        Prs_ParamSet(2)

        If 処理1.Checked = True Then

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

            PriSelSet(22)
            Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            ' The print title is the same as in the other two 徴収 handlers. What tells them apart
            ' is the PriSelSet value and this log text.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（70一）", "")
            Prs_状況Set()
        End If
    End Sub

End Class
