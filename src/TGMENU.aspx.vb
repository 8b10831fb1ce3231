' Drives a monthly processing menu in which three mode check controls (処理1, 処理2, 処理3) decide which
' group buttons and SEL_ checkboxes are enabled, and each group button's click handler then acts
' according to the checked mode. Prs_ボタンCtrl recomputes the whole button state and runs again on
' every mode change. Each click handler first calls Prs_処理Ctrl and then Prs_ParamSet, which
' rebuilds the shared Parameters object, stores it in Session("Param") and copies it into page
' fields. Mode 1 runs _monthlyUpdater and redirects to an entry screen, mode 2 logs and redirects
' to TKOUSHIN.aspx with an item code, and mode 3 sets a print selection, opens TPRINT.aspx, logs
' and refreshes status.
Imports System.Web.UI.WebControls

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    '=========================================================================================
    '   画面初期表示
    '=========================================================================================
    Private Sub Prs_ボタンCtrl()

        ' These two calls run before anything below, so the Visible, Enabled and ForeColor
        ' assignments that follow take effect last on every control they touch.
        Call Prs_ボタンCtrlOff()
        Call Prs_ClientCtrl()

        有無01.Visible = True
        有無02.Visible = True
        有無03.Visible = True
        有無04.Visible = True
        有無05.Visible = True
        有無06.Visible = True
        有無07.Visible = True
        有無11.Visible = True
        有無12.Visible = True
        有無13.Visible = True
        有無14.Visible = True
        有無15.Visible = True
        有無16.Visible = True
        有無17.Visible = True
        有無51.Visible = True
        有無52.Visible = True
        有無53.Visible = True
        有無54.Visible = True
        有無55.Visible = True
        有無56.Visible = True
        有無57.Visible = True

        有無21.Visible = True
        有無22.Visible = True
        有無23.Visible = True
        有無24.Visible = True
        有無25.Visible = True
        有無26.Visible = True
        有無27.Visible = True

        有無31.Visible = True
        有無32.Visible = True
        有無33.Visible = True
        有無34.Visible = True
        有無35.Visible = True
        有無36.Visible = True
        有無37.Visible = True

        有無41.Visible = True
        有無42.Visible = True
        有無43.Visible = True
        有無44.Visible = True
        有無45.Visible = True
        有無46.Visible = True
        有無47.Visible = True

        ' Mode 1 enables all six buttons in every group without consulting any flag. The three
        ' modes are tested by separate Select blocks rather than one chain, so if more than one
        ' were checked, each block's enabling would add to what the earlier block set.
        Select Case 処理1.Checked

            Case True

                '総括
                徴収00.Enabled = True : 徴収00.ForeColor = System.Drawing.Color.Blue
                ' Blue marks the same buttons in every mode: 徴収00, 食事00, each CTableButton, 療養01
                ' and 移送01. The rest are black, so a colour change here should be mirrored in the
                ' other two blocks.
                CTableButton00.Enabled = True : CTableButton00.ForeColor = System.Drawing.Color.Blue
                食事00.Enabled = True : 食事00.ForeColor = System.Drawing.Color.Blue
                療養00.Enabled = True : 療養00.ForeColor = System.Drawing.Color.Black
                移送00.Enabled = True : 移送00.ForeColor = System.Drawing.Color.Black
                高額00.Enabled = True : 高額00.ForeColor = System.Drawing.Color.Black
                介護00.Enabled = True : 介護00.ForeColor = System.Drawing.Color.Black

                '一般
                徴収01.Enabled = True : 徴収01.ForeColor = System.Drawing.Color.Black
                CTableButton01.Enabled = True : CTableButton01.ForeColor = System.Drawing.Color.Blue
                食事01.Enabled = True : 食事01.ForeColor = System.Drawing.Color.Black
                療養01.Enabled = True : 療養01.ForeColor = System.Drawing.Color.Blue
                移送01.Enabled = True : 移送01.ForeColor = System.Drawing.Color.Blue
                高額01.Enabled = True : 高額01.ForeColor = System.Drawing.Color.Black
                介護01.Enabled = True : 介護01.ForeColor = System.Drawing.Color.Black

                '特退
                徴収05.Enabled = True : 徴収05.ForeColor = System.Drawing.Color.Black
                CTableButton05.Enabled = True : CTableButton05.ForeColor = System.Drawing.Color.Blue
                食事05.Enabled = True : 食事05.ForeColor = System.Drawing.Color.Black
                療養05.Enabled = True : 療養05.ForeColor = System.Drawing.Color.Black
                移送05.Enabled = True : 移送05.ForeColor = System.Drawing.Color.Black
                高額05.Enabled = True : 高額05.ForeColor = System.Drawing.Color.Black
                介護05.Enabled = True : 介護05.ForeColor = System.Drawing.Color.Black

                '一人
                徴収02.Enabled = True : 徴収02.ForeColor = System.Drawing.Color.Black
                CTableButton02.Enabled = True : CTableButton02.ForeColor = System.Drawing.Color.Blue
                食事02.Enabled = True : 食事02.ForeColor = System.Drawing.Color.Black
                療養02.Enabled = True : 療養02.ForeColor = System.Drawing.Color.Black
                移送02.Enabled = True : 移送02.ForeColor = System.Drawing.Color.Black
                高額02.Enabled = True : 高額02.ForeColor = System.Drawing.Color.Black
                介護02.Enabled = True : 介護02.ForeColor = System.Drawing.Color.Black

                '公一人
                徴収03.Enabled = True : 徴収03.ForeColor = System.Drawing.Color.Black
                CTableButton03.Enabled = True : CTableButton03.ForeColor = System.Drawing.Color.Blue
                食事03.Enabled = True : 食事03.ForeColor = System.Drawing.Color.Black
                療養03.Enabled = True : 療養03.ForeColor = System.Drawing.Color.Black
                移送03.Enabled = True : 移送03.ForeColor = System.Drawing.Color.Black
                高額03.Enabled = True : 高額03.ForeColor = System.Drawing.Color.Black
                介護03.Enabled = True : 介護03.ForeColor = System.Drawing.Color.Black

                '一人参
                徴収04.Enabled = True : 徴収04.ForeColor = System.Drawing.Color.Black
                CTableButton04.Enabled = True : CTableButton04.ForeColor = System.Drawing.Color.Blue
                食事04.Enabled = True : 食事04.ForeColor = System.Drawing.Color.Black
                療養04.Enabled = True : 療養04.ForeColor = System.Drawing.Color.Black
                移送04.Enabled = True : 移送04.ForeColor = System.Drawing.Color.Black
                高額04.Enabled = True : 高額04.ForeColor = System.Drawing.Color.Black
                介護04.Enabled = True : 介護04.ForeColor = System.Drawing.Color.Black

            ' An unchecked mode changes nothing, leaving the controls as the earlier calls and
            ' blocks set them.
            Case False

        End Select

        ' Mode 2 enables only a subset. In 総括 it enables everything except 療養00 and 移送00, in 一般
        ' everything except 徴収01 and 食事01, and in the remaining four groups only the CTableButton.
        ' The 療養00 and 移送00 click handlers accordingly have no mode 2 branch.
        Select Case 処理2.Checked

            Case True

                '総括
                徴収00.Enabled = True : 徴収00.ForeColor = System.Drawing.Color.Blue
                CTableButton00.Enabled = True : CTableButton00.ForeColor = System.Drawing.Color.Blue
                食事00.Enabled = True : 食事00.ForeColor = System.Drawing.Color.Blue
                高額00.Enabled = True : 高額00.ForeColor = System.Drawing.Color.Black
                介護00.Enabled = True : 介護00.ForeColor = System.Drawing.Color.Black

                '一般
                CTableButton01.Enabled = True : CTableButton01.ForeColor = System.Drawing.Color.Blue
                療養01.Enabled = True : 療養01.ForeColor = System.Drawing.Color.Blue
                移送01.Enabled = True : 移送01.ForeColor = System.Drawing.Color.Blue
                高額01.Enabled = True : 高額01.ForeColor = System.Drawing.Color.Black
                介護01.Enabled = True : 介護01.ForeColor = System.Drawing.Color.Black

                '特退
                CTableButton05.Enabled = True : CTableButton05.ForeColor = System.Drawing.Color.Blue

                '一人
                CTableButton02.Enabled = True : CTableButton02.ForeColor = System.Drawing.Color.Blue

                '公一人
                CTableButton03.Enabled = True : CTableButton03.ForeColor = System.Drawing.Color.Blue

                '一人参
                CTableButton04.Enabled = True : CTableButton04.ForeColor = System.Drawing.Color.Blue

            ' Mode 2 unchecked leaves whatever mode 1 or the earlier calls produced.
            Case False

        End Select

        ' Mode 3 enables a button and its SEL_ checkbox only where the matching g有無f2 entry equals
        ' exactly 1; any other value leaves both untouched. The tens digit of the index picks the
        ' group with the same number as the button suffix (0 総括, 1 一般, 5 特退, 2 一人, 3 公一人, 4 一人参).
        ' The units digit, 1 to 7, picks the item in the order 徴収, Ｃ表, 食事, 療養, 移送, 高額, 介護, which
        ' is the same numbering as the 有無 labels made visible above.
        Select Case 処理3.Checked

            Case True

                '総括
                If g有無f2(1) = 1 Then
                    徴収00.Enabled = True : 徴収00.ForeColor = System.Drawing.Color.Blue
                    ' SEL_ checkboxes are numbered consecutively in screen order rather than by
                    ' index: 総括 takes 001 to 007, 一般 008 to 014, 特退 015 to 021, then 一人, 公一人 and
                    ' 一人参 in blocks of seven. For example, g有無f2(54) = 1 enables 療養05 and SEL_018.
                    SEL_001.Enabled = True
                End If
                If g有無f2(2) = 1 Then
                    CTableButton00.Enabled = True : CTableButton00.ForeColor = System.Drawing.Color.Blue
                    SEL_002.Enabled = True
                End If
                If g有無f2(3) = 1 Then
                    食事00.Enabled = True : 食事00.ForeColor = System.Drawing.Color.Blue
                    SEL_003.Enabled = True
                End If
                If g有無f2(4) = 1 Then
                    療養00.Enabled = True : 療養00.ForeColor = System.Drawing.Color.Black
                    SEL_004.Enabled = True
                End If
                If g有無f2(5) = 1 Then
                    移送00.Enabled = True : 移送00.ForeColor = System.Drawing.Color.Black
                    SEL_005.Enabled = True
                End If
                If g有無f2(6) = 1 Then
                    高額00.Enabled = True : 高額00.ForeColor = System.Drawing.Color.Black
                    SEL_006.Enabled = True
                End If
                If g有無f2(7) = 1 Then
                    介護00.Enabled = True : 介護00.ForeColor = System.Drawing.Color.Black
                    SEL_007.Enabled = True
                End If

                '一般
                If g有無f2(11) = 1 Then
                    徴収01.Enabled = True : 徴収01.ForeColor = System.Drawing.Color.Black
                    SEL_008.Enabled = True
                End If
                If g有無f2(12) = 1 Then
                    CTableButton01.Enabled = True : CTableButton01.ForeColor = System.Drawing.Color.Blue
                    SEL_009.Enabled = True
                End If
                If g有無f2(13) = 1 Then
                    食事01.Enabled = True : 食事01.ForeColor = System.Drawing.Color.Black
                    SEL_010.Enabled = True
                End If
                If g有無f2(14) = 1 Then
                    療養01.Enabled = True : 療養01.ForeColor = System.Drawing.Color.Blue
                    SEL_011.Enabled = True
                End If
                If g有無f2(15) = 1 Then
                    移送01.Enabled = True : 移送01.ForeColor = System.Drawing.Color.Blue
                    SEL_012.Enabled = True
                End If
                If g有無f2(16) = 1 Then
                    高額01.Enabled = True : 高額01.ForeColor = System.Drawing.Color.Black
                    SEL_013.Enabled = True
                End If
                If g有無f2(17) = 1 Then
                    介護01.Enabled = True : 介護01.ForeColor = System.Drawing.Color.Black
                    SEL_014.Enabled = True
                End If

                '特退
                If g有無f2(51) = 1 Then
                    徴収05.Enabled = True : 徴収05.ForeColor = System.Drawing.Color.Black
                    ' 特退 uses suffix 05 and indices 51 to 57 yet sits third in the SEL_ sequence,
                    ' so SEL_015 pairs with g有無f2(51) and 徴収05.
                    SEL_015.Enabled = True
                End If
                If g有無f2(52) = 1 Then
                    CTableButton05.Enabled = True : CTableButton05.ForeColor = System.Drawing.Color.Blue
                    SEL_016.Enabled = True
                End If
                If g有無f2(53) = 1 Then
                    食事05.Enabled = True : 食事05.ForeColor = System.Drawing.Color.Black
                    SEL_017.Enabled = True
                End If
                If g有無f2(54) = 1 Then
                    療養05.Enabled = True : 療養05.ForeColor = System.Drawing.Color.Black
                    SEL_018.Enabled = True
                End If
                If g有無f2(55) = 1 Then
                    移送05.Enabled = True : 移送05.ForeColor = System.Drawing.Color.Black
                    SEL_019.Enabled = True
                End If
                If g有無f2(56) = 1 Then
                    高額05.Enabled = True : 高額05.ForeColor = System.Drawing.Color.Black
                    SEL_020.Enabled = True
                End If
                If g有無f2(57) = 1 Then
                    介護05.Enabled = True : 介護05.ForeColor = System.Drawing.Color.Black
                    SEL_021.Enabled = True
                End If

                '一人
                If g有無f2(21) = 1 Then
                    徴収02.Enabled = True : 徴収02.ForeColor = System.Drawing.Color.Black
                    SEL_022.Enabled = True
                End If
                If g有無f2(22) = 1 Then
                    CTableButton02.Enabled = True : CTableButton02.ForeColor = System.Drawing.Color.Blue
                    SEL_023.Enabled = True
                End If
                If g有無f2(23) = 1 Then
                    食事02.Enabled = True : 食事02.ForeColor = System.Drawing.Color.Black
                    SEL_024.Enabled = True
                End If
                If g有無f2(24) = 1 Then
                    療養02.Enabled = True : 療養02.ForeColor = System.Drawing.Color.Black
                    SEL_025.Enabled = True
                End If
                If g有無f2(25) = 1 Then
                    移送02.Enabled = True : 移送02.ForeColor = System.Drawing.Color.Black
                    SEL_026.Enabled = True
                End If
                If g有無f2(26) = 1 Then
                    高額02.Enabled = True : 高額02.ForeColor = System.Drawing.Color.Black
                    SEL_027.Enabled = True
                End If
                If g有無f2(27) = 1 Then
                    介護02.Enabled = True : 介護02.ForeColor = System.Drawing.Color.Black
                    SEL_028.Enabled = True
                End If

                '公一人
                If g有無f2(31) = 1 Then
                    徴収03.Enabled = True : 徴収03.ForeColor = System.Drawing.Color.Black
                    SEL_029.Enabled = True
                End If
                If g有無f2(32) = 1 Then
                    CTableButton03.Enabled = True : CTableButton03.ForeColor = System.Drawing.Color.Blue
                    SEL_030.Enabled = True
                End If
                If g有無f2(33) = 1 Then
                    食事03.Enabled = True : 食事03.ForeColor = System.Drawing.Color.Black
                    SEL_031.Enabled = True
                End If
                If g有無f2(34) = 1 Then
                    療養03.Enabled = True : 療養03.ForeColor = System.Drawing.Color.Black
                    SEL_032.Enabled = True
                End If
                If g有無f2(35) = 1 Then
                    移送03.Enabled = True : 移送03.ForeColor = System.Drawing.Color.Black
                    SEL_033.Enabled = True
                End If
                If g有無f2(36) = 1 Then
                    高額03.Enabled = True : 高額03.ForeColor = System.Drawing.Color.Black
                    SEL_034.Enabled = True
                End If
                If g有無f2(37) = 1 Then
                    介護03.Enabled = True : 介護03.ForeColor = System.Drawing.Color.Black
                    SEL_035.Enabled = True
                End If

                '一人参
                If g有無f2(41) = 1 Then
                    徴収04.Enabled = True : 徴収04.ForeColor = System.Drawing.Color.Black
                    SEL_036.Enabled = True
                End If
                If g有無f2(選択数) = 1 Then
                    CTableButton04.Enabled = True : CTableButton04.ForeColor = System.Drawing.Color.Blue
                    SEL_037.Enabled = True
                End If
                If g有無f2(43) = 1 Then
                    食事04.Enabled = True : 食事04.ForeColor = System.Drawing.Color.Black
                    SEL_038.Enabled = True
                End If
                If g有無f2(44) = 1 Then
                    療養04.Enabled = True : 療養04.ForeColor = System.Drawing.Color.Black
                    SEL_039.Enabled = True
                End If
                If g有無f2(45) = 1 Then
                    移送04.Enabled = True : 移送04.ForeColor = System.Drawing.Color.Black
                    SEL_040.Enabled = True
                End If
                If g有無f2(46) = 1 Then
                    高額04.Enabled = True : 高額04.ForeColor = System.Drawing.Color.Black
                    SEL_041.Enabled = True
                End If
                If g有無f2(47) = 1 Then
                    介護04.Enabled = True : 介護04.ForeColor = System.Drawing.Color.Black
                    SEL_042.Enabled = True
                End If

                Dim i As Integer
                ' This loop clears the tick from every SEL_ checkbox that the flags above left
                ' disabled, so an earlier selection cannot remain once its item is unavailable;
                ' enabled boxes keep their state. For example, i = 7 formats as "SEL_007". Each
                ' name from SEL_001 up to 選択数 must resolve through Page.FindControl to a CheckBox;
                ' otherwise the cast yields Nothing and reading Enabled throws.
                For i = 1 To 選択数
                    If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False Then
                        CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
                    End If
                Next

            ' Outside mode 3, SEL_ checkboxes are neither enabled nor cleared here.
            Case False

        End Select

        ' The batch button is enabled only for modes 2 and 3; mode 1 does not enable it in this
        ' method.
        If 処理2.Checked = True Or 処理3.Checked = True Then
            一括処理.Enabled = True : 一括処理.ForeColor = System.Drawing.Color.Navy
        End If

        ' The caption follows SelStatus(): 選択処理 when it returns True, otherwise 一括処理. It is
        ' recomputed on every call whatever the mode.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    '=========================================================================================
    '   ボタンイベント
    '=========================================================================================
    Protected Sub 処理1_CheckedChanged(sender As Object, e As System.EventArgs) Handles 処理1.CheckedChanged
        ' Each mode change reruns the full state computation, so the enabled set reflects the
        ' modes checked now rather than the previous choice.
        Call Prs_ボタンCtrl()
    End Sub
    Protected Sub 処理2_CheckedChanged(sender As Object, e As System.EventArgs) Handles 処理2.CheckedChanged
        Call Prs_ボタンCtrl()
    End Sub
    Protected Sub 処理3_CheckedChanged(sender As Object, e As System.EventArgs) Handles 処理3.CheckedChanged
        Call Prs_ボタンCtrl()
    End Sub


    ''' <summary>
    ''' Prepares the shared parameters before any action. It derives the fiscal year from gﾈﾝｹﾞﾂ,
    ''' records wDIV and this menu as the return page, blanks the three menu strings and the six kbn
    ''' values, saves the object to Session("Param"), and mirrors the values into the page fields
    ''' that the click handlers read.
    ''' </summary>
    Private Sub Prs_ParamSet(wDIV As Integer)

        ' The two-digit month selects the year: months 01 to 05 belong to the previous year and 06
        ' to 12 to the current one. Left takes the first four characters of gﾈﾝｹﾞﾂ's text, so that
        ' text must begin with the year. For a value whose text starts with year Y, a March value
        ' gives (Y-1)/01/01 and a July value gives Y/01/01. The string ranges compare correctly
        ' because both bounds have two digits.
        Select Case Parameters.gﾈﾝｹﾞﾂ.ToString("MM")
            Case "01" To "05"
                ' Subtracting 1 converts the four-character text to a number, so a non-numeric
                ' prefix would fail at this step.
                Parameters.gﾈﾝﾄﾞ = (Left(Parameters.gﾈﾝｹﾞﾂ, 4) - 1) & "/" & "01" & "/" & "01"
            Case "06" To "12"
                Parameters.gﾈﾝﾄﾞ = Left(Parameters.gﾈﾝｹﾞﾂ, 4) & "/" & "01" & "/" & "01"
        End Select

        ' Every handler in this class passes 0, so gdiv and _division are 0 on these paths.
        Parameters.gdiv = wDIV
        Parameters.gmenu = "TGMENU.aspx"
        Parameters.gmenu1 = ""
        Parameters.gmenu2 = ""
        Parameters.gmenu3 = ""
        Parameters.gikbn1 = 0
        Parameters.gikbn2 = 0
        Parameters.gikbn3 = 0
        Parameters.gskbn1 = ""
        Parameters.gskbn2 = ""
        Parameters.gskbn3 = ""
        ' This is stored only after all the fields above are set, so whatever reads
        ' Session("Param") sees this menu as gmenu and the derived fiscal year.
        Session("Param") = Parameters
        ' The page fields are refreshed from Parameters here, and the click handlers pass these
        ' fields rather than Parameters to _monthlyUpdater and the log, so Prs_ParamSet must run
        ' before them.
        prefectureCode = Parameters.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerCode = Parameters.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = Parameters.gﾈﾝｹﾞﾂ
        fiscalYear = Parameters.gﾈﾝﾄﾞ
        _division = Parameters.gdiv
        gikbn1 = Parameters.gikbn1
        gikbn2 = Parameters.gikbn2
        gikbn3 = Parameters.gikbn3
        gskbn1 = Parameters.gskbn1
        gskbn2 = Parameters.gskbn2
        gskbn3 = Parameters.gskbn3

    End Sub

    ''' <summary>
    ''' Each group button handler follows the same order: Prs_処理Ctrl, then Prs_ParamSet(0), then one
    ''' branch per checked mode. 徴収00 handles the 総括 collection item, item position 1.
    ''' </summary>
    Protected Sub 徴収00_Click(sender As Object, e As EventArgs) Handles 徴収00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            ' The updater receives fiscal year, month, prefecture, insurer and division before the
            ' two calls. The 前 step takes the division, and 全更 then runs without arguments. Close
            ' sits in Finally so it runs even when either step throws; the exception still
            ' propagates and skips the redirect.
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.徴収金前(_division)
                _monthlyUpdater.徴収金全更()
            Finally
                _monthlyUpdater.Close()
            End Try
            ' Response.Redirect with one argument ends the current response, so the mode 2 and
            ' mode 3 checks below are not reached after it.
            Response.Redirect("徴収金画.aspx")
        End If

        If 処理2.Checked Then
            Dim url As String
            url = ""
            ' The code after the comma is the two-digit item position also used by g有無f2, so 01
            ' stands for 徴収.
            url += "TKOUSHIN.aspx?P=TG"
            url += ",01"
            ' The log entry is written before the redirect because nothing after Response.Redirect
            ' runs.
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　徴収金（全体）", "")
            Response.Redirect(url)
        End If

        If 処理3.Checked Then
            ' The print selection number equals the item position: 1 for 徴収, 2 for Ｃ表, up to 6 for
            ' 高額.
            PriSelSet(1)
            ' This branch has no Response.Redirect. After requesting the print window it calls
            ' tan.TGSJ印 with month, prefecture and insurer, writes the log and finishes with
            ' Prs_状況Set.
            Call Window_Open("TPRINT.aspx?P=TG", "徴収金等整理簿")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　徴収金（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This is the same flow as 徴収00 for the 総括 Ｃ表 item: 保険給付前 then 保険給付全更 in mode 1, code 02 in
    ''' mode 2, and print selection 2 in mode 3.
    ''' </summary>
    Protected Sub Ｃ表00_Click(sender As Object, e As EventArgs) Handles CTableButton00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.保険給付前(_division)
                _monthlyUpdater.保険給付全更()
            Finally
                _monthlyUpdater.Close()
            End Try
            ' The redirect comes after the Finally block, so the updater is already closed when
            ' the entry screen for this item is requested.
            Response.Redirect("保険給付画.aspx")
        End If

        If 処理2.Checked Then
            Dim url As String
            url = ""
            url += "TKOUSHIN.aspx?P=TG"
            ' 02 is the Ｃ表 item position.
            url += ",02"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　Ｃ保険（全体）", "")
            Response.Redirect(url)
        End If

        If 処理3.Checked Then
            PriSelSet(2)
            Call Window_Open("TPRINT.aspx?P=TG", "月報Ｃ表・保険給付状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　Ｃ保険（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This is the 食事差額 flow for 総括, item 3: 食事差額前 then 食事差額全更 in mode 1, code 03 in mode 2, and
    ''' print selection 3.
    ''' </summary>
    Protected Sub 食事00_Click(sender As Object, e As EventArgs) Handles 食事00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.食事差額前(_division)
                _monthlyUpdater.食事差額全更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("食事差額画.aspx")
        End If

        If 処理2.Checked Then
            Dim url As String
            url = ""
            url += "TKOUSHIN.aspx?P=TG"
            url += ",03"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　食事差額（全体）", "")
            Response.Redirect(url)
        End If

        If 処理3.Checked Then
            PriSelSet(3)
            Call Window_Open("TPRINT.aspx?P=TG", "食事療養・生活療養費差額支給分")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　食事差額（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' 療養00 has only modes 1 and 3, which matches mode 2 never enabling it. Its mode 1 branch calls
    ''' only 療養費前, with no 全更 step.
    ''' </summary>
    Protected Sub 療養00_Click(sender As Object, e As EventArgs) Handles 療養00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.療養費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("療養費画.aspx")
        End If

        If 処理3.Checked Then
            ' Print selection 4 matches 療養's item position.
            PriSelSet(4)
            Call Window_Open("TPRINT.aspx?P=TG", "療養費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　療養費（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' 移送00 mirrors 療養00: it has no mode 2 branch, runs only 移送費前 in mode 1, and uses print
    ''' selection 5.
    ''' </summary>
    Protected Sub 移送00_Click(sender As Object, e As EventArgs) Handles 移送00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.移送費前(_division)
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("移送費画.aspx")
        End If

        If 処理3.Checked Then
            PriSelSet(5)
            Call Window_Open("TPRINT.aspx?P=TG", "移送費に関する基礎資料")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　移送費（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' This is the 高額療養 flow for 総括, item 6: 高額療養前 then 高額療養全更 in mode 1, code 06 in mode 2, and
    ''' print selection 6.
    ''' </summary>
    Protected Sub 高額00_Click(sender As Object, e As EventArgs) Handles 高額00.Click
        Call Prs_処理Ctrl()

        Call Prs_ParamSet(0)
        If 処理1.Checked Then
            _monthlyUpdater.Open()
            Try
                _monthlyUpdater.gﾈﾝﾄﾞ = fiscalYear
                _monthlyUpdater.gﾈﾝｹﾞﾂ = yearMonth
                _monthlyUpdater.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = prefectureCode
                _monthlyUpdater.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = insurerCode
                _monthlyUpdater.gdiv = _division
                _monthlyUpdater.高額療養前(_division)
                _monthlyUpdater.高額療養全更()
            Finally
                _monthlyUpdater.Close()
            End Try
            Response.Redirect("高額療養画.aspx")
        End If

        If 処理2.Checked Then
            Dim url As String
            url = ""
            url += "TKOUSHIN.aspx?P=TG"
            ' 06 follows the item position. Codes 04 and 05 are never built here because 療養00 and
            ' 移送00 have no mode 2 branch.
            url += ",06"
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理　高額療養（全体）", "")
            Response.Redirect(url)
        End If

        If 処理3.Checked Then
            PriSelSet(6)
            Call Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（全体）", "")
            ' As in the other mode 3 branches, status is refreshed only after the print request
            ' and the log entry.
            Call Prs_状況Set()
        End If

    End Sub

End Class
