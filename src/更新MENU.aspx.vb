' Rebuilds three sets of report data for the prefecture and insurer held in the session: the 変更申請
' 附表, the 実績報告 附表 and the 変更決定 forms. Page_Load copies the session Param into fields, shows the
' fiscal year and names, and then calls Nendo_Get and Msg_Set. Nendo_Get reads three target years
' from KLNENDO, and each one is then replaced by the session fiscal year when that is not later.
' Msg_Set checks the setup rows for those years and writes the confirm prompt each update button
' shows. Each click handler reloads the target years, validates setup, opens its worker objects,
' clears and refills tables in a fixed order, logs, rebuilds the prompts and closes the workers in
' Finally.
Imports System
Imports System.Data.Odbc
Imports System.Web
Public Class 更新MENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session user id, written to the update log and into every error log line of the click
    ''' handlers.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer       '//実体は地単保険者テーブルの都道府県番号
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '//実体は地単保険者テーブルの保険者番号
    ''' <summary>
    ''' Session year-month; within this page it only feeds the gchkkey string.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Session fiscal year. Each click handler overwrites it with its chosen target year before
    ''' handing it to the worker objects.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    'メニューから渡される情報
    Private gmenu As String            '//メニュー名称
    Private gikbn1 As Integer          '//区分１
    Private gikbn2 As Integer          '//区分２
    Private gikbn3 As Integer          '//区分３
    Private gskbn1 As String           '//選択区分１
    Private gskbn2 As String           '//選択区分２
    Private gskbn3 As String           '//選択区分３

    Private gchkkey As String          '//西暦年度と給付支給年月と都道府県と保険者と区分
    ''' <summary>
    ''' Nine empty strings by default. Page_Load replaces the whole array with the session's UpdChk
    ''' array when one exists, so its length is whatever was stored there.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Private cm As New ClsCommon
    ''' <summary>
    ''' Holds the session Param structure that Page_Load casts from Session("Param") and copies into
    ''' the g fields on every request.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = Nothing

    ''' <summary>
    ''' kuh and mah serve the 変更申請 update, kuj and maj the 実績報告 update, kuc and mahe the 変更決定
    ''' update, and ku2 and ku3 all three. Each handler sets FiscalYear, the prefecture and the
    ''' insurer on its workers before calling Open.
    ''' </summary>
    Private kuj As New ClsKousinJ
    Private maj As New InsurerMasterSync
    Private kuc As New ClsKousinC
    Private mahe As New InsurerChangeManager
    Private kuh As New ClsKousinH
    Private mah As New DatabaseGateway
    Private ku1 As New ClsKousin集計
    Private ku2 As New ClsKousin算出
    Private ku3 As New ClsKousin更新
    Private ku4 As New ClsKousin月年

    ''' <summary>
    ''' Set by Nendo_Get and then replaced by gﾈﾝﾄﾞ when that date is not later. Page fields start
    ''' empty on every request, so each click handler has to reload them before use.
    ''' </summary>
    Private g対象年度H As Date
    Private g対象年度J As Date
    Private g対象年度K As Date

    ''' <summary>
    ''' Both are set only by Msg_Set, which 実績報告の附表へ更新_Click also calls before its transfers.
    ''' </summary>
    Private gJC_OK As Integer
    Private gJB_OK As Integer

    ''' <summary>
    ''' Runs on every request, including postbacks, and runs before button click events, so the
    ''' handlers can rely on the g fields filled here. Only the first load sets up the display, the
    ''' target years, the confirm prompts and the focus.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session Param sends the user to the login page with mode=timeout.
        ' Response.Redirect ends the request by default, so the field copies below are not
        ' reached.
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
        gdiv = pm.gdiv           '//1：給付、2：入力
        'メニューから渡される情報

        gmenu = pm.gmenu         '//メニュー名称
        gikbn1 = pm.gikbn1          '//区分１
        gikbn2 = pm.gikbn2          '//区分２
        gikbn3 = pm.gikbn3          '//区分３

        gskbn1 = pm.gskbn1          '//選択区分１
        gskbn2 = pm.gskbn2          '//選択区分２
        gskbn3 = pm.gskbn3          '//選択区分３

        ' Joins fixed-width pieces: the four-digit year of gﾈﾝﾄﾞ, the six-digit year-month of
        ' gﾈﾝｹﾞﾂ, then the prefecture, insurer and division zero-padded to 2, 3 and 2 digits. For
        ' example, prefecture 5, insurer 7 and division 1 end the key with 05, 007 and 01, giving
        ' 17 characters in all. A value wider than its pad, such as insurer 1234, makes the key
        ' longer.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")            '西暦年度+年月+都道府県+保険者+区分

        ' When the session holds an UpdChk array, it replaces the default array as a whole.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        If Not IsPostBack Then

            ' The year, prefecture and insurer boxes are display-only. Being ReadOnly also keeps
            ' them out of the focus search at the end of this block.
            NENDO.ReadOnly = True
            PrefectureCodeBox.ReadOnly = True
            PrefectureNameBox.ReadOnly = True
            InsurerCodeBox.ReadOnly = True
            InsurerNameBox.ReadOnly = True

            NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
            ' Codes are zero-padded, so prefecture 5 shows as 05 and insurer 7 as 007. The padded
            ' text is also placed into the conditions of the name lookups.
            PrefectureCodeBox.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            PrefectureNameBox.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + PrefectureCodeBox.Text, "")
            InsurerCodeBox.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            InsurerNameBox.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " + InsurerCodeBox.Text, "")

            ' Must run before the three comparisons below, which read the target years it sets.
            Nendo_Get()

            '対象年度H以降　処理
            If gﾈﾝﾄﾞ <= g対象年度H Then
                対象年度H.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                ' The session date wins when it is not later than the KLNENDO date, so each target
                ' year ends as the earlier of the two. A session date in year N-1 against KLNENDO
                ' year N gives the session date, while a session date later in year N keeps
                ' January 1 of N. The J and K blocks apply the same rule.
                g対象年度H = gﾈﾝﾄﾞ
            Else
                対象年度H.Text = cm.GetWareki(g対象年度H.ToString("yyyyMMdd")) + "年度"
            End If

            '対象年度J以降　処理
            If gﾈﾝﾄﾞ <= g対象年度J Then
                対象年度J.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                g対象年度J = gﾈﾝﾄﾞ
            Else
                対象年度J.Text = cm.GetWareki(g対象年度J.ToString("yyyyMMdd")) + "年度"
            End If

            '対象年度K以降　処理
            If gﾈﾝﾄﾞ <= g対象年度K Then
                対象年度K.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                g対象年度K = gﾈﾝﾄﾞ
            Else
                対象年度K.Text = cm.GetWareki(g対象年度K.ToString("yyyyMMdd")) + "年度"
            End If

            ' Needs the final target years and the label texts just written, because its checks
            ' query those years and its prompts quote the labels.
            Msg_Set()

            ' Searches the page's top-level controls and their direct children, but nothing
            ' deeper, for a visible, editable TextBox and focuses it. Exit For leaves only the
            ' inner loop, so each container can focus its own first match, and the last Focus call
            ' made wins.
            For Each ct As Object In Me.Page.Controls
                For Each c As Object In ct.Controls
                    If c.GetType.ToString = "System.Web.UI.WebControls.TextBox" AndAlso (c.Visible = True And c.ReadOnly = False) Then
                        c.Focus()
                        Exit For
                    End If
                Next
            Next


        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the client confirm prompt of all three update buttons from the current data and
    ''' sets gJC_OK and gJB_OK. A button whose checks find nothing gets a plain question. Otherwise
    ''' it gets the year label, every message line (blank ones included) and a question asking
    ''' whether to continue. Because the script returns the confirm result, Cancel stops the
    ''' postback, while OK proceeds even when warnings were listed.
    ''' </summary>
    Private Sub Msg_Set()
        Dim msg1 As String = ""
        Dim msg2 As String = ""
        Dim msg3 As String = ""

        Dim msg4 As String = ""
        Dim msg5 As String = ""
        Dim msg6 As String = ""

        Dim msg7 As String = ""
        Dim msg8 As String = ""
        Dim msg9 As String = ""
        Dim msg10 As String = ""

        Dim xi As Integer
        Dim y1 As Integer

        y1 = 0

        ' Scans NO 1 to 9 for the H year. Setup counts as present as soon as one NO has a nonzero
        ' value in any of the four queried columns or column sums, and Exit For stops at that
        ' first hit. If none of the nine hits, y1 stays 0 and msg1 is set.
        For xi = 1 To 9
            '事業設定被保険者数、給付割合Ｋ
            If cm.Refer2("地単事業設定", "一般被保険者数", "NENDO='" & g対象年度H & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単被保険者数01+地単被保険者数02+地単被保険者数03+地単被保険者数04+地単被保険者数05", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単給付割合", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "給付割合01+給付割合02+給付割合03+給付割合04+給付割合05", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> 0 Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg1 = "　・給付対象者数及び給付割合が設定されていません。"

        y1 = 0

        ' Same scan for the six 変更申請 code columns, where any non-empty string counts as set.
        For xi = 1 To 9
            '事業設定変更申請_大、_中、_小CD
            If cm.Refer("地単事業設定", "変更申請_大CD", "NENDO='" & g対象年度H & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_中CD", "NENDO='" & g対象年度H & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD01", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD02", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD03", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD04", "NENDO='" & g対象年度H & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> "" Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg2 = "　・変更申請のコード及び調整率が設定されていません。"

        '附表データ存在チェック
        If cm.Exist(1, Me.InsurerCodeBox.Text, "HENY09F12", "HCD", "TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " And NENDO='" & g対象年度H & "'") = True Then
            msg3 = "　・変更申請に「附表」が既に存在します。データをクリアして更新します。"
        End If

        ' Each \n inside the JavaScript string becomes a line break, so an empty message still
        ' leaves a blank line in the prompt.
        If msg1 = "" And msg2 = "" And msg3 = "" Then
            変更申請の附表へ更新.OnClientClick = "return confirm('変更申請への更新を行いますか？');"
        Else
            変更申請の附表へ更新.OnClientClick = "return confirm('" & 対象年度H.Text & "\n" & msg1 & "\n" & msg2 & "\n" & msg3 & _
                                        "\n\n上記の確認事項がありますが、変更申請への更新を行いますか？');"
        End If

        y1 = 0

        ' The J-year block repeats the 給付 scan, then checks the 実績報告 code columns instead of the
        ' 変更申請 ones.
        For xi = 1 To 9
            If cm.Refer2("地単事業設定", "一般被保険者数", "NENDO='" & g対象年度J & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単被保険者数01+地単被保険者数02+地単被保険者数03+地単被保険者数04+地単被保険者数05", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単給付割合", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "給付割合01+給付割合02+給付割合03+給付割合04+給付割合05", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> 0 Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg4 = "　・給付対象者数及び給付割合が設定されていません。"

        y1 = 0

        For xi = 1 To 9
            If cm.Refer("地単事業設定", "実績報告_大CD", "NENDO='" & g対象年度J & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "実績報告_中CD", "NENDO='" & g対象年度J & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "実績報告_小CD01", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "実績報告_小CD02", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "実績報告_小CD03", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "実績報告_小CD04", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> "" Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg5 = "　・実績報告のコード及び調整率が設定されていません。"

        '附表データ存在チェック
        If cm.Exist(1, Me.InsurerCodeBox.Text, "JISY08F122", "HCD", "TCD=" & Me.PrefectureCodeBox.Text & " And NENDO='" & g対象年度J & "'") = True Then
            msg6 = "　・実績報告に「附表」が既に存在します。データをクリアして更新します。"
        End If

        '附表実績報告DB　変更申請DB　事業月報B表の集計処理がされているかチェック

        '実績年報C表(1),(2)
        gJC_OK = 0
        ' A zero FLG04 for the J year sets gJC_OK to 1, and 実績報告の附表へ更新_Click then skips its C
        ' transfer. A nonzero value leaves the flag at 0 and allows it.
        If cm.Refer2("実績有無表", "FLG04", "NENDO='" & g対象年度J & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "") = 0 Then
            gJC_OK = 1
            msg7 = "　・実績報告の「実績年報Ｃ表(１) 」が集計処理されていない為、「実績年報Ｃ表(１) 」への更新はできません。"
        End If

        '実績年報B表
        gJB_OK = 0
        ' Builds May 1 of the year after the J year: for J year N, DateAdd gives year N+1, and the
        ' text N+1/05/01 is parsed back into a Date. wtuki_J holds the same month in GetWareki
        ' form for the message.
        Dim wTUKI As Date = CType(DateAdd("yyyy", 1, g対象年度J).ToString("yyyy") & "/05/01", Date)
        Dim wtuki_J As String = cm.GetWareki(wTUKI.ToString("yyyyMMdd")) & "年" & wTUKI.ToString("M月")

        ' FLG07 for that month with DIV=1 decides gJB_OK in the same way: zero sets it to 1, which
        ' blocks the B transfer.
        If CType(cm.Refer("月年有無表", "FLG07", "TUKI= '" & wTUKI & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 1", ""), Double) = 0 Then
            gJB_OK = 1
            msg8 = "　・" & wtuki_J & "の「事業月報Ｂ表（前年度） 」が作成されていない為、「実績年報Ｂ表」への更新はできません。"
        End If

        ' msg7 and msg8 do not block the button either. The handler uses gJC_OK and gJB_OK to
        ' leave out only the matching transfer.
        If msg4 = "" And msg5 = "" And msg6 = "" And msg7 = "" And msg8 = "" Then
            実績報告の附表へ更新.OnClientClick = "return confirm('実績報告への更新を行いますか？');"
        Else
            実績報告の附表へ更新.OnClientClick = "return confirm('" & 対象年度J.Text & "\n" & msg4 & "\n" & msg5 & "\n" & msg6 & "\n" & msg7 & _
                                                                       "\n" & msg8 & "\n\n上記の確認事項がありますが、実績報告への更新を行いますか？');"
        End If

        y1 = 0

        ' The K year runs only the 給付 scan and the 変更申請 code scan. It has no 附表 existence check,
        ' so its prompt carries two message lines.
        For xi = 1 To 9
            If cm.Refer2("地単事業設定", "一般被保険者数", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単被保険者数01+地単被保険者数02+地単被保険者数03+地単被保険者数04+地単被保険者数05", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単給付割合", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "給付割合01+給付割合02+給付割合03+給付割合04+給付割合05", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> 0 Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg9 = "　・給付対象者数及び給付割合が設定されていません。"

        y1 = 0

        For xi = 1 To 9
            If cm.Refer("地単事業設定", "変更申請_大CD", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_中CD", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD01", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD02", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD03", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD04", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> "" Then
                y1 = 1
                Exit For
            End If
        Next
        If y1 = 0 Then msg10 = "　・変更申請のコード及び調整率が設定されていません。"

        If msg9 = "" And msg10 = "" Then
            変更決定へ更新.OnClientClick = "return confirm('変更決定への更新を行いますか？');"
        Else
            変更決定へ更新.OnClientClick = "return confirm('" & 対象年度K.Text & "\n" & msg9 & "\n" & msg10 & _
                        "\n\n上記の確認事項がありますが、変更決定への更新を行いますか？');"
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the 変更申請 附表 and related tables for the H target year.
    ''' </summary>
    Protected Sub 変更申請の附表へ更新_Click(sender As Object, e As EventArgs) Handles 変更申請の附表へ更新.Click

        ' The target years are reloaded and clamped exactly as on first load. All three are
        ' clamped because Msg_Set, called after the update, reads all of them.
        Nendo_Get()
        '対象年度H以降　処理（クリック時） 
        If gﾈﾝﾄﾞ <= g対象年度H Then
            g対象年度H = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度J Then
            g対象年度J = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度K Then
            g対象年度K = gﾈﾝﾄﾞ
        End If

        ' A zero result for this year and insurer stops the handler before any worker is opened,
        ' so no table is touched.
        If cm.Refer2("地単事業設定", "HCD", "NENDO='" & g対象年度H & "' And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "") = 0 Then
            JMsgBox("エラー", 対象年度H.Text & "の被保険者数等設定が設定されていません。")
            Exit Sub
        End If

        ' From here gﾈﾝﾄﾞ is the H year. The three workers take it together with the prefecture
        ' and insurer before Open; their later calls here pass no year of their own, while the mah
        ' calls pass g対象年度H directly.
        gﾈﾝﾄﾞ = g対象年度H

        ku2.FiscalYear = gﾈﾝﾄﾞ
        ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ku3.FiscalYear = gﾈﾝﾄﾞ
        ku3.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku3.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        kuh.FiscalYear = gﾈﾝﾄﾞ
        kuh.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        kuh.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ' All four are opened before the Try and closed in Finally, whether every step completes
        ' or one throws.
        mah.Open()
        ku2.Open()
        ku3.Open()
        kuh.Open()

        Dim i As Integer = 0

        Try

            ' HEN削 runs on every table it covers, with the year, prefecture, insurer and 0, before
            ' any HEN前 call. This matches the confirm warning that existing 附表 data is cleared
            ' before the update.
            mah.HEN削("HENY09F11", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY09F12", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY091", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN

            mah.HEN削("HENY09F21", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY09F22", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY0912", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            mah.HEN削("HENY09F31", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY09F32", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            mah.HEN削("HENY0913", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            mah.HEN削("HENY0914", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            mah.HEN削("HENY08001", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)  'HEN   
            mah.HEN削("HENY08002", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)  'HEN   
            mah.HEN削("HENY08003", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)  'HEN 

            'V1.6
            For i = 1 To 60

                ' HENY09F11 is called once for each i from 1 to 60, F21 the same way, and F31 and
                ' F41 once for each i from 1 to 36. The other tables get a single call with 0 in
                ' that position.
                mah.HEN前("HENY09F11", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)           'HEN
            Next
            mah.HEN前("HENY09F12", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                   'HEN      
            mah.HEN前("HENY091", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                      'HEN    

            'V1.6
            For i = 1 To 60

                mah.HEN前("HENY09F21", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)           'HEN
            Next
            mah.HEN前("HENY09F22", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                   'HEN      
            mah.HEN前("HENY0912", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                    'HEN     

            'V1.6
            For i = 1 To 36

                mah.HEN前("HENY09F31", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)           'HEN
            Next
            mah.HEN前("HENY09F32", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                   'HEN      
            mah.HEN前("HENY0913", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                    'HEN       

            For i = 1 To 36
                mah.HEN前("HENY09F41", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)           'HEN
            Next
            mah.HEN前("HENY09F42", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                   'HEN      
            mah.HEN前("HENY0914", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)                     'HEN   

            ' The three 08 tables take 299 as the last argument, where the 09 tables above take
            ' 887.
            mah.HEN前("HENY08001", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 299)           'HEN
            mah.HEN前("HENY08002", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 299)            'HEN   
            mah.HEN前("HENY08003", g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 299)            'HEN          

            ' ku2 calculations run only after all HEN前 calls: A00 once, A01 for 1 to 5, then A023.
            ku2.算出表A00(0)
            For i = 1 To 5
                ku2.算出表A01(i)
            Next
            ku2.算出表A023(0)

            ' After 変附表分解01, 変附表分解02 runs for third argument 1 to 4. For 1 and 2 the last argument
            ' steps by 15 (1, 16, 31, 46), so four blocks span 60. For 3 and 4 it steps by 9 (1,
            ' 10, 19, 28), spanning 36. These spans equal the 60 and 36 loop counts used for the F
            ' tables above.
            ku3.変附表分解01()
            ku3.変附表分解02(1, 1, 1, 1)
            ku3.変附表分解02(1, 3, 1, 16)
            ku3.変附表分解02(2, 1, 1, 31)
            ku3.変附表分解02(2, 3, 1, 46)

            ku3.変附表分解02(1, 1, 2, 1)
            ku3.変附表分解02(1, 3, 2, 16)
            ku3.変附表分解02(2, 1, 2, 31)
            ku3.変附表分解02(2, 3, 2, 46)

            ku3.変附表分解02(1, 1, 3, 1)
            ku3.変附表分解02(1, 3, 3, 10)
            ku3.変附表分解02(2, 1, 3, 19)
            ku3.変附表分解02(2, 3, 3, 28)

            ku3.変附表分解02(1, 1, 4, 1)
            ku3.変附表分解02(1, 3, 4, 10)
            ku3.変附表分解02(2, 1, 4, 19)
            ku3.変附表分解02(2, 3, 4, 28)

            ' The two 附表 updates follow the breakdown, and the 81F to 83F transfers then run
            ' before the 81 to 84 transfers.
            ku3.変附表更新01()

            ku3.変附表更新02()

            'V1.6
            ku3.変更81F転()
            'V1.6
            ku3.変更82F転()
            'V1.6
            ku3.変更83F転()

            ku3.変更81転()
            ku3.変更82転()
            ku3.変更83転()
            ku3.変更84転()

            ' kuh updates the 081F to 084F tables in pairs, steps 1 then 2, before the 0801 to
            ' 0804 updates.
            kuh.H081F更1(0)
            kuh.H081F更2(0)
            kuh.H082F更1(0)
            kuh.H082F更2(0)
            kuh.H083F更1(0)
            kuh.H083F更2(0)
            kuh.H084F更1(0)
            kuh.H084F更2(0)

            kuh.H0801更(0)
            kuh.H0802更(0)
            kuh.H0803更(0)
            kuh.H0804更(0)

            ' The 07 sequence runs three CL steps first. Then for groups 1 to 4 it runs step x1,
            ' H07更ST, x2 and x3, and finally step 5. Keep this order when adding steps.
            kuh.H07更CL1(0)
            kuh.H07更CL2(0)
            kuh.H07更CL3(0)
            kuh.H07更11(0)
            kuh.H07更ST()
            kuh.H07更12(0)
            kuh.H07更13(0)
            kuh.H07更21(0)
            kuh.H07更ST()
            kuh.H07更22(0)
            kuh.H07更23(0)
            kuh.H07更31(0)
            kuh.H07更ST()
            kuh.H07更32(0)
            kuh.H07更33(0)

            kuh.H07更41(0)
            kuh.H07更ST()
            kuh.H07更42(0)
            kuh.H07更43(0)
            kuh.H07更5(0)

            ' Steps 13, 23, 33, 43 and 5 run a second time after the three 7A transfers, so their
            ' last run comes after the transfers. They must stay after them.
            ku3.変更7A転1()
            ku3.変更7A転2()
            ku3.変更7A転3()

            kuh.H07更13(0)
            kuh.H07更23(0)
            kuh.H07更33(0)
            kuh.H07更43(0)
            kuh.H07更5(0)

            ' HS画 gets the same trailing 0, 0, 1, 887 as the 09 HEN前 calls.
            mah.HS画(g対象年度H, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)     'HEN    

            ' Logged only after every step succeeded. Msg_Set then rebuilds all prompts, so the
            ' next confirm text is built from the data as it now stands.
            cm.Log_Put(guserid, g対象年度H, g対象年度H, InsurerNameBox.Text, "地単更新", "変更申請", "")
            Msg_Set()

            JMsgBox("終了", 対象年度H.Text & "変更申請への更新が完了しました。")

        Catch oExcept As Exception
            ' A failing step is logged with the client IP, browser, session id, user, exception
            ' source and target site, then shown to the user as an alert.
            Dim wIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wBrw As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            Dim wMsg As String = "USERIP=" & wIP & " BROWSER=" & wBrw & " SSID=" & Me.Session.SessionID & " USER=" & guserid
            cm.LogWrite(wMsg & " 変更申請の附表更新  " & oExcept.Source & ":" & oExcept.TargetSite.ToString & ":" & oExcept.Message)
            JMsgBox("変更申請の附表更新", oExcept.Message)
        Finally
            mah.Close()
            ku2.Close()
            ku3.Close()
            kuh.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Rebuilds the 実績報告 附表 and related tables for the J target year, leaving out the B or C
    ''' transfer when Msg_Set flagged it.
    ''' </summary>
    Protected Sub 実績報告の附表へ更新_Click(sender As Object, e As EventArgs) Handles 実績報告の附表へ更新.Click

        ' Same reload and clamp as in the other handlers, needed because page fields do not
        ' survive the postback.
        Nendo_Get()
        '対象年度J以降　処理（クリック時） 
        If gﾈﾝﾄﾞ <= g対象年度J Then
            g対象年度J = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度H Then
            g対象年度H = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度K Then
            g対象年度K = gﾈﾝﾄﾞ
        End If

        ' A zero result stops the handler before Msg_Set or any Open, so nothing is changed.
        If cm.Refer2("地単事業設定", "HCD", "NENDO='" & g対象年度J & "' And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "") = 0 Then
            JMsgBox("エラー", 対象年度J.Text & "の被保険者数等設定が設定されていません。")
            Exit Sub
        End If

        ' gﾈﾝﾄﾞ becomes the J year for the workers and the JIS前 calls, which pass gﾈﾝﾄﾞ while the
        ' deletes pass g対象年度J. Both hold the same value from here on.
        gﾈﾝﾄﾞ = g対象年度J

        ' Msg_Set sets gJC_OK and gJB_OK for this request.
        Msg_Set()

        ku2.FiscalYear = gﾈﾝﾄﾞ
        ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ku3.FiscalYear = gﾈﾝﾄﾞ
        ku3.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku3.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        kuj.FiscalYear = gﾈﾝﾄﾞ
        kuj.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        kuj.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ' Opened before the Try; Finally closes all four on both success and failure.
        maj.Open()
        ku2.Open()
        ku3.Open()

        kuj.Open()
        Dim i As Integer = 0
        Try

            ' The 08 tables go through JISN削1 and the 07 tables through JISN削2, all before any
            ' JIS前 call.
            maj.JISN削1("JISY08F121", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY08F122", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY081", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN

            maj.JISN削1("JISY08F221", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY08F222", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY0812", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            maj.JISN削1("JISY08F31", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY08F32", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)               '//HEN
            maj.JISN削1("JISY0813", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            maj.JISN削1("JISY0814", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN
            maj.JISN削2("JISY07001", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//HEN

            maj.JISN削2("JISY07002", g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)  'HEN   

            ' As in the 変更申請 update, F121 and F221 take i from 1 to 60, and F31 and F41 take i
            ' from 1 to 36. The rest, including JISNB, get one call with 0.
            For i = 1 To 60
                'V1.6
                maj.JIS前("JISY08F121", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)             '//S51.1～H30.3 
            Next

            maj.JIS前("JISY08F122", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   '//S51.1～H30.3
            maj.JIS前("JISY081", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   '//S51.1～H30.3

            For i = 1 To 60
                'V1.6
                maj.JIS前("JISY08F221", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)    '//S51.1～H30.3 JISY08F221
            Next

            maj.JIS前("JISY08F222", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887) '//S51.1～H30.3 JISY08F222
            maj.JIS前("JISY0812", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)  'HEN   

            For i = 1 To 36
                'V1.6
                maj.JIS前("JISY08F31", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)             '//S51.1～H30.3 
            Next

            maj.JIS前("JISY08F32", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   'HEN   
            maj.JIS前("JISY0813", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)    'HEN   

            For i = 1 To 36
                'V1.6
                maj.JIS前("JISY08F41", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, i, 0, 1, 887)             '//S51.1～H30.3 
            Next

            maj.JIS前("JISY08F42", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   'HEN        
            maj.JIS前("JISY0814", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)    'HEN

            maj.JIS前("JISY07001", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   'HEN   
            maj.JIS前("JISY07002", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   'HEN   

            maj.JIS前("JISNB", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)   'HEN   

            ' C calculations follow the same shape as the A ones: C00, C01 for 1 to 5, then C022.
            ku2.算出表C00(0)
            For i = 1 To 5
                ku2.算出表C01(i)
            Next
            ku2.算出表C022(0)

            ' 実附表分解01 replaces the first breakdown step, but the sixteen 変附表分解02 calls and their
            ' offsets are identical to those in the 変更申請 update.
            ku3.実附表分解01()
            ku3.変附表分解02(1, 1, 1, 1)
            ku3.変附表分解02(1, 3, 1, 16)
            ku3.変附表分解02(2, 1, 1, 31)
            ku3.変附表分解02(2, 3, 1, 46)

            ku3.変附表分解02(1, 1, 2, 1)
            ku3.変附表分解02(1, 3, 2, 16)
            ku3.変附表分解02(2, 1, 2, 31)
            ku3.変附表分解02(2, 3, 2, 46)

            ku3.変附表分解02(1, 1, 3, 1)
            ku3.変附表分解02(1, 3, 3, 10)
            ku3.変附表分解02(2, 1, 3, 19)
            ku3.変附表分解02(2, 3, 3, 28)

            ku3.変附表分解02(1, 1, 4, 1)
            ku3.変附表分解02(1, 3, 4, 10)
            ku3.変附表分解02(2, 1, 4, 19)
            ku3.変附表分解02(2, 3, 4, 28)

            ku3.実附表更新01()
            ku3.変附表更新02()
            ku3.実更71F転()

            'V1.2
            ku3.実更72F転()
            'V1.2
            ku3.実更73F転()

            ku3.実更71転()         '//追加
            ku3.実更72転()         '//追加
            ku3.実更73転()         '//追加
            ku3.実更74転()         '//追加

            ' Each transfer runs only when Msg_Set left its flag at 0. A skipped transfer is
            ' reported only in the earlier confirm prompt, not in the completion alert.
            If gJB_OK = 0 Then
                ku3.実更B1転()
            End If
            If gJC_OK = 0 Then
                ku3.実更C1転()
            End If

            ' kuj updates the 07 F tables in pairs before the plain 07 updates.
            kuj.J07011F更1(0)         '//JIS更
            kuj.J07011F更2(0)         '//JIS更
            kuj.J07021F更1(0)         '//JIS更
            kuj.J07021F更2(0)         '//JIS更
            kuj.J07031F更1(0)         '//JIS更
            kuj.J07031F更2(0)         '//JIS更
            kuj.J07041F更1(0)         '//JIS更
            kuj.J07041F更2(0)         '//JIS更
            kuj.J07011更(0)
            kuj.J07021更(0)
            kuj.J07031更(0)
            kuj.J07041更(0)

            ' Same CL, x1, ST, x2, x3 pattern as the H07 sequence, with two CL steps. The two 61
            ' transfers sit between step 43 and the final steps 51 and 52.
            kuj.J06001更CL1(0)
            kuj.J06001更CL2(0)
            kuj.J06001更11(0)
            kuj.J06001更ST()
            kuj.J06001更12(0)
            kuj.J06001更13(0)
            kuj.J06001更21(0)
            kuj.J06001更ST()
            kuj.J06001更22(0)
            kuj.J06001更23(0)
            kuj.J06001更31(0)
            kuj.J06001更ST()
            kuj.J06001更32(0)
            kuj.J06001更33(0)
            kuj.J06001更41(0)
            kuj.J06001更ST()
            kuj.J06001更42(0)
            kuj.J06001更43(0)
            ku3.実更61転1()         '//追加 20170508
            ku3.実更61転2()         '//追加
            kuj.J06001更51(0)
            kuj.J06001更52(0)

            ' JS画 takes the same trailing arguments as JIS前.
            maj.JS画(g対象年度J, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)     'HEN  

            ' Msg_Set runs a second time here, so the prompts and both flags reflect the data
            ' after the update.
            cm.Log_Put(guserid, g対象年度J, g対象年度J, InsurerNameBox.Text, "地単更新", "実績報告", "")
            Msg_Set()

            JMsgBox("終了", 対象年度J.Text & "実績報告への更新が完了しました。")

        Catch oExcept As Exception
            Dim wIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wBrw As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            Dim wMsg As String = "USERIP=" & wIP & " BROWSER=" & wBrw & " SSID=" & Me.Session.SessionID & " USER=" & guserid
            cm.LogWrite(wMsg & " 実績報告の附表更新  " & oExcept.Source & oExcept.TargetSite.ToString & ":" & oExcept.Message)
            JMsgBox("実績報告の附表更新", oExcept.Message)
        Finally
            maj.Close()
            ku2.Close()
            ku3.Close()
            kuj.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the 変更決定 様式 tables for the K target year after several status and setup checks.
    ''' </summary>
    Protected Sub 変更決定へ更新_Click(sender As Object, e As EventArgs) Handles 変更決定へ更新.Click

        ' Indexes 1 to 9 hold the 変様式選択表 columns read below; indexes 0 and 10 stay 0.
        Dim y1(10) As Integer
        Dim flag4 As Integer = 0
        Dim xi As Integer = 0

        ' Same reload and clamp of all three target years as in the other handlers.
        Nendo_Get()

        '対象年度K以降　処理（クリック時） 
        If gﾈﾝﾄﾞ <= g対象年度K Then
            g対象年度K = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度H Then
            g対象年度H = gﾈﾝﾄﾞ
        End If
        If gﾈﾝﾄﾞ <= g対象年度J Then
            g対象年度J = gﾈﾝﾄﾞ
        End If

        '中間サーバー管理 status Fが'N”になっているかチェック
        If cm.Refer2("地単状況F", "更新F", "NENDO='" & g対象年度K & "' And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV='N'", "") = 0 Then
            JMsgBox("入力確認", 対象年度K.Text & "の「退職被保険者振替整理簿」が入力されておりません。確認してください。")
            Exit Sub
        End If

        '中間サーバー管理 status Fが'O”になっているかチェック
        If cm.Refer2("調状況Ｆ", "選択Ｆ", "NENDO='" & g対象年度K & "' And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV='O'", "") = 0 Then
            JMsgBox("選択確認", 対象年度K.Text & "の「変更決定・普調／特調申請処理」で選択処理されておりません。確認してください。")
            Exit Sub
        End If

        ' Each selection column for the K year, prefecture and insurer is converted with CInt.
        ' Only a value of exactly 1 triggers its HEN前 pair later on.
        y1(1) = CInt(cm.Refer2("変様式選択表", "YX1", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(2) = CInt(cm.Refer2("変様式選択表", "YY101", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(3) = CInt(cm.Refer2("変様式選択表", "YY104", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(4) = CInt(cm.Refer2("変様式選択表", "YY105", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(5) = CInt(cm.Refer2("変様式選択表", "YY106", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(6) = CInt(cm.Refer2("変様式選択表", "YY201", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(7) = CInt(cm.Refer2("変様式選択表", "YY204", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(8) = CInt(cm.Refer2("変様式選択表", "YY205", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))
        y1(9) = CInt(cm.Refer2("変様式選択表", "YY206", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""))

        ' A YY101 value of 0 counts as no selection made. A value other than 0 or 1 passes this
        ' guard but triggers neither of its HEN前 calls.
        If y1(2) = 0 Then
            JMsgBox("選択確認", 対象年度K.Text & "の「変更決定・普調／特調申請処理」で選択処理されておりません。確認してください。")
            Exit Sub
        End If

        If cm.Refer2("地単事業設定", "HCD", "NENDO='" & g対象年度K & "' And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "") = 0 Then
            JMsgBox("エラー", 対象年度K.Text & "の被保険者数等設定が設定されていません。")
            Exit Sub
        End If

        flag4 = 0
        ' Unlike in Msg_Set, where these scans only warn, here a scan that finds nothing ends the
        ' handler after the alert. The code scan below leaves out 変更申請_大CD.
        For xi = 1 To 9
            '事業設定被保険者数、給付割合Ｈ,I,J,K
            If cm.Refer2("地単事業設定", "一般被保険者数", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単被保険者数01+地単被保険者数02+地単被保険者数03+地単被保険者数04+地単被保険者数05", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "地単給付割合", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> 0 _
            Or cm.Refer2("地単事業設定", "給付割合01+給付割合02+給付割合03+給付割合04+給付割合05", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> 0 Then
                flag4 = 1
                Exit For
            End If
        Next
        If flag4 = 0 Then
            JMsgBox("更新確認", 対象年度K.Text & "年度　の給付対象者数及び給付割合が設定されていませんがよろしいですか？")
            Exit Sub
        End If

        flag4 = 0
        For xi = 1 To 9

            '事業設定変更申請_中、_小CD
            If cm.Refer("地単事業設定", "変更申請_中CD", "NENDO='" & g対象年度K & "' And TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD01", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "  And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD02", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD03", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And  NO=" & xi, "") <> "" _
            Or cm.Refer("地単事業設定", "変更申請_小CD04", "NENDO='" & g対象年度K & "' And  TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "   And  HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & "   And  NO=" & xi, "") <> "" Then
                flag4 = 1
                Exit For
            End If
        Next
        If flag4 = 0 Then
            JMsgBox("更新確認", 対象年度K.Text & "年度　の変更申請のコード及び調整率が設定されていませんがよろしいですか？")
            Exit Sub
        End If

        ' gﾈﾝﾄﾞ becomes the K year for the three workers configured below.
        gﾈﾝﾄﾞ = g対象年度K

        ku2.FiscalYear = gﾈﾝﾄﾞ
        ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ku3.FiscalYear = gﾈﾝﾄﾞ
        ku3.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ku3.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        kuc.FiscalYear = gﾈﾝﾄﾞ
        kuc.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        kuc.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ' Opened before the Try; Finally closes all four whatever happens inside.
        mahe.Open()
        ku2.Open()
        ku3.Open()
        kuc.Open()

        Try
            '変更 V1.0
            mahe.HEN削("様式Y11", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//ﾍﾙﾌﾟｹｱと保健師を統合
            mahe.HEN削("様式Y12", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//ﾍﾙﾌﾟｹｱと保健師を統合
            mahe.HEN削("様式Y21", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//ﾍﾙﾌﾟｹｱと保健師を統合
            mahe.HEN削("様式Y22", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0)                '//ﾍﾙﾌﾟｹｱと保健師を統合

            ' y1(2) to y1(5) drive 様式Y11 and Y12, and y1(6) to y1(9) drive Y21 and Y22, each with
            ' the argument pairs (1,1), (7,4), (5,5) and (4,6) in that order. For example, YY104 =
            ' 1 alone gives only the calls with 7, 4 on Y11 and Y12.
            If y1(2) = 1 Then
                mahe.HEN前("様式Y11", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 1, 1)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y12", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 1, 1)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(3) = 1 Then
                mahe.HEN前("様式Y11", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 7, 4)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y12", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 7, 4)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(4) = 1 Then
                mahe.HEN前("様式Y11", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 5, 5)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y12", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 5, 5)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(5) = 1 Then
                mahe.HEN前("様式Y11", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 4, 6)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y12", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 4, 6)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(6) = 1 Then
                mahe.HEN前("様式Y21", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 1, 1)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y22", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 1, 1)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(7) = 1 Then
                mahe.HEN前("様式Y21", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 7, 4)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y22", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 7, 4)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(8) = 1 Then
                mahe.HEN前("様式Y21", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 5, 5)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y22", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 5, 5)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            If y1(9) = 1 Then
                mahe.HEN前("様式Y21", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 4, 6)          '//ﾍﾙﾌﾟｹｱと保健師を統合
                mahe.HEN前("様式Y22", g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 4, 6)          '//ﾍﾙﾌﾟｹｱと保健師を統合
            End If
            'HEN 

            ku2.算出表B00(0)
            ' B calculations follow the same shape as A and C: B00, B01 for 1 to 5, then B023.
            For i = 1 To 5
                ku2.算出表B01(i)
            Next
            ku2.算出表B023(0)

            ' The Y breakdown and update precede the Y transfers and 変表X転記, which in turn precede
            ' the kuc updates.
            ku3.変表Y分解()

            ku3.変表Y更新()

            ku3.変表Y転01()         '地域単位 在宅療養指導料２
            ku3.変表Y転014()         '地域単位 同一家庭
            ku3.変表Y転02()         '地域単位 生活習慣病支援


            '<<H30年度追加>>
            ku3.変表Y転03()         '地域単位 栄養機能向上    
            '<<H30年度追加>>
            ku3.変表Y転034()         '地域単位 ハイリスク栄養指導
            ku3.変表Y転04()         '地域単位 地域リハビリ１・２

            ku3.変表X転記()

            'Y1,11,1
            '(1) HEN631F1
            kuc.変Y121更(0)         '変表Y更新
            ' Several kuc updates repeat. 変Y1231更 through 変Y142更 run three times, and most other
            ' steps, such as 変Y111更 and 変Y211更, run twice. Keep the order and the repeats as
            ' written.
            kuc.変Y122更(0)         '変表Y更新
            kuc.変Y1231更(0)         '変表Y更新
            kuc.変Y1232更(0)         '変表Y更新
            kuc.変Y131更(0)         '変表Y更新
            kuc.変Y132更(0)         '変表Y更新
            kuc.変Y141更(0)         '変表Y更新
            kuc.変Y142更(0)         '変表Y更新

            'Y1,11,1
            '(1) HEN621
            kuc.変Y111更(0)         '変表Y更新
            kuc.変Y112更(0)         '変表Y更新

            'Y1,11,2
            '(1) HEN631F2
            kuc.変Y121更(0)         '変表Y更新
            kuc.変Y122更(0)         '変表Y更新
            kuc.変Y1231更(0)         '変表Y更新
            kuc.変Y1232更(0)         '変表Y更新
            kuc.変Y131更(0)         '変表Y更新
            kuc.変Y132更(0)         '変表Y更新
            kuc.変Y141更(0)         '変表Y更新
            kuc.変Y142更(0)         '変表Y更新

            'y1,12,2
            '(1) HEN632F2
            kuc.変Y211更(0)         '変表Y更新
            kuc.変Y212更(0)         '変表Y更新

            '(1) HEN622
            kuc.変Y221更(0)         '変表Y更新
            kuc.変Y222更(0)         '変表Y更新

            '(1) HEN632F2
            kuc.変Y2231更(0)         '変表Y更新
            kuc.変Y2232更(0)         '変表Y更新
            kuc.変Y231更(0)         '変表Y更新
            kuc.変Y232更(0)         '変表Y更新
            kuc.変Y241更(0)         '変表Y更新
            kuc.変Y242更(0)         '変表Y更新

            'Y1,11,2
            '(1) HEN622
            '(1) HEN631F2
            kuc.変Y111更(0)         '変表Y更新
            kuc.変Y112更(0)         '変表Y更新
            kuc.変Y1231更(0)         '変表Y更新
            kuc.変Y1232更(0)         '変表Y更新
            kuc.変Y131更(0)         '変表Y更新
            kuc.変Y132更(0)         '変表Y更新
            kuc.変Y141更(0)         '変表Y更新
            kuc.変Y142更(0)         '変表Y更新

            'y1,12,2
            '(1) HEN622
            '(1) HEN632F2
            kuc.変Y211更(0)         '変表Y更新
            kuc.変Y212更(0)         '変表Y更新
            kuc.変Y2231更(0)         '変表Y更新
            kuc.変Y2232更(0)         '変表Y更新
            kuc.変Y231更(0)         '変表Y更新
            kuc.変Y232更(0)         '変表Y更新
            kuc.変Y241更(0)         '変表Y更新
            kuc.変Y242更(0)         '変表Y更新

            'Y1,13,1
            '(1) HEN623
            '(2) HEN633
            kuc.変Y3更(0)         '変表Y更新

            ' 変S画 takes the same trailing 0, 0, 1, 887 as the other completion calls.
            mahe.変S画(g対象年度K, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, 0, 1, 887)     'HEN  

            ' The 変更決定 run logs through CyouLog_Put instead of Log_Put.
            cm.CyouLog_Put(guserid, g対象年度K, g対象年度K, InsurerNameBox.Text, "地単更新", "変更決定", "")

            Msg_Set()

            JMsgBox("終了", 対象年度K.Text & "変更決定への更新が完了しました。")
        Catch oExcept As Exception
            Dim wIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wBrw As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            Dim wMsg As String = "USERIP=" & wIP & " BROWSER=" & wBrw & " SSID=" & Me.Session.SessionID & " USER=" & guserid
            cm.LogWrite(wMsg & " 変更決定へ更新  " & oExcept.Source & ":" & oExcept.TargetSite.ToString & ":" & oExcept.Message)
            JMsgBox("変更決定へ更新", oExcept.Message)
        Finally

            mahe.Close()
            ku2.Close()
            ku3.Close()
            kuc.Close()

        End Try


    End Sub
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        ' Opens the help PDF in a new browser window named ヘルプ through a startup script.
        Window_Open("PDF/HELP_PELNENIA03.pdf", "ヘルプ")
    End Sub
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Leaves for TMENU.aspx without running any update.
        Response.Redirect("TMENU.aspx")
    End Sub

    ''' <summary>
    ''' Fills g対象年度H, J and K from the KLNENDO columns KLHEN, KLJIS and CHHEN, in that order. The
    ''' callers clamp them to the session year afterwards.
    ''' </summary>
    Protected Function Nendo_Get() As Boolean
        Dim con As OdbcDatabase = New OdbcDatabase : Dim rs As OdbcDataReader = Nothing : Dim sql As String = ""

        ' Returns True only when the query ran. No caller reads the result. After a failure the
        ' three target years fall back to the session fiscal year, as when KLNENDO has no rows.
        Nendo_Get = False

        Try

            con.ConnectKyo("klkyo")

            sql = ""
            sql += " select"
            sql += " KLHEN"
            sql += ",KLJIS"
            sql += ",CHHEN"
            sql += " from KLNENDO"
            sql += ";"

            rs = con.ExecuteSql2(sql, -1)
            ' Only the first row is read; any further rows are ignored.
            If rs.Read() Then
                ' Each column is read as a year and becomes January 1 of that year. For example,
                ' KLHEN "2019" gives 2019/01/01. A value that is not a year makes CType throw,
                ' and the Catch logs it.
                g対象年度H = CType(rs("KLHEN") & "/01/01", Date)
                g対象年度J = CType(rs("KLJIS") & "/01/01", Date)
                g対象年度K = CType(rs("CHHEN") & "/01/01", Date)
            Else
                g対象年度H = gﾈﾝﾄﾞ
                g対象年度J = gﾈﾝﾄﾞ
                g対象年度K = gﾈﾝﾄﾞ
            End If
            Nendo_Get = True

        Catch ex As Exception
            ' A failure, including a bad year value, leaves all three at gﾈﾝﾄﾞ, even when some
            ' were assigned before the throw.
            cm.LogWrite(ex.Source & ":" & ex.Message)
            g対象年度H = gﾈﾝﾄﾞ
            g対象年度J = gﾈﾝﾄﾞ
            g対象年度K = gﾈﾝﾄﾞ
        Finally
            If rs IsNot Nothing Then rs.Dispose()
            con.Dispose()
            con.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' Registers a startup script that opens pName in a window named pTitle, 900 by 750 with
    ''' scrollbars. The key carries a random number from 0 to 99998 as five digits, so several calls
    ''' in one request normally register separately. A repeated number registers only the first
    ''' script, because RegisterStartupScript ignores a duplicate type and key.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim rnd As New Random()
        Dim wk_no As Integer
        wk_no = rnd.Next(99999)

        Call ClientScript.RegisterStartupScript(Me.GetType(), "Key" & wk_no.ToString("00000"), _
                "<script type='text/javascript'>" & _
                "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" & _
                "</script>")
    End Sub

    ''' <summary>
    ''' Shows pMsg1 and pMsg2 on two lines of a browser alert. Line breaks and both quote characters
    ''' are removed from pMsg2 so it cannot end the JavaScript string; for example, It's becomes
    ''' Its. The fixed key Mess1 means only the first call in a request registers.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

    Private Sub Cursor_Chg()
        ' Sets the body cursor back to Default on load. The fixed key Cur allows one registration
        ' per request.
        Call ClientScript.RegisterStartupScript(Me.GetType(), "Cur", "<script type='text/javascript'>document.body.style.cursor='Default';</script>")
    End Sub

End Class
