' Runs a long batch update of statistics tables in the background and reports its progress from a
' timer on the page. On the first timer tick the page builds a per-user result file path, reads
' the job kind and sub-code from query value P, and starts Check_Main on a separate task. On every
' tick it reads that file through cm2.TaskRead and does one of three things: shows "M" progress,
' redirects on a "0" success line, or calls Err_Rtn on a "9" failure line. Check01 (kind TG) and
' Check02 (kind TN) call ClsKousin月年 in a fixed order and, on a full run, mark the matching 地単状況F
' rows complete. Page_Load fills the page fields from the session parameter structure before the
' Tick event runs, so the background task sees those values.
Option Explicit On

Imports System.Configuration
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TKOUSHIN
    Inherits System.Web.UI.Page

    Dim guserid As String                                          'ユーザーID
    ''' <summary>
    ''' Prefecture and insurer numbers from the session; they become PrefectureCode and
    ''' InsurerNumber on the update object and the TCD and HCD keys in the 地単状況F queries.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ is the TUKI key of the TG path, and gﾈﾝﾄﾞ is the NENDO key of the TN path and the
    ''' fiscal year of both.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                                         '統計情報ファイル作成用メニュー日付
    Dim gﾈﾝﾄﾞ As Date                                                  '統計情報ファイル作成用メニュー日付
    Dim gdiv As Integer                                     'DIV
    ''' <summary>
    ''' Err_Rtn also redirects to this page name.
    ''' </summary>
    Dim gmenu As String                                    '選択メニュー(遷移元)格納
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer

    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Dim gchkkey As String                                           '画面ＩＤ
    Dim gupdchk(8) As String                                        '更新チェック配列
    ''' <summary>
    ''' cm writes the error log; cm2 reads and writes the result file shared with the background
    ''' task.
    ''' </summary>
    Dim cm As New ClsCommon                                     '共通クラス
    Dim cm2 As New ClsCommon2                                     '共通クラス
    ''' <summary>
    ''' Loaded from the session on each request and written back with new menu fields on a
    ''' successful finish.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct                                    'パラメータ引渡し用構造体

    Dim pdfpath() As String                                         'PDF名称
    Dim cnt As Integer = 0                                          'ループ数
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '遷移元によって、使用する統計情報ファイルを変更
        If Session.Item("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)
        End If

        ''パラメータ引き継ぎ
        guserid = pm.guserid
        ' Each request, including each timer postback, builds a new page, so these copies are
        ' refreshed from the session every time.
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

        ' Both source menus show the same message; any other menu leaves the label unchanged.
        If gmenu = "TGMENU.aspx" Then
            lbMess.Text = "更新処理実行中"

        ElseIf gmenu = "TNMENU.aspx" Then
            lbMess.Text = "更新処理実行中"

        End If
    End Sub

    '**********************************************************
    '処理名：更新処理結果件数表示用タイマー
    '機能　：実行中の処理の件数を表示する
    '返り値：なし
    '**********************************************************
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' An interval of 1000 marks the first tick, and the interval is set to 10000 at once, so
        ' this block runs once and later ticks only poll the result file every ten seconds.
        If Timer1.Interval = 1000 Then
            Dim para As String()
            ' Timerの間隔を 10秒 に変更
            Timer1.Interval = 10000

            '更新処理スレッド発行
            Dim resultFile As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath") + "\" + guserid + DateTime.Now.ToString("yyyyMMddhhmmssfff") + ".tmp"
            ' The path joins WorkPath, the user id and a timestamp down to milliseconds; it is
            ' kept in the session because later ticks run in new page instances and must read the
            ' same file.
            Session.Add("ResultFile", resultFile)
            ' The data source is "kokuho" unless the session holds a DSN.
            Dim DataSource As String = "kokuho"
            If Session.Item("DSN") IsNot Nothing Then
                DataSource = CType(Session.Item("DSN"), String)
            End If
            Dim param As String = Me.Page.Request.QueryString.Get("P")
            ' A missing P gives Nothing, which VB treats as equal to "", so both cases redirect
            ' through Err_Rtn before any task starts.
            If param = "" Then
                Err_Rtn("更新処理,一括更新処理エラー", "パラメータエラー")
            End If
            'パラメータ　TG,AAA,BB,CCC
            '               TG:更新処理区分
            '               AAA：更新処理中判定DB
            '               BBB：更新処理中判定キー　年度＋月＋統計情報ファイル名称
            '               CCC：更新処理実行時エラーログ
            Dim pFields As String() = param.Split(","c)
            ' para holds kind, sub-code, data source and result file in that order; for example P
            ' "TG,99" gives {"TG", "99", "kokuho", path}, and P "TN" gives an empty sub-code.
            If pFields.Length >= 2 Then
                para = New String() {pFields(0), pFields(1), DataSource, resultFile}
            Else
                para = New String() {pFields(0), "", DataSource, resultFile}
            End If
            ' voidタスク開始
            Task.Run(Sub() Task_Run(para))


            ' The task is not awaited, so this response returns while the work goes on; the first
            ' label shows stage 1 of 5 for TG and 1 of 3 for TN, matching maxvalue in Check01 and
            ' Check02.
            If para(0) = "TG" Then
                lbMess2.Text = "処理状況：1 / 5"
            ElseIf para(0) = "TN" Then
                lbMess2.Text = "処理状況：1 / 3"
            Else
                lbMess2.Text = "処理状況：開始"
            End If
        End If
        ' Runs on every tick, the first included; an empty read means nothing has been written
        ' yet, and the timer simply ticks again.
        Dim sResultFile As String = CStr(Session("ResultFile"))
        Dim retstr As String = cm2.TaskRead(sResultFile)
        If retstr <> "" Then
            ' Lines are "M,stage,total" for progress, "0,..." for success and "9,message" for
            ' failure; each new write is what the next tick reads.
            Dim pParam As String() = retstr.Split(","c)
            ' Fewer than two fields cannot be any known line, so the raw text is logged and the
            ' user returns to the menu.
            If (pParam.Length < 2) Then
                Err_Rtn("一括更新処理,一括更新処理エラー", retstr)
            End If
            ' Because the text is split on commas, a failure message that holds a comma shows only
            ' the part before it.
            Select Case pParam(0)
                Case "0"    '正常終了
                    'セッション項目　'更新メニューからの遷移先でエラー終了したとき戻るメニュー
                    pm.gmenu = pParam(2)    '遷移元
                    ' For a TG success line "0,一括更新処理,TGMENU.aspx,TGMENU.aspx,,,,,," the split
                    ' gives ten fields: gmenu and the redirect target are TGMENU.aspx, and gmenu1
                    ' through gskbn2 are empty.
                    pm.gmenu1 = pParam(4)    '一括更新個別処理
                    pm.gmenu2 = pParam(5)
                    pm.gmenu3 = pParam(6)
                    pm.gskbn1 = pParam(7)
                    pm.gskbn2 = pParam(8)

                    Session("Param") = pm
                    Response.Redirect(pParam(3))
                    Exit Sub
                Case "M"    '処理中メッセージ
                    ' Val turns the numeric fields into numbers, so "M,3,5" shows "処理状況：3 / 5".
                    lbMess2.Text = "処理状況：" + CStr(Val(pParam(1))) + " / " + CStr(Val(pParam(2)))
                Case "9"    '異常終了
                    Err_Rtn("一括更新処理,地単一括更新処理エラー", pParam(1))
            End Select
        End If

    End Sub
    Private Sub Task_Run(ByVal pPara As String())
        Dim ret As String = ""
        ' Waiting on the inner task keeps this outer task running until Check_Main ends; its
        ' return value is discarded, because the outcome travels only through the result file.
        Task.Run(Sub() ret = Check_Main(pPara)).Wait()

    End Sub
    '**********************************************************
    '自っ処理名：エラー処理
    '機能　：エラーログを吐き、メニューへ遷移する
    '返り値：なし
    '**********************************************************
    Private Sub Err_Rtn(ByVal pMsg As String, Optional ByVal pErr As String = "")
        'ログ書き込み処理
        If pErr <> "" Then
            ' The log line is written only when error detail is given; a redirect happens either
            ' way.
            Dim UserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim myBrowser As String = Request.Browser.Browser + Request.Browser.Version
            Dim myUserId As String = guserid
            ' When the session parameters held no user id, the separate USERID session item is
            ' used for the log.
            If myUserId = "" Then
                If Session.Item("USERID") IsNot Nothing Then
                    myUserId = CType(Session.Item("USERID"), String)
                End If
            End If
            ' Commas in pMsg become two spaces in the log, so "更新処理,一括更新処理エラー" is logged as "更新処理
            ' 一括更新処理エラー"; the redirect after this passes pMsg unchanged as the msg query value of
            ' the gmenu page.
            cm.LogWrite("USERIP=" + UserIP + " BROWSER=" + myBrowser + " USER=" + myUserId + "  " + pMsg.Replace(",", "  ") + ":" + pErr)
        End If

        'メニューへ遷移、エラーメッセージ設定
        Response.Redirect(gmenu + "?" + "msg" + "=" + pMsg)
    End Sub
    '一括更新処理
    Private Function Check_Main(pPara As String()) As String
        ' pRtn is never reassigned, so the function returns this failure text whatever branch
        ' runs; callers must read the result file instead.
        Dim pRtn As String
        ' For a kind other than TG or TN no work runs, and this failure line is written to the result file.
        pRtn = "9,パラメーターエラー"
        'チェック処理,更新処理

        Select Case pPara(0)
            Case "TG"
                Check01(pPara)
            Case "TN"
                Check02(pPara)
            Case Else
                cm2.TaskWrite(pRtn, pPara(3))
        End Select
        Return pRtn
    End Function
    ''' <summary>
    ''' 更新チェック処理
    ''' </summary>
    Private Function Check01(pPara As String()) As String
        Dim CJ As New ClsKousin月年
        Dim dsn As String                                               'データソース
        Dim i As Integer
        Dim retstr As String
        Dim pOpen As Boolean = False
        ' maxvalue is the five stages of a full run; a single-item run writes only stage 1 before
        ' its success line.
        Dim maxvalue As Integer = 5
        Dim pCount As Integer = 0

        dsn = pPara(2)          'データソース
        CJ.gBack = True
        retstr = "ok"
        Try
            '更新処理用INSTANCE生成
            CJ.Open(dsn)      'DBオープン
            ' pOpen records that the connection is open, so Finally closes it only when the normal
            ' Close below has not run.
            pOpen = True
            CJ.FiscalYear = gﾈﾝﾄﾞ
            CJ.YearMonth = gﾈﾝｹﾞﾂ
            CJ.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            CJ.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            ' Sub-code "99" is the full run; each progress write comes before its stage, so the
            ' page shows the stage now in progress.
            If pPara(1) = "99" Then
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                ' Indexes 0 through 5 are passed to each preparation call, and all six are
                ' prepared before the collection total update below.
                For i = 0 To 5   ' 給付管理台帳Ｆ、立替金台帳Ｆ、支給控除Ｆの作成
                    CJ.徴収金前(i)
                    CJ.食事差額前(i)
                    CJ.療養費前(i)
                    CJ.移送費前(i)
                    CJ.高額療養前(i)
                    CJ.高介合算前(i)
                Next
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                CJ.徴収金全更()
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                ' Indexes 1 through 5 are built here; index 0 is prepared on its own in the next
                ' stage, just before the insurance benefit total update.
                For i = 1 To 5  ' 給付管理統計TG保険給付作成
                    CJ.保険給付前(i)
                    CJ.保険給付作1(i)
                    CJ.保険給付作2(i)
                Next
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                CJ.保険給付前(0)
                CJ.保険給付全更()
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                CJ.食事差額全更()
                CJ.療養費一更()
                CJ.移送費一更()
                CJ.高額療養全更()
                CJ.高額療養一更()
                CJ.高介合算全更()
                CJ.高介合算一更()
            Else
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))

                ' Each code runs the preparation step and then its update step; a code not listed
                ' runs nothing, yet the success line is still written.
                Select Case pPara(1)
                    Case "01"    '徴収金台帳
                        CJ.徴収金前(0)
                        CJ.徴収金全更()
                    Case "02"   '保険給付
                        CJ.保険給付前(0)
                        CJ.保険給付全更()
                    Case "03"   '食事差額
                        CJ.食事差額前(0)
                        CJ.食事差額全更()
                    Case "06"   '高額療養
                        CJ.高額療養前(0)
                        CJ.高額療養全更()
                        ' Codes 06, 07, 16 and 17 also reset the status flags of the matching G
                        ' rows; this runs over a separate connection while CJ is still open, and
                        ' its failure is caught below.
                        Prs_TGSJ画(pPara, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                    Case "07"   '高額合算
                        CJ.高介合算前(0)
                        CJ.高介合算全更()
                        Prs_TGSJ画(pPara, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                    Case "12"
                        CJ.保険給付前(1)
                        CJ.保険給付作1(1)
                        CJ.保険給付作2(1)
                    Case "14"
                        CJ.療養費前(1)
                        CJ.療養費一更()
                    Case "15"
                        CJ.移送費前(1)
                        CJ.移送費一更()
                    Case "16"
                        CJ.高額療養前(1)
                        CJ.高額療養一更()
                        Prs_TGSJ画(pPara, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                    Case "17"
                        CJ.高介合算前(1)
                        CJ.高介合算一更()
                        Prs_TGSJ画(pPara, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                    Case "52"
                        CJ.保険給付前(5)
                        CJ.保険給付作1(5)
                        CJ.保険給付作2(5)
                    Case "22"   '保険給付
                        CJ.保険給付前(2)
                        CJ.保険給付作1(2)
                        CJ.保険給付作2(2)
                    Case "32"   '保険給付
                        CJ.保険給付前(3)
                        CJ.保険給付作1(3)
                        CJ.保険給付作2(3)
                    Case "42"   '保険給付
                        CJ.保険給付前(4)
                        CJ.保険給付作1(4)
                        CJ.保険給付作2(4)
                    Case Else

                End Select
            End If
            CJ.Close()
            ' Cleared so the Finally block does not close CJ a second time.
            pOpen = False
            Dim retMsg As String = "0,一括更新処理,"

            ' The rows are marked complete only after CJ is closed, and only for the full run.
            ' Failures inside Prs_TGSJ更 are thrown to the Catch below, which writes the failure line.
            If pPara(1) = "99" Then
                Prs_TGSJ更(pPara, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If
            ' The first menu name becomes gmenu and the second the redirect target when the page
            ' reads this line; the empty fields clear gmenu1 through gskbn2.
            retMsg += "TGMENU.aspx,"         '元の遷移を戻す(全体)
            retMsg += "TGMENU.aspx,,,,,,"         '元の遷移を戻す(個別)
            cm2.TaskWrite(retMsg, pPara(3))

        Catch ex As Exception
            retstr = "ng"
            ' Any failure, including those wrapped by the status table methods, becomes the "9"
            ' line that sends the page to Err_Rtn.
            cm2.TaskWrite("9," + ex.Message, pPara(3))
        Finally
            If pOpen = True Then
                CJ.Close()
            End If
        End Try
        Return retstr
    End Function
    ''' <summary>
    ''' 更新チェック処理
    ''' </summary>
    Private Function Check02(pPara As String()) As String
        Dim CJ As New ClsKousin月年
        Dim dsn As String                                               'データソース
        Dim i As Integer
        Dim retstr As String
        Dim pOpen As Boolean = False
        ' maxvalue is the three stages of a full TN run.
        Dim maxvalue As Integer = 3
        Dim pCount As Integer = 0

        dsn = pPara(2)          'データソース
        CJ.gBack = True
        retstr = "ok"
        Try
            '更新処理用INSTANCE生成
            CJ.Open(dsn)      'DBオープン
            pOpen = True
            ' YearMonth is not set here, because the TN steps and status rows are keyed by fiscal
            ' year.
            CJ.FiscalYear = gﾈﾝﾄﾞ
            CJ.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            CJ.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ' Only "99" does work on this path; any other sub-code writes no progress and goes
            ' straight to the success line, so the label stays at 1 / 3 until the redirect.
            If pPara(1) = "99" Then
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                ' Kinds 1 and 2 are prepared with index 0 and kind 3 with indexes 0 through 5, all
                ' before the total updates of the next stage.
                CJ.退職振替前(1, 0)
                CJ.退職振替前(2, 0)
                For i = 0 To 5  '退職者療養費TG、出産育児一時金TGの作成
                    CJ.退職振替前(3, i)
                Next
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                CJ.退職振全更(1)    '退職者療養費TG、保険者拠出金TG、都道府県国療TG、高医療抜取TG、老医療抜取TG
                CJ.退職振全更(2)    '退職者療養費TG、保険者拠出金TG、都道府県国療TG、高医療抜取TG、老医療抜取TG
                pCount += 1
                cm2.TaskWrite("M," + pCount.ToString + "," + maxvalue.ToString, pPara(3))
                For i = 0 To 5  '退職者療養費TG、出産育児一時金TGの作成
                    CJ.退職振03更(i)
                Next

            End If

            CJ.Close()
            pOpen = False
            Dim retMsg As String = "0,一括更新処理,"

            If pPara(1) = "99" Then
                ' Marks the fiscal-year N rows complete only for a full run and only after CJ is
                ' closed; a failure here reaches the Catch below.
                Prs_TNSJ更(pPara, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) 'Ｔ統計管理更新
            End If
            retMsg += "TNMENU.aspx,"         '元の遷移を戻す(全体)
            retMsg += "TNMENU.aspx,,,,,,"         '元の遷移を戻す(個別)
            cm2.TaskWrite(retMsg, pPara(3))
        Catch ex As Exception
            retstr = "ng"
            cm2.TaskWrite("9," + ex.Message, pPara(3))
        Finally
            If pOpen = True Then
                CJ.Close()
            End If
        End Try
        Return retstr


    End Function
    '**********************************************************
    '処理名：Ｔ統計管理更新処理
    '機能　：Ｔ統計管理に地単・地区・老人の状況をセットする
    '返り値：なし
    '思考　：Ｔ統計管理の対象レコードがない場合は作成する
    '       対象レコードがある場合は更新する
    '**********************************************************
    Private Sub Prs_TGSJ画(ByVal pPara As String(), ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer)
        Dim Tyokubo As OdbcDataReader = Nothing           'DataReader
        Dim Sql As String = ""                      'SQL文
        Dim OdbcDB As New OdbcDatabase2
        Dim DataSource As String
        DataSource = pPara(2)          'データソース
        'SQL文生成
        Sql = " SELECT * FROM 地単状況F as t1"

        ' The date, prefecture and insurer values are joined straight into the SQL text; the date
        ' is written with the current culture's format and quoted as a string.
        Sql = Sql & "  WHERE t1.TUKI ='" & gTUKI & "' AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'G'"
        Sql = Sql & ";"

        Try

            '統計情報ファイルのデータを取得
            OdbcDB.Connect(DataSource)         ''DB接続
            Tyokubo = OdbcDB.ExecuteSql2(Sql, -1)              ''SQL発行

            ' Each row found is updated by its own TUKI, TCD, HCD and DIV values, so one row read
            ' gives one UPDATE.
            If Tyokubo.HasRows = True Then
                Do Until Tyokubo.Read = False

                    '取得したデータを基に更新SQL文生成
                    Sql = "UPDATE 地単状況F"
                    ' Marks the row for screen and update again and clears the print and
                    ' completion flags and their dates and times, so it must be checked and
                    ' printed again.
                    Sql = Sql & " SET 画面F = 1"
                    Sql = Sql & "    ,更新F = 1"
                    Sql = Sql & "    ,印刷F = 0"
                    Sql = Sql & "    ,完了F = 0"
                    Sql = Sql & "    ,ﾁｪｯｸ日付 = Null"
                    Sql = Sql & "    ,ﾁｪｯｸ時間 = Null"
                    Sql = Sql & "    ,印刷日付 = Null"
                    Sql = Sql & "    ,印刷時間 = Null"

                    Sql = Sql & " WHERE TUKI ='" & Tyokubo("TUKI") & "'"
                    Sql = Sql & "   AND TCD  = " & Tyokubo("TCD")
                    Sql = Sql & "   AND HCD  = " & Tyokubo("HCD")
                    Sql = Sql & "   AND DIV  ='" & Tyokubo("DIV") & "'"

                    Sql = Sql & ";"

                    '更新SQL文を発行
                    OdbcDB.ExecuteSql5(Sql, -1)             ''SQL発行
                Loop
            End If
            ' The connection is closed before the reader is disposed.
            OdbcDB.Disconnect()

            Tyokubo.Dispose()
        Catch ex As Exception
            ' Prefixing the method name lets the failure line in the result file show where it
            ' came from.
            Throw New Exception("Prs_TGSJ画 " & ex.Message, ex)

        Finally
        End Try
        Exit Sub
    End Sub
    Private Sub Prs_TGSJ更(ByVal pPara As String(), ByVal gTUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer)
        Dim Tyokubo As OdbcDataReader = Nothing           'DataReader
        Dim Sql As String = ""                      'SQL文
        Dim OdbcDB As New OdbcDatabase2
        Dim DataSource As String
        DataSource = pPara(2)          'データソース
        'SQL文生成
        Sql = " SELECT * FROM 地単状況F as t1"

        Sql = Sql & "  WHERE t1.TUKI ='" & gTUKI & "' AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'G'"
        Sql = Sql & ";"

        Try

            '統計情報ファイルのデータを取得
            OdbcDB.Connect(DataSource)         ''DB接続
            Tyokubo = OdbcDB.ExecuteSql2(Sql, -1)              ''SQL発行

            If Tyokubo.HasRows = True Then
                Do Until Tyokubo.Read = False

                    '取得したデータを基に更新SQL文生成
                    Sql = "UPDATE 地単状況F"
                    ' Sets the completion flag and stamps it with today's date and the current
                    ' time as text.
                    Sql = Sql & " SET 完了F = 1"
                    Sql = Sql & "    ,ﾁｪｯｸ日付 = '" & DateTime.Today & "'"
                    Sql = Sql & "    ,ﾁｪｯｸ時間 = '" & DateTime.Now.ToLongTimeString & "'"
                    Sql = Sql & " WHERE TUKI ='" & Tyokubo("TUKI") & "'"
                    Sql = Sql & "   AND TCD  = " & Tyokubo("TCD")
                    Sql = Sql & "   AND HCD  = " & Tyokubo("HCD")
                    Sql = Sql & "   AND DIV  ='" & Tyokubo("DIV") & "'"

                    Sql = Sql & ";"

                    '更新SQL文を発行
                    OdbcDB.ExecuteSql5(Sql, -1)             ''SQL発行
                Loop
            End If
            OdbcDB.Disconnect()

            Tyokubo.Dispose()
        Catch ex As Exception
            Throw New Exception("Prs_TGSJ更 " & ex.Message, ex)

        Finally
        End Try
        Exit Sub
    End Sub
    Private Sub Prs_TNSJ更(ByVal pPara As String(), ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer)
        Dim Tyokubo As OdbcDataReader = Nothing           'DataReader
        Dim Sql As String = ""                      'SQL文
        Dim OdbcDB As New OdbcDatabase2
        Dim DataSource As String
        DataSource = pPara(2)          'データソース
        'SQL文生成
        Sql = " SELECT * FROM 地単状況F as t1"

        ' Same as the TG version but keyed on NENDO and DIV 'N', using the fiscal year passed in.
        Sql = Sql & "  WHERE t1.NENDO ='" & gNENDO & "' AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'N'"
        Sql = Sql & ";"

        Try

            '統計情報ファイルのデータを取得
            OdbcDB.Connect(DataSource)         ''DB接続
            Tyokubo = OdbcDB.ExecuteSql2(Sql, -1)              ''SQL発行

            If Tyokubo.HasRows = True Then
                Do Until Tyokubo.Read = False

                    '取得したデータを基に更新SQL文生成
                    Sql = "UPDATE 地単状況F"
                    Sql = Sql & " SET 完了F = 1"
                    Sql = Sql & "    ,ﾁｪｯｸ日付 = '" & DateTime.Today & "'"
                    Sql = Sql & "    ,ﾁｪｯｸ時間 = '" & DateTime.Now.ToLongTimeString & "'"
                    ' Each row is updated by its own NENDO, TCD, HCD and DIV values.
                    Sql = Sql & " WHERE NENDO ='" & Tyokubo("NENDO") & "'"
                    Sql = Sql & "   AND TCD   = " & Tyokubo("TCD")
                    Sql = Sql & "   AND HCD   = " & Tyokubo("HCD")
                    Sql = Sql & "   AND DIV   ='" & Tyokubo("DIV") & "'"

                    Sql = Sql & ";"

                    '更新SQL文を発行
                    OdbcDB.ExecuteSql5(Sql, -1)             ''SQL発行
                Loop
            End If
            OdbcDB.Disconnect()

            Tyokubo.Dispose()
        Catch ex As Exception
            Throw New Exception("Prs_TNSJ更 " & ex.Message, ex)

        Finally
        End Try
        Exit Sub
    End Sub

    '*********************************************************************
    '処理名:印刷画面起動
    '機能 :DataGridのﾁｪｯｸボックスがCHECKされた行の指定された項目をセットする事により
    '      印刷時のダイアログ表示を制御する
    '返り :なし
    '*********************************************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        'オープン処理
        Dim myRandom As New Random()
        ' The window opens at the top left, 900 by 750, with scrollbars and resizing; the page
        ' name and title are placed in the script without escaping.
        Dim strScript As String = "<script type='text/javascript'>window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        Dim r As Integer = myRandom.Next(99999)
        ' A random key lets several windows be registered in one response; for example r = 42
        ' gives "Key00042", with r from 0 to 99998.
        Dim sKey As String = "Key" + r.ToString("00000")
        Dim typ As System.Type = Page.GetType()
        'クライアントスクリプトを出力する
        ClientScript.RegisterStartupScript(typ, sKey, strScript)
    End Sub
    '*********************************************************************
    '処理名:ＭｓｇＢｏｘ表示
    '機能 :JavaScriptを登録してMsgBoxを表示する
    '引数 :pMSG1   - （INP）表示する情報１
    '      pMSG2   - （INP）表示する情報２
    '返り :なし
    '*********************************************************************
    Private Sub JMsgBox2(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Carriage returns, line feeds and both quote marks are removed from pMsg2 so it cannot
        ' break the alert string; after the alert the window closes.
        Dim strScript As String

        'MsgBoxに渡す文字列の整形
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        'スクリプトを作成
        strScript = "alert('" + pMsg1 + "\n" + pMsg2 + "');window.close();"

        ' The True argument makes the manager add the script tags; because the key is always
        ' "Error", a second call in the same response adds no second block.
        ClientScript.RegisterClientScriptBlock(Page.GetType(), "Error", strScript, True)

    End Sub

End Class
