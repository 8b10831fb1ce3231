''' <summary>
''' Serves a tally-report menu page: the user picks one of seven report types, a month range (three
''' preset ranges built from the fiscal-year date or a hand-typed range) and three category codes
''' chosen in a pop-up selection page, then presses print. Every request starts with fresh fields,
''' so Page_Load first copies the login parameters from Session "Param" into the g-fields, and the
''' handlers recompute the chosen report number from the radio buttons before using it. The
''' selection buttons hand a query description to the pop-up through Session "Select", and the next
''' postback's Page_Load copies the chosen code and name back into the text boxes. On print, the
''' handler validates the inputs and, for most reports, fills 分解ファイル through a fixed sequence of ku1
''' calls between Open and Close. If that table has rows, it writes the range and codes into pm,
''' stores pm back in Session "Param" and opens the matching print page in a new window through a
''' registered startup script.
''' </summary>
Public Class 集計MENU
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ヘルプ As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The seven report radio buttons map by index to report numbers: 集計表選択0 is report 1 and 集計表選択6
    ''' is report 7 (see 集計表選択_Set).
    ''' </summary>
    Protected WithEvents 集計表選択0 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択4 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択5 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計表選択6 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The four range radio buttons map to g集計範囲 1 to 4; 集計範囲0 to 2 are preset ranges and 集計範囲3 is
    ''' the only one that lets the user type the months.
    ''' </summary>
    Protected WithEvents 集計範囲0 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計範囲1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計範囲2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 集計範囲3 As Global.System.Web.UI.WebControls.RadioButton
    ''' <summary>
    ''' Holds a year and month as text in yyyy/MM form; Input_Ctl keeps it read-only unless the
    ''' hand-typed range is chosen.
    ''' </summary>
    Protected WithEvents 開始月 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 上B1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 下B1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 上01 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 上02 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 終了月 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 上B2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 下B2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 下01 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 下02 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 印刷ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 選択CD1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択ボタン1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 選択CD2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択ボタン2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 選択CD3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 選択ボタン3 As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD and HCD show the zero-padded prefecture and insurer numbers, and TNM and HNM show the
    ''' names looked up from them on the first load.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Keeps the last report number as text across postbacks, because g集計表選択 is reset to 1 on every
    ''' request; 集計表選択_CheckedChanged compares against it to tell whether the report really changed.
    ''' </summary>
    Protected WithEvents 現在選択帳票 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Earliest end month allowed for report 7; 集計MENU_Initiate sets it, and the print handler
    ''' compares 終了月 to it as yyyy/MM text.
    ''' </summary>
    Protected WithEvents 合算開始月 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Copied from the session parameter structure on every Page_Load, so these are valid in any
    ''' handler that runs after the load.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date

    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Starts as nine empty strings and is replaced by Session "UpdChk" whenever that entry exists.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Used for single-value lookups (Refer, Refer2) and for writing the error log.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by Session "Param" on each load; the print handler changes its fields and stores it
    ''' back before opening a print page.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    ''' <summary>
    ''' Carries a selection request to the pop-up page and its result back, through Session
    ''' "Select".
    ''' </summary>
    Dim sl As ClsCommon.Sel_Struct = New ClsCommon.Sel_Struct
    ''' <summary>
    ''' Opened and closed within each print request, after its prefecture and insurer numbers are
    ''' set.
    ''' </summary>
    Dim ku1 As New ClsKousin集計
    Dim ku2 As New ClsKousin算出
    Dim ku3 As New ClsKousin更新
    Dim ku4 As New ClsKousin月年

    ''' <summary>
    ''' Report number 1 to 7, reset to 1 on every request; callers must run 集計表選択_Set (or the report
    ''' CheckedChanged handler) before reading it.
    ''' </summary>
    Dim g集計表選択 As Integer = 1
    ''' <summary>
    ''' Range choice 1 to 4, set only by 集計範囲_CheckedChanged.
    ''' </summary>
    Dim g集計範囲 As Integer = 1

    ''' <summary>
    ''' Restores session state on every request, sets up the controls on the first request, and on
    ''' postbacks applies any result the selection pop-up left in Session "Select".
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no parameter structure in the session the user is sent to the login page in timeout
        ' mode; Response.Redirect(url) ends the response, so the code below does not run in that
        ' case.
        If Session("Param") Is Nothing Then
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

        ' Builds a key by joining the fiscal year (4 digits), the year-month (6 digits), the
        ' prefecture number padded to 2, the insurer number padded to 3 and gdiv padded to 2; for
        ' example prefecture 1, insurer 5 and div 2 end the key with "0100502".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        ' Without an UpdChk entry the nine empty defaults stay in place.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If
        ' The first request hides the four 上/下 labels, makes all code and name boxes and both
        ' month boxes read-only, and makes every text select on focus. It sets AutoPostBack on all
        ' radio buttons so each change reaches the server handlers at once, checks the first range
        ' and first report, and then runs 集計MENU_Initiate.
        If IsPostBack = False Then
            上01.Visible = False
            上02.Visible = False
            下01.Visible = False
            下02.Visible = False
            選択CD1.ReadOnly = True
            選択1.ReadOnly = True
            選択CD2.ReadOnly = True
            選択2.ReadOnly = True
            選択CD3.ReadOnly = True
            選択3.ReadOnly = True

            '開始年月をテキスト選択対象にする 
            開始月.Attributes.Add("onfocus", "this.select();")
            終了月.Attributes.Add("onfocus", "this.select();")

            選択CD1.Attributes.Add("onfocus", "this.select();")
            選択1.Attributes.Add("onfocus", "this.select();")
            選択CD2.Attributes.Add("onfocus", "this.select();")
            選択2.Attributes.Add("onfocus", "this.select();")
            選択CD3.Attributes.Add("onfocus", "this.select();")
            選択3.Attributes.Add("onfocus", "this.select();")

            ' The padded code is put into the lookup condition as a bare number, so "01" gives the
            ' condition TCD = 01.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")

            開始月.ReadOnly = True
            終了月.ReadOnly = True
            集計表選択0.AutoPostBack = True
            集計表選択1.AutoPostBack = True
            集計表選択2.AutoPostBack = True
            集計表選択3.AutoPostBack = True
            集計表選択4.AutoPostBack = True
            集計表選択5.AutoPostBack = True
            集計表選択6.AutoPostBack = True

            集計範囲0.AutoPostBack = True
            集計範囲1.AutoPostBack = True
            集計範囲2.AutoPostBack = True
            集計範囲3.AutoPostBack = True

            集計範囲0.Checked = True
            集計表選択0.Checked = True

            '初期設定   990325追加 カーソルを移動します
            Call 集計MENU_Initiate()

            ' Walks only the page's top-level controls and their direct children, and focuses the
            ' first visible, editable TextBox among each parent's children.
            For Each parentCtl As Object In Me.Page.Controls
                For Each childCtl As Object In parentCtl.Controls
                    ' The type test comes first through AndAlso, so the late-bound Visible and
                    ' ReadOnly members are only read on TextBox objects.
                    If childCtl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso (childCtl.Visible = True And childCtl.ReadOnly = False) Then
                        childCtl.Focus()
                        ' Exit For leaves only the inner loop; the outer loop goes on to the next
                        ' parent control.
                        Exit For
                    End If
                Next childCtl
            Next parentCtl
            ' Ends the first-request path, so the pop-up result handling below runs only on
            ' postbacks.
            Exit Sub
        ElseIf Session("Select") IsNot Nothing Then
            ' gSelItem1 and gSelItem2 hold the IDs of the code and name boxes that the pressed
            ' 選択ボタン wrote into the session structure; gSelData1 and gSelData2 hold the chosen code
            ' and name.
            sl = Session("Select")
            ' VB treats a Nothing string as equal to "", so both a missing and an empty code skip
            ' the copy.
            If sl.gSelData1 <> Nothing Then
                CType(FindControl(sl.gSelItem1), TextBox).Text = sl.gSelData1
                CType(FindControl(sl.gSelItem2), TextBox).Text = sl.gSelData2
                ' A new 中小区分 clears the 小区分 code and name, because the 小区分 list is filtered by the
                ' 中小区分 code.
                If sl.gSelItem1 = "選択CD2" Then
                    選択CD3.Text = ""
                    選択3.Text = ""
                End If
                ' Pads the 小区分 code to two digits to match the initial "00" form; for example "7"
                ' becomes "07".
                If sl.gSelItem1 = "選択CD3" Then
                    選択CD3.Text = Val(選択CD3.Text).ToString("00")
                End If
            End If
            ' Cleared so later postbacks do not apply the same result again.
            Session("Select") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the help PDF in a separate window through a startup script.
    ''' </summary>
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Window_Open("PDF/HELP_PELNENIA04.pdf", "ヘルプ")
        Exit Sub
    End Sub
    ' 開始月・終了月を増減の月数だけずらす。正しい年月でなければ日付エラーを示す。
    Private Sub 月送り(ByVal 月 As TextBox, ByVal 増減 As Integer, ByVal 名 As String)
        月.Text = StrConv(月.Text, vbNarrow)
        ' "/01" turns the yyyy/MM text into a full date for IsDate and DateAdd; StrConv first
        ' turns full-width digits and slashes into narrow ones. A twelfth month plus 1 becomes the
        ' first month of the next year, and a month of 13 fails the check, raises the alert and
        ' leaves the text unchanged.
        If IsDate(月.Text & "/01") = False Then
            JMsgBox("日付エラー", "正しい" & 名 & "年月を入力して下さい。")
            月.Focus()
            Exit Sub
        End If
        月.Text = DateAdd("m", 増減, 月.Text & "/01").ToString("yyyy/MM")
    End Sub
    ''' <summary>
    ''' Each arrow button moves one month box by one month; the buttons are visible only when the
    ''' hand-typed range is chosen.
    ''' </summary>
    Protected Sub 上B1_Click(sender As Object, e As EventArgs) Handles 上B1.Click
        月送り(開始月, 1, "開始")
    End Sub
    Protected Sub 上B2_Click(sender As Object, e As EventArgs) Handles 上B2.Click
        月送り(終了月, 1, "終了")
    End Sub
    Protected Sub 下B1_Click(sender As Object, e As EventArgs) Handles 下B1.Click
        月送り(開始月, -1, "開始")
    End Sub
    Protected Sub 下B2_Click(sender As Object, e As EventArgs) Handles 下B2.Click
        月送り(終了月, -1, "終了")
    End Sub


    ''' <summary>
    ''' Checks the codes and months, builds the data for the chosen report and opens its print page;
    ''' any exception inside the Try is logged and shown as an alert, and ku1 is always closed.
    ''' </summary>
    Protected Sub 印刷ボタン_Click(sender As Object, e As EventArgs) Handles 印刷ボタン.Click
        Dim w_SYMD As String
        Dim w_EYMD As String

        ' The report number must be recomputed here because the field was reset to 1 when this
        ' request began.
        Call 集計表選択_Set()
        ' All three category codes must be filled; Or evaluates every part, which only reads text
        ' here.
        If 選択CD1.Text = "" Or 選択CD2.Text = "" Or 選択CD3.Text = "" Then
            JMsgBox("条件エラー", "事業別選択条件を入力して下さい。")
            Exit Sub
        End If

        開始月.Text = StrConv(開始月.Text, vbNarrow)
        終了月.Text = StrConv(終了月.Text, vbNarrow)
        ' Both months are narrowed and must form valid dates with "/01" before they are compared.
        If IsDate(開始月.Text & "/01") = False Then
            JMsgBox("日付エラー", "正しい開始年月を入力して下さい。")
            開始月.Focus()
            Exit Sub
        End If
        If IsDate(終了月.Text & "/01") = False Then
            JMsgBox("日付エラー", "正しい終了年月を入力して下さい。")
            終了月.Focus()
            Exit Sub
        End If
        ' The months are compared as text; in the zero-padded yyyy/MM form that the presets and
        ' arrow buttons produce, text order matches month order.
        If 開始月.Text > 終了月.Text Then
            JMsgBox("日付エラー", "集計範囲に誤りがあります")
            終了月.Focus()
            Exit Sub
        End If
        ' Report 7 also needs an end month at or after 合算開始月, again compared as yyyy/MM text.
        If g集計表選択 = 7 And 終了月.Text < 合算開始月.Text Then
            JMsgBox("日付エラー", "終了年月に誤りがあります。(" & 合算開始月.Text & ")以降を入力して下さい。")
            終了月.Focus()
            Exit Sub
        End If

        Dim w_名称 As String = ""
        If 選択2.Text = 選択3.Text Then
            w_名称 = 選択3.Text.Substring(0, Len(選択3.Text))
        Else
            w_名称 = 選択2.Text.Substring(0, Len(選択2.Text)) & "　－　" & 選択3.Text.Substring(0, Len(選択3.Text))
        End If
        ' First-of-month strings passed to every breakdown call and later turned into dates with
        ' CDate.
        w_SYMD = 開始月.Text & "/01"
        w_EYMD = 終了月.Text & "/01"

        ' ku1 gets the prefecture and insurer numbers before Open; the Finally below closes it on
        ' every way out of the Try, including each Exit Sub.
        ku1.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku1.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ku1.Open()

        Try
            ' Reports 1 to 5 and 7 share one pattern: 分解削除, then that report's numbered calls in
            ' order, then a count of 分解ファイル; a count of 0 raises an alert and stops before
            ' anything is stored or opened.
            Select Case g集計表選択
                Case 1   '保険給付事業内訳
                    ku1.分解削除()

                    ' CInt on the 中区分 text throws on non-numeric input, and the Catch below logs
                    ' it and shows it as an alert.
                    Call ku1.保険給付分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分02(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分03(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分04(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分05(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分06(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分07(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分08(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分09(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分10(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分11(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分12(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分13(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分14(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分15(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分16(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分17(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分18(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分19(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分20(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分21(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分22(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分23(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)

                    Call ku1.保険給付分24(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分25(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分26(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.保険給付分27(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)

                    ' Refer2 is given an empty condition here, so the count covers the whole
                    ' 分解ファイル.
                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If

                    ' Saves the range as dates, plus the 中区分 and 小区分 codes, in pm and writes pm
                    ' back to the session before the print window is opened.
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    ' Only registers a startup script, so the window opens in the browser after
                    ' this response is rendered.
                    Window_Open("保険給付月印.aspx", "印刷画面")
                Case 2   '食事差額事業内訳
                    ku1.分解削除()
                    Call ku1.食事差額分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分02(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分03(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分04(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分05(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分06(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分07(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分08(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分09(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分10(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.食事差額分11(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)

                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    ' The text is compared with a number and VB converts it, so "11" and "011"
                    ' both choose the 減 print page; any other 小区分 uses the normal one.
                    If 選択CD3.Text <> 11 Then
                        Window_Open("食事差額月印.aspx", "印刷画面")
                    Else
                        Window_Open("食事差額月印減.aspx", "印刷画面")
                    End If
                Case 3   '療養費事業内訳
                    ku1.分解削除()
                    Call ku1.療養費分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分02(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分03(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分04(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分05(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分06(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.療養費分07(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    ' 小区分 7 chooses the 納 print page; any other value uses the normal one.
                    If 選択CD3.Text <> 7 Then
                        Window_Open("療養費月印.aspx", "印刷画面")
                    Else
                        Window_Open("療養費月印納.aspx", "印刷画面")
                    End If
                Case 4   '移送費事業内訳
                    ku1.分解削除()
                    Call ku1.移送費分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.移送費分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    ' 小区分 0 uses the normal page and any other value the 納 page.
                    If 選択CD3.Text = 0 Then
                        Window_Open("移送費月印.aspx", "印刷画面")
                    Else
                        Window_Open("移送費月印納.aspx", "印刷画面")
                    End If
                Case 5   '高額療養事業内訳
                    ku1.分解削除()
                    Call ku1.高額療養分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分02(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分03(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分04(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分05(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分06(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分07(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分08(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分09(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分10(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分11(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分12(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分13(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高額療養分14(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    Window_Open("高額療養月印.aspx", "印刷画面")
                Case 6    '電算集計表
                    ' Report 6 skips the breakdown table: it counts TFPDDATA rows for this
                    ' prefecture and insurer whose TUKI lies between the two first-of-month
                    ' strings, and it does not set the 被保 or 内訳 codes.
                    If cm.Refer2("TFPDDATA", "count(*)", "TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  TUKI >='" & w_SYMD & "' And TUKI <='" & w_EYMD & "'", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)

                    '0:全体 （一般分 ～ 未就学児分）　２０１１年１２月合算用に変更
                    If 選択CD1.Text = 0 Then
                        ' Both branches open the same page and differ only in pm.gdiv: 0 stands
                        ' for the whole set, otherwise the 中区分 code. Because pm is stored in the
                        ' session, later loads of this page read this gdiv, which also changes
                        ' gchkkey.
                        pm.gdiv = 0
                        Session("Param") = pm
                        Window_Open("電算集計表印.aspx", "印刷画面")             '2010/01　　全体帳票ＰＰ
                    Else
                        pm.gdiv = CInt(選択CD1.Text)
                        Session("Param") = pm
                        Window_Open("電算集計表印.aspx", "印刷画面")
                    End If
                Case 7   '合算事業内訳
                    ' Report 7 uses the same pattern with its own fifteen numbered calls; its end
                    ' month was already checked against 合算開始月.
                    ku1.分解削除()
                    Call ku1.高介合算分00(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分01(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分02(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分03(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分04(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分05(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分06(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分07(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分08(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分09(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分10(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分11(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分12(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分13(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    Call ku1.高介合算分14(w_SYMD, w_EYMD, CInt(選択CD1.Text), w_名称)
                    If cm.Refer2("分解ファイル", "count(*)", "", "") = 0 Then
                        JMsgBox("集計範囲確認", "該当データがありません。　集計範囲を確認して下さい。")
                        Exit Sub
                    End If
                    pm.gS_TUKI = CDate(w_SYMD)
                    pm.gE_TUKI = CDate(w_EYMD)
                    pm.g被保CD = CInt(選択CD1.Text)
                    pm.g内訳CD = CInt(選択CD3.Text)
                    Session("Param") = pm
                    Window_Open("高介合算月印.aspx", "印刷画面")
            End Select
        Catch ex As Exception
            ' The log line joins the client IP, browser name and version, session ID and user ID
            ' with the exception source, method and message; the alert shows only the message.
            Dim pUSERIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim pBROWSER As String = Request.Browser.Browser & Request.Browser.Version
            Dim pMSG As String = "USERIP=" & pUSERIP & " BROWSER=" & pBROWSER & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(pMSG & " 印刷処理  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox("印刷処理", ex.Message)
            Exit Sub
        Finally
            ' Runs after the Catch's Exit Sub as well, so ku1 is closed whether the report
            ' succeeded, found no data or failed.
            ku1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Packs one comma-separated string with the table, code column, name column, an empty filter,
    ''' sort order and a label, in the same order the other two buttons use, and names the two boxes
    ''' that should receive the result.
    ''' </summary>
    Protected Sub 選択ボタン1_Click(sender As Object, e As EventArgs) Handles 選択ボタン1.Click
        sl.gSelCmd = "中区分M,中区分 AS コード,区分名 As 名称,,中区分 ASC,選択１"
        sl.gSelItem1 = "選択CD1"
        sl.gSelItem2 = "選択1"
        Session("Select") = sl
        Window_Open2("選択画面.aspx", "選択画面")

        Exit Sub
    End Sub

    Protected Sub 選択ボタン2_Click(sender As Object, e As EventArgs) Handles 選択ボタン2.Click
        Dim w_CMD As String
        Call 集計表選択_Set()
        ' The filter limits rows to the current report and to the display flag column for the
        ' chosen 中区分; for example report 3 with 中区分 "2" gives "大区分=3 and 表示FLG03=1", since
        ' Val("2") + 1 = 3 is padded to "03".
        w_CMD = "大区分=" & g集計表選択 & " and 表示FLG" & (Val(選択CD1.Text) + 1).ToString("00") & "=1"
        sl.gSelCmd = "中小区分M,中小区分 AS コード,区分名 As 名称," & w_CMD & ",中小区分 ASC,選択２"
        sl.gSelItem1 = "選択CD2"
        sl.gSelItem2 = "選択2"
        Session("Select") = sl
        Window_Open2("選択画面.aspx", "選択画面")

        Exit Sub
    End Sub

    Protected Sub 選択ボタン3_Click(sender As Object, e As EventArgs) Handles 選択ボタン3.Click
        Dim w_CMD As String
        Call 集計表選択_Set()
        ' Same filter as 選択ボタン2 plus the chosen 中小区分; for example report 1, 中小区分 4 and 中区分 0 give
        ' "大区分=1 and 中小区分=4 And 表示FLG01=1".
        w_CMD = "大区分=" & g集計表選択 & " and 中小区分=" & 選択CD2.Text & " And 表示FLG" & (Val(選択CD1.Text) + 1).ToString("00") & "=1"

        sl.gSelCmd = "小区分M, 小区分 As コード, 区分名 As 名称," & w_CMD & ", 小区分 ASC,選択３"
        sl.gSelItem1 = "選択CD3"
        sl.gSelItem2 = "選択3"
        Session("Select") = sl
        Window_Open2("選択画面.aspx", "選択画面")

        Exit Sub
    End Sub

    ''' <summary>
    ''' Drops any pending selection so it is not applied on a later visit, then returns to the top
    ''' menu.
    ''' </summary>
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        Session.Remove("Select")
        Response.Redirect("TMENU.aspx")
    End Sub

    ''' <summary>
    ''' Sets the first-load defaults: report 1, all codes 0 with names looked up for report 1, the
    ''' same range as the first preset (5 and 12 months after gﾈﾝﾄﾞ) and hidden arrow buttons. It
    ''' then runs ku4.小区分更 with the prefecture, insurer, fiscal year and year-month set; a failure
    ''' there is logged and shown as an alert.
    ''' </summary>
    Sub 集計MENU_Initiate()
        現在選択帳票.Text = "1"
        合算開始月.Text = "2010/01"
        開始月.Text = DateAdd("m", 5, gﾈﾝﾄﾞ).ToString("yyyy/MM")
        終了月.Text = DateAdd("m", 12, gﾈﾝﾄﾞ).ToString("yyyy/MM")
        選択CD1.Text = "0"
        選択CD2.Text = "0"
        選択CD3.Text = "00"
        選択1.Text = cm.Refer("中区分M", "区分名", "中区分=" & 選択CD1.Text, "")
        選択2.Text = cm.Refer("中小区分M", "区分名", "大区分=" & g集計表選択 & " And 中小区分=" & 選択CD2.Text, "")
        選択3.Text = cm.Refer("小区分M", "区分名", "大区分=" & g集計表選択 & " And 中小区分=" & 選択CD2.Text & " And 小区分=" & 選択CD3.Text, "")
        上B1.Visible = False
        上B2.Visible = False
        下B1.Visible = False
        下B2.Visible = False

        ' The four values are set before Open, and the Finally closes ku4 even after the Catch's
        ' Exit Sub.
        ku4.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku4.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ku4.FiscalYear = gﾈﾝﾄﾞ
        ku4.YearMonth = gﾈﾝｹﾞﾂ
        ku4.Open()
        Try
            Call ku4.小区分更()

        Catch ex As Exception
            Dim pUSERIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim pBROWSER As String = Request.Browser.Browser & Request.Browser.Version
            Dim pMSG As String = "USERIP=" & pUSERIP & " BROWSER=" & pBROWSER & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(pMSG & " 小区分更  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox("小区分更", ex.Message)
            Exit Sub
        Finally
            ku4.Close()
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Turns the checked report radio button into 1 to 7; if none is checked the value stays at
    ''' whatever it held before the call.
    ''' </summary>
    Private Sub 集計表選択_Set()
        If 集計表選択0.Checked = True Then
            g集計表選択 = 1
        End If
        If 集計表選択1.Checked = True Then
            g集計表選択 = 2
        End If
        If 集計表選択2.Checked = True Then
            g集計表選択 = 3
        End If
        If 集計表選択3.Checked = True Then
            g集計表選択 = 4
        End If
        If 集計表選択4.Checked = True Then
            g集計表選択 = 5
        End If
        If 集計表選択5.Checked = True Then
            g集計表選択 = 6
        End If
        If 集計表選択6.Checked = True Then
            g集計表選択 = 7
        End If
    End Sub

    ''' <summary>
    ''' Only the hand-typed range (集計範囲3) makes the month boxes editable with a white background and
    ''' shows the four arrow buttons; every other range makes the boxes read-only with the
    ''' &amp;hFFFFC0 background and hides the buttons.
    ''' </summary>
    Private Sub Input_Ctl()
        If 集計範囲3.Checked = True Then
            開始月.ReadOnly = False
            終了月.ReadOnly = False
            開始月.BackColor = System.Drawing.Color.White
            終了月.BackColor = System.Drawing.Color.White
            上B1.Visible = True
            上B2.Visible = True
            下B1.Visible = True
            下B2.Visible = True
        Else
            開始月.ReadOnly = True
            終了月.ReadOnly = True
            開始月.BackColor = System.Drawing.Color.FromArgb(CInt("&hFFFFC0"))
            終了月.BackColor = System.Drawing.Color.FromArgb(CInt("&hFFFFC0"))
            上B1.Visible = False
            上B2.Visible = False
            下B1.Visible = False
            下B2.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Random.Next(99999) gives 0 to 99998, padded to five digits, so most calls in one response
    ''' get different script keys; a repeated key would make ASP.NET ignore the later script.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim w_RandomNum As New Random
        Dim w_No As Integer
        w_No = w_RandomNum.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & w_No.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    ''' <summary>
    ''' Uses one fixed script key, so only the first pop-up registered in a response is emitted.
    ''' </summary>
    Private Sub Window_Open2(ByVal pName As String, Optional ByVal pTitle As String = "選択画面")
        ClientScript.RegisterStartupScript(Me.GetType(), "選択処理", "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=200,top=100,resizable=yes,width=500,height=500')</script>")
    End Sub

    ''' <summary>
    ''' Removes line breaks and both quote kinds from the second text so it cannot end the
    ''' JavaScript string; the title is inserted as is. The fixed key "Mess1" means only the first
    ''' alert per response is shown.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets editability through Input_Ctl first, then fills the preset months counted from gﾈﾝﾄﾞ:
    ''' +5 to +12, +5 to +16 or +2 to +13 months; the hand-typed choice keeps the current text and
    ''' moves focus to 開始月. For example, a gﾈﾝﾄﾞ in month 3 of a year gives month 8 to month 3 of
    ''' the next year for the first preset.
    ''' </summary>
    Protected Sub 集計範囲_CheckedChanged(sender As Object, e As EventArgs) Handles 集計範囲0.CheckedChanged, 集計範囲1.CheckedChanged, 集計範囲2.CheckedChanged, 集計範囲3.CheckedChanged
        Call Input_Ctl()
        If 集計範囲0.Checked = True Then
            g集計範囲 = 1
            開始月.Text = DateAdd("m", 5, gﾈﾝﾄﾞ).ToString("yyyy/MM")
            終了月.Text = DateAdd("m", 12, gﾈﾝﾄﾞ).ToString("yyyy/MM")
        End If
        If 集計範囲1.Checked = True Then
            g集計範囲 = 2
            開始月.Text = DateAdd("m", 5, gﾈﾝﾄﾞ).ToString("yyyy/MM")
            終了月.Text = DateAdd("m", 16, gﾈﾝﾄﾞ).ToString("yyyy/MM")
        End If
        If 集計範囲2.Checked = True Then
            g集計範囲 = 3
            開始月.Text = DateAdd("m", 2, gﾈﾝﾄﾞ).ToString("yyyy/MM")
            終了月.Text = DateAdd("m", 13, gﾈﾝﾄﾞ).ToString("yyyy/MM")
        End If
        If 集計範囲3.Checked = True Then
            g集計範囲 = 4
            開始月.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the report number. Only when it differs from the number saved in 現在選択帳票 does it
    ''' reset the 中小区分 and 小区分 codes to 0 and 00 and look up their names under the new report. For
    ''' report 6 with 中区分 0 it shows a fixed label in place of the lookup, and in every case it then
    ''' saves the new number.
    ''' </summary>
    Protected Sub 集計表選択_CheckedChanged(sender As Object, e As EventArgs) Handles 集計表選択0.CheckedChanged, 集計表選択1.CheckedChanged, 集計表選択2.CheckedChanged, 集計表選択3.CheckedChanged, 集計表選択4.CheckedChanged, 集計表選択5.CheckedChanged, 集計表選択6.CheckedChanged
        If 集計表選択0.Checked = True Then
            g集計表選択 = 1
        End If
        If 集計表選択1.Checked = True Then
            g集計表選択 = 2
        End If
        If 集計表選択2.Checked = True Then
            g集計表選択 = 3
        End If
        If 集計表選択3.Checked = True Then
            g集計表選択 = 4
        End If
        If 集計表選択4.Checked = True Then
            g集計表選択 = 5
        End If
        If 集計表選択5.Checked = True Then
            g集計表選択 = 6
        End If
        If 集計表選択6.Checked = True Then
            g集計表選択 = 7
        End If
        If g集計表選択 <> Val(現在選択帳票.Text) Then
            選択CD2.Text = "0"
            選択CD3.Text = "00"
            選択2.Text = cm.Refer("中小区分M", "区分名", "大区分=" & g集計表選択 & " And 中小区分=" & 選択CD2.Text, "")
            選択3.Text = cm.Refer("小区分M", "区分名", "大区分=" & g集計表選択 & " And 中小区分=" & 選択CD2.Text & " And 小区分=" & 選択CD3.Text, "")
            ' Only report 6 can show the fixed whole-set label; any other report always looks up
            ' the 中区分 name, even for code 0.
            If g集計表選択 = 6 Then
                選択1.Text = If(g集計表選択 = 6 And 選択CD1.Text = "0", "全体 （一般分 ～ 未就学児分）", cm.Refer("中区分M", "区分名", "中区分=" & 選択CD1.Text, ""))
            Else
                選択1.Text = cm.Refer("中区分M", "区分名", "中区分=" & 選択CD1.Text, "")
            End If
        End If
        現在選択帳票.Text = g集計表選択.ToString
        Exit Sub
    End Sub

End Class
