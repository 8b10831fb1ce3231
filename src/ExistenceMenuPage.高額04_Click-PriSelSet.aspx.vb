' Handles the events of a monthly processing menu page: buttons that prepare data through
' _monthlyUpdater and tan, then redirect, open print or preview windows, or show alerts, and a
' year/month dropdown pair that updates the shared parameters. Every database sequence opens
' _monthlyUpdater, copies fiscalYear, yearMonth, prefectureCode and insurerCode into it, runs its
' steps in a fixed order and closes it in a Finally block. Print requests first fill Psel.Sel
' through PriSelSet and store it in session under "PriSel" before the print window is registered.
' Window_Open and JMsgBox only register client script, so the window or alert appears after the
' whole server-side handler has finished.
Option Explicit On

Imports System.Web.UI.WebControls

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Per-screen flags; 選択F is declared without bounds, so it holds Nothing until something ReDims
    ''' it.
    ''' </summary>
    Private Structure MenuF '画面項目フラグ
        Public 処理F As Integer '処理マスタ
        Public 被保F As Integer '被保険者マスタ
        Public 複保F As Integer '複数世帯マスタ
        Public 継続F As String '継続退職区分
        Public 再設F As Integer '再設定フラグ
        Public 選択F() As Integer
    End Structure

    ''' <summary>
    ''' With 処理1 checked, runs the pre-processing step and moves to the screen; with 処理3 checked,
    ''' prints only item 41.
    ''' </summary>
    Protected Sub 高額04_Click(sender As Object, e As EventArgs) Handles 高額04.Click
        '高額療養画面へ連動 処理コントロールAUTO
        Prs_処理Ctrl()
        Prs_ParamSet(4)  '高額療養
        If 処理1.Checked Then
            ' Close sits in Finally so the updater is closed even when 高額療養前 throws; that
            ' exception is not caught here, so the redirect below is then skipped.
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
            ' Response.Redirect with one argument ends the response, so when 処理1 is checked the
            ' 処理3 block below is never reached.
            Response.Redirect("高額療養画.aspx")
        End If
        If 処理3.Checked Then
            ' 41 selects only that item: Psel.Sel(41) becomes 1 and all other slots 0, provided
            ' 選択数 is at least 41.
            PriSelSet(41)
            ' Only registers the popup; TGSJ印, the log entry and Prs_状況Set below all run before
            ' the browser opens it.
            Window_Open("TPRINT.aspx?P=TG", "高額療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額療養（未就）", "")
            Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as 高額04_Click, with the combined-care step and screen, and a print selection
    ''' limited to the last checkbox index.
    ''' </summary>
    Protected Sub 介護04_Click(sender As Object, e As EventArgs) Handles 介護04.Click
        '高額介護合算画面へ連動 処理コントロールAUTO
        Prs_処理Ctrl()
        Prs_ParamSet(4)  '高額療養
        If 処理1.Checked Then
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
        If 処理3.Checked Then
            ' Passing 選択数 makes only the highest index 1; e.g. with 42 slots, Psel.Sel(42) = 1 and
            ' slots 1 to 41 are 0.
            PriSelSet(選択数)
            Window_Open("TPRINT.aspx?P=TG", "高額介護合算療養費支払状況")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理　高額介護（未就）", "")
            Prs_状況Set()
        End If
    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Window_Open("PDF/HELP_PELNENIA01.pdf", "ヘルプ")
    End Sub

    ''' <summary>
    ''' Builds the AK copy of the C tables and previews it; refused while status flag 3 is still 0.
    ''' </summary>
    Protected Sub 転記前プレC1_Click(sender As Object, e As EventArgs) Handles 転記前プレC1.Click
        '運営状況Ｃ表（A302）を表示する
        If g状況f(3) = 0 Then
            JMsgBox("注意", "「更新処理」が終了していません！\n「更新処理」を行って下さい。")
            Return
        End If
        Prs_ParamSet(0)
        Try
            ' Open is inside Try, so if it throws the Finally still calls Close and the alert
            ' shows the message.
            _monthlyUpdater.Open()
            _monthlyUpdater.FiscalYear = fiscalYear 'C表のテーブルは、GETUC0,GETUC02,GETUC03,GETUC04,GETUC05であること
            _monthlyUpdater.YearMonth = yearMonth
            _monthlyUpdater.PrefectureCode = prefectureCode
            _monthlyUpdater.InsurerNumber = insurerCode   'C表のテーブルは、GETUC0,GETUC02,GETUC03,GETUC04,GETUC05であること
            ' Clears the AK tables first, so the preview reflects only this run.
            _monthlyUpdater.GC0_AK削() '' GETUC0_AKから02,03,04,05まで
            '繰返し処理（Ｃ表の作成）　１から５までを繰り返す
            For hKBN As Integer = 1 To 5
                _monthlyUpdater.保険給付前(hKBN)
                _monthlyUpdater.保険給付作1(hKBN)
                _monthlyUpdater.保険給付作2(hKBN)
            Next
            _monthlyUpdater.保険給付前(0)  '橙書　　計算の前処理
            _monthlyUpdater.保険給付全更()
            ' The four tan steps take only yearMonth, prefectureCode and insurerCode, not the
            ' values set on _monthlyUpdater.
            tan.TG作成(yearMonth, prefectureCode, insurerCode)
            tan.TG更新(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ作(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ前(yearMonth, prefectureCode, insurerCode)

            ' Same call for each of the five AK table names; only the table argument changes.
            _monthlyUpdater.GC0前("GETUC0_AK", fiscalYear, yearMonth, prefectureCode, insurerCode) 'AK
            _monthlyUpdater.GC0前("GETUC02_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC03_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC04_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC05_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)

            ' Preview variants of the transfer steps, followed by updates 41 and 43 with argument
            ' 0.
            _monthlyUpdater.月報転記1_前()
            _monthlyUpdater.月報転記2_前()
            _monthlyUpdater.月報転記3_前()
            _monthlyUpdater.月報転記4_前()
            _monthlyUpdater.月報転記5_前()
            _monthlyUpdater.GC0更41_AK(0)
            _monthlyUpdater.GC0更43_AK(0)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "転記前プレビューＣ表（１）", "")
            ' Reached only if every step above succeeded; any exception skips the log and the
            ' window and shows ex.Message instead.
            Window_Open("GC0印61_AK.aspx", "印刷画面")
        Catch ex As Exception
            JMsgBox("「転記前プレビュー」に失敗しました。", ex.Message)
        Finally
            _monthlyUpdater.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Identical sequence to 転記前プレC1_Click; only the log text and the preview page differ.
    ''' </summary>
    Protected Sub 転記前プレC3_Click(sender As Object, e As EventArgs) Handles 転記前プレC3.Click
        '   運営状況Ｃ表（A401）を表示する
        If g状況f(3) = 0 Then
            JMsgBox("注意", "「更新処理」が終了していません！\n「更新処理」を行って下さい。")
            Return
        End If
        Prs_ParamSet(0)
        Try
            _monthlyUpdater.Open()
            _monthlyUpdater.FiscalYear = fiscalYear 'C表のテーブルは、GETUC0,GETUC02,GETUC03,GETUC04,GETUC05であること
            _monthlyUpdater.YearMonth = yearMonth
            _monthlyUpdater.PrefectureCode = prefectureCode
            _monthlyUpdater.InsurerNumber = insurerCode   'C表のテーブルは、GETUC0,GETUC02,GETUC03,GETUC04,GETUC05であること
            _monthlyUpdater.GC0_AK削()
            '繰返し処理（Ｃ表の作成）　１から５までを繰り返す
            For hKBN As Integer = 1 To 5
                _monthlyUpdater.保険給付前(hKBN)
                _monthlyUpdater.保険給付作1(hKBN)
                _monthlyUpdater.保険給付作2(hKBN)
            Next
            _monthlyUpdater.保険給付前(0)  '橙書　　計算の前処理
            _monthlyUpdater.保険給付全更()
            tan.TG作成(yearMonth, prefectureCode, insurerCode)
            tan.TG更新(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ作(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ前(yearMonth, prefectureCode, insurerCode)

            _monthlyUpdater.GC0前("GETUC0_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC02_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC03_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC04_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC05_AK", fiscalYear, yearMonth, prefectureCode, insurerCode)

            _monthlyUpdater.月報転記1_前()
            _monthlyUpdater.月報転記2_前()
            _monthlyUpdater.月報転記3_前()
            _monthlyUpdater.月報転記4_前()
            _monthlyUpdater.月報転記5_前()
            _monthlyUpdater.GC0更41_AK(0)
            _monthlyUpdater.GC0更43_AK(0)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "転記前プレビューＣ表（３）", "")
            ' Opens the 53 preview page instead of the 61 one.
            Window_Open("GC0印53_AK.aspx", "印刷画面")
        Catch ex As Exception
            JMsgBox("「転記前プレビュー」に失敗しました。", ex.Message)
        Finally
            _monthlyUpdater.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the full sequence against the regular tables instead of the AK ones; unlike the
    ''' previews, it checks no status flag first and deletes nothing beforehand.
    ''' </summary>
    Protected Sub 月報転記_Click(sender As Object, e As EventArgs) Handles 月報転記.Click
        '月報Ｃ表（A302）に事業年報の内容を転記する
        Prs_ParamSet(0)
        Try
            _monthlyUpdater.Open()
            _monthlyUpdater.FiscalYear = fiscalYear
            _monthlyUpdater.YearMonth = yearMonth
            _monthlyUpdater.PrefectureCode = prefectureCode
            _monthlyUpdater.InsurerNumber = insurerCode
            '繰返し処理（Ｃ表の作成）　１から５までを繰り返す
            For hKBN As Integer = 1 To 5
                _monthlyUpdater.保険給付前(hKBN)
                _monthlyUpdater.保険給付作1(hKBN)
                _monthlyUpdater.保険給付作2(hKBN)
            Next
            _monthlyUpdater.保険給付前(0)  '橙書　　計算の前処理
            _monthlyUpdater.保険給付全更()
            tan.TG作成(yearMonth, prefectureCode, insurerCode)
            tan.TG更新(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ作(yearMonth, prefectureCode, insurerCode)
            tan.TGSJ前(yearMonth, prefectureCode, insurerCode)

            ' Regular table names here, where the previews pass the _AK names.
            _monthlyUpdater.GC0前("GETUC0", fiscalYear, yearMonth, prefectureCode, insurerCode) 'AKではない。（通常の。新規契約以降は必要なし）
            _monthlyUpdater.GC0前("GETUC02", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC03", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC04", fiscalYear, yearMonth, prefectureCode, insurerCode)
            _monthlyUpdater.GC0前("GETUC05", fiscalYear, yearMonth, prefectureCode, insurerCode)

            ' Called with the three codes and 0 before the five transfer steps.
            _monthlyUpdater.GS画(yearMonth, prefectureCode, insurerCode, 0) ''すとされていなければ　ＧＣ０跡地から計算
            _monthlyUpdater.月報転記1()
            _monthlyUpdater.月報転記2()
            _monthlyUpdater.月報転記3()
            _monthlyUpdater.月報転記4()
            _monthlyUpdater.月報転記5()
            ' Unlike the previews, update 42 also runs between 41 and 43.
            _monthlyUpdater.GC0更41(0)
            _monthlyUpdater.GC0更42(0)
            _monthlyUpdater.GC0更43(0)
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "月報転記", "")
            ' The success alert is registered only after every step and the log entry have
            ' completed.
            JMsgBox("転記完了", "事業月報Ｃ表への転記を行いました。")
        Catch ex As Exception
            JMsgBox("「事業月報転記」に失敗しました。", ex.Message)
        Finally
            _monthlyUpdater.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the regular 61 preview unless the Exist check on GETUC0 returns True, in which case
    ''' the user is told to run the transfer first.
    ''' </summary>
    Protected Sub 月報C1プレ_Click(sender As Object, e As EventArgs) Handles 月報C1プレ.Click
        '運営状況Ｃ表（A302）を表示する
        Dim wTable As String = "GETUC0"
        ' The codes are concatenated into the condition text as TCD = … and HCD = …, with 2 and
        ' yearMonth as the other arguments.
        If _common.Exist(2, yearMonth, wTable, "TUKI", "TCD = " & prefectureCode & " and HCD = " & insurerCode) = True Then
            JMsgBox("注意", "「事業月報転記」が実行されていません！\n「事業月報転記」ボタンを実行して下さい。")
            Return
        End If
        Window_Open("GC0印61.aspx", "印刷画面")
    End Sub

    ''' <summary>
    ''' Same check as 月報C1プレ_Click, opening the 53 page.
    ''' </summary>
    Protected Sub 月報C3プレ_Click(sender As Object, e As EventArgs) Handles 月報C3プレ.Click
        Dim wTable As String = "GETUC0"
        If _common.Exist(2, yearMonth, wTable, "TUKI", "TCD = " & prefectureCode & " and HCD = " & insurerCode) = True Then
            JMsgBox("注意", "「事業月報転記」が実行されていません！\n「事業月報転記」ボタンを実行して下さい。")
            Return
        End If
        Window_Open("GC0印53.aspx", "印刷画面")
    End Sub

    ''' <summary>
    ''' Batch button: with 処理2 checked it redirects to the update page; with 処理3 checked it prints
    ''' the checked items, or everything when none are checked.
    ''' </summary>
    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click
        ' The status guard applies only to the update path; printing with 処理3 alone skips it.
        If 処理2.Checked AndAlso g状況f(2) = 0 Then '処理()マスタ,　申請書（once版)）がない場合の処理
            JMsgBox("入力処理が終了していません！", "入力処理を行って下さい。")
            Return
        End If

        Prs_処理Ctrl()
        If 処理2.Checked Then  ' 自動更新 更新処理
            Dim wParam As String = ""
            ' Builds TKOUSHIN.aspx?P=TG,99, so the P query value reads TG,99, with 99 marking the
            ' batch update.
            wParam += "TKOUSHIN.aspx?P=TG"
            wParam += ",99"     '一括更新
            _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "更新処理（一括）", "")
            ' Ends the response, so with both 処理2 and 処理3 checked only the update runs.
            Response.Redirect(wParam)
        End If
        If 処理3.Checked Then
            Prs_ParamSet(0)  '要らない　なぜか！
            ' Same test that relabels this button, so the label and the chosen mode agree.
            If SelStatus() = True Then
                PriSelSet(999) '999＝グリッド選択１
                _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理（選択）", "")
            Else
                PriSelSet(0) '0＝事業全部
                _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameBox.Text, "地単月次", "印刷処理（一括）", "")
            End If
            Window_Open("TPRINT.aspx?P=TG", "一括印刷")
            tan.TGSJ印(yearMonth, prefectureCode, insurerCode)
            Prs_状況Set()
            Return
        End If
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Passing False lets the page lifecycle finish instead of ending the response at once; the
        ' browser still follows the redirect.
        Response.Redirect("TMENU.aspx", False)
    End Sub

    ''' <summary>
    ''' Opens a 900×750 scrollable, resizable window at the top-left with pTitle as the window name.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim rnd As System.Random = New Random()
        ' The key varies per call, e.g. 42 becomes Key00042, so several windows in one request
        ' register separate scripts instead of being dropped as duplicates of one key.
        Dim key = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & key.ToString("00000"), "<script type='text/javascript'>" &
                                           "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" &
                                           "</script>")

    End Sub

    ''' <summary>
    ''' Shows a two-line alert in the browser; the \n in the messages is passed through literally
    ''' and read by JavaScript as a line break.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Line breaks and both quote kinds are removed from the second message so text such as
        ' ex.Message cannot end the JavaScript string literal early.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key Mess1 means only the first alert registered in a request is emitted.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>" & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " & "</script>")

    End Sub

    ''' <summary>
    ''' For the one year the code checks, keeps the era shown in the year list consistent with the
    ''' chosen month by moving the selection one item forward.
    ''' </summary>
    Private Sub Gengou_Sel()
        '2019年に改元される前後の半年が平成→令和、令和→平成に表示がおかしくなるバグを対応
        Dim year As String = NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4)
        If year = "2019" Then
            Dim nengetsu As Double = CDbl(NenGetsuM.Items(NenGetsuM.SelectedIndex).Value)
            ' Months 5 and later with a 平成 entry selected move to the next item; months 1 to 4
            ' with a 令和 entry selected do the same.
            If nengetsu > 4 Then
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("平成") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            Else
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("令和") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            End If
        End If
    End Sub

    Protected Sub NenGetsuM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuM.SelectedIndexChanged
        Gengou_Sel()
    End Sub

    Protected Sub NenGetsuY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuY.SelectedIndexChanged
        Gengou_Sel()
    End Sub

    ''' <summary>
    ''' Returns True when the selected year and month were applied or were already current, and
    ''' False after logging an exception.
    ''' </summary>
    Private Function SetNengetsuFromNengetsuList() As Boolean '年月変更
        SetNengetsuFromNengetsuList = False
        'ドロップダウンのセレクトチェンジでパラメータの年月を変更する
        'パラメータの年月は表示処理での処理年月とする
        Dim wOldNen As Date = yearMonth
        Dim wNen As Date
        ' Builds the first day of the chosen month from the year value's first four characters and
        ' the month value, as text in year/month/01 form read by CDate.
        wNen = CDate(NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) & "/" & NenGetsuM.Items(NenGetsuM.SelectedIndex).Value & "/01")
        Try
            ' Session("Param") is rewritten only when the date actually changes.
            If yearMonth.Equals(wNen) = True Then
            Else
                yearMonth = wNen
                Parameters.gﾈﾝｹﾞﾂ = yearMonth
                Session("Param") = Parameters
            End If
            SetNengetsuFromNengetsuList = True
        Catch ex As Exception
            ' Restores the previous date so a failed update leaves yearMonth unchanged.
            yearMonth = wOldNen
            Dim wIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wBrow As String = Request.Browser.Browser & Request.Browser.Version
            Dim wUSER As String = guserid
            ' guserid is empty when the page is reached without logging in, so the session user id
            ' is used if one exists.
            If wUSER = "" AndAlso Not (Session("USERID") Is Nothing) Then  'ログインせず、すぐアドレスバーに記入し飛んでくる場合、userid はない。
                wUSER = CStr(Session("USERID"))
            End If
            ' Log line holds client IP, browser and version, user, this method's name, and the
            ' exception's source, target site and message.
            Dim wstr As String = String.Format("USERIP={0} BROWSER={1} USER={2} {3}  {4}:{5}:{6}",
                                               wIP, wBrow, wUSER, System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Source, ex.TargetSite.ToString(), ex.Message)
            _common.LogWrite(wstr)
        End Try
        SetNengetsuFromNengetsuList = SetNengetsuFromNengetsuList
    End Function

    ''' <summary>
    ''' One handler for all 42 selection checkboxes; it only relabels the batch button.
    ''' </summary>
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles SEL_001.CheckedChanged, SEL_002.CheckedChanged, SEL_003.CheckedChanged, SEL_004.CheckedChanged, SEL_005.CheckedChanged, SEL_006.CheckedChanged, SEL_007.CheckedChanged, SEL_008.CheckedChanged, SEL_009.CheckedChanged, SEL_010.CheckedChanged, SEL_011.CheckedChanged, SEL_012.CheckedChanged,
        SEL_013.CheckedChanged, SEL_014.CheckedChanged, SEL_015.CheckedChanged, SEL_016.CheckedChanged, SEL_017.CheckedChanged, SEL_018.CheckedChanged, SEL_019.CheckedChanged, SEL_020.CheckedChanged, SEL_021.CheckedChanged, SEL_022.CheckedChanged, SEL_023.CheckedChanged, SEL_024.CheckedChanged, SEL_025.CheckedChanged, SEL_026.CheckedChanged, SEL_027.CheckedChanged, SEL_028.CheckedChanged, SEL_029.CheckedChanged, SEL_030.CheckedChanged, SEL_031.CheckedChanged, SEL_032.CheckedChanged, SEL_033.CheckedChanged, SEL_034.CheckedChanged, SEL_035.CheckedChanged, SEL_036.CheckedChanged, SEL_037.CheckedChanged,
        SEL_038.CheckedChanged, SEL_039.CheckedChanged, SEL_040.CheckedChanged, SEL_041.CheckedChanged, SEL_042.CheckedChanged
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If
    End Sub

    ''' <summary>
    ''' True as soon as any SEL_001 to SEL_n checkbox is checked, n being 選択数; stops at the first
    ''' hit.
    ''' </summary>
    Private Function SelStatus() As Boolean
        SelStatus = False
        For i As Integer = 1 To 選択数
            ' Names are zero-padded to three digits, e.g. 7 gives SEL_007; an index with no such
            ' control makes the cast yield Nothing and the Checked read throws.
            Dim sel1 As CheckBox = CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox)
            If sel1.Checked Then
                SelStatus = True
                Exit For
            End If
        Next
        Return SelStatus
    End Function

    ''' <summary>
    ''' Fills Psel.Sel(1 … 選択数) with 1 or 0 for each print item and stores it in session under
    ''' PriSel.
    ''' </summary>
    Private Sub PriSelSet(wSel As Integer)
        'wSelは０が全部、９９９がグリッド選択、その他はその番号のみ
        If wSel = 0 Then   '全部
            For i As Integer = 1 To 選択数
                ' Grows the array one slot per pass while keeping earlier values, so it ends with
                ' upper bound 選択数 and slot 0 unused.
                ReDim Preserve Psel.Sel(i)
                Psel.Sel(i) = 1
            Next
        ElseIf wSel = 999 Then  'グリッド選択
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                ' Same zero-padded lookup as SelStatus, so the same controls must exist for every
                ' index.
                Dim sel1 As CheckBox = CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox)
                If sel1.Checked Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0
                End If
            Next
        Else 'グループ
            ' Any other value marks only that slot; a value outside 1 to 選択数 leaves every slot 0.
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                If i = wSel Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0
                End If
            Next
        End If
        ' Stored after every branch, so a later request in the session reads the most recent
        ' selection.
        Session("PriSel") = Psel
    End Sub

End Class
