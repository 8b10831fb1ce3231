' Requires a parameter set in the session, shows prefecture and insurer codes with names looked up
' from master tables, and offers year and month drop-downs whose choice is applied on every
' request. Page_Load copies Session("Param") into page fields, builds the controls only on the
' first request, then restores or initialises the MenuState kept in Session("TGMENU"). Prs_処理Ctrl
' does the writing: it records the checked 処理 option and each SEL_ checkbox into MenuState and
' stores that, plus a reset Parameters, back in the session for the next Page_Load. Prs_ClientCtrl
' attaches or clears browser confirm prompts according to the checked 処理 option.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            ' Response.Redirect ends the request by raising ThreadAbortException, which the first
            ' Catch swallows so a timed-out session is not logged as an error.
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                Parameters = CType(Session("Param"), ClsCommon.Param_Struct)
            End If

            guserid = Parameters.guserid
            prefectureCode = Parameters.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            insurerCode = Parameters.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            yearMonth = Parameters.gﾈﾝｹﾞﾂ
            fiscalYear = Parameters.gﾈﾝﾄﾞ
            _division = Parameters.gdiv
            gmenu = Parameters.gmenu

            gikbn1 = Parameters.gikbn1
            gikbn2 = Parameters.gikbn2
            gikbn3 = Parameters.gikbn3

            gskbn1 = Parameters.gskbn1
            gskbn2 = Parameters.gskbn2
            gskbn3 = Parameters.gskbn3


            ' Set-up below is skipped on postbacks, so it does not overwrite the user's drop-down
            ' choices.
            If Not IsPostBack Then

                PrefectureCodeBox.ReadOnly = True
                TNM.ReadOnly = True
                InsurerCodeBox.ReadOnly = True
                InsurerNameBox.ReadOnly = True
                状況1.ReadOnly = True
                状況2.ReadOnly = True
                状況3.ReadOnly = True
                矢1.ReadOnly = True
                矢2.ReadOnly = True


                ' The year list runs from next year down to 2015: StartYear - EndYear + 1 regular
                ' entries, newest first.
                StartYear = Integer.Parse(Now.ToString("yyyy")) + 1
                EndYear = Integer.Parse(Date.Parse("2015/01/01").ToString("yyyy"))
                GuideYear = Integer.Parse(yearMonth.ToString("yyyy"))
                YearStart = Date.Parse(StartYear.ToString + "/01/01")
                GuideYearStart = Date.Parse(GuideYear.ToString + "/01/01")

                NenGetsuY.Items.Clear()
                For Counter As Integer = 0 To StartYear - EndYear
                    ' 2019 gets two entries with the same value, first one labelled from
                    ' GetWareki("20190501"), so every year after it in the list sits at Counter +
                    ' 1 rather than Counter.
                    If YearStart = CDate("2019/01/01") Then
                        NenGetsuY.Items.Add(New ListItem(_common.GetWareki("20190501") & " 年", YearStart.ToString))
                    End If
                    NenGetsuY.Items.Add(New ListItem(_common.GetWareki(CStr(YearStart)) & " 年", YearStart.ToString))
                    ' Counter is chosen when yearMonth is on or after 2018/05/01, else Counter +
                    ' 1; e.g. guide year 2019 picks the GetWareki("20190501") entry, guide year
                    ' 2016 picks index Counter + 1, matching the shift from the extra entry.
                    If YearStart = GuideYearStart Then
                        If yearMonth >= CDate("2018/05/01") Then
                            NenGetsuY.SelectedIndex = Counter
                        Else
                            NenGetsuY.SelectedIndex = Counter + 1
                        End If
                    End If
                    YearStart = YearStart.AddYears(-1)
                Next
                NenGetsuM.Items.Clear()
                For i As Integer = 0 To 11
                    NenGetsuM.Items.Add(New ListItem((i + 1).ToString & " 月", (i + 1).ToString))
                Next

                ' Month values are "1" to "12", so month 7 selects index 6.
                Dim sGetsu As Integer = Integer.Parse(yearMonth.ToString("MM"))
                NenGetsuM.SelectedIndex = sGetsu - 1

                ' A change in either list posts back at once, and SetNengetsuFromNengetsuList
                ' below applies it.
                NenGetsuY.AutoPostBack = True
                NenGetsuM.AutoPostBack = True

                Gengou_Sel()

                PrefectureCodeBox.Text = prefectureCode.ToString("00")
                ' The codes are zero-padded first (prefecture 5 gives "05", insurer 12 gives
                ' "012"), and that padded text goes into the Refer conditions.
                TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeBox.Text, "")
                InsurerCodeBox.Text = insurerCode.ToString("000")
                InsurerNameBox.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeBox.Text, "")

                '一括更新処理（TKOUSHIN）のエラーメッセージ（msg=表題,内容）
                Dim sMsg As String = HttpUtility.JavaScriptStringEncode(Request.QueryString("msg"))
                ' msg is split at the first comma into title and body: "A,B,C" gives title "A" and
                ' body "B,C"; with no comma InStr returns 0, so the whole string is both title and
                ' body.
                If sMsg <> "" Then JMsgBox(Split(sMsg, ",")(0), Mid(sMsg, InStr(sMsg, ",") + 1))

            End If

            ' Runs on every request, so the listed year and month are applied on postbacks too.
            If SetNengetsuFromNengetsuList() = False Then
                JMsgBox($"TGMENU_{System.Reflection.MethodBase.GetCurrentMethod().Name}", "選択した対象年月の適用に失敗しました。")
            End If

            ' With no saved state, option 1 and all-zero selections are stored; 選択F grows by ReDim
            ' Preserve up to index 選択数, leaving index 0 unused.
            If Session("TGMENU") Is Nothing Then
                MenuState.処理F = 1
                MenuState.複保F = 0
                MenuState.継続F = ""
                MenuState.再設F = 0
                For i As Integer = 1 To 選択数
                    ReDim Preserve MenuState.選択F(i)
                    MenuState.選択F(i) = 0
                Next
                Session("TGMENU") = MenuState
            Else
                MenuState = CType(Session("TGMENU"), ClsCommon.MenuF)
                ' Saved choices go back on the controls only when 再設F is 1; each checkbox is found
                ' by a three-digit index, e.g. i = 7 gives "SEL_007".
                If MenuState.再設F = 1 Then
                    Select Case MenuState.処理F
                        Case 1
                            処理1.Checked = True
                            処理2.Checked = False
                            処理3.Checked = False
                        Case 2
                            処理1.Checked = False
                            処理2.Checked = True
                            処理3.Checked = False
                        Case 3
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = True
                    End Select
                    For i As Integer = 1 To 選択数
                        If MenuState.選択F(i) = 1 Then
                            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True
                        End If
                    Next
                End If
                ' Clearing 再設F and saving again makes the restore happen only once, on the first
                ' load after Prs_処理Ctrl stored the state.
                MenuState.再設F = 0
                Session("TGMENU") = MenuState
            End If

            Prs_有無Set()
            Prs_状況Set()
            Prs_ボタンCtrl()

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            Dim strIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim strBrow As String = Request.Browser.Browser + Request.Browser.Version
            Dim strUser As String = guserid
            ' The log falls back to Session("USERID") when the parameter user id is empty.
            If strUser = "" Then
                If Not Session("USERID") Is Nothing Then
                    strUser = CStr(Session("USERID"))
                End If
            End If
            _common.LogWrite("USERIP=" + strIp + " BROWSER=" + strBrow + " USER=" + strUser + " TGMENU_Page_Load  " & ex.Source + ":" + ex.Message)
            JMsgBox("TGMENU_Page_Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' All prompts are cleared before the current option's ones are set, so no prompt from another
    ''' option stays attached; a confirm answered with cancel stops the postback.
    ''' </summary>
    Private Sub Prs_ClientCtrl()
        Dim i As Integer
        ' Each of the seven button families needs controls numbered 00 to 05 on the page, or
        ' FindControl returns Nothing and setting OnClientClick throws.
        For i = 0 To 5
            CType(Page.FindControl("徴収" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("CTableButton" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("食事" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("療養" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("移送" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("高額" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("介護" & i.ToString("00")), Button).OnClientClick = ""
        Next
        転記前プレC1.OnClientClick = ""
        転記前プレC3.OnClientClick = ""
        月報転記.OnClientClick = ""
        月報C1プレ.OnClientClick = ""
        月報C3プレ.OnClientClick = ""

        一括処理.OnClientClick = ""

        ' Under 処理2, suffix 00 marks the ＜全体分＞ buttons and 01 the ＜一般分＞ ones, while CTableButton02
        ' to 05 each prompt for their own category.
        If 処理2.Checked Then
            徴収00.OnClientClick = "return confirm('＜全体分＞\n「徴収金等整理簿」の計算を行いますか？');"
            CTableButton00.OnClientClick = "return confirm('＜全体分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"
            食事00.OnClientClick = "return confirm('＜全体分＞\n「食事差額支給分」の計算を行いますか？');"
            高額00.OnClientClick = "return confirm('＜全体分＞\n「高額療養費支払状況」の計算を行いますか？');"
            介護00.OnClientClick = "return confirm('＜全体分＞\n「高額介護合算療養費支払状況」の計算を行いますか？');"

            CTableButton01.OnClientClick = "return confirm('＜一般分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"
            療養01.OnClientClick = "return confirm('＜一般分＞\n「療養費に係る基礎資料」の計算を行いますか？');"
            移送01.OnClientClick = "return confirm('＜一般分＞\n「移送費に係る基礎資料」の計算を行いますか？');"
            高額01.OnClientClick = "return confirm('＜一般分＞\n「高額療養費支払状況」の計算を行いますか？');"
            介護01.OnClientClick = "return confirm('＜一般分＞\n「高額介護合算療養費支払状況」の計算を行いますか？');"

            CTableButton05.OnClientClick = "return confirm('＜前期高齢者分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"
            CTableButton02.OnClientClick = "return confirm('＜70歳以上一般分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"
            CTableButton03.OnClientClick = "return confirm('＜70歳以上現役並み所得者分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"
            CTableButton04.OnClientClick = "return confirm('＜未就学児分＞\n「Ｃ表保険給付状況」の計算を行いますか？');"

            一括処理.OnClientClick = "return confirm('更新処理を行いますか？');"
        End If
        ' The 一括処理 text depends on SelStatus(); if 処理2 were also checked, this later text replaces
        ' the 処理2 one.
        If 処理3.Checked Then
            If SelStatus() Then
                一括処理.OnClientClick = "return confirm('選択印刷処理を行いますか？');"
            Else
                一括処理.OnClientClick = "return confirm('一括印刷処理を行いますか？');"
            End If
        End If
        月報転記.OnClientClick = "return confirm('事業月報Ｃ表への転記を行いますか？');"

    End Sub

    ''' <summary>
    ''' 処理F takes the checked option, the later check winning if several are checked, and keeps its
    ''' old value if none is.
    ''' </summary>
    Private Sub Prs_処理Ctrl()

        ' Only 処理1 or 処理2 sets 再設F, so a saved 処理3 choice is not restored by Page_Load.
        If 処理1.Checked = True Or 処理2.Checked = True Then
            MenuState.再設F = 1
        Else
            MenuState.再設F = 0
        End If

        If 処理1.Checked = True Then
            MenuState.処理F = 1
        End If
        If 処理2.Checked = True Then
            MenuState.処理F = 2
        End If
        If 処理3.Checked = True Then
            MenuState.処理F = 3
        End If

        ' Each SEL_nnn checkbox becomes 1 or 0 at the same index of 選択F, so SEL_001 to the 選択数-th
        ' must all exist.
        For i As Integer = 1 To 選択数
            ReDim Preserve MenuState.選択F(i)
            MenuState.選択F(i) = CInt(IIf(CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked, 1, 0))
        Next

        Session("TGMENU") = MenuState

        ' Parameters goes back to Session("Param") with gmenu naming this page and the gikbn and
        ' gskbn values reset.
        Parameters.gmenu = "TGMENU.aspx"
        Parameters.gikbn1 = 0
        Parameters.gikbn2 = 0
        Parameters.gikbn3 = 0
        Parameters.gskbn1 = ""
        Parameters.gskbn2 = ""
        Parameters.gskbn3 = ""

        Session("Param") = Parameters

    End Sub

End Class
