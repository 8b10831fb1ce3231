' Streams a PDF report for one selection held in the session. Page_Load copies the session Param
' structure into page fields, then calls Sql_Select_Set, which reads those fields to build one
' SELECT statement. Page_Load runs that statement on the "kokuho" connection, binds the first
' result table to the local report definition as DataSet1, renders it to PDF and writes the bytes
' straight into the response. The copy into fields must therefore come before Sql_Select_Set is
' called. Any failure other than the thread abort from Response.End is shown in the browser
' through JMsgBox, and the connection is closed in Finally in either case.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Web
Imports Microsoft.Reporting.WebForms
Imports System.Data
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls

Public Class TGFD印
    Inherits System.Web.UI.Page

    Dim guserid As String
    ''' <summary>
    ''' Prefecture code. It is matched against TCD in the data table, the master tables and every
    ''' 地単事業設定 lookup, and padded to two digits in gchkkey.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Int32
    ''' <summary>
    ''' Insurer code. It is matched against HCD in the same places, and padded to three digits in
    ''' gchkkey.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Int32
    ''' <summary>
    ''' Target month. It selects the TFPDDATA rows through TUKI and is the base for the
    ''' three-months-earlier date in Sql_Select_Set.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal-year date. The era labels, the gm1 era join and the NENDO filter of the 地単事業設定
    ''' lookups are all derived from it.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Int32
    Dim gmenu As String
    Dim gikbn1 As Int32     '項目表示選択(1:都道府県,市町村,2:都道府県)
    Dim gikbn2 As Int32     '縦項目(1:保険者別,2:事業別,3:伝票種類別)
    Dim gikbn3 As Int32     '横項目(1:履歴, 2:月別, 3:年計)
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim g保険者選択 As Int32    '1:都道府県,市町村表示選択,2:都道府県表示選択
    Dim g内訳CD As Int32        '年金内訳コード帳票出力用
    Dim g被保CD As Int32        '年金被保茶コード帳票出力用
    Dim gS_TUKI As Date         '月別開始
    Dim gE_TUKI As Date         '月別終了
    Dim gchkkey As String
    Dim gupdchk(8) As String

    ''' <summary>
    ''' cm supplies the era-name conversion (GetWarekiR) and the single-value lookups (Refer,
    ''' Refer2) used while the SQL is being built.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' pm starts as a fresh structure and is replaced by the session copy in Page_Load before any
    ''' field is read from it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing Param entry means there is no usable login state. Response.Redirect(url) ends
        ' the response, so none of the report code runs in that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ      '共済県市区町
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ          '共済保険者
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                  '年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                    '年度
        gdiv = pm.gdiv                      '区分
        gmenu = pm.gmenu                    '動作モード
        gikbn1 = pm.gikbn1                  '項目表示選択(1:都道府県,市町村,2:都道府県)
        gikbn2 = pm.gikbn2                  '縦項目(1:保険者別,2:事業別,3:伝票種類別)
        gikbn3 = pm.gikbn3                  '横項目(1:履歴, 2:月別, 3:年計)
        gskbn1 = pm.gskbn1                  '作成日
        gskbn2 = pm.gskbn2                  '月別集計加算月数
        gskbn3 = pm.gskbn3                  '月別集計加算月数
        g保険者選択 = pm.g保険者選択          '1:都道府県,市町村表示選択,2:都道府県表示選択
        g内訳CD = pm.g内訳CD                '年金内訳コード帳票出力用
        g被保CD = pm.g被保CD                '年金被保茶コード帳票出力用
        gS_TUKI = pm.gS_TUKI                '月別開始
        gE_TUKI = pm.gE_TUKI                '月別終了

        ' The key joins the fixed-width text of the selection. For example, fiscal year
        ' 2020-04-01, month 2020-06-01, TCD 5, HCD 12 and DIV 1 give "2020" & "202006" & "05" &
        ' "012" & "01" = "20202020060501201" (17 characters). A code wider than its format width
        ' prints in full and lengthens the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' This is the physical folder of the application root, with a trailing separator. The
        ' report definition file Tgfd印.rdlc is loaded from there.
        Dim path As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim odb As New OdbcDatabase
        Dim dsReportData As New DataSet("DataSet1")
        Dim datasource As New ReportDataSource
        Dim selStmt As String = Sql_Select_Set()

        Try

            '支所データのDB接続
            odb.Connect("kokuho")

            ' Only Tables(0) of the returned DataSet is bound to the report. Each row carries the
            ' tb1_… column aliases that the report fields refer to.
            dsReportData = odb.ExecuteSql3(selStmt, -1)

            ' Reset clears any earlier report definition and data sources on the viewer, so the
            ' DataSet1 source added below is the only one with that name.
            ReportViewer1.Reset()
            '報告書作成
            ReportViewer1.LocalReport.ReportPath = path & "Tgfd印.rdlc"
            'データソース
            datasource.Name = "DataSet1"                        ' rdcl の set dataset名SET"DataSet1"
            ' The name "DataSet1" must match the dataset name inside the rdlc. The report then
            ' picks up its fields by the column aliases from Sql_Select_Set.
            datasource.Value = dsReportData.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(datasource)

            Dim mimeType As String = Nothing                    'ファイルの拡張子
            Dim encoding As String = Nothing
            Dim filenameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' A Nothing device-info argument renders with the PDF defaults. The out parameters
            ' receive the MIME type, encoding, extension, stream ids and warnings, but the content
            ' type is set by hand on the next line.
            Dim renderedBytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, filenameExtension, streams, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(renderedBytes)

            ' Response.End ends the request by raising ThreadAbortException. The first Catch takes
            ' that exception so it is not reported as an error, and Finally still disconnects.
            Response.End()
            dsReportData.Dispose()              '破棄
            datasource = Nothing
        Catch ex2 As System.Threading.ThreadAbortException
            '例外が発生した時の処理（response.endで例外となるのをキャッチして何もしない）
        Catch ex As Exception
            '例外が発生した時の処理
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            'DataBase切断処理
            odb.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one SQL statement whose result holds the TFPDDATA row(s) for the selected month,
    ''' prefecture, insurer and DIV. Alongside them it adds master names, era rows for three dates,
    ''' eleven era-format year labels around the fiscal year, and nine code/name pairs from 地単事業設定.
    ''' The labels and pairs are spliced in as literals, so every row carries the same values.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strSQL As String = ""
        Dim s_tuki As Date

        'SELECT項目設定
        strSQL = "select "
        ' Each T column is aliased with a tb1_ prefix, and the report reads fields by those names.
        ' The listing order, such as T57 before T56, only sets the column position in the
        ' DataTable.
        strSQL &= " tb1.T11 as tb1_T11"
        strSQL &= ",tb1.T12 as tb1_T12"
        strSQL &= ",tb1.T13 as tb1_T13"
        strSQL &= ",tb1.T21 as tb1_T21"
        strSQL &= ",tb1.T22 as tb1_T22"
        strSQL &= ",tb1.T23 as tb1_T23"
        strSQL &= ",tb1.T31 as tb1_T31"
        strSQL &= ",tb1.T32 as tb1_T32"
        strSQL &= ",tb1.T33 as tb1_T33"
        strSQL &= ",tb1.T41 as tb1_T41"
        strSQL &= ",tb1.T42 as tb1_T42"
        strSQL &= ",tb1.T43 as tb1_T43"
        strSQL &= ",tb1.T51 as tb1_T51"
        strSQL &= ",tb1.T52 as tb1_T52"
        strSQL &= ",tb1.T53 as tb1_T53"
        strSQL &= ",tb1.T54 as tb1_T54"
        strSQL &= ",tb1.T55 as tb1_T55"
        strSQL &= ",tb1.T57 as tb1_T57"
        strSQL &= ",tb1.T56 as tb1_T56"
        strSQL &= ",tb1.T58 as tb1_T58"
        strSQL &= ",tb1.T61 as tb1_T61"
        strSQL &= ",tb1.T62 as tb1_T62"
        strSQL &= ",tb1.T63 as tb1_T63"
        strSQL &= ",tb1.T64 as tb1_T64"
        strSQL &= ",tb1.T67 as tb1_T67"
        strSQL &= ",tb1.T65 as tb1_T65"
        strSQL &= ",tb1.T66 as tb1_T66"
        strSQL &= ",tb1.T68 as tb1_T68"
        strSQL &= ",tb1.T71 as tb1_T71"
        strSQL &= ",tb1.T72 as tb1_T72"
        strSQL &= ",tb1.T73 as tb1_T73"
        strSQL &= ",tb1.T74 as tb1_T74"
        strSQL &= ",tb1.T77 as tb1_T77"
        strSQL &= ",tb1.T75 as tb1_T75"
        strSQL &= ",tb1.T76 as tb1_T76"
        strSQL &= ",tb1.T78 as tb1_T78"
        strSQL &= ",tb1.T81 as tb1_T81"
        strSQL &= ",tb1.T82 as tb1_T82"
        strSQL &= ",tb1.T83 as tb1_T83"
        strSQL &= ",tb1.T84 as tb1_T84"
        strSQL &= ",tb1.T87 as tb1_T87"
        strSQL &= ",tb1.T85 as tb1_T85"
        strSQL &= ",tb1.T86 as tb1_T86"
        strSQL &= ",tb1.T88 as tb1_T88"
        strSQL &= ",tb1.T91 as tb1_T91"
        strSQL &= ",tb1.T92 as tb1_T92"
        strSQL &= ",tb1.T93 as tb1_T93"
        strSQL &= ",tb1.T94 as tb1_T94"
        strSQL &= ",tb1.T97 as tb1_T97"
        strSQL &= ",tb1.T95 as tb1_T95"
        strSQL &= ",tb1.T96 as tb1_T96"
        strSQL &= ",tb1.T98 as tb1_T98"
        strSQL &= ",tb1.T101 as tb1_T101"
        strSQL &= ",tb1.T102 as tb1_T102"
        strSQL &= ",tb1.T103 as tb1_T103"
        strSQL &= ",tb1.T104 as tb1_T104"
        strSQL &= ",tb1.T107 as tb1_T107"
        strSQL &= ",tb1.T105 as tb1_T105"
        strSQL &= ",tb1.T106 as tb1_T106"
        strSQL &= ",tb1.T108 as tb1_T108"
        strSQL &= ",tb1.T111 as tb1_T111"
        strSQL &= ",tb1.T112 as tb1_T112"
        strSQL &= ",tb1.T113 as tb1_T113"
        strSQL &= ",tb1.T114 as tb1_T114"
        strSQL &= ",tb1.T117 as tb1_T117"
        strSQL &= ",tb1.T115 as tb1_T115"
        strSQL &= ",tb1.T116 as tb1_T116"
        strSQL &= ",tb1.T118 as tb1_T118"
        strSQL &= ",tb1.T121 as tb1_T121"
        strSQL &= ",tb1.T122 as tb1_T122"
        strSQL &= ",tb1.T123 as tb1_T123"
        strSQL &= ",tb1.T124 as tb1_T124"
        strSQL &= ",tb1.T127 as tb1_T127"
        strSQL &= ",tb1.T125 as tb1_T125"
        strSQL &= ",tb1.T126 as tb1_T126"
        strSQL &= ",tb1.T128 as tb1_T128"
        strSQL &= ",tb1.T131 as tb1_T131"
        strSQL &= ",tb1.T132 as tb1_T132"
        strSQL &= ",tb1.T133 as tb1_T133"
        strSQL &= ",tb1.T134 as tb1_T134"
        strSQL &= ",tb1.T137 as tb1_T137"
        strSQL &= ",tb1.T135 as tb1_T135"
        strSQL &= ",tb1.T136 as tb1_T136"
        strSQL &= ",tb1.T138 as tb1_T138"
        strSQL &= ",tb1.T141 as tb1_T141"
        strSQL &= ",tb1.T142 as tb1_T142"
        strSQL &= ",tb1.T143 as tb1_T143"
        strSQL &= ",tb1.T144 as tb1_T144"
        strSQL &= ",tb1.T147 as tb1_T147"
        strSQL &= ",tb1.T145 as tb1_T145"
        strSQL &= ",tb1.T146 as tb1_T146"
        strSQL &= ",tb1.T148 as tb1_T148"
        strSQL &= ",tb1.T151 as tb1_T151"
        strSQL &= ",tb1.T152 as tb1_T152"
        strSQL &= ",tb1.T153 as tb1_T153"
        strSQL &= ",tb1.T154 as tb1_T154"
        strSQL &= ",tb1.T157 as tb1_T157"
        strSQL &= ",tb1.T155 as tb1_T155"
        strSQL &= ",tb1.T156 as tb1_T156"
        strSQL &= ",tb1.T158 as tb1_T158"
        strSQL &= ",tb1.T161 as tb1_T161"
        strSQL &= ",tb1.T162 as tb1_T162"
        strSQL &= ",tb1.T163 as tb1_T163"
        strSQL &= ",tb1.T164 as tb1_T164"
        strSQL &= ",tb1.T165 as tb1_T165"
        strSQL &= ",tb1.T166 as tb1_T166"
        strSQL &= ",tb1.T171 as tb1_T171"
        strSQL &= ",tb1.T172 as tb1_T172"
        strSQL &= ",tb1.T173 as tb1_T173"
        strSQL &= ",tb1.T174 as tb1_T174"
        strSQL &= ",tb1.T175 as tb1_T175"
        strSQL &= ",tb1.T176 as tb1_T176"
        strSQL &= ",tb1.T181 as tb1_T181"
        strSQL &= ",tb1.T182 as tb1_T182"
        strSQL &= ",tb1.T183 as tb1_T183"
        strSQL &= ",tb1.T184 as tb1_T184"
        strSQL &= ",tb1.T185 as tb1_T185"
        strSQL &= ",tb1.T186 as tb1_T186"
        strSQL &= ",tb1.T191 as tb1_T191"
        strSQL &= ",tb1.T192 as tb1_T192"
        strSQL &= ",tb1.T193 as tb1_T193"
        strSQL &= ",tb1.T194 as tb1_T194"
        strSQL &= ",tb1.T195 as tb1_T195"
        strSQL &= ",tb1.T196 as tb1_T196"
        strSQL &= ",tb1.T201 as tb1_T201"
        strSQL &= ",tb1.T202 as tb1_T202"
        strSQL &= ",tb1.T203 as tb1_T203"
        strSQL &= ",tb1.T204 as tb1_T204"
        strSQL &= ",tb1.T205 as tb1_T205"
        strSQL &= ",tb1.T206 as tb1_T206"
        strSQL &= ",tb1.T211 as tb1_T211"
        strSQL &= ",tb1.T212 as tb1_T212"
        strSQL &= ",tb1.T213 as tb1_T213"
        strSQL &= ",tb1.T214 as tb1_T214"
        strSQL &= ",tb1.T215 as tb1_T215"
        strSQL &= ",tb1.T216 as tb1_T216"
        strSQL &= ",tb1.T221 as tb1_T221"
        strSQL &= ",tb1.T222 as tb1_T222"
        strSQL &= ",tb1.T223 as tb1_T223"
        strSQL &= ",tb1.T224 as tb1_T224"
        strSQL &= ",tb1.T225 as tb1_T225"
        strSQL &= ",tb1.T226 as tb1_T226"
        strSQL &= ",tb1.T231 as tb1_T231"
        strSQL &= ",tb1.T232 as tb1_T232"
        strSQL &= ",tb1.T233 as tb1_T233"
        strSQL &= ",tb1.T234 as tb1_T234"
        strSQL &= ",tb1.T235 as tb1_T235"
        strSQL &= ",tb1.T236 as tb1_T236"
        strSQL &= ",tb1.T241 as tb1_T241"
        strSQL &= ",tb1.T242 as tb1_T242"
        strSQL &= ",tb1.T243 as tb1_T243"
        strSQL &= ",tb1.T244 as tb1_T244"
        strSQL &= ",tb1.T245 as tb1_T245"
        strSQL &= ",tb1.T246 as tb1_T246"
        strSQL &= ",tb1.T251 as tb1_T251"
        strSQL &= ",tb1.T252 as tb1_T252"
        strSQL &= ",tb1.T253 as tb1_T253"
        strSQL &= ",tb1.T254 as tb1_T254"
        strSQL &= ",tb1.T255 as tb1_T255"
        strSQL &= ",tb1.T256 as tb1_T256"
        strSQL &= ",tb1.T261 as tb1_T261"
        strSQL &= ",tb1.T262 as tb1_T262"
        strSQL &= ",tb1.T263 as tb1_T263"
        strSQL &= ",tb1.T264 as tb1_T264"
        strSQL &= ",tb1.T265 as tb1_T265"
        strSQL &= ",tb1.T266 as tb1_T266"
        strSQL &= ",tb1.T271 as tb1_T271"
        strSQL &= ",tb1.T272 as tb1_T272"
        strSQL &= ",tb1.T273 as tb1_T273"
        strSQL &= ",tb1.T274 as tb1_T274"
        strSQL &= ",tb1.T275 as tb1_T275"
        strSQL &= ",tb1.T276 as tb1_T276"
        strSQL &= ",tb1.T281 as tb1_T281"
        strSQL &= ",tb1.T282 as tb1_T282"
        strSQL &= ",tb1.T283 as tb1_T283"
        strSQL &= ",tb1.T284 as tb1_T284"
        strSQL &= ",tb1.T287 as tb1_T287"
        strSQL &= ",tb1.T285 as tb1_T285"
        strSQL &= ",tb1.T286 as tb1_T286"
        strSQL &= ",tb1.T288 as tb1_T288"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        ' GetWarekiR turns the fiscal-year date into an era-format label, and spaces are removed
        ' before it is placed in quotes. The same pattern follows for offsets +1 to +5
        ' (Wareki1–Wareki5) and −1 to −5 (Wareki01–Wareki05). For a fiscal year of 2020-04-01,
        ' Wareki3 is the label for 2023-04-01 and Wareki02 the label for 2018-04-01.
        strSQL &= ",'" & cm.GetWarekiR(CStr(gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki1"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki2"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki3"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki4"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki5"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki01"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki02"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki03"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki04"
        strSQL &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki05"
        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        ' The old insurer code is preferred when it is positive; otherwise the current code is
        ' used. to_char with 'FM000' zero-pads to three digits without a leading blank. For
        ' example, oldhcd 0 and hcd 7 give "007", and oldhcd 12 gives "012". If no master row
        ' matches the left join, the result is null.
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the era rows covering the fiscal-year date, the target month and
        ' the date three months before it, in that order.
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"

        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"

        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"

        ' DateAdd by months keeps the day but caps it at the end of the shorter month. For
        ' example, 2021-02-01 becomes 2020-11-01, and 2021-05-31 becomes 2021-02-28.
        s_tuki = DateAdd("m", -3, gﾈﾝｹﾞﾂ)

        ' CStr formats a date in the server's current culture, so the text of stuki depends on
        ' that culture. The same applies to the TUKI filter in the WHERE clause and the NENDO
        ' value in the 地単事業設定 lookups.
        strSQL &= ",'" & CStr(s_tuki) & "' as stuki"
        strSQL &= ", tb1.DIV as tb1_DIV"

        ' Each of the nine Refer2 calls looks up CD for NO=1 to 9 under the same TCD, HCD and
        ' NENDO. The value is spliced in without quotes, so it appears in the select list as a
        ' bare literal.
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_高齢身障"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_重度身障"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_乳幼児"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_母子家庭"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_父子家庭"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_単独"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_その他"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_その他１"
        strSQL &= "," & CStr(cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", "")) & " as tb1_その他２"

        ' The 事業名 values are quoted, and each single quote is doubled so a name with an apostrophe
        ' stays one SQL literal. For example, O'Brien becomes 'O''Brien'.
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_重度身障名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_単独名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_その他名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_その他１名"
        strSQL &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and HCD=" & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and NENDO='" & CStr(gﾈﾝﾄﾞ) & "'", ""), "'", "''") & "' as tb1_その他２名"

        'FROM 部
        strSQL &= " from TFPDDATA as tb1"

        ' Left joins keep the data row when a master row is missing; the master columns then come
        ' back null.
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' SDATE and EDATE are compared with eight-digit yyyyMMdd text, where string order matches
        ' date order. The condition does not reference tb1, so each era join must match at most
        ' one row; any extra match would repeat every data row.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' The third era join uses s_tuki, so its era can differ from gm2 when the three-month step
        ' crosses an era boundary.
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & s_tuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & s_tuki.ToString("yyyyMMdd") & "'"

        'WHERE 部
        strSQL &= "  where tb1.TUKI =  '" & CStr(gﾈﾝｹﾞﾂ) & "'" _
                & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                & "   and   tb1.DIV =  " & CStr(gdiv)


        'ORDER BY 部
        strSQL &= " ORDER BY tb1.hcd "


        'SQL文の終わり
        strSQL &= ";"

        ' The returned text is a single statement ending in a semicolon. Page_Load runs it as it
        ' is.
        Return strSQL

    End Function
    ''' <summary>
    ''' Writes an inline script that shows pMsg1 and pMsg2 in a browser alert.
    ''' JavaScriptStringEncode escapes quotes, backslashes and line breaks so each message stays
    ''' inside the alert string. The literal \n puts the two messages on separate lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim Msg As String
        Msg = "<script language=javascript>"
        Msg = Msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        Msg = Msg & "<" & "/script>"
        Response.Write(Msg)
    End Sub

End Class
