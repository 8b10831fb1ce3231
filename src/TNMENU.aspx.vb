' Runs a menu page for the fiscal year, prefecture and insurer held in Session("Param"). The user
' picks one of three modes with the 処理1 to 処理3 radio buttons, then presses one of eighteen report
' buttons in three rows (退職, 徴収, 合計) or the 一括処理 button. On every request Page_Load copies the
' session parameters into fields and, when asked, restores the saved mode and ticks from
' Session("TNMENU"). It then loads per-report flags from 地単有無表 and progress flags from 地単状況F
' before enabling controls, so every later click handler can rely on g有無f3 and g状況f. In mode 1 a
' report button prepares data through kou and redirects to 退職振替画.aspx; in mode 3 it stores a
' one-report selection in Session("PriSel") and opens TPRINT.aspx in a new window. 一括処理 either
' redirects to TKOUSHIN.aspx (mode 2) or prints all or the ticked reports (mode 3), and handlers
' write the mode, ticks and category/division parameters back to the session before acting.
Imports System.Web
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class MenuPage
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label89 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PrefectureCodeBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PrefectureNameBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InsurerCodeBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InsurerNameBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CheckDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 印刷日時 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Mode radio buttons: 処理1 prepares a report's data and redirects, 処理2 only allows the 一括処理
    ''' update, 処理3 prints. Prs_処理Ctrl tests them in order 1, 2, 3, so if more than one reported
    ''' checked the last one tested would win when 処理F is saved.
    ''' </summary>
    Protected WithEvents 処理1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 処理2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents 処理3 As Global.System.Web.UI.WebControls.RadioButton
    ''' <summary>
    ''' 状況1 to 状況3 and the arrow boxes 矢1 and 矢2 are read-only display boxes that Prs_状況Set
    ''' recolours and relabels from the flags in 地単状況F.
    ''' </summary>
    Protected WithEvents 状況1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 状況2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 状況3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 矢1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 矢2 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Report buttons come in rows of six. The two-digit suffix is the division handed to
    ''' Prs_ParamSet as wDIV (00 gives 0, 05 gives 5), and the row gives the category: 1 for 退職, 2
    ''' for 徴収, 3 for 合計.
    ''' </summary>
    Protected WithEvents 退職00 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 退職01 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 退職05 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 退職02 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 退職03 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 退職04 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収00 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収01 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収05 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収02 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収03 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 徴収04 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計00 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計01 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計05 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計02 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計03 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 合計04 As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Each 有無NN label shows g有無f3(NN), which is loaded from column flg03NN of 地単有無表. The numbering
    ''' follows the columns, not the button order on screen: 有無06 sits beside 退職05 and 有無18 beside
    ''' 合計05.
    ''' </summary>
    Protected WithEvents 有無01 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無02 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無06 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無03 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無04 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無05 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無07 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無08 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無09 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 有無17 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SEL_001 to SEL_018 are numbered in the screen order of the report buttons (00, 01, 05, 02,
    ''' 03, 04 in each row). That number is the index used in Mn.選択F, Psel.Sel and PriSelSet; for
    ''' example SEL_015 pairs with 合計05, whose flag is g有無f3(18).
    ''' </summary>
    Protected WithEvents SEL_001 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_002 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_003 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_004 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_005 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_006 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_007 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_008 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_009 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_010 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_011 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_012 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_013 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_014 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_015 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_016 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_017 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SEL_018 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents ヘルプ As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 一括処理 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Working copies of the Param_Struct fields. Page_Load refills them from pm on every request,
    ''' and Prs_ParamSet refreshes them after changing pm, so nothing here outlives a request.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    Private gchkkey As String
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Report flags indexed by the flg03NN column number, with slots 0 to 99. Only indexes 1 to 20
    ''' are loaded, and every slot is reset to 0 at the start of Prs_有無Set, so a failed or empty
    ''' lookup leaves all print-mode buttons off.
    ''' </summary>
    Private g有無f3(99) As Integer
    ''' <summary>
    ''' Progress flags filled by Prs_状況Set, with slots 0 to 10. Only indexes 1 to 3 are assigned,
    ''' and index 2 decides whether 一括処理_Click allows the update.
    ''' </summary>
    Private g状況f(10) As Integer
    ''' <summary>
    ''' Helper used for GetWareki text, master-table lookups through Refer, error logging through
    ''' LogWrite and operation logging through Log_Put.
    ''' </summary>
    Dim cm As New ClsCommon

    ''' <summary>
    ''' Page copy of Session("Param"), replaced in Page_Load. Prs_処理Ctrl and Prs_ParamSet change it
    ''' and then store it back under the same session key.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    ''' <summary>
    ''' tan creates and refreshes the flag and status records (TN作成, TN更新, TNSJ作) and is called with
    ''' TNSJ印 after each print.
    ''' </summary>
    Dim tan As New TanClass
    ''' <summary>
    ''' In each mode-1 button handler kou is opened, given year, month, prefecture, insurer,
    ''' category and division, run, and closed before the redirect.
    ''' </summary>
    Dim kou As New ClsKousin月年
    ''' <summary>
    ''' Menu state kept in Session("TNMENU") so the mode and ticks can be restored when the user
    ''' comes back from another page.
    ''' </summary>
    Dim Mn As New ClsCommon.MenuF

    Private Const StHcd全 As Integer = 1
    Private Const EdHcd全 As Integer = 887
    Private Const StHcd市 As Integer = 1
    Private Const EdHcd市 As Integer = 299
    Private Const StHcd組 As Integer = 300
    Private Const EdHcd組 As Integer = 887

    ''' <summary>
    ''' Print selection built by PriSelSet and stored in Session("PriSel"); Sel(i) = 1 marks report
    ''' i for printing.
    ''' </summary>
    Dim Psel As New ClsCommon.PriSel_Struct
    ''' <summary>
    ''' Number of report checkboxes and buttons. It is also used directly as index 18: for flag
    ''' flg0318, for its 有無18 label and as PriSelSet's argument from 合計04.
    ''' </summary>
    Private Const 選択数 As Integer = 18           'レポート

    Private Structure MenuF
        Dim 処理F As Integer   '処理All
        Dim 被保F As Integer   '被保区分A
        Dim 複保F As Integer   '複数保険者F
        Dim 継続F As String    '継続F
        Dim 再設F As Integer   '更新後データ再設定F
        Dim 選択F() As Integer
    End Structure

    ''' <summary>
    ''' On a postback this runs before any click or CheckedChanged handler, and the posted radio and
    ''' checkbox states are already in place. That is why the flags and control states set here are
    ''' what the handlers see.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            ' Without Session("Param") the page has no year, prefecture or insurer to show, so it
            ' sends the user to the login page with mode=timeout.
            If Session("Param") Is Nothing Then
                ' Response.Redirect ends the response by throwing ThreadAbortException. The empty
                ' catch for that type below swallows it, so a timeout is not logged as an error.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else

                ' Every field copy below depends on this value; in the empty-session case the
                ' redirect above has already stopped the request.
                pm = CType(Session("Param"), ClsCommon.Param_Struct)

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

            ' Header boxes are filled only on the first request; on postbacks their text comes
            ' back through view state.
            If IsPostBack = False Then

                ' Made read-only so the year, codes and names shown cannot be edited on this page.
                NENDO.ReadOnly = True
                PrefectureCodeBox.ReadOnly = True
                PrefectureNameBox.ReadOnly = True
                InsurerCodeBox.ReadOnly = True
                InsurerNameBox.ReadOnly = True
                状況1.ReadOnly = True
                状況2.ReadOnly = True
                状況3.ReadOnly = True
                矢1.ReadOnly = True
                矢2.ReadOnly = True

                ' The year text is whatever cm.GetWareki returns for gﾈﾝﾄﾞ written as yyyyMMdd,
                ' with 年度 appended.
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
                ' Codes are zero-padded before display and before the lookup, so prefecture 5
                ' shows as 05 and its condition becomes TCD = 05; insurer 12 becomes 012.
                PrefectureCodeBox.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                PrefectureNameBox.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeBox.Text, "")
                InsurerCodeBox.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                ' Both names come from master tables through cm.Refer, using the padded code text
                ' in the condition and an empty string as the last argument.
                InsurerNameBox.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeBox.Text, "")

                '一括更新処理（TKOUSHIN）のエラーメッセージ（msg=表題,内容）
                Dim sMsg As String = HttpUtility.JavaScriptStringEncode(Request.QueryString("msg"))
                ' sMsg carries a title and body split at the first comma: a,b,c gives title a and
                ' body b,c. With no comma InStr returns 0, so Mid returns the whole string and the
                ' title and body are the same text. JavaScriptStringEncode has already escaped it
                ' for the alert script.
                If sMsg <> "" Then JMsgBox(Split(sMsg, ",")(0), Mid(sMsg, InStr(sMsg, ",") + 1))

            End If

            ' First request in this session: create the menu state with mode 1, the other flags
            ' cleared and 18 selection slots at 0.
            If Session("TNMENU") Is Nothing Then

                Mn.処理F = 1

                Mn.複保F = 0
                Mn.継続F = ""
                Mn.再設F = 0

                ' ReDim Preserve grows the array by one slot each pass, ending with bounds 0 to
                ' 18; slot 0 is never used.
                For i As Integer = 1 To 選択数
                    ReDim Preserve Mn.選択F(i)
                    Mn.選択F(i) = 0
                Next

                ' Saved at once, so later requests take the restore branch below instead.
                Session("TNMENU") = Mn
            Else

                ' Later requests: read back the state Prs_処理Ctrl saved before the last redirect.
                Mn = CType(Session("TNMENU"), ClsCommon.MenuF)

                ' 再設F is 1 only if mode 1 or 2 was active at the last button press. Only then are
                ' the radio buttons and checkboxes reset from the saved state.
                If Mn.再設F = 1 Then
                    Select Case Mn.処理F
                        Case = 1
                            処理1.Checked = True
                            処理2.Checked = False
                            処理3.Checked = False
                        Case = 2
                            処理1.Checked = False
                            処理2.Checked = True
                            処理3.Checked = False
                        Case = 3
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = True
                    End Select

                    ' Only ticked slots are applied; unticked boxes keep their current state. The
                    ' ID is built with three digits, so i = 7 looks up SEL_007.
                    For i As Integer = 1 To 選択数
                        If Mn.選択F(i) = 1 Then
                            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True
                        End If
                    Next
                End If

                ' Clearing 再設F after one restore stops later postbacks from overwriting what the
                ' user has since changed on screen.
                Mn.再設F = 0
                Session("TNMENU") = Mn
            End If

            ' Both arrays start at zero on each request because the page object is new. They must
            ' be filled before Prs_ボタンCtrl, which enables print-mode buttons from g有無f3, and
            ' before any click handler that tests g状況f.
            Call Prs_有無Set()
            Call Prs_状況Set()

            'ｸﾘｯｸ制御
            Call Prs_ボタンCtrl()

        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The error log line carries the client address, browser name plus version and the
            ' user, followed by the exception source and message.
            Dim uip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim ubr As String = Request.Browser.Browser & Request.Browser.Version
            Dim uus As String
            uus = guserid
            ' guserid is Nothing if the failure came before it was copied from pm. In VB a Nothing
            ' string compares equal to "", so the session USERID is used instead.
            If uus = "" AndAlso Session("USERID") IsNot Nothing Then uus = CStr(Session("USERID"))
            cm.LogWrite("USERIP=" & uip & " BROWSER=" & ubr & " USER=" & uus & " TNMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            ' The same message is also shown to the user through JMsgBox.
            JMsgBox("TNMENU_Page_Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the browser-side confirmation on 一括処理 for the current mode. Returning false from
    ''' confirm cancels the postback, so the server handler runs only when the user accepts.
    ''' </summary>
    Private Sub Prs_ClientCtrl()

        ' Suffixes 00 to 05 cover all six buttons in each of the three rows. Clearing everything
        ' first means no button keeps a confirmation from an earlier mode.
        For i As Integer = 0 To 5

            CType(Page.FindControl("退職" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("徴収" & i.ToString("00")), Button).OnClientClick = ""
            CType(Page.FindControl("合計" & i.ToString("00")), Button).OnClientClick = ""
        Next

        一括処理.OnClientClick = ""

        ' Update mode asks to confirm the update. Print mode asks about a selective print when any
        ' checkbox is ticked and about printing everything otherwise. Input mode leaves 一括処理 with
        ' no confirmation.
        If 処理2.Checked = True Then            '処理-2：
            一括処理.OnClientClick = "return confirm('更新処理を行いますか？');"
        End If

        If 処理3.Checked = True Then
            If SelStatus() = True Then         'レポート選択
                一括処理.OnClientClick = "return confirm('選択印刷処理を行いますか？');"
            Else
                一括処理.OnClientClick = "return confirm('一括印刷処理を行いますか？');"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Called first by every report button and by 一括処理. It stores the mode and the checkbox ticks
    ''' so that Page_Load can restore them when the user returns and 再設F is 1.
    ''' </summary>
    Private Sub Prs_処理Ctrl()

        ' Modes 1 and 2 lead away from this page, so their state is marked for restoring. Print
        ' mode stays on the page, so it is saved with 再設F = 0.
        If 処理1.Checked = True Or 処理2.Checked = True Then
            Mn.再設F = 1
        Else
            Mn.再設F = 0
        End If

        ' The three tests run in order, so if several radio buttons reported checked, 処理F would
        ' end as the highest one.
        If 処理1.Checked = True Then            '処理-1：入力処理
            Mn.処理F = 1
        End If

        If 処理2.Checked = True Then            '処理-2：更新処理
            Mn.処理F = 2
        End If

        If 処理3.Checked = True Then            '処理-3：印刷
            Mn.処理F = 3
        End If

        '選択項目
        For i As Integer = 1 To 選択数
            ' Every box is stored as 1 or 0, disabled ones included. IIf turns a ticked SEL_004
            ' into 選択F(4) = 1.
            ReDim Preserve Mn.選択F(i)
            Mn.選択F(i) = IIf(CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked, 1, 0)
        Next

        ' Saved before any redirect the calling handler may perform, so the return trip can read
        ' it.
        Session("TNMENU") = Mn

        ''更新処理関連パラメータ設定
        pm.gmenu = "TNMENU.aspx"
        ' Clears the secondary category and sort parameters and records this page in gmenu. The
        ' report handlers then set gikbn1 and gdiv through Prs_ParamSet.
        pm.gikbn1 = 0
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""

        ' Stored now so the page reached by the coming redirect reads the updated parameters.
        Session("Param") = pm

    End Sub

    '===============================================================================
    '   捺印チェック有無
    '===============================================================================
    Private Sub Prs_有無Set()

        ' Loads the per-report flags for the current year, prefecture and insurer. Each 有無 label
        ' shows 有 in blue when its flag is 1, or 無 in red otherwise.
        Dim wDr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim dbo As New OdbcDatabase

        ' Reset first, so any early exit below leaves every flag at 0.
        For i As Integer = 0 To 99
            g有無f3(i) = 0
        Next

        '有無F作成
        If tan.TN作成(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) = False Then
            ' TN作成 and then TN更新 run before the read on every request. If either returns False,
            ' the message is shown, the flags stay 0 and the labels keep their earlier text.
            JMsgBox("有無ファイル", "作成に失敗しました。")
            Exit Sub
        End If

        '有無F更新処理
        If tan.TN更新(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) = False Then
            JMsgBox("有無ファイル", "更新に失敗しました。")
            Exit Sub
        End If

        ' The condition values are concatenated into the SQL. gﾈﾝﾄﾞ is a Date, so its quoted text
        ' is VB's default string form for the server culture; the two codes are plain integers.
        ' div = 2 selects the row this page uses.
        strSQL = "Select"
        strSQL &= " *"
        strSQL &= " From 地単有無表"
        strSQL &= " Where nendo ='" & gﾈﾝﾄﾞ & "'"
        strSQL &= "   And tcd =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        strSQL &= "   And hcd =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        strSQL &= "   And div = 2"
        strSQL &= ";"

        Try

            dbo.Connect("kokuho")

            wDr = dbo.ExecuteSql2(strSQL, -1)

            ' Only the first matching row is read; any further rows are ignored.
            If wDr.HasRows Then

                wDr.Read()

                ' Each flg03NN column lands in g有無f3(NN). A DBNull value cannot convert to Integer
                ' and throws, and the catch below turns that into a message.
                g有無f3(1) = wDr("flg0301")
                g有無f3(2) = wDr("flg0302")
                g有無f3(3) = wDr("flg0303")
                g有無f3(4) = wDr("flg0304")
                g有無f3(5) = wDr("flg0305")
                g有無f3(6) = wDr("flg0306")
                g有無f3(7) = wDr("flg0307")
                g有無f3(8) = wDr("flg0308")
                g有無f3(9) = wDr("flg0309")
                g有無f3(10) = wDr("flg0310")
                g有無f3(11) = wDr("flg0311")
                g有無f3(12) = wDr("flg0312")
                g有無f3(13) = wDr("flg0313")
                g有無f3(14) = wDr("flg0314")
                g有無f3(15) = wDr("flg0315")
                g有無f3(16) = wDr("flg0316")
                g有無f3(17) = wDr("flg0317")
                ' 選択数 is 18, so this stores flg0318 in g有無f3(18), which belongs to 有無18 and the
                ' 合計05 button.
                g有無f3(選択数) = wDr("flg0318")
                g有無f3(19) = wDr("flg0319")
                g有無f3(20) = wDr("flg0320")

                ' Only exactly 1 counts as 有; any other value, such as 0 or 2, shows 無.
                If g有無f3(1) = 1 Then
                    有無01.Text = "有" : 有無01.ForeColor = System.Drawing.Color.Blue
                Else
                    有無01.Text = "無" : 有無01.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(2) = 1 Then
                    有無02.Text = "有" : 有無02.ForeColor = System.Drawing.Color.Blue
                Else
                    有無02.Text = "無" : 有無02.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(6) = 1 Then
                    有無06.Text = "有" : 有無06.ForeColor = System.Drawing.Color.Blue
                Else
                    有無06.Text = "無" : 有無06.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(3) = 1 Then
                    有無03.Text = "有" : 有無03.ForeColor = System.Drawing.Color.Blue
                Else
                    有無03.Text = "無" : 有無03.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(4) = 1 Then
                    有無04.Text = "有" : 有無04.ForeColor = System.Drawing.Color.Blue
                Else
                    有無04.Text = "無" : 有無04.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(5) = 1 Then
                    有無05.Text = "有" : 有無05.ForeColor = System.Drawing.Color.Blue
                Else
                    有無05.Text = "無" : 有無05.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(7) = 1 Then
                    有無07.Text = "有" : 有無07.ForeColor = System.Drawing.Color.Blue
                Else
                    有無07.Text = "無" : 有無07.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(8) = 1 Then
                    有無08.Text = "有" : 有無08.ForeColor = System.Drawing.Color.Blue
                Else
                    有無08.Text = "無" : 有無08.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(12) = 1 Then
                    有無12.Text = "有" : 有無12.ForeColor = System.Drawing.Color.Blue
                Else
                    有無12.Text = "無" : 有無12.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(9) = 1 Then
                    有無09.Text = "有" : 有無09.ForeColor = System.Drawing.Color.Blue
                Else
                    有無09.Text = "無" : 有無09.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(10) = 1 Then
                    有無10.Text = "有" : 有無10.ForeColor = System.Drawing.Color.Blue
                Else
                    有無10.Text = "無" : 有無10.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(11) = 1 Then
                    有無11.Text = "有" : 有無11.ForeColor = System.Drawing.Color.Blue
                Else
                    有無11.Text = "無" : 有無11.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(13) = 1 Then
                    有無13.Text = "有" : 有無13.ForeColor = System.Drawing.Color.Blue
                Else
                    有無13.Text = "無" : 有無13.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(14) = 1 Then
                    有無14.Text = "有" : 有無14.ForeColor = System.Drawing.Color.Blue
                Else
                    有無14.Text = "無" : 有無14.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(選択数) = 1 Then
                    有無18.Text = "有" : 有無18.ForeColor = System.Drawing.Color.Blue
                Else
                    有無18.Text = "無" : 有無18.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(15) = 1 Then
                    有無15.Text = "有" : 有無15.ForeColor = System.Drawing.Color.Blue
                Else
                    有無15.Text = "無" : 有無15.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(16) = 1 Then
                    有無16.Text = "有" : 有無16.ForeColor = System.Drawing.Color.Blue
                Else
                    有無16.Text = "無" : 有無16.ForeColor = System.Drawing.Color.Red
                End If

                If g有無f3(17) = 1 Then
                    有無17.Text = "有" : 有無17.ForeColor = System.Drawing.Color.Blue
                Else
                    有無17.Text = "無" : 有無17.ForeColor = System.Drawing.Color.Red
                End If

            Else

                有無01.Text = "無" : 有無01.ForeColor = System.Drawing.Color.Red
                有無02.Text = "無" : 有無02.ForeColor = System.Drawing.Color.Red
                有無03.Text = "無" : 有無03.ForeColor = System.Drawing.Color.Red
                有無04.Text = "無" : 有無04.ForeColor = System.Drawing.Color.Red
                有無05.Text = "無" : 有無05.ForeColor = System.Drawing.Color.Red
                有無06.Text = "無" : 有無06.ForeColor = System.Drawing.Color.Red
                有無07.Text = "無" : 有無07.ForeColor = System.Drawing.Color.Red
                有無08.Text = "無" : 有無08.ForeColor = System.Drawing.Color.Red
                有無09.Text = "無" : 有無09.ForeColor = System.Drawing.Color.Red
                有無10.Text = "無" : 有無10.ForeColor = System.Drawing.Color.Red
                有無11.Text = "無" : 有無11.ForeColor = System.Drawing.Color.Red
                有無12.Text = "無" : 有無12.ForeColor = System.Drawing.Color.Red
                有無13.Text = "無" : 有無13.ForeColor = System.Drawing.Color.Red
                有無14.Text = "無" : 有無14.ForeColor = System.Drawing.Color.Red
                有無15.Text = "無" : 有無15.ForeColor = System.Drawing.Color.Red
                有無16.Text = "無" : 有無16.ForeColor = System.Drawing.Color.Red
                有無17.Text = "無" : 有無17.ForeColor = System.Drawing.Color.Red
                有無18.Text = "無" : 有無18.ForeColor = System.Drawing.Color.Red

            End If
            ' Reached only when no exception occurred; on an error, the Finally still disposes
            ' dbo.
            dbo.Disconnect()

            wDr.Dispose()

        Catch ex As Exception

            JMsgBox("有無Set", ex.Message)

        Finally

            dbo.Dispose()

        End Try

    End Sub
    '===============================================================================
    '   チェック状況Set
    '===============================================================================
    Private Sub Prs_状況Set()

        ' Reads the progress row from 地単状況F, fills the check-date and print-date labels, colours
        ' the stage boxes and arrows, and sets g状況f(1) to g状況f(3). With no row, it creates one
        ' through tan.TNSJ作 and shows the initial state.
        Dim wDr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim dbo As New OdbcDatabase
        ' dbc_f records an open connection. The Finally then disconnects and disposes the reader
        ' when an Exit Sub or an exception skips the cleanup at the end of the Try.
        Dim dbc_f As Boolean = False

        strSQL = "Select"
        strSQL &= " *"
        strSQL &= " From 地単状況F"
        strSQL &= " Where NENDO ='" & gﾈﾝﾄﾞ & "'"
        strSQL &= "   And TCD   =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        strSQL &= "   And HCD   =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Here the division is the quoted letter N, unlike the numeric div used for 地単有無表.
        strSQL &= "   And DIV   = 'N'"
        strSQL &= ";"

        ' Reset so that a failure, or a row matching none of the cases below, leaves all stages at
        ' 0. With g状況f(2) = 0, 一括処理_Click refuses the update.
        For i As Integer = 0 To 10
            g状況f(i) = 0
        Next

        Try

            dbo.Connect("kokuho")
            dbc_f = True
            wDr = dbo.ExecuteSql2(strSQL, -1)

            If wDr.HasRows Then

                wDr.Read()

                ' IsDate guards against DBNull or non-date content. The text is GetWareki's result
                ' for the yyyyMMdd form, then 年, then month and day without leading zeros as M月d日
                ' followed by a space, then the time column as stored.
                If IsDate(wDr("ﾁｪｯｸ日付")) Then
                    CheckDateLabel.Text = cm.GetWareki(Format(wDr("ﾁｪｯｸ日付"), "yyyyMMdd").ToString()) & "年" & Format(wDr("ﾁｪｯｸ日付"), "M月d日 ") & wDr("ﾁｪｯｸ時間").ToString()
                Else
                    CheckDateLabel.Text = ""
                End If

                ' Same layout for the print date. Each print handler calls tan.TNSJ印 and then
                ' reruns this method, so the label can change right after printing.
                If IsDate(wDr("印刷日付")) Then
                    印刷日時.Text = cm.GetWareki(Format(wDr("印刷日付"), "yyyyMMdd").ToString()) & "年" & Format(wDr("印刷日付"), "M月d日 ") & wDr("印刷時間").ToString()
                Else
                    印刷日時.Text = ""
                End If

                ' 完了f, 更新f and 画面f are tested in that order and the first match wins, so a row
                ' with 完了f = 1 shows the finished state even if 更新f is also 1. The finished state
                ' sets all three stages to 1.
                If wDr("完了f") = 1 Then     '完了
                    状況1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)

                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)

                    矢1.Text = "▼"
                    矢2.Text = "▼"

                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    ' Exit Sub skips the Disconnect at the end of the Try; dbc_f is still True, so
                    ' the Finally does it.
                    Exit Sub
                ElseIf wDr("更新f") = 1 Then     '更新
                    状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)

                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.Text = "OR"
                    矢2.Text = "▽"

                    ' With 更新f = 1, stages 1 and 2 count as done and stage 3 does not; stage 2 = 1
                    ' is what the update branch of 一括処理_Click requires.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 0
                    Exit Sub
                ElseIf wDr("画面f") = 1 Or wDr("画面f") = 0 Then     '実行中・初期
                    状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)

                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.Text = "▽"
                    矢2.Text = "▽"

                    ' 画面f of 0 or 1 sets only stage 1. Any other 画面f value matches no branch and
                    ' falls through with all stages at 0 and the colours left unchanged.
                    g状況f(1) = 1
                    g状況f(2) = 0
                    g状況f(3) = 0
                    Exit Sub
                End If
            Else
                ' No status row yet, so one is created. If creation fails, the method exits with
                ' all stages at 0 and the Finally closes the connection.
                If tan.TNSJ作(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) = False Then
                    JMsgBox("状況ファイル", "作成に失敗しました。")
                    Exit Sub
                End If
                CheckDateLabel.Text = ""
                印刷日時.Text = ""
                状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                状況2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)

                矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                矢1.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                矢1.Text = "▽"
                矢2.Text = "▽"

                ' A newly created status is shown like the initial state: stage 1 only.
                g状況f(1) = 1
                g状況f(2) = 0
                g状況f(3) = 0
            End If

            ' Normal-path cleanup; clearing dbc_f stops the Finally from disconnecting a second
            ' time.
            dbo.Disconnect()
            dbc_f = False
            wDr.Dispose()

        Catch ex As Exception

            JMsgBox("状況Set", ex.Message)

        Finally
            If dbc_f = True Then
                dbo.Disconnect()
                If wDr IsNot Nothing Then wDr.Dispose()
            End If

            dbo.Dispose()

        End Try

    End Sub

    Private Sub Prs_ボタンCtrlOn()

        退職00.Enabled = True : 退職00.ForeColor = Color.Blue : 有無01.Visible = True
        退職01.Enabled = True : 退職01.ForeColor = Color.Black : 有無02.Visible = True
        退職05.Enabled = True : 退職05.ForeColor = Color.Black : 有無06.Visible = True
        退職02.Enabled = True : 退職02.ForeColor = Color.Black : 有無03.Visible = True
        退職03.Enabled = True : 退職03.ForeColor = Color.Black : 有無04.Visible = True
        退職04.Enabled = True : 退職04.ForeColor = Color.Black : 有無05.Visible = True

        徴収00.Enabled = True : 徴収00.ForeColor = Color.Blue : 有無07.Visible = True
        徴収01.Enabled = True : 徴収01.ForeColor = Color.Black : 有無08.Visible = True
        徴収05.Enabled = True : 徴収05.ForeColor = Color.Black : 有無12.Visible = True
        徴収02.Enabled = True : 徴収02.ForeColor = Color.Black : 有無09.Visible = True
        徴収03.Enabled = True : 徴収03.ForeColor = Color.Black : 有無10.Visible = True
        徴収04.Enabled = True : 徴収04.ForeColor = Color.Black : 有無11.Visible = True

        合計00.Enabled = True : 合計00.ForeColor = Color.Blue : 有無13.Visible = True
        合計01.Enabled = True : 合計01.ForeColor = Color.Blue : 有無14.Visible = True
        合計05.Enabled = True : 合計05.ForeColor = Color.Blue : 有無18.Visible = True
        合計02.Enabled = True : 合計02.ForeColor = Color.Blue : 有無15.Visible = True
        合計03.Enabled = True : 合計03.ForeColor = Color.Blue : 有無16.Visible = True
        合計04.Enabled = True : 合計04.ForeColor = Color.Blue : 有無17.Visible = True

        一括処理.Enabled = True : 一括処理.ForeColor = Color.Navy

        For i As Integer = 1 To 選択数
            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = True

        Next

    End Sub

    ''' <summary>
    ''' Baseline used by Prs_ボタンCtrl: every report button and 一括処理 are disabled and grey, every 有無
    ''' label is hidden and every checkbox is disabled.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()
        退職00.Enabled = False : 退職00.ForeColor = Color.Gray : 有無01.Visible = False
        退職01.Enabled = False : 退職01.ForeColor = Color.Gray : 有無02.Visible = False
        退職05.Enabled = False : 退職05.ForeColor = Color.Gray : 有無06.Visible = False
        退職02.Enabled = False : 退職02.ForeColor = Color.Gray : 有無03.Visible = False
        退職03.Enabled = False : 退職03.ForeColor = Color.Gray : 有無04.Visible = False
        退職04.Enabled = False : 退職04.ForeColor = Color.Gray : 有無05.Visible = False

        徴収00.Enabled = False : 徴収00.ForeColor = Color.Gray : 有無07.Visible = False
        徴収01.Enabled = False : 徴収01.ForeColor = Color.Gray : 有無08.Visible = False
        徴収05.Enabled = False : 徴収05.ForeColor = Color.Gray : 有無12.Visible = False
        徴収02.Enabled = False : 徴収02.ForeColor = Color.Gray : 有無09.Visible = False
        徴収03.Enabled = False : 徴収03.ForeColor = Color.Gray : 有無10.Visible = False
        徴収04.Enabled = False : 徴収04.ForeColor = Color.Gray : 有無11.Visible = False

        合計00.Enabled = False : 合計00.ForeColor = Color.Gray : 有無13.Visible = False
        合計01.Enabled = False : 合計01.ForeColor = Color.Gray : 有無14.Visible = False
        合計05.Enabled = False : 合計05.ForeColor = Color.Gray : 有無18.Visible = False
        合計02.Enabled = False : 合計02.ForeColor = Color.Gray : 有無15.Visible = False
        合計03.Enabled = False : 合計03.ForeColor = Color.Gray : 有無16.Visible = False
        合計04.Enabled = False : 合計04.ForeColor = Color.Gray : 有無17.Visible = False

        一括処理.Enabled = False : 一括処理.ForeColor = Color.Gray

        For i As Integer = 1 To 選択数
            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False

            ' Ticks survive only in print mode; in modes 1 and 2 they are cleared here, so
            ' SelStatus then returns False.
            If 処理3.Checked = False Then
                CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recomputes which controls are active from the selected mode and g有無f3. Page_Load calls it at
    ''' the end and each mode radio handler calls it again, so it must run after Prs_有無Set.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()

        ' Starting with everything off means each mode below only turns on what it allows.
        Prs_ボタンCtrlOff()

        ' The confirmation text is set before the mode-specific enabling below, using the ticks as
        ' they stand after the baseline reset.
        Prs_ClientCtrl()

        有無01.Visible = True
        有無02.Visible = True
        有無03.Visible = True
        有無04.Visible = True
        有無05.Visible = True
        有無06.Visible = True
        有無07.Visible = True
        有無08.Visible = True
        有無09.Visible = True
        有無10.Visible = True
        有無11.Visible = True
        有無12.Visible = True
        有無13.Visible = True
        有無14.Visible = True
        有無15.Visible = True
        有無16.Visible = True
        有無17.Visible = True
        有無18.Visible = True

        ' Input mode enables all 18 report buttons whatever their flags, with the 00 buttons and
        ' the whole 合計 row in blue. The checkboxes stay disabled and cleared.
        If 処理1.Checked = True Then            '処理-1：入力処理

            退職00.Enabled = True : 退職00.ForeColor = Color.Blue
            退職01.Enabled = True : 退職01.ForeColor = Color.Black
            退職05.Enabled = True : 退職05.ForeColor = Color.Black
            退職02.Enabled = True : 退職02.ForeColor = Color.Black
            退職03.Enabled = True : 退職03.ForeColor = Color.Black
            退職04.Enabled = True : 退職04.ForeColor = Color.Black

            徴収00.Enabled = True : 徴収00.ForeColor = Color.Blue
            徴収01.Enabled = True : 徴収01.ForeColor = Color.Black
            徴収05.Enabled = True : 徴収05.ForeColor = Color.Black
            徴収02.Enabled = True : 徴収02.ForeColor = Color.Black
            徴収03.Enabled = True : 徴収03.ForeColor = Color.Black
            徴収04.Enabled = True : 徴収04.ForeColor = Color.Black

            合計00.Enabled = True : 合計00.ForeColor = Color.Blue
            合計01.Enabled = True : 合計01.ForeColor = Color.Blue
            合計05.Enabled = True : 合計05.ForeColor = Color.Blue
            合計02.Enabled = True : 合計02.ForeColor = Color.Blue
            合計03.Enabled = True : 合計03.ForeColor = Color.Blue
            合計04.Enabled = True : 合計04.ForeColor = Color.Blue


        End If

        ' Print mode enables each button and its checkbox only when that report's flag is 1. For
        ' example, g有無f3(6) = 1 turns on 退職05 and SEL_003.
        If 処理3.Checked = True Then            '処理-3：印刷

            If g有無f3(1) = 1 Then
                退職00.Enabled = True : 退職00.ForeColor = Color.Blue
                SEL_001.Enabled = True
            End If
            If g有無f3(2) = 1 Then
                退職01.Enabled = True : 退職01.ForeColor = Color.Black
                SEL_002.Enabled = True
            End If
            If g有無f3(6) = 1 Then
                退職05.Enabled = True : 退職05.ForeColor = Color.Black
                SEL_003.Enabled = True
            End If
            If g有無f3(3) = 1 Then
                退職02.Enabled = True : 退職02.ForeColor = Color.Black
                SEL_004.Enabled = True
            End If
            If g有無f3(4) = 1 Then
                退職03.Enabled = True : 退職03.ForeColor = Color.Black
                SEL_005.Enabled = True
            End If
            If g有無f3(5) = 1 Then
                退職04.Enabled = True : 退職04.ForeColor = Color.Black
                SEL_006.Enabled = True
            End If

            If g有無f3(7) = 1 Then
                徴収00.Enabled = True : 徴収00.ForeColor = Color.Blue
                SEL_007.Enabled = True
            End If
            If g有無f3(8) = 1 Then
                徴収01.Enabled = True : 徴収01.ForeColor = Color.Black
                SEL_008.Enabled = True
            End If
            If g有無f3(12) = 1 Then
                徴収05.Enabled = True : 徴収05.ForeColor = Color.Black
                SEL_009.Enabled = True
            End If
            If g有無f3(9) = 1 Then
                徴収02.Enabled = True : 徴収02.ForeColor = Color.Black
                SEL_010.Enabled = True
            End If
            If g有無f3(10) = 1 Then
                徴収03.Enabled = True : 徴収03.ForeColor = Color.Black
                SEL_011.Enabled = True
            End If
            If g有無f3(11) = 1 Then
                徴収04.Enabled = True : 徴収04.ForeColor = Color.Black
                SEL_012.Enabled = True
            End If

            If g有無f3(13) = 1 Then
                合計00.Enabled = True : 合計00.ForeColor = Color.Blue
                SEL_013.Enabled = True
            End If
            If g有無f3(14) = 1 Then
                合計01.Enabled = True : 合計01.ForeColor = Color.Blue
                SEL_014.Enabled = True
            End If
            ' Flag index 18 (選択数) goes with 合計05 and SEL_015, because flg0318 is that report's
            ' column.
            If g有無f3(選択数) = 1 Then
                合計05.Enabled = True : 合計05.ForeColor = Color.Blue
                SEL_015.Enabled = True
            End If
            If g有無f3(15) = 1 Then
                合計02.Enabled = True : 合計02.ForeColor = Color.Blue
                SEL_016.Enabled = True
            End If
            If g有無f3(16) = 1 Then
                合計03.Enabled = True : 合計03.ForeColor = Color.Blue
                SEL_017.Enabled = True
            End If
            If g有無f3(17) = 1 Then
                合計04.Enabled = True : 合計04.ForeColor = Color.Blue
                SEL_018.Enabled = True
            End If

            ' A tick on a box that is now disabled is removed, so a selection can only contain
            ' reports whose flag is 1.
            For i As Integer = 1 To 選択数
                If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False Then
                    CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
                End If
            Next
        End If

        ' 一括処理 is usable in update and print modes; in input mode it stays disabled.
        If 処理2.Checked = True Or 処理3.Checked = True Then
            一括処理.Enabled = True : 一括処理.ForeColor = Color.Navy
        End If

        ' The caption shows which path 一括処理 will take: 選択処理 when any box is ticked, otherwise
        ' 一括処理.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    ''' <summary>
    ''' Changing the mode reruns the control setup after the change event, on top of the run
    ''' Page_Load already made with the posted state; the other two mode handlers do the same.
    ''' </summary>
    Protected Sub 処理1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles 処理1.CheckedChanged

        Call Prs_ボタンCtrl()

    End Sub

    Protected Sub 処理2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles 処理2.CheckedChanged

        Call Prs_ボタンCtrl()

    End Sub

    Protected Sub 処理3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles 処理3.CheckedChanged

        Call Prs_ボタンCtrl()

    End Sub

    ''' <summary>
    ''' Puts the category wikbn1 and the division wDIV into pm, clears the other menu parameters and
    ''' saves pm to Session("Param"). wikbn1 is 1 for the 退職 row, 2 for 徴収, 3 for 合計 and 0 for 一括処理;
    ''' wDIV is the button suffix.
    ''' </summary>
    Private Sub Prs_ParamSet(wikbn1 As Integer, wDIV As Integer)

        pm.gikbn1 = wikbn1
        pm.gdiv = wDIV
        pm.gmenu = "TNMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""

        Session("Param") = pm

        ' Copies pm back into the working fields so the kou calls that follow use the new values.
        ' For example, 徴収05 gives gikbn1 = 2 and gdiv = 5. gmenu is not refreshed here.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

    End Sub

    ''' <summary>
    ''' Whole-row button of the 退職 row (category 1, division 0). Input mode also runs 退職振全更 before
    ''' redirecting, print mode selects report 1, and update mode only saves state.
    ''' </summary>
    Protected Sub 退職00_Click(sender As Object, e As EventArgs) Handles 退職00.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 0)

        ' Input mode: kou is opened before its properties are set and its operations run, and
        ' closed before the redirect ends the request.
        If 処理1.Checked = True Then
            kou.Open()                                          '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            ' Receives the category and division that Prs_ParamSet has just stored in the working
            ' fields.
            kou.退職振替前(gikbn1, gdiv)           '月年更新

            ' Only the 00 buttons make this call; here gikbn1 is 1.
            kou.退職振全更(gikbn1)          '対象月

            kou.Close()                                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            ' The redirect throws ThreadAbortException to end the request, so no code after it in
            ' this handler runs.
            Response.Redirect("退職振替画.aspx")

        End If

        ' Print mode: PriSelSet(1) marks report 1 alone, and the window opens from a startup
        ' script once this response reaches the browser. Then tan.TNSJ印 is called, the print is
        ' logged, and Prs_状況Set reloads the status so 印刷日時 reflects it.
        If 処理3.Checked = True Then
            Call PriSelSet(1)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            ' Print logs pass gﾈﾝﾄﾞ in both date positions; the update log in 一括処理_Click passes
            ' gﾈﾝｹﾞﾂ in the second.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 1, division 1. Input mode runs only 退職振替前; print mode selects report 2 (SEL_002),
    ''' whose flag is g有無f3(2).
    ''' </summary>
    Protected Sub 退職01_Click(sender As Object, e As EventArgs) Handles 退職01.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 1)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(2)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（一般）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Division 5 is third on screen, so it selects report 3 (SEL_003), while its flag is g有無f3(6).
    ''' </summary>
    Protected Sub 退職05_Click(sender As Object, e As EventArgs) Handles 退職05.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 5)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(3)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（前期）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 1, division 2; report 4 (SEL_004), flag g有無f3(3).
    ''' </summary>
    Protected Sub 退職02_Click(sender As Object, e As EventArgs) Handles 退職02.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 2)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(4)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（70一）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 1, division 3; report 5 (SEL_005), flag g有無f3(4).
    ''' </summary>
    Protected Sub 退職03_Click(sender As Object, e As EventArgs) Handles 退職03.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 3)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(5)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（70現）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 1, division 4; report 6 (SEL_006), flag g有無f3(5).
    ''' </summary>
    Protected Sub 退職04_Click(sender As Object, e As EventArgs) Handles 退職04.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(1, 4)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(6)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職振替（未就）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Whole-row button of the 徴収 row (category 2, division 0). Input mode adds 退職振全更, print mode
    ''' selects report 7.
    ''' </summary>
    Protected Sub 徴収00_Click(sender As Object, e As EventArgs) Handles 徴収00.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 0)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            ' gikbn1 is 2 here, so this is the category-2 counterpart of the call in 退職00_Click.
            kou.退職振全更(gikbn1)          '対象月

            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(7)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（全体）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 2, division 1; report 8 (SEL_008), flag g有無f3(8).
    ''' </summary>
    Protected Sub 徴収01_Click(sender As Object, e As EventArgs) Handles 徴収01.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 1)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv
            Call kou.退職振替前(gikbn1, gdiv)           '月年更新
            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(8)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（一般）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 2, division 5; report 9 (SEL_009), flag g有無f3(12).
    ''' </summary>
    Protected Sub 徴収05_Click(sender As Object, e As EventArgs) Handles 徴収05.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 5)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv
            Call kou.退職振替前(gikbn1, gdiv)           '月年更新
            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(9)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（前期）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 2, division 2; report 10 (SEL_010), flag g有無f3(9).
    ''' </summary>
    Protected Sub 徴収02_Click(sender As Object, e As EventArgs) Handles 徴収02.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 2)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            Call kou.退職振替前(gikbn1, gdiv)           '月年更新
            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(10)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（70一）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 2, division 3; report 11 (SEL_011), flag g有無f3(10).
    ''' </summary>
    Protected Sub 徴収03_Click(sender As Object, e As EventArgs) Handles 徴収03.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 3)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新
            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(11)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（70現）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Category 2, division 4; report 12 (SEL_012), flag g有無f3(11).
    ''' </summary>
    Protected Sub 徴収04_Click(sender As Object, e As EventArgs) Handles 徴収04.Click

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        '画面・更新前処理用パラメータ設定
        Prs_ParamSet(2, 4)

        If 処理1.Checked = True Then
            kou.Open()                  '月年更新ｸﾗｽ:ｵｰﾌﾟﾝ

            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv
            kou.退職振替前(gikbn1, gdiv)
            kou.Close()                 '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(12)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　徴収金（未就）", "")
            Call Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Whole-row button of the 合計 row (category 3, division 0). Input mode runs 退職振全更 for
    ''' categories 1 and 2 and then 退職振03更 with division 0; print mode selects report 13.
    ''' </summary>
    Protected Sub 合計00_Click(sender As Object, e As EventArgs) Handles 合計00.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 0)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            ' The literals 1 and 2 cover the categories of the other two rows, since gikbn1 is 3
            ' here.
            kou.退職振全更(1)
            kou.退職振全更(2)
            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(13)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（全体）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Category 3, division 1. Input mode adds 退職振03更 with division 1; print mode selects report 14
    ''' (SEL_014), flag g有無f3(14).
    ''' </summary>
    Protected Sub 合計01_Click(sender As Object, e As EventArgs) Handles 合計01.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 1)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(14)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（一般）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Category 3, division 5; report 15 (SEL_015), flag g有無f3(18).
    ''' </summary>
    Protected Sub 合計05_Click(sender As Object, e As EventArgs) Handles 合計05.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 5)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(15)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（前期）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Category 3, division 2; report 16 (SEL_016), flag g有無f3(15).
    ''' </summary>
    Protected Sub 合計02_Click(sender As Object, e As EventArgs) Handles 合計02.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 2)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(16)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（70一）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Category 3, division 3; report 17 (SEL_017), flag g有無f3(16).
    ''' </summary>
    Protected Sub 合計03_Click(sender As Object, e As EventArgs) Handles 合計03.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 3)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            Call PriSelSet(17)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（70現）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Category 3, division 4; report 18 (SEL_018), flag g有無f3(17).
    ''' </summary>
    Protected Sub 合計04_Click(sender As Object, e As EventArgs) Handles 合計04.Click

        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3, 4)
        If 処理1.Checked = True Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            kou.Category = gikbn1
            kou.gdiv = gdiv

            kou.退職振替前(gikbn1, gdiv)           '月年更新

            kou.退職振03更(gdiv)

            kou.Close()                         '月年更新ｸﾗｽ:ｸﾛｰｽﾞ

            Response.Redirect("退職振替画.aspx")

        End If

        If 処理3.Checked = True Then
            ' 選択数 is 18, the last report index.
            Call PriSelSet(選択数)
            Call Window_Open("TPRINT.aspx?P=TN", "退職被保険者振替整理簿")
            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理　退職-徴収（未就）", "")
            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Opens the help PDF in a browser window named ヘルプ; a later click with that name targets the
    ''' same window.
    ''' </summary>
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click

        Call Window_Open("PDF/HELP_PELNENIA02.pdf", "ヘルプ")

    End Sub

    ''' <summary>
    ''' Runs the bulk update in mode 2 or the bulk or selective print in mode 3. In mode 1,
    ''' Prs_ボタンCtrl keeps this button disabled.
    ''' </summary>
    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click

        '更新チェック
        If 処理2.Checked = True AndAlso g状況f(2) = 0 Then
            ' g状況f was loaded by Page_Load for this request. The update is refused unless the
            ' status row has 完了f or 更新f set to 1, and in that case nothing is saved to the
            ' session.
            JMsgBox("入力処理が終了していません！", "入力処理を行って下さい。")
            Exit Sub
        End If

        '処理関連パラメータ設定
        Call Prs_処理Ctrl()

        ' Update mode hands over to TKOUSHIN.aspx with the whole string TN,99 as its P value. That
        ' page returns errors as msg=title,body, which Page_Load shows.
        If 処理2.Checked = True Then            '処理-2：更新処理

            Dim rURL As String = ""

            rURL &= "TKOUSHIN.aspx?P=TN"
            rURL &= ",99"


            ' The update log passes gﾈﾝｹﾞﾂ as its second date, unlike the print logs.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単年次", "更新処理（一括）", "")

            Response.Redirect(rURL)

        End If

        If 処理3.Checked = True Then
            ' Category 0 and division 0 mark a bulk print in Session("Param").
            Call Prs_ParamSet(0, 0)

            ' With any box ticked, PriSelSet(999) copies the ticks; with none, PriSelSet(0)
            ' selects all 18 reports.
            If SelStatus() = True Then
                Call PriSelSet(999)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理（選択）", "")
            Else
                Call PriSelSet(0)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, InsurerNameBox.Text, "地単年次", "印刷処理（一括）", "")
            End If

            ' One window opens for the whole batch, named 一括印刷.
            Call Window_Open("TPRINT.aspx?P=TN", "一括印刷")

            tan.TNSJ印(gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

            Call Prs_状況Set()

        End If

    End Sub

    ''' <summary>
    ''' Passing False skips ending the response, so no ThreadAbortException is thrown; the rest of
    ''' the page lifecycle still runs before the browser follows the redirect to TMENU.aspx.
    ''' </summary>
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click

        Response.Redirect("TMENU.aspx", False)

    End Sub


    '   Windowｵｰﾌﾟﾝ    20200710 add
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        ' Registers a startup script that runs window.open once the response loads, with pTitle as
        ' the target window name. The random five-digit key, 00000 to 99998, lets several calls in
        ' one response register separately, since ASP.NET registers a given type and key pair only
        ' once.
        Dim rm As New Random()
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & rm.Next(99999).ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    '   ﾒｯｾｰｼﾞBOX     20200710 change
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Carriage returns, line feeds and both quote marks are removed from the body so it cannot
        ' end the single-quoted JavaScript string. The title pMsg1 is inserted as passed, and the
        ' two parts are joined by an alert newline.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key Mess1 means only the first JMsgBox call in a response is registered; later
        ' calls in the same request show nothing. RegisterClientScriptBlock emits the script near
        ' the start of the form.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    ''' <summary>
    ''' One handler serves all 18 checkboxes; it refreshes the 一括処理 caption from the current ticks.
    ''' </summary>
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles SEL_001.CheckedChanged,
                                                                     SEL_002.CheckedChanged, SEL_003.CheckedChanged,
                                                                     SEL_004.CheckedChanged, SEL_005.CheckedChanged,
                                                                     SEL_006.CheckedChanged, SEL_007.CheckedChanged,
                                                                     SEL_008.CheckedChanged, SEL_009.CheckedChanged,
                                                                     SEL_010.CheckedChanged, SEL_011.CheckedChanged,
                                                                     SEL_012.CheckedChanged, SEL_013.CheckedChanged,
                                                                     SEL_014.CheckedChanged, SEL_015.CheckedChanged,
                                                                     SEL_016.CheckedChanged, SEL_017.CheckedChanged,
                                                                     SEL_018.CheckedChanged

        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    ''' <summary>
    ''' Returns True at the first ticked box among SEL_001 to SEL_018 and False if none is ticked; a
    ''' ticked box counts even when it is disabled.
    ''' </summary>
    Private Function SelStatus() As Boolean

        SelStatus = False

        For i As Integer = 1 To 選択数
            If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True Then
                SelStatus = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds Psel.Sel for indexes 1 to 18 and stores it in Session("PriSel"). 0 selects every
    ''' report, 999 copies the checkbox ticks, and any other value selects only that index. For
    ''' example, PriSelSet(15) from 合計05 gives Sel(15) = 1 and the other 17 entries 0; a value
    ''' outside 1 to 18, other than 0 and 999, gives all zeros.
    ''' </summary>
    Private Sub PriSelSet(wSel As Integer)

        Dim i As Integer

        If wSel = 0 Then
            For i = 1 To 選択数
                ' ReDim Preserve grows the array by one slot each pass, to bounds 0 to 18; slot 0
                ' is left unset.
                ReDim Preserve Psel.Sel(i)
                Psel.Sel(i) = 1
            Next
        ElseIf wSel = 999 Then
            For i = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0
                End If
            Next
        Else
            For i = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                If i = wSel Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0
                End If
            Next
        End If

        ' Stored on every call, replacing any earlier selection in the session.
        Session("PriSel") = Psel

    End Sub

End Class
