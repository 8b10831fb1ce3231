' Produces a PDF of the 算出表B report for the prefecture, insurer and fiscal year held in the login
' session. Page_Load first copies the session parameters into page fields. Sql_Select_Set reads
' those fields, so it must run after the copy. It builds one SELECT, which runs over ODBC. The
' result table is bound as DataSet1 to the local RDLC report, rendered to PDF and written as the
' whole response. Errors inside the Try reach the browser as a JavaScript alert through JMsgBox.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Partial Public Class 算出表B印
    Inherits System.Web.UI.Page

    Dim guserid As String
    ''' <summary>
    ''' The g fields are filled from the session on every Load; a new page instance serves each
    ''' request, so no values carry over between requests.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer      '処理用都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '処理用保険者番号
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ selects the report month (w_date) and the gm2 era row; gﾈﾝﾄﾞ drives the fiscal-year
    ''' filter, headings and era labels.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date          '処理用機能業務年月
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer          '処理用DIV
    Dim gmenu As String         '会計選択
    Dim gikbn1 As Integer          '移送費用区分
    Dim gikbn2 As Integer          '移送費用区分
    Dim gikbn3 As Integer          '移送費用区分
    Dim gskbn1 As String         '再掲区分
    Dim gskbn2 As String        '再掲番号(内)
    Dim gskbn3 As String        '再掲番号(外)
    Dim g保険者選択 As Integer      '検索条件"1"=管内  "2"=管外　"0"＝指定無し
    Dim g内訳CD As Integer         '内訳選択コード
    Dim g被保CD As Integer         '被保険者区分選択コード
    Dim gS_TUKI As Date         '処理用開始機能業務年月
    Dim gE_TUKI As Date         '処理用終了機能業務年月
    Dim gchkkey As String

    ''' <summary>
    ''' Declares indexes 0 to 8, which gives nine elements.
    ''' </summary>
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Supplies GetWarekiR, Right, Refer and Refer2, which Sql_Select_Set uses to build era labels
    ''' and look up 地単事業設定 values.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Starts as a default instance and is replaced by the session copy in Page_Load.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    ''' <summary>
    ''' Handles the whole request: checks the session, copies parameters, runs the query, renders
    ''' PDF and ends the response, so no page markup is ever sent.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'ログインチェック
        If Session("Param") Is Nothing Then
            ' Redirect with one argument ends the response by raising ThreadAbortException outside
            ' the Try, so nothing below runs for a timed-out session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ  '処理用都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ      '処理用保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ              '処理用機能業務年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv            '処理用DIV
        gmenu = pm.gmenu            '会計選択
        gikbn1 = pm.gikbn1          '移送費用区分
        gikbn2 = pm.gikbn2          '移送費用区分
        gikbn3 = pm.gikbn3          '移送費用区分
        gskbn1 = pm.gskbn1          '再掲区分
        gskbn2 = pm.gskbn2         '再掲番号(内)
        gskbn3 = pm.gskbn3         '再掲番号(外)
        g保険者選択 = pm.g保険者選択   '検索条件"1"=管内  "2"=管外　"0"＝指定無し
        g内訳CD = pm.g内訳CD         '内訳選択コード
        g被保CD = pm.g被保CD         '被保険者区分選択コード
        gS_TUKI = pm.gS_TUKI      '処理用開始機能業務年月
        gE_TUKI = pm.gE_TUKI      '処理用終了機能業務年月

        ' Key layout is fiscal year (yyyy), month (yyyyMM), prefecture (2 digits), insurer (3
        ' digits) and DIV (2 digits). For example prefecture 5, insurer 12 and DIV 3 contribute
        ' "05", "012" and "03". Longer numbers are not truncated by d2/d3, so the key length can
        ' change.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim strPath As String
        strPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim objDB As OdbcDatabase
        objDB = New OdbcDatabase
        Dim objDr As System.Data.DataSet
        objDr = New System.Data.DataSet("DataSet1")
        Dim ReportDataSource1 As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSql As String

        ' Built before the Try, so an exception from the Refer/Refer2 lookups is not caught by the
        ' handlers below and is never shown through JMsgBox.
        strSql = Sql_Select_Set()

        Try

            objDB.Connect("kokuho")

            objDr = objDB.ExecuteSql3(strSql, -1)
            ' Reset clears any earlier report definition and data sources, so DataSet1 is the only
            ' source when rendering.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = strPath & "算出表B印.rdlc"

            ' The name must match the dataset name declared inside the .rdlc, or the report finds
            ' no data; only the first table of the result is bound.
            ReportDataSource1.Name = "DataSet1"
            ReportDataSource1.Value = objDr.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(ReportDataSource1)
            Dim bytes As Byte()
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' A Nothing device-info renders with PDF defaults; mimeType, encoding, extension,
            ' streamids and warnings are filled by Render but only the bytes are used.
            bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Closes the connection before Response.End. Finally calls Disconnect again, so error
            ' paths also close it.
            objDB.Disconnect()

            objDr.Dispose()
            ReportDataSource1 = Nothing

            ' Response.End raises ThreadAbortException to stop page processing. The first Catch
            ' swallows it so the PDF is not followed by an alert.
            Response.End()

        Catch thEx As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            ' Writes an alert script into the response; if bytes were already written, the script
            ' follows them.
            JMsgBox("Page_Load", ex.Message)
        Finally
            objDB.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full SELECT text with every value inlined as a literal. tb1_ aliases give the
    ''' report fixed field names, and the ORDER BY relies on the tb1_div2 alias defined here.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSql As String = ""

        strSql = "select "
        '算出表Bﾃｰﾌﾞﾙ
        strSql += " tb1.T11 as tb1_T11"
        strSql += ",tb1.T12 as tb1_T12"
        strSql += ",tb1.T13 as tb1_T13"
        strSql += ",tb1.T21 as tb1_T21"
        strSql += ",tb1.T22 as tb1_T22"
        strSql += ",tb1.T23 as tb1_T23"
        strSql += ",tb1.T31 as tb1_T31"
        strSql += ",tb1.T32 as tb1_T32"
        strSql += ",tb1.T33 as tb1_T33"
        strSql += ",tb1.T41 as tb1_T41"
        strSql += ",tb1.T42 as tb1_T42"
        strSql += ",tb1.T43 as tb1_T43"
        strSql += ",tb1.T51 as tb1_T51"
        strSql += ",tb1.T52 as tb1_T52"
        strSql += ",tb1.T53 as tb1_T53"
        strSql += ",tb1.T54 as tb1_T54"
        strSql += ",tb1.T55 as tb1_T55"
        strSql += ",tb1.T61 as tb1_T61"
        strSql += ",tb1.T62 as tb1_T62"
        strSql += ",tb1.T63 as tb1_T63"
        strSql += ",tb1.T64 as tb1_T64"
        strSql += ",tb1.T65 as tb1_T65"
        strSql += ",tb1.T71 as tb1_T71"
        strSql += ",tb1.T72 as tb1_T72"
        strSql += ",tb1.T73 as tb1_T73"
        strSql += ",tb1.T74 as tb1_T74"
        strSql += ",tb1.T75 as tb1_T75"
        strSql += ",tb1.T81 as tb1_T81"
        strSql += ",tb1.T82 as tb1_T82"
        strSql += ",tb1.T83 as tb1_T83"
        strSql += ",tb1.T84 as tb1_T84"
        strSql += ",tb1.T85 as tb1_T85"
        strSql += ",tb1.T91 as tb1_T91"
        strSql += ",tb1.T92 as tb1_T92"
        strSql += ",tb1.T93 as tb1_T93"
        strSql += ",tb1.T94 as tb1_T94"
        strSql += ",tb1.T95 as tb1_T95"
        strSql += ",tb1.T101 as tb1_T101"
        strSql += ",tb1.T102 as tb1_T102"
        strSql += ",tb1.T103 as tb1_T103"
        strSql += ",tb1.T104 as tb1_T104"
        strSql += ",tb1.T105 as tb1_T105"
        strSql += ",tb1.T111 as tb1_T111"
        strSql += ",tb1.T112 as tb1_T112"
        strSql += ",tb1.T113 as tb1_T113"
        strSql += ",tb1.T114 as tb1_T114"
        strSql += ",tb1.T115 as tb1_T115"
        strSql += ",tb1.T211 as tb1_T211"
        strSql += ",tb1.T212 as tb1_T212"
        strSql += ",tb1.T213 as tb1_T213"
        strSql += ",tb1.T214 as tb1_T214"
        strSql += ",tb1.T221 as tb1_T221"
        strSql += ",tb1.T222 as tb1_T222"
        strSql += ",tb1.T223 as tb1_T223"
        strSql += ",tb1.T224 as tb1_T224"
        strSql += ",tb1.T231 as tb1_T231"
        strSql += ",tb1.T232 as tb1_T232"
        strSql += ",tb1.T233 as tb1_T233"
        strSql += ",tb1.T234 as tb1_T234"
        strSql += ",tb1.T241 as tb1_T241"
        strSql += ",tb1.T242 as tb1_T242"
        strSql += ",tb1.T243 as tb1_T243"
        strSql += ",tb1.T244 as tb1_T244"
        strSql += ",tb1.T251 as tb1_T251"
        strSql += ",tb1.T252 as tb1_T252"
        strSql += ",tb1.T253 as tb1_T253"
        strSql += ",tb1.T254 as tb1_T254"
        strSql += ",tb1.T261 as tb1_T261"
        strSql += ",tb1.T262 as tb1_T262"
        strSql += ",tb1.T263 as tb1_T263"
        strSql += ",tb1.T264 as tb1_T264"
        strSql += ",tb1.T271 as tb1_T271"
        strSql += ",tb1.T272 as tb1_T272"
        strSql += ",tb1.T273 as tb1_T273"
        strSql += ",tb1.T274 as tb1_T274"
        strSql += ",tb1.T281 as tb1_T281"
        strSql += ",tb1.T282 as tb1_T282"
        strSql += ",tb1.T283 as tb1_T283"
        strSql += ",tb1.T284 as tb1_T284"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.DIV as tb1_DIV"
        ' Remaps DIV for sorting: 1→1, 5→2, 2→3, 3→4, 4→5, so a DIV 5 row prints second. Any other
        ' DIV gives NULL, which the ORDER BY on tb1_div2 places according to the database's NULL
        ' ordering.
        strSql += ",CASE WHEN tb1.DIV = '1' THEN '1' WHEN tb1.DIV = '2' THEN '3'  WHEN tb1.DIV = '3' THEN '4'  WHEN tb1.DIV = '4' THEN '5'  WHEN tb1.DIV = '5' THEN '2'  END as tb1_DIV2"
        strSql += ",tb1.T14 as tb1_T14"
        strSql += ",tb1.T15 as tb1_T15"
        strSql += ",tb1.T411 as tb1_T411"
        strSql += ",tb1.T412 as tb1_T412"
        strSql += ",tb1.T413 as tb1_T413"
        strSql += ",tb1.T414 as tb1_T414"
        strSql += ",tb1.T415 as tb1_T415"
        strSql += ",tb1.T291 as tb1_T291"
        strSql += ",tb1.T292 as tb1_T292"
        strSql += ",tb1.T293 as tb1_T293"
        strSql += ",tb1.T294 as tb1_T294"
        strSql += ",tb1.T301 as tb1_T301"
        strSql += ",tb1.T302 as tb1_T302"
        strSql += ",tb1.T303 as tb1_T303"
        strSql += ",tb1.T304 as tb1_T304"
        strSql += ",tb1.T311 as tb1_T311"
        strSql += ",tb1.T312 as tb1_T312"
        strSql += ",tb1.T313 as tb1_T313"
        strSql += ",tb1.T314 as tb1_T314"
        strSql += ",tb1.T24 as tb1_T24"
        strSql += ",tb1.T25 as tb1_T25"
        strSql += ",tb1.T34 as tb1_T34"
        strSql += ",tb1.T35 as tb1_T35"
        strSql += ",tb1.T44 as tb1_T44"
        strSql += ",tb1.T45 as tb1_T45"
        strSql += ",tb1.T611 as tb1_T611"
        strSql += ",tb1.T612 as tb1_T612"
        strSql += ",tb1.T613 as tb1_T613"
        strSql += ",tb1.T621 as tb1_T621"
        strSql += ",tb1.T622 as tb1_T622"
        strSql += ",tb1.T623 as tb1_T623"
        strSql += ",tb1.T631 as tb1_T631"
        strSql += ",tb1.T632 as tb1_T632"
        strSql += ",tb1.T633 as tb1_T633"
        strSql += ",tb1.T641 as tb1_T641"
        strSql += ",tb1.T642 as tb1_T642"
        strSql += ",tb1.T643 as tb1_T643"
        strSql += ",tb1.T644 as tb1_T644"
        strSql += ",tb1.T651 as tb1_T651"
        strSql += ",tb1.T652 as tb1_T652"
        strSql += ",tb1.T653 as tb1_T653"
        strSql += ",tb1.T654 as tb1_T654"
        strSql += ",tb1.T661 as tb1_T661"
        strSql += ",tb1.T662 as tb1_T662"
        strSql += ",tb1.T663 as tb1_T663"
        strSql += ",tb1.T664 as tb1_T664"
        strSql += ",tb1.T671 as tb1_T671"
        strSql += ",tb1.T672 as tb1_T672"
        strSql += ",tb1.T673 as tb1_T673"
        strSql += ",tb1.T674 as tb1_T674"
        strSql += ",tb1.T681 as tb1_T681"
        strSql += ",tb1.T682 as tb1_T682"
        strSql += ",tb1.T683 as tb1_T683"
        strSql += ",tb1.T684 as tb1_T684"
        strSql += ",tb1.T691 as tb1_T691"
        strSql += ",tb1.T692 as tb1_T692"
        strSql += ",tb1.T693 as tb1_T693"
        strSql += ",tb1.T694 as tb1_T694"
        strSql += ",tb1.T614 as tb1_T614"
        strSql += ",tb1.T624 as tb1_T624"
        strSql += ",tb1.T634 as tb1_T634"

        '見出1(T326)
        strSql += ",'支出負担行為月 " & cm.GetWarekiR(gﾈﾝﾄﾞ, False) & "年" &
            cm.Right(" " & gﾈﾝﾄﾞ.ToString("M月"), 3) & "～" &
            cm.GetWarekiR(DateAdd("m", 11, gﾈﾝﾄﾞ), False) & "年" &
            cm.Right(" " & DateAdd("m", 11, gﾈﾝﾄﾞ).ToString("M月"), 3) & "にかかる分（" &
            cm.GetWarekiR(DateAdd("m", -1, gﾈﾝﾄﾞ), False) & "年" &
            cm.Right(" " & DateAdd("m", -1, gﾈﾝﾄﾞ).ToString("M月"), 3) & "～" &
            cm.GetWarekiR(DateAdd("m", 10, gﾈﾝﾄﾞ), False) & "年" &
            cm.Right(" " & DateAdd("m", 10, gﾈﾝﾄﾞ).ToString("M月"), 3) &
            "診療月 にかかる分）' as 見出１"

        '年度
        strSql += ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度' as 年度R"

        ' The headings above span gﾈﾝﾄﾞ to 11 months later, with a second range from one month
        ' before to 10 months after, and 年度R uses gﾈﾝﾄﾞ plus 5 months. These columns give era-year
        ' labels for gﾈﾝﾄﾞ and the five following years, with spaces removed.
        strSql += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"

        ' Same labels for the five years before gﾈﾝﾄﾞ, suffixed 01 to 05.
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        '保険者
        strSql += ", hm1.TNM as hm1_TNM"
        ' hm1 and tm1 come from left joins, so names are NULL when the master row is missing.
        strSql += ", hm1.HNM as hm1_HNM"

        strSql += ", tm1.TNM as tm1_TNM"

        ' A positive oldhcd is shown instead of hcd, padded to three digits; oldhcd 7 gives "007".
        ' A NULL oldhcd makes the comparison unknown, so the ELSE branch formats hcd.
        strSql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE..EDATE range covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' w_date.
        strSql += ", gm1.GENGO as gm1_GENGO"
        strSql += ", gm1.SDATE as gm1_SDATE"

        strSql += ", gm2.GENGO as gm2_GENGO"
        strSql += ", gm2.SDATE as gm2_SDATE"

        strSql += ", gm3.GENGO as gm3_GENGO"
        strSql += ", gm3.SDATE as gm3_SDATE"

        '帳票にだす年月
        Dim w_date As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' w_date is three months before gﾈﾝｹﾞﾂ for insurer numbers 1–299, 0 or 999, otherwise two
        ' months. And binds tighter than Or, so the range test is grouped first; insurer 300
        ' therefore gets two months. The Date is concatenated with & using the current culture's
        ' date format.
        strSql += ",'" & w_date & "' as stuki"

        '事業名
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"

        ' NO 5 to 9 continue the same lookup pattern.
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        strSql += "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"

        ' The business name becomes a quoted literal, with any single quote doubled so it stays
        ' one literal: O'X becomes 'O''X'.
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"

        ' NO 5 to 9 names, escaped the same way.
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        strSql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        '算出表B
        strSql += " from 算出表B as tb1"
        ' Left joins keep every 算出表B row even without a matching insurer or prefecture master row.
        strSql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        '現年度
        strSql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        '現年月(会計更新月)
        strSql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        '帳票年月
        strSql += " left join GENGO as gm3 on gm3.SDATE <= '" & w_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w_date.ToString("yyyyMMdd") & "'"

        ' The GENGO joins above have no condition on tb1, so a date covered by more than one GENGO
        ' row would repeat each report row. Their yyyyMMdd text compares in date order. This
        ' filter keeps the chosen fiscal year, prefecture and insurer; TCD and HCD are compared as
        ' bare numbers.
        strSql += "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "' " &
               "  and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
               "  and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        ' Sorts by the remapped DIV alias rather than the raw DIV.
        strSql += " ORDER BY tb1.tcd,tb1.hcd,tb1_div2"

        ' The returned text ends with a semicolon, so it is a single complete statement.
        strSql += ";"
        Return strSql
    End Function

    ''' <summary>
    ''' Writes an alert script into the response. JavaScriptStringEncode escapes quotes and line
    ''' breaks in both parts so each stays inside the JavaScript string; \n puts the message on a
    ''' new line under the method name.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim W_Msg As String
        W_Msg = "<script language=javascript>"
        W_Msg = W_Msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        W_Msg = W_Msg & "</script>"
        Response.Write(W_Msg)
    End Sub
End Class
