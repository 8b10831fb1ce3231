' Produces a PDF report for one insurer and fiscal year from the 退職振替 table. Page_Load copies the
' session's Param_Struct into page fields, then calls Sql_Select_Set, which reads those fields to
' build a single SELECT, so the copying must come first. The query runs through OdbcDatabase, and
' the first result table is bound to a local RDLC report. The report is rendered to PDF bytes and
' written straight to the response, which Response.End then finishes. Any other exception is shown
' through JMsgBox as a script alert, and the database connection is closed in Finally on every
' path.
Imports Microsoft.Reporting.WebForms

Public Class 退職振替印
    Inherits System.Web.UI.Page

    '引き渡しデータ(必要な項目をコピー)
    Dim guserid As String                          'ユーザーID
    ''' <summary>
    ''' These values are copied from the session on each load, and Sql_Select_Set splices them
    ''' straight into SQL text, so they must be set before that function runs.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                      '道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                        '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                                '処理年月
    Dim gﾈﾝﾄﾞ As Date                                        '年度
    ''' <summary>
    ''' Used in the check key and as the filter on tb1.DIV.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String
    ''' <summary>
    ''' Used as the filter on tb1.KBN and also sent back as a constant text column named gikbn1.
    ''' </summary>
    Dim gikbn1 As Integer                               '委託先
    Dim gikbn2 As Integer                               '出力順
    Dim gikbn3 As Integer
    Dim gskbn1 As String                               '伝送データ記録条件Ｆ
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date
    ''' <summary>
    ''' Concatenated in Page_Load from year, year-month, 2-digit prefecture, 3-digit insurer and
    ''' 2-digit division; e.g. year 2020-04-01, month 2021-03-01, TCD 5, HCD 12, div 1 give
    ''' "2020"+"202103"+"05"+"012"+"01" = "20202021030501201".
    ''' </summary>
    Dim gchkkey As String                              'キー
    Dim gupdchk(8) As String                           '更新チェック

    ''' <summary>
    ''' Gives the era text (GetWarekiR) and single-value lookups (Refer, Refer2) that Sql_Select_Set
    ''' embeds into the query.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session's copy in Page_Load before any field is read from it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' 画面初期処理-Page_Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションの保持データ取得
        If Session("Param") Is Nothing Then
            ' Redirect with the default end-response ends the request here, so a missing session
            ' never reaches the field copies or the query below.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")

        Else
            'パラメーター情報の取得
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)

        End If

        '引き渡し項目のコピー
        guserid = pm.guserid                            'ユーザーID
        ' Each field is copied one to one, so adding a parameter means adding it to Param_Struct
        ' and copying it here.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ        '道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ            '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                      '処理年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                          '年度
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        '更新チェック用キーセット　Mod 2019/12/05
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        'レポート定義ファイルのパス
        Dim reppath As String
        ' MapPath on the application path with a trailing slash gives the physical site root, so
        ' the .rdlc file is expected directly under that folder.
        Dim Server As System.Web.HttpServerUtility = System.Web.HttpContext.Current.Server
        reppath = Server.MapPath(Request.ApplicationPath + "/")

        'レポートファイル名
        Dim strファイル名 As String = "退職振替印"

        'DataSet定義／クラスインスタンス作成
        Dim MyDB As New OdbcDatabase
        ' This empty DataSet is replaced by whatever ExecuteSql3 returns, and only its first table
        ' is used below.
        Dim Ds As DataSet = New DataSet("DataSet1")
        Dim rd As New ReportDataSource

        'SQL文
        Dim strSQL As String

        'SQL作成(共通)
        strSQL = Sql_Select_Set()

        ' Connecting, querying, rendering and writing all sit in one Try, so a failure at any step
        ' is reported the same way and still disconnects.
        Try
            'DB接続
            MyDB.Connect("kokuho")

            'SQLの実行
            Ds = MyDB.ExecuteSql3(strSQL, -1)

            'レポート用データセット設定
            ReportViewer1.Reset()
            ' Reset clears earlier data sources and settings, then the path becomes root + "退職振替印"
            ' + ".rdlc".
            ReportViewer1.LocalReport.ReportPath = reppath & strファイル名 & ".rdlc"

            '表「退職振替」
            rd.Name = "DataSet1"                '設計時は"tbl_種別取得"
            ' The RDLC's dataset is bound by the name "DataSet1". Every column alias from
            ' Sql_Select_Set must match a field the report expects.
            rd.Value = Ds.Tables(0)
            ' Only one data source is added, so every value the report shows, including the era
            ' texts and lookup constants, has to come from this one table.
            ReportViewer1.LocalReport.DataSources.Add(rd)

            'PDFのバイナリを返す
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render(
                    "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The content type is set only after rendering succeeds, so a render failure leaves
            ' the response as HTML for the alert.
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Response.End stops the request by raising ThreadAbortException. The empty catch
            ' below absorbs it, so the bytes already written are the whole reply.
            Response.End()

            Ds.Dispose()
            rd = Nothing

        Catch thredEx As Threading.ThreadAbortException
            '処理無し

        Catch ex As Exception
            ' The error reaches the user only as a script alert written into the response.
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs after a normal end, after the thread abort from Response.End, and after a
            ' failed Connect.
            MyDB.Disconnect()
        End Try

    End Sub

    ''' <summary>
    '''  SQL文作成　名称取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' The function's own name serves as the string being built, and the finished text is
        ' returned as one statement ending in a semicolon.
        Sql_Select_Set = ""

        Sql_Select_Set = "select "
        ' Every source column gets the prefix tb1_ as its alias, so the report's field names carry
        ' that prefix.
        Sql_Select_Set += " tb1.T11 as tb1_T11"
        Sql_Select_Set += ",tb1.T12 as tb1_T12"
        Sql_Select_Set += ",tb1.T13 as tb1_T13"
        Sql_Select_Set += ",tb1.T21 as tb1_T21"
        Sql_Select_Set += ",tb1.T22 as tb1_T22"
        Sql_Select_Set += ",tb1.T23 as tb1_T23"
        Sql_Select_Set += ",tb1.T31 as tb1_T31"
        Sql_Select_Set += ",tb1.T32 as tb1_T32"
        Sql_Select_Set += ",tb1.T33 as tb1_T33"
        Sql_Select_Set += ",tb1.T41 as tb1_T41"
        Sql_Select_Set += ",tb1.T42 as tb1_T42"
        Sql_Select_Set += ",tb1.T43 as tb1_T43"
        Sql_Select_Set += ",tb1.T51 as tb1_T51"
        Sql_Select_Set += ",tb1.T52 as tb1_T52"
        Sql_Select_Set += ",tb1.T53 as tb1_T53"
        Sql_Select_Set += ",tb1.T54 as tb1_T54"
        Sql_Select_Set += ",tb1.T55 as tb1_T55"
        Sql_Select_Set += ",tb1.T61 as tb1_T61"
        Sql_Select_Set += ",tb1.T62 as tb1_T62"
        Sql_Select_Set += ",tb1.T63 as tb1_T63"
        Sql_Select_Set += ",tb1.T64 as tb1_T64"
        Sql_Select_Set += ",tb1.T65 as tb1_T65"
        Sql_Select_Set += ",tb1.T71 as tb1_T71"
        Sql_Select_Set += ",tb1.T72 as tb1_T72"
        Sql_Select_Set += ",tb1.T73 as tb1_T73"
        Sql_Select_Set += ",tb1.T74 as tb1_T74"
        Sql_Select_Set += ",tb1.T75 as tb1_T75"
        Sql_Select_Set += ",tb1.T81 as tb1_T81"
        Sql_Select_Set += ",tb1.T82 as tb1_T82"
        Sql_Select_Set += ",tb1.T83 as tb1_T83"
        Sql_Select_Set += ",tb1.T84 as tb1_T84"
        Sql_Select_Set += ",tb1.T85 as tb1_T85"
        Sql_Select_Set += ",tb1.T91 as tb1_T91"
        Sql_Select_Set += ",tb1.T92 as tb1_T92"
        Sql_Select_Set += ",tb1.T93 as tb1_T93"
        Sql_Select_Set += ",tb1.T94 as tb1_T94"
        Sql_Select_Set += ",tb1.T95 as tb1_T95"
        Sql_Select_Set += ",tb1.T101 as tb1_T101"
        Sql_Select_Set += ",tb1.T102 as tb1_T102"
        Sql_Select_Set += ",tb1.T103 as tb1_T103"
        Sql_Select_Set += ",tb1.T104 as tb1_T104"
        Sql_Select_Set += ",tb1.T105 as tb1_T105"
        Sql_Select_Set += ",tb1.T111 as tb1_T111"
        Sql_Select_Set += ",tb1.T112 as tb1_T112"
        Sql_Select_Set += ",tb1.T113 as tb1_T113"
        Sql_Select_Set += ",tb1.T114 as tb1_T114"
        Sql_Select_Set += ",tb1.T115 as tb1_T115"
        Sql_Select_Set += ",tb1.T121 as tb1_T121"
        Sql_Select_Set += ",tb1.T122 as tb1_T122"
        Sql_Select_Set += ",tb1.T123 as tb1_T123"
        Sql_Select_Set += ",tb1.T124 as tb1_T124"
        Sql_Select_Set += ",tb1.T125 as tb1_T125"
        Sql_Select_Set += ",tb1.T131 as tb1_T131"
        Sql_Select_Set += ",tb1.T132 as tb1_T132"
        Sql_Select_Set += ",tb1.T133 as tb1_T133"
        Sql_Select_Set += ",tb1.T134 as tb1_T134"
        Sql_Select_Set += ",tb1.T135 as tb1_T135"
        Sql_Select_Set += ",tb1.T141 as tb1_T141"
        Sql_Select_Set += ",tb1.T142 as tb1_T142"
        Sql_Select_Set += ",tb1.T143 as tb1_T143"
        Sql_Select_Set += ",tb1.T144 as tb1_T144"
        Sql_Select_Set += ",tb1.T145 as tb1_T145"
        Sql_Select_Set += ",tb1.T151 as tb1_T151"
        Sql_Select_Set += ",tb1.T152 as tb1_T152"
        Sql_Select_Set += ",tb1.T153 as tb1_T153"
        Sql_Select_Set += ",tb1.T154 as tb1_T154"
        Sql_Select_Set += ",tb1.T155 as tb1_T155"
        Sql_Select_Set += ",tb1.T161 as tb1_T161"
        Sql_Select_Set += ",tb1.T162 as tb1_T162"
        Sql_Select_Set += ",tb1.T163 as tb1_T163"
        Sql_Select_Set += ",tb1.T164 as tb1_T164"
        Sql_Select_Set += ",tb1.T165 as tb1_T165"
        Sql_Select_Set += ",tb1.T171 as tb1_T171"
        Sql_Select_Set += ",tb1.T172 as tb1_T172"
        Sql_Select_Set += ",tb1.T173 as tb1_T173"
        Sql_Select_Set += ",tb1.T174 as tb1_T174"
        Sql_Select_Set += ",tb1.T175 as tb1_T175"
        Sql_Select_Set += ",tb1.T181 as tb1_T181"
        Sql_Select_Set += ",tb1.T182 as tb1_T182"
        Sql_Select_Set += ",tb1.T183 as tb1_T183"
        Sql_Select_Set += ",tb1.T184 as tb1_T184"
        Sql_Select_Set += ",tb1.T185 as tb1_T185"
        Sql_Select_Set += ",tb1.T191 as tb1_T191"
        Sql_Select_Set += ",tb1.T192 as tb1_T192"
        Sql_Select_Set += ",tb1.T193 as tb1_T193"
        Sql_Select_Set += ",tb1.T194 as tb1_T194"
        Sql_Select_Set += ",tb1.T195 as tb1_T195"
        Sql_Select_Set += ",tb1.T201 as tb1_T201"
        Sql_Select_Set += ",tb1.T202 as tb1_T202"
        Sql_Select_Set += ",tb1.T203 as tb1_T203"
        Sql_Select_Set += ",tb1.T204 as tb1_T204"
        Sql_Select_Set += ",tb1.T205 as tb1_T205"
        Sql_Select_Set += ",tb1.T211 as tb1_T211"
        Sql_Select_Set += ",tb1.T212 as tb1_T212"
        Sql_Select_Set += ",tb1.T213 as tb1_T213"
        Sql_Select_Set += ",tb1.T214 as tb1_T214"
        Sql_Select_Set += ",tb1.T215 as tb1_T215"
        Sql_Select_Set += ",tb1.T221 as tb1_T221"
        Sql_Select_Set += ",tb1.T222 as tb1_T222"
        Sql_Select_Set += ",tb1.T223 as tb1_T223"
        Sql_Select_Set += ",tb1.T224 as tb1_T224"
        Sql_Select_Set += ",tb1.T225 as tb1_T225"
        Sql_Select_Set += ",tb1.T231 as tb1_T231"
        Sql_Select_Set += ",tb1.T232 as tb1_T232"
        Sql_Select_Set += ",tb1.T233 as tb1_T233"
        Sql_Select_Set += ",tb1.T234 as tb1_T234"
        Sql_Select_Set += ",tb1.T235 as tb1_T235"
        Sql_Select_Set += ",tb1.T241 as tb1_T241"
        Sql_Select_Set += ",tb1.T242 as tb1_T242"
        Sql_Select_Set += ",tb1.T243 as tb1_T243"
        Sql_Select_Set += ",tb1.T244 as tb1_T244"
        Sql_Select_Set += ",tb1.T245 as tb1_T245"
        Sql_Select_Set += ",tb1.T251 as tb1_T251"
        Sql_Select_Set += ",tb1.T252 as tb1_T252"
        Sql_Select_Set += ",tb1.T253 as tb1_T253"
        Sql_Select_Set += ",tb1.T254 as tb1_T254"
        Sql_Select_Set += ",tb1.T255 as tb1_T255"
        Sql_Select_Set += ",tb1.T261 as tb1_T261"
        Sql_Select_Set += ",tb1.T262 as tb1_T262"
        Sql_Select_Set += ",tb1.T263 as tb1_T263"
        Sql_Select_Set += ",tb1.T264 as tb1_T264"
        Sql_Select_Set += ",tb1.T265 as tb1_T265"
        Sql_Select_Set += ",tb1.TCD as tb1_TCD"
        Sql_Select_Set += ",tb1.HCD as tb1_HCD"
        Sql_Select_Set += ",tb1.NENDO as tb1_NENDO"
        ' The T14/T15 through T44/T45 columns come after the key columns but are prefixed the same
        ' way. Column order does not matter to the report, only the alias names.
        Sql_Select_Set += ",tb1.T14 as tb1_T14"
        Sql_Select_Set += ",tb1.T15 as tb1_T15"
        Sql_Select_Set += ",tb1.T24 as tb1_T24"
        Sql_Select_Set += ",tb1.T25 as tb1_T25"
        Sql_Select_Set += ",tb1.T34 as tb1_T34"
        Sql_Select_Set += ",tb1.T35 as tb1_T35"
        Sql_Select_Set += ",tb1.T44 as tb1_T44"
        ' After this column, a correlated subquery builds tb1_NENDO2. It takes the date one year
        ' before tb1.NENDO, finds the GENGO row whose SDATE..EDATE covers it, and returns that era
        ' name, the era year and '年12月'. For example, NENDO 2021-04-01 gives the date 2020-04-01,
        ' and an era starting in 2019 gives 2020 − 2019 + 1 = 2.
        Sql_Select_Set += ",tb1.T45 as tb1_T45"

        'add2020.10.10
        Sql_Select_Set += ",(SELECT gengo || Right(to_char((to_number(to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年12月' FROM GENGO Where SDATE <= to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYYMMDD')) as tb1_NENDO2"     'add2020.10.10

        '元号 取得
        Sql_Select_Set += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        ' Era texts for the fiscal year plus one to five years are worked out in .NET, with spaces
        ' removed, and embedded as quoted constants, so every row carries the same values.
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki1"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki2"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki3"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki4"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki5"

        ' The same is done for one to five years before the fiscal year, aliased Wareki01 to
        ' Wareki05.
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki01"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki02"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki03"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki04"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, (gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki05"

        Sql_Select_Set += ", hm1.TNM as hm1_TNM"
        Sql_Select_Set += ", hm1.HNM as hm1_HNM"
        Sql_Select_Set += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive and otherwise the current one, padded to
        ' three digits; e.g. oldhcd 0 and hcd 7 give '007'. With no matching master row both are
        ' null, so the result is null.
        Sql_Select_Set += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the era rows covering the fiscal year date, the processing month
        ' and stuki.
        Sql_Select_Set += ", gm1.GENGO as gm1_GENGO"
        Sql_Select_Set += ", gm1.SDATE as gm1_SDATE"
        Sql_Select_Set += ", gm2.GENGO as gm2_GENGO"
        Sql_Select_Set += ", gm2.SDATE as gm2_SDATE"
        Sql_Select_Set += ", gm3.GENGO as gm3_GENGO"
        Sql_Select_Set += ", gm3.SDATE as gm3_SDATE"

        ' In VB, And binds tighter than Or, so the test is HCD 1–299, or 0, or 999. Those insurers
        ' get three months before the processing month and all others get two; e.g. month
        ' 2021-06-01 gives 2021-03-01 for HCD 150 and 2021-04-01 for HCD 300.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))   'MOD 2021・12・09
        ' stuki is turned into text by the default Date-to-String conversion, so the report
        ' receives it in the server's culture format.
        Sql_Select_Set += ",'" & stuki & "' as stuki"
        Sql_Select_Set += ",'" & gikbn1 & "' as gikbn1"

        Sql_Select_Set += ", tb1.DIV as tb1_DIV"

        '地単事業設定を取り込む
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        Sql_Select_Set += "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"
        ' Refer returns a name that is wrapped in quotes, and any single quote inside it is
        ' doubled so the name stays one valid SQL string literal.
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_高齢身障名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_重度身障名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_乳幼児名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_母子家庭名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_父子家庭名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_単独名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_その他名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_その他１名"
        Sql_Select_Set += ",'" & cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").Replace("'", "''") & "' as tb1_その他２名"

        ' Left joins keep every matching 退職振替 row even when the insurer, prefecture or era masters
        ' have no match; those columns then come back null.
        Sql_Select_Set += " from 退職振替 as tb1"
        Sql_Select_Set += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql_Select_Set += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Dates are formatted as yyyyMMdd so that string comparison against SDATE/EDATE follows
        ' date order. These GENGO joins depend only on a date, so every result row gets the same
        ' era row.
        Sql_Select_Set += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The fiscal year is compared as the default Date-to-String text of gﾈﾝﾄﾞ, so the database
        ' must read that text as a value equal to NENDO.
        Sql_Select_Set += "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        Sql_Select_Set += "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        Sql_Select_Set += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' KBN and DIV restrict the rows to the chosen contractor category and division from the
        ' session.
        Sql_Select_Set += "   and   tb1.KBN =  " & gikbn1.ToString()
        Sql_Select_Set += "   and   tb1.DIV =  " & gdiv

        ' The rows reach the report already sorted by insurer code.
        Sql_Select_Set += " ORDER BY tb1.hcd "

        ' The trailing semicolon is part of the text passed to ExecuteSql3.
        Sql_Select_Set += ";"
    End Function

    '''<summary>MsgBoxの代替サブルーチン</summary>
    '''<param name="pMsg1">呼出し元として、ルーチン名等を渡す</param>
    '''<param name="pMsg2">エラーメッセージ等を渡す</param>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' JavaScriptStringEncode escapes quotes, backslashes and line breaks in both parts so they
        ' stay inside the alert's single-quoted string. The literal \n between them becomes a line
        ' break in the alert.
        Dim msg As String = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg += "</script>"
        Response.Write(msg)

    End Sub

End Class
