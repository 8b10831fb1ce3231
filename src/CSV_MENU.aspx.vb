Imports System.IO
Imports System.Text
Imports System.Web

''' <summary>
''' Code-behind for a multi-round-trip CSV export. CSVボタン prepares calculation data through ku2 and
''' stores the chosen form in hidden fields. A Button3 postback with 処理 = "出力処理" then writes the CSV
''' under WorkPath. A further Button3 postback with 処理 = "ダウンロード" streams that file back to the
''' browser.
''' </summary>
Public Class CSV_MENU
    Inherits System.Web.UI.Page

    ' 変数
    Dim guserid As String

    ''' <summary>
    ''' These values are copied from the session Param on every Page_Load, because a new page
    ''' instance is created for each request.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Page_Load uses only the year part of gﾈﾝﾄﾞ in gchkkey. CSVボタン_Click overwrites it with the
    ''' chosen form's target year before CSVFILE_NAME_SET copies it into 年度_SV.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String

    Dim gikbn1 As Integer      '委員選択１
    Dim gikbn2 As Integer      '委員選択２
    Dim gikbn3 As Integer      '委員選択３

    Dim gskbn1 As String       't_syの集計区分（入ったとき）1
    Dim gskbn2 As String       't_syの集計区分（入ったとき）2
    Dim gskbn3 As String       't_syの集計区分（入ったとき）3
    Dim gchkkey As String      '排他チェックキー
    ''' <summary>
    ''' Nine empty entries are kept unless Session("UpdChk") holds an array, which then replaces
    ''' this one as a whole.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""} ' 更新済チェック

    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing '引継データ
    Dim ku1 As New ClsKousin集計
    ''' <summary>
    ''' ku2 is opened and closed around each CSVボタン click. It gets the prefecture, insurer and
    ''' fiscal year before any of its 算出表 methods run.
    ''' </summary>
    Dim ku2 As New ClsKousin算出
    Dim ku3 As New ClsKousin更新
    Dim ku4 As New ClsKousin月年

    ''' <summary>
    ''' Nendo_Get fills these from the KLNENDO columns KLHEN, KLJIS and CHHEN. H feeds form A, K
    ''' feeds form B and J feeds form C.
    ''' </summary>
    Dim g対象年度H As Date
    Dim g対象年度J As Date
    Dim g対象年度K As Date

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッション確認
        If Session("Param") Is Nothing Then
            ' Response.Redirect(url) ends the response, so pm is not read when the session has
            ' expired.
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

        ' The key concatenates the year of gﾈﾝﾄﾞ, year and month of gﾈﾝｹﾞﾂ, then zero-padded
        ' codes. For example, prefecture 7, insurer 12 and div 1 add "07", "012" and "01", giving
        ' 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")  ' 排他チェック

        ''更新チェック
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Labels, names and target years are filled only on the first request; after that, view
        ' state keeps them.
        If Not IsPostBack Then

            ' The file name box is read-only. Its whole text is selected on focus so it can be
            ' copied, and FILE名_SET rewrites it on every load.
            FILE.ReadOnly = True
            FILE.Attributes.Add("onfocus", "this.select();")

            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")

            対象年度H.Visible = False
            対象年度J.Visible = False
            対象年度K.Visible = False

            ' Must run before the comparisons below, because it sets g対象年度H, J and K.
            Call Nendo_Get()

            ' Each shown target year is the earlier of gﾈﾝﾄﾞ and the year read from KLNENDO, so
            ' the session year wins whenever it is not later.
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

            ''対象年度をDateからString（和暦）に変換。
            対象年度2.Text = cm.GetWareki(Date.Parse(対象年度H.Text).ToString("yyyyMMdd")) & "年度"
            対象年度3.Text = cm.GetWareki(Date.Parse(対象年度J.Text).ToString("yyyyMMdd")) & "年度"
            対象年度4.Text = cm.GetWareki(Date.Parse(対象年度K.Text).ToString("yyyyMMdd")) & "年度"

            ' Sets the confirm prompt for whichever form is checked when the page first opens.
            Call Set_種別確認MSG()

            ''フォーカスを設定
            For Each item1 In Me.Page.Controls
                ' Only children of the page's top-level controls are searched. Item1 and item2 are
                ' untyped, so Visible and ReadOnly are resolved late, after the TextBox type
                ' check.
                For Each item2 In item1.Controls
                    If item2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If item2.Visible = True And item2.ReadOnly = False Then
                            item2.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

        ' Runs on postbacks too, and Page_Load precedes control event handlers. So FILE.Text
        ' already matches the current radio selections when CSVボタン_Click reads it.
        Call FILE名_SET()

    End Sub

    ''' <summary>
    ''' When several are checked, the last matching If wins. When none is checked, OnClientClick
    ''' keeps its previous prompt.
    ''' </summary>
    Private Sub Set_種別確認MSG() Handles 集計表選択1.CheckedChanged, 集計表選択2.CheckedChanged, 集計表選択3.CheckedChanged

        If 集計表選択1.Checked = True Then
            CSVボタン.OnClientClick = "return confirm('算出表Ａ（変更申請用）のＣＳＶ出力を行いますか？');"
        End If
        If 集計表選択2.Checked = True Then
            CSVボタン.OnClientClick = "return confirm('算出表Ｂ（変更決定用）のＣＳＶ出力を行いますか？');"
        End If
        If 集計表選択3.Checked = True Then
            CSVボタン.OnClientClick = "return confirm('算出表Ｃ（実績報告用）のＣＳＶ出力を行いますか？');"
        End If
    End Sub

    ''' <summary>
    ''' Builds the form prefix, then appends the category and extension. For example, 集計表選択2 with
    ''' 被保険者区分2 gives "算出表Ｂ_前期高齢.csv". With no category checked, the name ends in "_" with no
    ''' extension.
    ''' </summary>
    Private Sub FILE名_SET()
        Dim 様式名 As String = ""

        If 集計表選択1.Checked = True Then
            様式名 = "算出表Ａ_"
        End If
        If 集計表選択2.Checked = True Then
            様式名 = "算出表Ｂ_"
        End If
        If 集計表選択3.Checked = True Then
            様式名 = "算出表Ｃ_"
        End If

        If 被保険者区分1.Checked = True Then
            様式名 = 様式名 & "一般分.csv"
        End If
        If 被保険者区分2.Checked = True Then
            様式名 = 様式名 & "前期高齢.csv"
        End If
        If 被保険者区分3.Checked = True Then
            様式名 = 様式名 & "70以上一般.csv"
        End If
        If 被保険者区分4.Checked = True Then
            様式名 = 様式名 & "70以上現役.csv"
        End If
        If 被保険者区分5.Checked = True Then
            様式名 = 様式名 & "未就学児.csv"
        End If
        If 被保険者区分6.Checked = True Then
            様式名 = 様式名 & "ALL.csv"
        End If

        FILE.Text = 様式名
    End Sub

    ''' <summary>
    ''' Opens the help PDF in a separate browser window through a startup script.
    ''' </summary>
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Call Window_Open("PDF/HELP_PELNENIA03.pdf", "ヘルプ")
    End Sub

    Protected Sub CSVボタン_Click(sender As Object, e As EventArgs) Handles CSVボタン.Click

        Dim ID As Integer
        Dim ID2 As Integer
        ID2 = 0

        ' Maps the checked category to the code ku2 expects: 1→1, 2→5, 3→2, 4→3, 5→4, and 6
        ' (all)→6.
        If 被保険者区分1.Checked = True Then
            ID = 1
        End If
        If 被保険者区分2.Checked = True Then
            ID = 5
        End If
        If 被保険者区分3.Checked = True Then
            ID = 2
        End If
        If 被保険者区分4.Checked = True Then
            ID = 3
        End If
        If 被保険者区分5.Checked = True Then
            ID = 4
        End If
        If 被保険者区分6.Checked = True Then
            ID = 6
        End If

        ' Form B needs a non-zero 更新F in 地単状況F for year K, this HCD and DIV 'N'. Otherwise an
        ' alert naming the K year in wareki is shown and no data is prepared.
        If 集計表選択2.Checked = True And cm.Refer2("地単状況F", "更新F", "NENDO='" & Date.Parse(対象年度K.Text) & "' And HCD=" & HCD.Text & " And DIV='N'", "") = 0 Then
            Call JMsgBox("入力確認", 対象年度4.Text & "の「退職被保険者振替整理簿」が入力されておりません。確認してください。")
            Exit Sub
        End If

        ' Open is called before Try, so a failure while opening skips both the Catch logging and
        ' Close.
        ku2.Open()
        Try
            ' The keys are set once and then shared by every 算出表 call below.
            ku2.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            ku2.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            ' Each form uses its own target year: A uses H, B uses K and C uses J. The chosen year
            ' also replaces gﾈﾝﾄﾞ so CSVFILE_NAME_SET saves it.
            If 集計表選択1.Checked = True Then
                gﾈﾝﾄﾞ = Date.Parse(対象年度H.Text)
                ku2.FiscalYear = gﾈﾝﾄﾞ
                ' The order is fixed: the 00 step with 0, then the 01 step per category, then the
                ' final step. For the ALL case, that final step gets 0 instead of the category.
                ku2.算出表A00(0)
                ' ALL(6) は 1～5 のデータをセット
                If ID = 6 Then
                    ID2 = 1
                    ' With ID 6 this runs ID2 = 1 to 5, making five 01 calls before the closing
                    ' step.
                    Do While ID2 < 6
                        ku2.算出表A01(ID2)
                        ID2 += 1
                    Loop
                    ku2.算出表A023(0)
                Else
                    ku2.算出表A01(ID)
                    ku2.算出表A023(ID)
                End If
                ' Data preparation ends here. The file itself is written on the Button3 postback,
                ' from the hidden fields set by this call.
                CSVFILE_NAME_SET("算A", "算出表Ａ", FILE.Text)
            End If

            If 集計表選択2.Checked = True Then
                gﾈﾝﾄﾞ = Date.Parse(対象年度K.Text)
                ku2.FiscalYear = gﾈﾝﾄﾞ
                ku2.算出表B00(0)
                ' ALL(6) は 1～5 のデータをセット
                If ID = 6 Then
                    ID2 = 1
                    Do While ID2 < 6
                        ku2.算出表B01(ID2)
                        ID2 += 1
                    Loop
                    ku2.算出表B023(0)
                Else
                    ku2.算出表B01(ID)
                    ku2.算出表B023(ID)
                End If
                CSVFILE_NAME_SET("算B", "算出表Ｂ", FILE.Text)
            End If

            If 集計表選択3.Checked = True Then
                gﾈﾝﾄﾞ = Date.Parse(対象年度J.Text)
                ku2.FiscalYear = gﾈﾝﾄﾞ
                ku2.算出表C00(0)
                ' ALL(6) は 1～5 のデータをセット
                If ID = 6 Then
                    ID2 = 1
                    Do While ID2 < 6
                        ku2.算出表C01(ID2)
                        ID2 += 1
                    Loop
                    ku2.算出表C022(0)
                Else
                    ku2.算出表C01(ID)
                    ku2.算出表C022(ID)
                End If
                CSVFILE_NAME_SET("算C", "算出表Ｃ", FILE.Text)
            End If

        Catch ex As Exception
            ' The log line ties the error to the client address, browser, session and user.
            Dim ipAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser + Request.Browser.Version
            Dim uinfo As String = "USERIP=" & ipAddress & " BROWSER=" & browser & " SSID=" & Session.SessionID & " USER=" & guserid

            cm.LogWrite(uinfo & " " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            Call JMsgBox("ＣＳＶ出力", ex.Message)
            Exit Sub
        Finally
            ' Runs after the Exit Sub in Catch as well, so ku2 is closed on both success and
            ' logged failure.
            ku2.Close()
        End Try

    End Sub

    Protected Sub 終了ボタン_Click(sender As Object, e As EventArgs) Handles 終了ボタン.Click
        ' Returns to the calculation menu without preparing anything.
        Response.Redirect("算出MENU.aspx")
    End Sub

    ''' <summary>
    ''' Returns True only when the query completes. When no row comes back or an exception occurs,
    ''' all three target years fall back to gﾈﾝﾄﾞ.
    ''' </summary>
    Protected Function Nendo_Get() As Boolean
        Dim odb As New OdbcDatabase
        Dim JRdr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim ret As Boolean = False

        Try
            odb.ConnectKyo("klkyo")
            strSQL = ""
            strSQL = strSQL & " select"
            strSQL = strSQL & " KLHEN"
            strSQL = strSQL & ",KLJIS"
            strSQL = strSQL & ",CHHEN"
            strSQL = strSQL & " from KLNENDO"
            strSQL = strSQL & ";"

            ' Only the first row is read, and a missing row is handled by the Else branch.
            JRdr = odb.ExecuteSql2(strSQL, -1)
            If JRdr.Read() = True Then
                ' The column value plus "/01/01" is converted implicitly to Date, so the column
                ' must hold a year. The result is January 1 of that year.
                g対象年度H = (JRdr.Item("KLHEN") & "/01/01")
                g対象年度J = (JRdr.Item("KLJIS") & "/01/01")
                g対象年度K = (JRdr.Item("CHHEN") & "/01/01")
            Else
                g対象年度H = gﾈﾝﾄﾞ
                g対象年度J = gﾈﾝﾄﾞ
                g対象年度K = gﾈﾝﾄﾞ
            End If

            ret = True
        Catch ex As Exception
            cm.LogWrite(ex.Source & ":" & ex.Message)
            g対象年度H = gﾈﾝﾄﾞ
            g対象年度J = gﾈﾝﾄﾞ
            g対象年度K = gﾈﾝﾄﾞ
        Finally
            ' The reader and connection are released whether the query succeeded or not.
            If JRdr IsNot Nothing Then
                JRdr.Dispose()
            End If
            odb.Dispose()
            odb.Disconnect()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Next(99999) gives 0 to 99998, padded to five digits as the script key. Different keys let
    ''' several windows be registered in one request.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        Dim rnd As New Random
        Dim keyNo As Integer

        keyNo = rnd.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & keyNo.ToString("00000"),
                                            "<script type='text/javascript'>window.open('" _
                                            & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    ''' <summary>
    ''' Carriage returns, line feeds and quotes are removed from the second text so it fits inside
    ''' the single-quoted JavaScript literal. The fixed key "Mess1" means only the first alert of a
    ''' request is registered.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    ''' <summary>
    ''' Saves everything the later Button3 postback needs into hidden fields. It sets 処理 to "出力処理"
    ''' so that postback generates the file.
    ''' </summary>
    Private Function CSVFILE_NAME_SET(SET表識別 As String, 様式名 As String, ファイル名 As String) As Boolean
        Dim odb As New OdbcDatabase
        Dim fileexist As Boolean = False
        Dim strwk As String = ""
        Dim strCSVファイル名 As String = ""
        Dim ret As Boolean = False

        userid.Value = guserid
        menu.Value = gmenu
        年度_SV.Value = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Unlike the HNM lookup in Page_Load, this one matches on both TCD and HCD.
        HNM_SV.Value = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "")

        Try
            fileexist = True

            ''ファイルネームセット
            strwk = 様式名
            strCSVファイル名 = ファイル名

            ''返しパラメータ値セット
            様式.Value = SET表識別
            CSV.Value = strCSVファイル名
            様式名称.Value = strwk
            処理.Value = "出力処理"

        Catch ex As Exception
            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"                    ' 1:エラーＭＳＧ
            ret = False
        Finally
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Handles two phases selected by 処理. "ダウンロード" streams a file made earlier, and "出力処理"
    ''' generates one. Every path clears 処理 unless generation sets it to "ダウンロード" again.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If 処理.Value = "ダウンロード" Then
            処理.Value = ""
            ' Read before the hidden fields are cleared, so a repeated postback cannot send the
            ' same file again.
            Dim lcfileName As String = DWNAME.Value
            Dim lcfilePath As String = DWPATH.Value

            Try
                DWNAME.Value = ""
                DWPATH.Value = ""
                ' A path that does not resolve inside WorkPath ends the branch without sending
                ' anything.
                If Not IsUnderWorkPath(System.Configuration.ConfigurationManager.AppSettings("WorkPath"), lcfilePath) Then
                    Exit Try
                End If
                Dim Rsp As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
                ' Clear drops the page output so far. UrlEncode keeps the Japanese file name
                ' usable in the header, and TransmitFile sends the file without loading it into
                ' memory.
                Rsp.Clear()
                Rsp.Buffer = True
                Rsp.ContentType = "application/octet-stream"
                Rsp.ContentEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                Rsp.AddHeader("content-disposition", "attachment; filename=" & System.Web.HttpUtility.UrlEncode(lcfileName))
                Rsp.TransmitFile(lcfilePath)
                Rsp.Flush()
                ' Stops the page markup from being appended after the file contents.
                Rsp.SuppressContent = True
            Catch ex As Exception
                ' Drops the download headers and restores UTF-8 so the page can render the error
                ' message.
                System.Web.HttpContext.Current.Response.ClearHeaders()
                System.Web.HttpContext.Current.Response.ContentEncoding = System.Text.Encoding.UTF8
                MSG_STR.Value = "ERR:" & ex.Message
                MSG_KBN.Value = "1"
            End Try
        End If

        If 処理.Value = "出力処理" Then
            処理.Value = ""
            Call CSV出力処理(様式名称.Value)
            実行中.Hide()
        Else
            処理.Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Writes the CSV chosen by 様式 into a new per-request folder under WorkPath. On success it sets
    ''' DWNAME, DWPATH and 処理 so the next Button3 postback downloads it.
    ''' </summary>
    Private Function CSV出力処理(様式名 As String) As Boolean
        Dim nendo As String = ""
        Dim tcode As String = ""
        Dim hcode As String = ""
        Dim cs As New InsuranceCsvExporter
        Dim b_open As Boolean = False
        Dim b_tran As Boolean = False
        Dim ret As Boolean = False

        nendo = 年度_SV.Value
        ' Val returns a number, so leading zeros are lost. For example, "07" becomes "7" in the
        ' folder name.
        tcode = Val(TCD_SV.Value)
        hcode = Val(HCD_SV.Value)

        Dim tmpdir As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath")
        ' The folder name joins codes, date, time and milliseconds. With tcode "7" and hcode "12"
        ' it starts "OUT_712_", keeping each export apart.
        Dim tmpdictry As String = "OUT_" & tcode & hcode & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000")
        ' GetFileName strips any directory part of CSV.Value, so the file is always written inside
        ' the new folder.
        Dim csvName As String = Path.GetFileName(CSV.Value)

        Try

            cs.Open()
            b_open = True

            Directory.CreateDirectory(tmpdir & "\" & tmpdictry)
            ' A count still zero after the export is treated as "no data".
            cs.CheckCount = 0

            ' Any other 様式 value calls no exporter, leaves the count at zero and shows the no-data
            ' message.
            Select Case 様式.Value
                Case "算A"
                    cs.算出表ACSV(tmpdir & "\" & tmpdictry & "\" & csvName, nendo, tcode, hcode, 0)
                Case "算B"
                    cs.算出表BCSV(tmpdir & "\" & tmpdictry & "\" & csvName, nendo, tcode, hcode, 0)
                Case "算C"
                    cs.算出表CCSV(tmpdir & "\" & tmpdictry & "\" & csvName, nendo, tcode, hcode, 0)
            End Select

            If cs.CheckCount = 0 Then
                MSG_STR.Value = "出力対象のデータが有りませんでした。"
                MSG_KBN.Value = "1"                    ' 1:エラーＭＳＧ
                ret = False
                ' Exit Function inside Try still runs Finally, so cs is closed.
                Exit Function
            End If

            ' These fields hand the generated file to the download branch of Button3_Click.
            DWNAME.Value = csvName
            DWPATH.Value = tmpdir & "\" & tmpdictry & "\" & csvName
            処理.Value = "ダウンロード"

            ' Records a successful export in the operation log with the form name.
            cm.CyouLog_Put(userid.Value, nendo, nendo, HNM.Text, "地単算出表", "ＣＳＶ出力処理（" & 様式名 & "）（正常終了）", "")

            ret = True

        Catch ex As Exception
            cm.CyouLog_Put(userid.Value, nendo, nendo, HNM.Text, "地単算出表", "ＣＳＶ出力処理（" & 様式名 & "）（失敗）", "")

            If b_tran Then
                b_tran = False
                cs.Connection.RollbackTransaction()
            End If

            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"                    ' 1:エラーＭＳＧ
            ret = False
        Finally
            ' Close runs only if Open succeeded.
            If b_open Then
                cs.Close()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Both paths are normalized by GetFullPath, so ".." segments are resolved first. The added "\"
    ''' stops a sibling such as C:\Work2 passing for C:\Work. The comparison ignores case.
    ''' </summary>
    Private Function IsUnderWorkPath(ByVal pBase As String, ByVal pPath As String) As Boolean
        Dim basePath As String = Path.GetFullPath(pBase & "\")
        Dim fullPath As String = Path.GetFullPath(pPath)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
