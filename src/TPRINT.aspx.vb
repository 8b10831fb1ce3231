' Runs a batch PDF print for a code passed in the query string, then sends the browser either the
' merged file or an alert. Page_Load copies session parameters into fields. On the first request
' it stores the code and posts the form back to itself, and that postback runs Print_Main on a
' task and waits for it. Print_Main copies the fields onto the shared pr1 object and dispatches to
' one Print routine, which opens pr1, prints the chosen reports, collects their file paths for
' Pdf_Add and closes pr1. Results travel as a "title,code,text" string that is also kept in
' Session("Result") for the next postback.
Imports System.Web

Public Class TPRINT
    Inherits System.Web.UI.Page
    '保険者登録情報
    Private guserid As String '             ログインユーザーＩＤ            [s]
    ''' <summary>
    ''' This and the other session-derived fields below are reloaded from Session("Param") at the
    ''' start of each request, so their values come from the session rather than from view state.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer '     都道府県番号                    [設定値    ]98
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer '     保険会社番号                    [設定値    ]123456
    Private gﾈﾝｹﾞﾂ As Date '             システム_年月
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Loaded in Page_Load, but the print routines set pr1.Division from their own constants rather
    ''' than from this field.
    ''' </summary>
    Private gdiv As Integer '               振替区分（0:事業主指定・1:事業所指定）￥

    '業務メニューから渡されるパラメータ
    Private gmenu As String '               タイトルに使用(KY0010からメニュー名格納[eraIP] )
    ''' <summary>
    ''' The three gikbn values become pr1.ClassCode1 to ClassCode3 in Print_Main; PrintTN later
    ''' overwrites ClassCode1 with its own values 1, 2 and 3.
    ''' </summary>
    Private gikbn1 As Integer '             [y]初期値０
    Private gikbn2 As Integer '             [y]初期値０
    Private gikbn3 As Integer '             [y]初期値０

    ''' <summary>
    ''' The three gskbn values become pr1.ClassText1 to ClassText3 in Print_Main.
    ''' </summary>
    Private gskbn1 As String '            処理区分
    Private gskbn2 As String '            処理区分
    Private gskbn3 As String '            処理区分

    Private gchkkey As String
    Private gupdchk(8) As String 'チェックリスト

    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct
    Private gCd1 As Integer
    Private gCd2 As Integer
    Private gCd3 As Integer
    Private gCd4 As Integer
    Private gCd5 As Integer
    Private pdfpath() As String
    Private cnt As Integer = 0

    ''' <summary>
    ''' Shared by Print_Main and every Print routine while they run on the background task; each
    ''' routine brackets its work with pr1.Open and pr1.Close.
    ''' </summary>
    Private pr1 As New ClsTPrint
    ''' <summary>
    ''' Set on the printing postback before the task starts; it defaults to "kokuho" unless
    ''' Session("DSN") holds a value.
    ''' </summary>
    Private gdsn As String
    ''' <summary>
    ''' Refilled from Session("PriSel") by PrintTR, PrintTG and PrintTN; those routines read Sel
    ''' starting at index 1.
    ''' </summary>
    Dim Psel As New ClsCommon.PriSel_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without session parameters the request goes to the login page with mode=timeout;
        ' Response.Redirect ends the response, so the field copies below do not run for that
        ' request.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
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

        ' First request: Param and ExeBtn stay rendered but are hidden with CSS visibility, and
        ' the code P is kept both in Param.Text and in Session("Para"). The startup script then
        ' posts the form back, so the print itself runs during that postback after the page has
        ' loaded in the browser.
        If Not IsPostBack Then
            ' Clearing Result here means the automatic postback finds no old result to replay and
            ' shows only the new print.
            Session.Remove("Result")
            Param.Style.Add("visibility", "hidden")
            ExeBtn.Style.Add("visibility", "hidden")
            Dim P1 As String = Me.Page.Request.QueryString.Get("P")
            Param.Text = P1
            Session("Para") = P1
            Dim cid As String = Form.ClientID
            ' For a form whose ClientID is form1, the script becomes form1.method =
            ' "post";form1.action = "TPRINT.aspx?subdisp=true";form1.submit();
            Dim key As String = cid & ".method = ""post"";"
            key &= cid & ".action = ""TPRINT.aspx?subdisp=true"";"
            key &= cid & ".submit();"
            ''ＪＳイベント登録
            ClientScript.RegisterStartupScript(Me.GetType, "startup", key, True)  ' .NET4.0書き換え
        Else

            '画面保持用データを取得
            '専用画面からの戻り
            Dim result As String = ""
            ' Replays a result stored by an earlier print. It is read once and then blanked, so a
            ' following postback skips this block.
            If Session("Result") IsNot Nothing Then
                result = CStr(Session("Result"))
                '値のクリア
                Session("Result") = ""
            End If
            If result <> "" Then
                ' Expected shape is title,code,text. For example, "月次一括印刷,0,url" redirects to url,
                ' and "月次一括印刷,1,印刷データが有りません。" alerts with that title and text. Fewer than three
                ' parts shows the generic failure text.
                Dim resultArr() As String = result.Split(",")
                If resultArr.Length < 3 Then
                    JMsgBox2(resultArr(0), "印刷処理に失敗しました。")
                ElseIf resultArr(1) = "0" Then
                    'ダウンロード
                    Response.Redirect(resultArr(2))
                Else
                    JMsgBox2(resultArr(0), resultArr(2))
                End If
            End If

            Dim para As String
            para = ""
            ' Para is consumed once and blanked, so only the postback that follows the first GET
            ' prints; later postbacks at most replay Result.
            If Session("Para") IsNot Nothing Then
                para = CStr(Session("Para"))
                '値のクリア
                Session("Para") = ""
            End If

            If para <> "" Then
                Dim resultStr As String
                Dim tsk As Task


                gdsn = "kokuho"
                If Session("DSN") IsNot Nothing Then gdsn = CStr(Session("DSN"))

                ' Physical path of the application root. It is handed to pr1 on the request thread
                ' before the task starts.
                pr1.gCurrentDir = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

                resultStr = ""
                ' Print_Main runs on a thread-pool task, but Wait blocks the request thread until
                ' it finishes, so this response already carries the result.
                tsk = Task.Run(Sub()
                                   resultStr = Print_Main(para)
                               End Sub)
                Try
                    ' An exception from inside the task arrives here wrapped in an
                    ' AggregateException. resultStr then stays "", and splitting "" yields one
                    ' empty element, which takes the generic-failure branch below. Both alerts use
                    ' the key "Error", and ClientScriptManager keeps only the first registration
                    ' for a type and key.
                    tsk.Wait()
                Catch ex As Exception
                    JMsgBox2("地単一括印刷", ex.Message)
                End Try
                ' Kept so the next postback replays the same outcome once, through the block near
                ' the top of this branch.
                Session("Result") = resultStr

                Dim resultArr() As String = resultStr.Split(",")

                If resultArr.Length < 3 Then
                    JMsgBox2(resultArr(0), "印刷処理に失敗しました。")
                ElseIf resultArr(1) = "0" Then
                    'ダウンロード
                    Response.Redirect(resultArr(2))
                Else
                    JMsgBox2(resultArr(0), resultArr(2))
                End If
            End If
        End If


        ' Registered on every load, whether first request or postback.
        ClientScript.RegisterStartupScript(Me.GetType(), "timer", "exec_timer();", True)

    End Sub

    ''' <summary>
    ''' Copies the request's fields onto pr1, resets Division to 0, then runs one routine chosen by
    ''' pPara and prefixes its result with a title. An unrecognised code returns "", which Page_Load
    ''' splits into one element and reports as a generic failure.
    ''' </summary>
    Private Function Print_Main(ByVal pPara As String) As String

        Dim strResult As String
        strResult = ""

#Region "PRINTﾌｧｲﾙ作成"

        pr1.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        pr1.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        pr1.YearMonth = gﾈﾝｹﾞﾂ
        pr1.FiscalYear = gﾈﾝﾄﾞ ''20130423

        pr1.ClassCode1 = gikbn1
        pr1.ClassCode2 = gikbn2
        pr1.ClassCode3 = gikbn3

        pr1.ClassText1 = gskbn1
        pr1.ClassText2 = gskbn2
        pr1.ClassText3 = gskbn3

        pr1.Division = 0


        ' The data source name is chosen in Page_Load from Session("DSN") or the "kokuho" default.
        pr1.DataSourceName = gdsn

        '特殊軸：連合会
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Select Case pPara
            Case "TR" '連合会
                strResult = "連合会一括印刷," & PrintTR()

            Case "TG" '月次
                strResult = "月次一括印刷," & PrintTG()

            Case "TN" '年次
                strResult = "年次一括印刷," & PrintTN()

            Case "TCA" 'チェックリスト
                strResult = "チェックシート印刷," & PrintTCA()

            Case "TCB" 'チェックリスト
                strResult = "チェックシート印刷," & PrintTCB()

            Case "TCC" 'チェックリスト
                strResult = "チェックシート印刷," & PrintTCC()

        End Select
#End Region

        Return strResult

    End Function

    ''' <summary>
    ''' Each of Sel(1) to Sel(5) runs TGFD印_Print with Division 1, 5, 2, 3 and 4 respectively. Paths
    ''' are collected in call order. For example, with Sel(2) = 1 and Sel(4) = 1 it prints with
    ''' Division 5 and then 3, leaving two entries in pdfpath.
    ''' </summary>
    Private Function PrintTR()

#Region "PRINTﾌｧｲﾙ作成"
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            ' The local array shadows the field of the same name. It starts with one empty slot,
            ' and ReDim Preserve pdfpath(i) before each store resizes it so that after k
            ' successful prints it holds exactly k filled entries.
            Dim pdfpath(0) As String

            pr1.Open()
            Psel = CType(Session("PriSel"), ClsCommon.PriSel_Struct)

            If Psel.Sel(1) = 1 Then
                pr1.Division = 1
                ' A path is kept only when the print returns True, and gPdfFile is copied straight
                ' after that call, before the next print on pr1.
                If pr1.TGFD印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(2) = 1 Then
                pr1.Division = 5
                If pr1.TGFD印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(3) = 1 Then
                pr1.Division = 2
                If pr1.TGFD印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(4) = 1 Then
                pr1.Division = 3
                If pr1.TGFD印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(5) = 1 Then
                pr1.Division = 4
                If pr1.TGFD印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            ' "1,..." means nothing was printed and "0,url" means the files were combined. If
            ' Pdf_Add returns False, strResult stays "" and the caller receives "title,", which
            ' splits into two parts and gets the generic failure text.
            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            ' Any exception becomes "9,message" and is not rethrown. Close in Finally runs even
            ' when Open itself failed.
            strResult = "9," & ex.Message
        Finally
            pr1.Close()
        End Try

        Return strResult

#End Region
    End Function
    ''' <summary>
    ''' Reads 42 selectors in six blocks of seven, one block per Division in the order 0, 1, 5, 2,
    ''' 3, 4. Each block runs the same seven prints in order: 徴収金印, 保険給付印, 食事差額印, 療養費印, 移送費印, 高額療養印,
    ''' 高介合算印. The index is block×7 + position; for example, Sel(24) is block 3 (Division 2),
    ''' position 3, which is 食事差額印.
    ''' </summary>
    Private Function PrintTG()

#Region "PRINTﾌｧｲﾙ作成"
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            Dim pdfpath(0) As String

            pr1.Open()
            Psel = CType(Session("PriSel"), ClsCommon.PriSel_Struct)

            ' Division is set once per block, before its seven checks. Moving a check across one
            ' of these assignments changes which Division it prints with.
            pr1.Division = 0
            If Psel.Sel(1) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(2) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(3) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(4) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(5) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(6) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(7) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            pr1.Division = 1
            If Psel.Sel(8) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(9) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(10) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(11) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(12) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(13) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(14) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            ' The Division 5 block comes third, the same place Division 5 takes in PrintTR and
            ' PrintTN.
            pr1.Division = 5
            If Psel.Sel(15) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(16) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(17) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(18) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(19) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(20) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(21) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            pr1.Division = 2
            If Psel.Sel(22) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(23) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(24) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(25) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(26) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(27) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(28) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            pr1.Division = 3
            If Psel.Sel(29) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(30) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(31) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(32) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(33) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(34) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(35) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            pr1.Division = 4
            If Psel.Sel(36) = 1 Then
                If pr1.徴収金印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(37) = 1 Then
                If pr1.保険給付印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(38) = 1 Then
                If pr1.食事差額印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(39) = 1 Then
                If pr1.療養費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(40) = 1 Then
                If pr1.移送費印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(41) = 1 Then
                If pr1.高額療養印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(42) = 1 Then
                If pr1.高介合算印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            ' The result codes are the same as in PrintTR: 1 for no data, 0 with the URL after a
            ' successful Pdf_Add, and "" when Pdf_Add returns False.
            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            strResult = "9," & ex.Message
        Finally
            pr1.Close()
        End Try

        Return strResult

#End Region
    End Function
    ''' <summary>
    ''' Reads 18 selectors: three ClassCode1 values (1, 2, 3), each with six Divisions in the order
    ''' 0, 1, 5, 2, 3, 4, all through 退職振替印_Print. The index is (ClassCode1−1)×6 + position; for
    ''' example, Sel(9) prints ClassCode1 2 with Division 5.
    ''' </summary>
    Private Function PrintTN()

#Region "PRINTﾌｧｲﾙ作成"
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            Dim pdfpath(0) As String

            pr1.Open()
            Psel = CType(Session("PriSel"), ClsCommon.PriSel_Struct)
            ' Overwrites the ClassCode1 that Print_Main copied from gikbn1, and pr1 keeps the last
            ' value, 3, afterwards.
            pr1.ClassCode1 = 1
            If Psel.Sel(1) = 1 Then
                pr1.Division = 0
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(2) = 1 Then
                pr1.Division = 1
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(3) = 1 Then
                pr1.Division = 5
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(4) = 1 Then
                pr1.Division = 2
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(5) = 1 Then
                pr1.Division = 3
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(6) = 1 Then
                pr1.Division = 4
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            pr1.ClassCode1 = 2

            If Psel.Sel(7) = 1 Then
                pr1.Division = 0
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(8) = 1 Then
                pr1.Division = 1
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(9) = 1 Then
                pr1.Division = 5
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(10) = 1 Then
                pr1.Division = 2
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(11) = 1 Then
                pr1.Division = 3
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(12) = 1 Then
                pr1.Division = 4
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            pr1.ClassCode1 = 3

            If Psel.Sel(13) = 1 Then
                pr1.Division = 0
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(14) = 1 Then
                pr1.Division = 1
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(15) = 1 Then
                pr1.Division = 5
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If Psel.Sel(16) = 1 Then
                pr1.Division = 2
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(17) = 1 Then
                pr1.Division = 3
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If
            If Psel.Sel(18) = 1 Then
                pr1.Division = 4
                If pr1.退職振替印_Print() = True Then
                    ReDim Preserve pdfpath(i)
                    pdfpath(i) = pr1.gPdfFile
                    i = i + 1
                End If
            End If

            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            strResult = "9," & ex.Message
        Finally
            pr1.Close()
        End Try

        Return strResult

#End Region
    End Function
    ''' <summary>
    ''' Prints the fixed pair A1 and A2 with no selection lookup, using the same path collection and
    ''' result codes as the batch routines.
    ''' </summary>
    Private Function PrintTCA()
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            Dim pdfpath(0) As String

            pr1.Open()

            If pr1.PrintCheckTableA1() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If pr1.PrintCheckTableA2() = True Then
                ReDim Preserve pdfpath(i)

                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            strResult = "9," & ex.Message
            ' Unlike PrintTR, PrintTG and PrintTN, this rethrows, so the "9," text is never
            ' returned. The exception reaches tsk.Wait in Page_Load, which shows ex.Message
            ' instead.
            Throw
        Finally
            pr1.Close()
        End Try

        Return strResult
    End Function
    ''' <summary>
    ''' Prints the fixed set C1 to C4 in order. Like PrintTCA, it rethrows after Close, so failures
    ''' surface at tsk.Wait.
    ''' </summary>
    Private Function PrintTCC()
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            Dim pdfpath(0) As String

            pr1.Open()

            If pr1.PrintCheckTableC1() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If pr1.PrintCheckTableC2() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If pr1.PrintCheckTableC3() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If
            If pr1.PrintCheckTableC4() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            strResult = "9," & ex.Message
            Throw
        Finally
            pr1.Close()
        End Try

        Return strResult

    End Function
    ''' <summary>
    ''' Prints the fixed pair B1 and B2. Like PrintTCA, it rethrows after Close, so failures surface
    ''' at tsk.Wait.
    ''' </summary>
    Private Function PrintTCB()
        Dim strResult As String
        strResult = ""

        Try
            Dim i As Integer = 0
            Dim pdfpath(0) As String

            pr1.Open()

            If pr1.PrintCheckTableB1() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If pr1.PrintCheckTableB2() = True Then
                ReDim Preserve pdfpath(i)
                pdfpath(i) = pr1.gPdfFile
                i = i + 1
            End If

            If i = 0 Then
                strResult = "1,印刷データが有りません。"
            ElseIf pr1.Pdf_Add(pdfpath) = True Then
                strResult = "0," & pr1.gPdfFileUrl
            End If

        Catch ex As Exception
            strResult = "9," & ex.Message
            Throw
        Finally
            pr1.Close()
        End Try

        Return strResult
    End Function
    ''' <summary>
    ''' Opens pName in a new browser window named pTitle, sized 900×750 at the top-left, through a
    ''' startup script.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        ' Includes its own script tags because the RegisterStartupScript overload used below does
        ' not add them.
        Const C_WINDOWOPEN As String = "<script type='text/javascript'>window.open('{0}','{1}','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        Dim r As New Random
        ' Next(99999) gives 0 to 99998, formatted as five digits; for example, 42 becomes
        ' "Key00042". Distinct keys let several windows be requested in one response, because a
        ' repeated type and key is ignored.
        Dim key As Integer = r.Next(99999)
        Dim script As String = String.Format(C_WINDOWOPEN, pName, pTitle)

        ClientScript.RegisterStartupScript(Me.GetType, "Key" & key.ToString("00000"), script)

    End Sub

    ''' <summary>
    ''' Shows an alert with pMsg1 as the first line and pMsg2 as the second, then closes the window.
    ''' </summary>
    Private Sub JMsgBox2(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removing CR, LF and both quote characters keeps pMsg2 inside the single-quoted script
        ' literal; for example, "can't" + CRLF + "open" becomes "cantopen". pMsg1 is inserted as
        ' it stands.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The VB literal "\n" is a backslash and n, which the script string reads as a line break
        ' between the two messages.
        Dim msg As String = "alert('" & pMsg1 & "\n" & pMsg2 & "');window.close();"
        ' Every call uses the key "Error", so within one request only the first message registered
        ' reaches the browser.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Error", msg, True) '.NET4.0書き換え
    End Sub

End Class
