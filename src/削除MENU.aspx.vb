' Deletes monthly subsidy report data for the prefecture and insurer held in the session, over a
' month range and, for CHK_11, a year range. Page_Load copies the session Param into the page
' fields on every request and locks the controls on the first load. The select-all and clear
' buttons and CHK_11 fill or empty the year boxes and lock or unlock them. The delete handler
' normalises and checks the ranges, opens a SubsidyData object, and runs its deletions for each
' ticked box. It then runs the matching TanClass deletions and closes the SubsidyData object in
' Finally, logging and alerting on any exception.
Imports System.Data.OleDb

Partial Class 削除MENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are refilled from the session Param in Page_Load on every request, because a
    ''' new page object is built for each postback.
    ''' </summary>
    Dim guserid As String                 'ユーザーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer       '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer           '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                    '被保険者期間(Ｔ)
    Dim gﾈﾝﾄﾞ As Date                     '被保険者期間(Ｎ)
    Dim gdiv As Integer                   '区分G

    Dim gmenu As String                   'メニュー名
    Dim gikbn1 As Integer                 '移動条件コントロール
    Dim gikbn2 As Integer                 '移動条件コントロール
    Dim gikbn3 As Integer                 '移動条件コントロール

    Dim gskbn1 As String                  '現在位置(MENU,KENSAKU,MEISAI,MEISAI_syosai,MEISAI_Hosei)
    Dim gskbn2 As String                  '現在位置(MENU,KENSAKU,MEISAI,MEISAI_syosai,MEISAI_Hosei)
    Dim gskbn3 As String                  '現在位置(MENU,KENSAKU,MEISAI,MEISAI_syosai,MEISAI_Hosei)

    Dim gchkkey As String                 'チェックリストキー
    ''' <summary>
    ''' Nine empty entries by default; Page_Load replaces the whole array when the session holds an
    ''' UpdChk array.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}         'チェックリスト

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Overwritten by the session Param in Page_Load before any field is read from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    Dim tan As New TanClass


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("Param") Is Nothing Then
            ' With no session Param the redirect ends the response, so the copying below does not
            ' run.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Example: fiscal year 2023, month 2024/03, prefecture 5, insurer 7 and division 1 give
        ' "2023"&"202403"&"05"&"007"&"01" = "20232024030500701", always 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The stored array replaces the nine-empty default.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Setup runs on the first load only; on postbacks the controls keep their state through
        ' view state.
        If Not (IsPostBack) Then

            地単月報データ削除処理の実行.OnClientClick = "return confirm('選択されている、地単データの削除を行います。よろしいですか？');"

            連合会電算リスト.ReadOnly = True
            徴収金等整理簿分.ReadOnly = True
            保険給付状況.ReadOnly = True
            食事療養差額支給.ReadOnly = True
            療養費.ReadOnly = True
            移送費.ReadOnly = True
            高額療養費.ReadOnly = True
            高額介護合算.ReadOnly = True

            ヘルプ.Visible = False

            連合会電算リスト.Attributes.Add("onfocus", "this.select();")
            徴収金等整理簿分.Attributes.Add("onfocus", "this.select();")
            保険給付状況.Attributes.Add("onfocus", "this.select();")
            食事療養差額支給.Attributes.Add("onfocus", "this.select();")
            療養費.Attributes.Add("onfocus", "this.select();")
            移送費.Attributes.Add("onfocus", "this.select();")
            高額療養費.Attributes.Add("onfocus", "this.select();")
            高額介護合算.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets a typed value replace the old one.
            SYM.Attributes.Add("onfocus", "this.select();")
            EYM.Attributes.Add("onfocus", "this.select();")
            SYY.Attributes.Add("onfocus", "this.select();")
            EYY.Attributes.Add("onfocus", "this.select();")

            ' The year boxes stay locked until CHK_11 or the select-all button unlocks them.
            SYY.ReadOnly = True
            EYY.ReadOnly = True

            ' Posts back at once so CHK_11_CheckedChanged can fill and unlock the year boxes.
            CHK_11.AutoPostBack = True

            NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
            TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("保険者マスタ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")

            Text09.ReadOnly = True
            Text10.ReadOnly = True
            Text12.ReadOnly = True
            Text13.ReadOnly = True
            Text14.ReadOnly = True
            Text15.ReadOnly = True
            Text16.ReadOnly = True
            Text17.ReadOnly = True
            Text18.ReadOnly = True
            Text19.ReadOnly = True
            Text20.ReadOnly = True

            ' These boxes are disabled; the delete handler reads only CHK_01 to CHK_08 and CHK_11.
            CHK_09.Enabled = False
            CHK_10.Enabled = False
            CHK_12.Enabled = False
            CHK_13.Enabled = False
            CHK_14.Enabled = False
            CHK_15.Enabled = False
            CHK_16.Enabled = False
            CHK_17.Enabled = False
            CHK_18.Enabled = False
            CHK_19.Enabled = False
            CHK_20.Enabled = False

            ' Both ends default to the current month, e.g. 2024/03 to 2024/03.
            SYM.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
            EYM.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")

            CHK_01.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Setting CHK_11.Checked in code does not raise CHK_11_CheckedChanged, so the year boxes are
    ''' filled and unlocked here in the same way.
    ''' </summary>
    Protected Sub 月全選択ボタン_Click(sender As Object, e As EventArgs) Handles 月全選択ボタン.Click


        CHK_01.Checked = True
        CHK_02.Checked = True
        CHK_03.Checked = True
        CHK_04.Checked = True
        CHK_05.Checked = True
        CHK_06.Checked = True
        CHK_07.Checked = True
        CHK_08.Checked = True
        CHK_11.Checked = True

        SYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")
        EYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")
        SYY.ReadOnly = False
        EYY.ReadOnly = False

    End Sub

    ''' <summary>
    ''' Mirrors the select-all button, also clearing and relocking the year boxes.
    ''' </summary>
    Protected Sub 月全解除ボタン_Click(sender As Object, e As EventArgs) Handles 月全解除ボタン.Click

        CHK_01.Checked = False
        CHK_02.Checked = False
        CHK_03.Checked = False
        CHK_04.Checked = False
        CHK_05.Checked = False
        CHK_06.Checked = False
        CHK_07.Checked = False
        CHK_08.Checked = False
        CHK_11.Checked = False

        SYY.Text = ""
        EYY.Text = ""
        SYY.ReadOnly = True
        EYY.ReadOnly = True

    End Sub

    Protected Sub 地単月報データ削除処理の実行_Click(sender As Object, e As EventArgs) Handles 地単月報データ削除処理の実行.Click

        Dim sYMD As String
        Dim eYMD As String
        Dim sYR As String
        Dim eYR As String


        ' Full-width input such as "２０２４／０３" becomes "2024/03" so that IsDate and CDate can parse
        ' it.
        SYM.Text = StrConv(SYM.Text, VbStrConv.Narrow)
        EYM.Text = StrConv(EYM.Text, VbStrConv.Narrow)
        SYY.Text = StrConv(SYY.Text, VbStrConv.Narrow)
        EYY.Text = StrConv(EYY.Text, VbStrConv.Narrow)

        ' Month ranges become first-of-month dates, e.g. "2024/03/01"; year ranges become
        ' "2023/01/01".
        sYMD = SYM.Text + "/01"
        eYMD = EYM.Text + "/01"
        sYR = SYY.Text + "/01/01"
        eYR = EYY.Text + "/01/01"

        '削除する様式選択確認
        If CHK_01.Checked = False And CHK_02.Checked = False And CHK_03.Checked = False And _
           CHK_04.Checked = False And CHK_05.Checked = False And CHK_06.Checked = False And _
           CHK_07.Checked = False And CHK_08.Checked = False And CHK_11.Checked = False Then

            JMsgBox("削除条件設定エラー", "削除する様式を選択して下さい。")
            Exit Sub

        End If

        '削除条件確認
        If IsDate(eYMD) = False Then
            ' A blank value marks the range as invalid for the check below. The start is checked
            ' after the end, so when both are bad, focus ends on the start box.
            eYMD = ""
            EYM.Focus()
        End If
        If IsDate(sYMD) = False Then
            sYMD = ""
            SYM.Focus()
        End If
        ' This compares dates, not text, so months with or without a leading zero order
        ' correctly.
        If sYMD <> "" AndAlso eYMD <> "" AndAlso CDate(eYMD) < CDate(sYMD) Then
            ' An end month before the start month is treated as invalid, e.g. 2024/02 to 2024/03
            ' reversed.
            eYMD = ""
            EYM.Focus()
        End If
        ' Each failed check above ends here with a single alert.
        If sYMD = "" Or eYMD = "" Then
            JMsgBox("削除条件設定エラー", "削除条件を全て指定して下さい。")
            Exit Sub
        End If

        '年度が選択されているとき条件を確認する
        If CHK_11.Checked = True Then

            If IsDate(eYR) = False Then
                ' The year range follows the same blank-then-report pattern as the month range.
                eYR = ""
                EYY.Focus()
            End If
            If IsDate(sYR) = False Then
                sYR = ""
                SYY.Focus()
            End If
            ' This compares text. For four-digit years such as "2023/01/01" and "2024/01/01", text
            ' order matches date order.
            If eYR < sYR Then
                eYR = ""
                EYY.Focus()
            End If
            If sYR = "" Or eYR = "" Then
                JMsgBox("削除条件設定エラー", "削除条件を全て指定して下さい。")
                Exit Sub
            End If

        End If

        Dim Hojyo As New SubsidyData
        ' Open runs outside the Try block, so an exception from Open is neither logged nor
        ' followed by Close here.
        Hojyo.Open()

        Try
            ' The prefecture and insurer numbers are set before any deletion runs.
            Hojyo.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            Hojyo.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            If CHK_01.Checked = True Then
                ' Each ticked box runs its own deletion with the month range; only CHK_11 uses the
                ' year range.
                Hojyo.Tafpd削(sYMD, eYMD)
            End If
            If CHK_02.Checked = True Then
                Hojyo.徴収金削(sYMD, eYMD)
            End If
            If CHK_03.Checked = True Then
                Hojyo.保険給付削(sYMD, eYMD)
            End If
            If CHK_04.Checked = True Then
                Hojyo.食事差額削(sYMD, eYMD)
            End If
            If CHK_05.Checked = True Then
                Hojyo.療養費削(sYMD, eYMD)
            End If
            If CHK_06.Checked = True Then
                Hojyo.移送費削(sYMD, eYMD)
            End If
            If CHK_07.Checked = True Then
                Hojyo.高額療養削(sYMD, eYMD)
            End If
            If CHK_08.Checked = True Then
                Hojyo.高介合算削(sYMD, eYMD)
            End If
            If CHK_11.Checked = True Then
                Hojyo.退職振替削(sYR, eYR)
            End If

            ' The TanClass deletions run after all SubsidyData deletions. An exception anywhere
            ' skips every later call in the Try block.
            If CHK_01.Checked = True Then
                '更新履歴レコードを削除する
                tan.TR更新削(sYMD, eYMD, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If
            ' Any of CHK_02 to CHK_08 triggers both record deletions once, not once per box.
            If CHK_02.Checked = True Or CHK_03.Checked = True Or _
               CHK_04.Checked = True Or CHK_05.Checked = True Or _
               CHK_06.Checked = True Or CHK_07.Checked = True Or _
               CHK_08.Checked = True Then
                '柔整和暦別件数レコードを削除する
                tan.TG更新削(sYMD, eYMD, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                tan.TGSJ削(sYMD, eYMD, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If
            If CHK_11.Checked = True Then
                '月計管理マスタを削除する
                tan.TN更新削(sYR, eYR, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                ' Year-range deletions are tied to CHK_11 alone.
                tan.TNSJ削(sYR, eYR, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If

            JMsgBox("削除完了", "選択された様式を削除しました。")

        Catch ex As Exception
            ' The log line reads like "USERIP=… BROWSER=… SSID=… USER=…" followed by the exception
            ' source, method and message.
            Dim uip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim ubn As String = Request.Browser.Browser + Request.Browser.Version
            Dim usn As String = "USERIP=" & uip & " BROWSER=" & ubn & " " & "SSID=" & Session.SessionID & " " & "USER=" & guserid
            cm.LogWrite(usn & " " + "地単月報データ削除処理 " & " " + ex.Source + ":" + ex.TargetSite.ToString + ":" + ex.Message)

            ' JMsgBox strips quotes and line breaks, so the exception text can sit inside the
            ' alert string.
            JMsgBox("地単月報データ削除処理", ex.Message)
        Finally
            ' Close runs on both success and failure once Open has returned.
            Hojyo.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Runs through the AutoPostBack set in Page_Load; unticking also clears the year range.
    ''' </summary>
    Protected Sub CHK_11_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_11.CheckedChanged

        If CHK_11.Checked = True Then
            SYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")
            EYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")
            SYY.ReadOnly = False
            EYY.ReadOnly = False
        Else
            SYY.Text = ""
            EYY.Text = ""
            SYY.ReadOnly = True
            EYY.ReadOnly = True
        End If

    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click

        ' The help button is hidden on first load, so this runs only once that button has been
        ' made visible.
        Call Window_Open("PDF/HELP_PELNENIA05.pdf", "ヘルプ")

    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click

        Response.Redirect("TMENU.aspx")

    End Sub

    ' サブルーチン名	:別ウィンドウの起動処理
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")

        ' The random suffix gives each registration its own key, e.g. 42 becomes "Key00042".
        Dim sKey As Integer = New Random().Next(99999)

        ' The script runs after the page loads and opens the file in a fixed-size window named by
        ' pTitle.
        ClientScript.RegisterStartupScript(Me.GetType(),
                                           "Key" & sKey.ToString("00000"),
                                           "<script type='text/javascript'>" & "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Only the second message is stripped of CR, LF, single quotes and double quotes, so it
        ' cannot end the JavaScript string literal early.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key is always "Mess1", so only the first alert registered in one request is sent.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 + "\n" & pMsg2 & "'); </script>")
    End Sub


End Class
