' Serves a menu page that prints one of three report variants (A, C, B) for a year and two codes
' taken from the session "Param" structure. Page_Load copies that structure into fields. On first
' display it fills read-only headers and derives three per-report years by capping the session
' year with values Nendo_Get reads from KLNENDO. The checked radio button 種別0/1/2 decides the
' confirmation text, which ku2 routines run and which window opens, and most print paths write the
' chosen year back into session "Param". The C check sheet goes through a popup first and finishes
' on a later postback when session "SubGmn" carries gRtn "OK".
Option Explicit On

Imports System.Data.Odbc

Public Class 算出MENU
    Inherits System.Web.UI.Page
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As DateTime
    Dim gﾈﾝﾄﾞ As DateTime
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
    ''' Nine empty strings by default; replaced whole by the session "UpdChk" array whenever that
    ''' entry exists.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    Dim sg As ClsCommon.SubGmn_Struct = New ClsCommon.SubGmn_Struct
    Dim ku1 As New ClsKousin集計
    Dim ku2 As New ClsKousin算出
    Dim ku3 As New ClsKousin更新
    Dim ku4 As New ClsKousin月年
    ''' <summary>
    ''' Filled by Nendo_Get. H feeds variant A, J feeds variant C and K feeds variant B, both for
    ''' display and for the year set on ku2.
    ''' </summary>
    Dim g対象年度H As DateTime
    Dim g対象年度J As DateTime
    Dim g対象年度K As DateTime

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'ｾｯｼｮﾝ情報の取得
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every request reloads all g-fields from this session copy, so a year written back by
            ' a print path becomes gﾈﾝﾄﾞ on the next request.
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)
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

        Dim gyear As String
        Dim gmonth As String
        gyear = gﾈﾝﾄﾞ.ToString("yyyy")
        gmonth = gﾈﾝｹﾞﾂ.ToString("yyyyMM")
        ' Fixed-width key made of the year, then year and month, then the two codes and gdiv
        ' zero-padded. For example, prefecture 5, insurer 12 and gdiv 3 end the key with "0501203"
        ' after the ten year digits.
        gchkkey = gyear & gmonth & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        If Not (Session.Item("UpdChk") Is Nothing) Then
            gupdchk = CType(Session.Item("UpdChk"), String())
        End If

        If IsPostBack = False Then
            NENDO.ReadOnly = True
            TCD.ReadOnly = True
            TNM.ReadOnly = True
            HCD.ReadOnly = True
            HNM.ReadOnly = True

            '画面初期設定
            NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The lookup condition is built from the padded TCD text, so the leading zero from
            ' "00" formatting is part of the query text.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")
            対象年度H.Visible = False
            対象年度J.Visible = False
            対象年度K.Visible = False

            Nendo_Get()
            ' Each of these three blocks keeps the earlier of gﾈﾝﾄﾞ and the KLNENDO year, so a
            ' session year later than the table value is cut back to the table value.
            If gﾈﾝﾄﾞ <= g対象年度H Then
                対象年度H.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            Else
                対象年度H.Text = g対象年度H.ToString("yyyy/MM/dd")
            End If

            If gﾈﾝﾄﾞ <= g対象年度J Then
                対象年度J.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            Else
                対象年度J.Text = g対象年度J.ToString("yyyy/MM/dd")
            End If

            If gﾈﾝﾄﾞ <= g対象年度K Then
                対象年度K.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            Else
                対象年度K.Text = g対象年度K.ToString("yyyy/MM/dd")
            End If

            対象年度2.Text = cm.GetWareki(Date.Parse(対象年度H.Text).ToString("yyyyMMdd")) & "年度"
            対象年度3.Text = cm.GetWareki(Date.Parse(対象年度J.Text).ToString("yyyyMMdd")) & "年度"
            対象年度4.Text = cm.GetWareki(Date.Parse(対象年度K.Text).ToString("yyyyMMdd")) & "年度"

            ' Called here so the confirm prompts match the radio state on first display; after
            ' that only CheckedChanged events refresh them.
            Set_種別確認MSG()

            ' Walks controls one level below each top-level control and focuses the first visible,
            ' editable TextBox it finds there. Exit For leaves only the inner loop.
            For Each Ctrl In Page.Controls
                For Each Ctrl2 In Ctrl.Controls
                    If Ctrl2.GetType.ToString = "System.Web.UI.WebControls.TextBox" AndAlso (Ctrl2.Visible = True And Ctrl2.ReadOnly = False) Then
                        Ctrl2.Focus()
                        Exit For
                    End If
                Next Ctrl2
            Next Ctrl
        Else
            ' Return path of the C check-sheet popup opened by チェック_Click. The entry is cleared
            ' afterwards, so an "OK" result triggers printing only once.
            If Not (Session.Item("SubGmn") Is Nothing) Then
                sg = CType(Session.Item("SubGmn"), ClsCommon.SubGmn_Struct)
                If sg.gRtn = "OK" Then
                    チェックシート補助表(2)
                End If
                Session.Item("SubGmn") = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' When no option is checked, the previous OnClientClick strings stay in place.
    ''' </summary>
    Private Sub Set_種別確認MSG() Handles 種別0.CheckedChanged, 種別1.CheckedChanged, 種別2.CheckedChanged
        If 種別0.Checked Then
            算出表.OnClientClick = "return confirm('算出表Ａ（変更申請用）の印刷を行いますか？');"
            チェック.OnClientClick = "return confirm('チェックシート補助表Ａ（変更申請用）の印刷を行いますか？');"
        End If
        If 種別1.Checked Then
            算出表.OnClientClick = "return confirm('算出表Ｃ（実績報告用）の印刷を行いますか？');"
            チェック.OnClientClick = "return confirm('チェックシート補助表Ｃ（実績報告用）の印刷を行いますか？');"
        End If
        If 種別2.Checked Then
            算出表.OnClientClick = "return confirm('算出表Ｂ（変更決定用）の印刷を行いますか？');"
            チェック.OnClientClick = "return confirm('チェックシート補助表Ｂ（変更決定用）の印刷を行いますか？');"
        End If
    End Sub

    Protected Sub 算出表_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 算出表.Click
        Dim sGengoDate As DateTime = Date.MinValue
        Dim s表題 As String = ""
        Dim ix As Integer = 0
        Dim i印刷 As Integer = 0

        ' Later checks override earlier ones; with none checked i印刷 stays 0, so no case below
        ' matches and nothing is printed.
        If 種別0.Checked Then i印刷 = 1
        If 種別1.Checked Then i印刷 = 2
        If 種別2.Checked Then i印刷 = 3

        Select Case i印刷
            Case 1
                s表題 = "算 出 表 Ａ （変更申請用）"
            Case 2
                s表題 = "算 出 表 Ｃ （実績報告用）"
            Case 3
                ' Variant B is refused when Refer2 returns 0 for the K year, this HCD and DIV 'N'.
                ' This early exit happens before ku2 is opened.
                If cm.Refer2("地単状況F", "更新F", "NENDO='" & Date.Parse(対象年度K.Text) & "' And HCD=" & HCD.Text & " And DIV='N'", "") = 0 Then
                    JMsgBox("入力確認", 対象年度4.Text & "の「退職被保険者振替整理簿」が入力されておりません。確認してください。")
                    Exit Sub
                Else
                    s表題 = "算 出 表 Ｂ （変更決定用）"
                End If
        End Select

        ku2.Open()
        Try
            ' gﾈﾝﾄﾞ is borrowed for the report year and restored after the Select; on an exception
            ' the restore is skipped.
            sGengoDate = gﾈﾝﾄﾞ

            Select Case i印刷
                Case 1
                    gﾈﾝﾄﾞ = Date.Parse(対象年度H.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    ' The report year is stored in session "Param" before the print window opens,
                    ' and stays there after this request.
                    pm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                    Session.Item("Param") = pm

                    ' Data steps run in fixed order: part 00 once, part 01 for indices 1 to 5,
                    ' then the closing part, all before the window script is registered.
                    ku2.算出表A00(0)
                    For ix = 1 To 5
                        ku2.算出表A01(ix)
                    Next
                    ku2.算出表A023(0)
                    ' The window opens only after the browser renders this response, so it sees
                    ' data written by the steps above.
                    Call Window_Open("算出表A印.aspx", "印刷画面")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度H.Text, 対象年度H.Text, HNM.Text, "地単算出表", "算出表Ａ", "")
                Case 2
                    gﾈﾝﾄﾞ = Date.Parse(対象年度J.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    pm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                    Session.Item("Param") = pm

                    ku2.算出表C00(0)
                    For ix = 1 To 5
                        ku2.算出表C01(ix)
                    Next
                    ku2.算出表C022(0)
                    Call Window_Open("算出表C印.aspx", "印刷画面")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度J.Text, 対象年度J.Text, HNM.Text, "地単算出表", "算出表Ｃ", "")
                Case 3
                    gﾈﾝﾄﾞ = Date.Parse(対象年度K.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    pm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                    Session.Item("Param") = pm

                    ku2.算出表B00(0)
                    For ix = 1 To 5
                        ku2.算出表B01(ix)
                    Next
                    ku2.算出表B023(0)
                    Call Window_Open("算出表B印.aspx", "印刷画面")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度K.Text, 対象年度K.Text, HNM.Text, "地単算出表", "算出表Ｂ", "")
            End Select
            gﾈﾝﾄﾞ = sGengoDate
        Catch ex As Exception
            'ログ出力
            Dim HostIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' The log line joins client address, browser, session id, user, report title and the
            ' exception's source, method and message.
            Dim strBrow As String = Request.Browser.Browser & Request.Browser.Version
            Dim strAppPath As String = "USERIP=" & HostIP & " BROWSER=" & strBrow & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(strAppPath & " " & s表題 & "  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox(s表題, ex.Message)
            Exit Sub
        Finally
            ' Runs on every path, including the Exit Sub in the Catch block, so each Open is
            ' paired with a Close.
            ku2.Close()
        End Try
    End Sub

    Protected Sub チェック_Click(ByVal sender As Object, ByVal e As EventArgs) Handles チェック.Click
        Dim i印刷 As Integer = 0
        If 種別0.Checked Then i印刷 = 1
        If 種別1.Checked Then i印刷 = 2
        If 種別2.Checked Then i印刷 = 3

        Select Case i印刷
            Case 3
                If cm.Refer2("地単状況F", "更新F", "NENDO='" & Date.Parse(対象年度K.Text) & "' And HCD=" & HCD.Text & " And DIV='N'", "") = 0 Then
                    JMsgBox("入力確認", 対象年度4.Text & "の「退職被保険者振替整理簿」が入力されておりません。確認してください。")
                    Exit Sub
                Else
                    チェックシート補助表(i印刷)
                End If
            Case 2
                ' Variant C stores its year in session "Param" here, before the popup; チェックシート補助表
                ' case 2 relies on this and does not write it again.
                pm.gﾈﾝﾄﾞ = Date.Parse(対象年度J.Text)
                Session.Item("Param") = pm
                sg.gRtn = ""
                Session.Item("SubGmn") = sg
                ' Only opens the popup with gRtn reset to empty; printing waits for the postback
                ' handled in Page_Load.
                Call Window_Open2("ﾁｪｯｸ表C画.aspx", "減免額の振り分け", 650, 440)
            Case 1
                チェックシート補助表(i印刷)
        End Select

    End Sub

    ''' <summary>
    ''' The 種別 argument picks the data path, but the title used for logging and alerts comes from
    ''' the current radio state.
    ''' </summary>
    Protected Sub チェックシート補助表(ByVal 種別 As Integer)
        Dim sGengoDate As DateTime = Date.MinValue
        Dim s表題 As String = ""

        If 種別0.Checked Then s表題 = "チェックシート補助表Ａ（変更申請用）"
        If 種別1.Checked Then s表題 = "チェックシート補助表Ｃ（実績報告用）"
        If 種別2.Checked Then s表題 = "チェックシート補助表Ｂ（変更決定用）"

        ku2.Open()
        ' Saved before Try, unlike 算出表_Click, so the Catch block never sees an unset value.
        sGengoDate = gﾈﾝﾄﾞ
        Try

            Select Case 種別
                Case 1
                    gﾈﾝﾄﾞ = Date.Parse(対象年度H.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    pm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                    Session.Item("Param") = pm
                    ku2.RebuildCheckTable()
                    ku2.ﾁｪｯｸ表A024()
                    Call Window_Open("TPRINT.aspx?P=TCA", "一括印刷")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度H.Text, 対象年度H.Text, HNM.Text, "地単算出表", "チェックシート補助表Ａ", "")
                Case 2
                    gﾈﾝﾄﾞ = Date.Parse(対象年度J.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    ' Case 2 calls RegenerateCheckTable2 and ﾁｪｯｸ表C023, while cases 1 and 3 use
                    ' their own rebuild and report calls; each path finishes by opening
                    ' TPRINT.aspx with its own P value.
                    ku2.RegenerateCheckTable2()
                    ku2.ﾁｪｯｸ表C023()
                    Call Window_Open("TPRINT.aspx?P=TCC", "一括印刷")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度J.Text, 対象年度J.Text, HNM.Text, "地単算出表", "チェックシート補助表Ｃ", "")
                Case 3
                    gﾈﾝﾄﾞ = Date.Parse(対象年度K.Text)
                    ku2.FiscalYear = gﾈﾝﾄﾞ
                    ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    ku2.Division = gdiv
                    pm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                    Session.Item("Param") = pm
                    ku2.RegenerateCheckTable()
                    ku2.ﾁｪｯｸ表B023()
                    Call Window_Open("TPRINT.aspx?P=TCB", "一括印刷")

                    'ログ出力
                    cm.Log_Put(guserid, 対象年度K.Text, 対象年度K.Text, HNM.Text, "地単算出表", "チェックシート補助表Ｂ", "")
            End Select
            gﾈﾝﾄﾞ = sGengoDate

        Catch ex As Exception
            'ログ出力
            Dim HostIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim strBrow As String = Request.Browser.Browser & Request.Browser.Version
            Dim strAppPath As String = "USERIP=" & HostIP & " BROWSER=" & strBrow & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(strAppPath & " " & s表題 & "  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox(s表題, ex.Message)
            Exit Sub
        Finally
            ku2.Close()
        End Try
    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Call Window_Open("PDF/HELP_PELNENIA03.pdf", "ヘルプ")
    End Sub

    Protected Sub 算出表ＣＳＶ出力へ_Click(sender As Object, e As EventArgs) Handles 算出表ＣＳＶ出力へ.Click
        Response.Redirect("CSV_MENU.aspx")
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Drops any pending popup result so it cannot trigger printing when the page is entered
        ' again.
        Session.Remove("SubGmn")
        Response.Redirect("TMENU.aspx")
    End Sub

    Protected Function Nendo_Get() As Boolean
        Dim MyOdbc As New OdbcDatabase
        Dim Myread As OdbcDataReader = Nothing
        Dim Mysql As String = ""
        Nendo_Get = False

        Try
            'データベース接続
            Call MyOdbc.ConnectKyo("klkyo")
            'データ抽出
            Mysql = ""
            Mysql = Mysql & " select"
            Mysql = Mysql & " KLHEN"
            Mysql = Mysql & ",KLJIS"
            Mysql = Mysql & ",CHHEN"
            Mysql = Mysql & " from KLNENDO"
            Mysql = Mysql & ";"

            ' Only the first row is read; any further rows in KLNENDO are ignored.
            Myread = MyOdbc.ExecuteSql2(Mysql, -1)
            If Myread.Read() = True Then
                ' The column value plus "/01/01" is converted implicitly to DateTime, so a value Y
                ' becomes January 1 of year Y.
                g対象年度H = Myread.Item("KLHEN") & "/01/01"
                g対象年度J = Myread.Item("KLJIS") & "/01/01"
                g対象年度K = Myread.Item("CHHEN") & "/01/01"
            Else
                ' With no row, all three years equal gﾈﾝﾄﾞ, so Page_Load's comparisons all keep
                ' the session year.
                g対象年度H = gﾈﾝﾄﾞ
                g対象年度J = gﾈﾝﾄﾞ
                g対象年度K = gﾈﾝﾄﾞ
            End If
            ' On an error the method returns False. Page_Load does not check the result.
            Nendo_Get = True
        Catch ex As Exception
            ' A failed query or conversion also falls back to gﾈﾝﾄﾞ for all three years, so
            ' Page_Load can still format them.
            cm.LogWrite(ex.Source & ":" & ex.Message)
            g対象年度H = gﾈﾝﾄﾞ
            g対象年度J = gﾈﾝﾄﾞ
            g対象年度K = gﾈﾝﾄﾞ
        Finally
            ' Reader and database object are released whether the query succeeded or threw.
            If Myread IsNot Nothing Then
                Myread.Dispose()
            End If
            MyOdbc.Dispose()
            MyOdbc.Disconnect()
        End Try
    End Function

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Random key between 0 and 99998, padded to five digits, so two windows registered in one
        ' response rarely share a key; ASP.NET skips a startup script whose type and key are
        ' already registered.
        Dim ix As Integer = New Random().Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & ix.ToString("00000"),
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub Window_Open2(ByVal pName As String, Optional ByVal pTitle As String = "選択画面", Optional ByVal pW As Integer = 500, Optional ByVal pH As Integer = 500)
        ' The window name doubles as the script key, so a second call with the same title in one
        ' response is not registered.
        ClientScript.RegisterStartupScript(Me.GetType(), pTitle,
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=200,top=100,resizable=yes,width=" & pW & ",height=" & pH & "')</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Line breaks and both quote kinds are removed so the message cannot end the single-quoted
        ' JavaScript string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key is fixed, so only the first alert registered in a response is emitted.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    Private Sub Cursor_Chg()
        ' Startup scripts run after the page body exists, which this script needs for
        ' document.body.
        ClientScript.RegisterStartupScript(Me.GetType(), "Cur",
                                           "<script type='text/javascript'>document.body.style.cursor='Default';</script>")
    End Sub

End Class
