' Reads the selection saved in session, builds one SELECT over 徴収金 for the chosen month,
' prefecture, insurer and division, and renders the rows through the local report 徴収金印.rdlc as a
' PDF written straight into the response. Page_Load copies the session values into page fields
' first, and only then calls Sql_Select_Set, which reads those fields to inline every filter and
' label value into the SQL text. The database connection opened for the main query is closed in a
' Finally block. Exceptions other than the thread abort raised by Response.End reach the browser
' as a JavaScript alert from JMsgBox.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Public Class 徴収金印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page fields are filled from the session parameter on every load; the page keeps no state of
    ''' its own between requests.
    ''' </summary>
    Dim guserid As String                     'ユーザーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                 '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                   '保険者番号
    ''' <summary>
    ''' Target month: it filters tb1.TUKI, picks the era for gm2, and one month earlier gives stuki
    ''' and gm3.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal-year date: it drives the Wareki labels, the era join gm1 and the NENDO condition of
    ''' every 地単事業設定 lookup.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer                       '特徴(1)単一(2)複数
    Dim gmenu As String                       '選択メニュー
    Dim gikbn1 As Integer                     '1:保険者別 2:医療機関別 3:個人 3:国保
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String                      '国保集計 1=他計へ
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim g保険者選択 As Integer                         '1:個別 2:一覧
    Dim g内訳CD As Integer                             '明細：1 内訳：2
    Dim g被保CD As Integer                             '全員：0 世帯主：1
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date
    ''' <summary>
    ''' Composite key assembled in Page_Load from year, month, prefecture, insurer and division.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' New String(8) {} creates nine slots, indices 0 through 8, all initially Nothing.
    ''' </summary>
    Dim gupdchk() As String = New String(8) {}
    ''' <summary>
    ''' Shared helper used by Sql_Select_Set for era (wareki) strings and single-value lookups in
    ''' 地単事業設定.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Placeholder instance, replaced by the session object in Page_Load whenever the session is
    ''' still alive.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    ''' <summary>
    ''' Runs on every request: it restores the selection, builds and runs the query, binds the first
    ''' result table to the report, then streams the rendered PDF and ends the response.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' A missing Param means the session expired, so the user is sent back to the login page
        ' with a timeout flag; Response.Redirect(url) ends the request, so nothing below runs in
        ' that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session entry must hold a ClsCommon.Param_Struct, otherwise CType throws before
            ' any query is attempted.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' All selection values are copied before Sql_Select_Set is called, because that function
        ' reads the fields and not pm.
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
        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI
        ' Each part is concatenated as text: year as yyyy, month as yyyyMM, prefecture as at least
        ' two digits, insurer as at least three, division as at least two; for example prefecture
        ' 7, insurer 12, division 1 give the tail "0701201". The "d" formats pad but never
        ' truncate, so larger numbers lengthen the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' Physical path of the application root; the .rdlc file is expected directly in that
        ' folder.
        Dim root As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim db_processing As OdbcDatabase = New OdbcDatabase
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim rds As ReportDataSource = New ReportDataSource
        Dim strSQL As String

        ' The SQL is built before connecting; the 地単事業設定 lookups inside it go through cm, not
        ' through db_processing.
        strSQL = Sql_Select_Set()

        Try

            ' Opens the connection named "kokuho"; it is released in the Finally block below.
            db_processing.Connect("kokuho")
            ds = db_processing.ExecuteSql3(strSQL, -1)

            ' Reset drops any report definition and data sources left on the control, so the
            ' single Add below is the only source bound.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = root & "徴収金印.rdlc"

            ' The data source name must equal the dataset name declared in the report definition,
            ' or rendering fails to find its data.
            rds.Name = "DataSet1"
            ' Only the first table of the result set is handed to the report.
            rds.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rds)

            ' Renders the whole report in memory to PDF bytes before anything is written to the
            ' response.
            Dim byteViewer As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"

            Response.BinaryWrite(byteViewer)

            ' Response.End ends the request by throwing ThreadAbortException; the dedicated Catch
            ' below swallows it so a normal finish is not reported as an error.
            Response.End()


            ds.Dispose()
            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
            'ダミー
        Catch ex As Exception
            ' Any other failure, including a missing report file or SQL error, is written into the
            ' response as an alert showing the method name and message.
            JMsgBox("Page_Load", ex.Message)      ' エラーメッセージ
        Finally
            ' Runs on success, failure and the Response.End abort alike, so the connection is
            ' closed in every path that reaches the Try.
            db_processing.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns one SELECT statement as text; every parameter is inlined as a literal rather than
    ''' bound, so the query depends on the page fields already being set by Page_Load.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strSQL As String = ""

        '要素
        strSQL = "select "
        ' Each 徴収金 column is aliased with the tb1_ prefix so the result column names stay distinct
        ' from the joined master and era columns.
        strSQL += " tb1.T11 as tb1_T11"
        strSQL += ",tb1.T12 as tb1_T12"
        strSQL += ",tb1.T13 as tb1_T13"
        strSQL += ",tb1.T21 as tb1_T21"
        strSQL += ",tb1.T22 as tb1_T22"
        strSQL += ",tb1.T23 as tb1_T23"
        strSQL += ",tb1.T31 as tb1_T31"
        strSQL += ",tb1.T32 as tb1_T32"
        strSQL += ",tb1.T33 as tb1_T33"
        strSQL += ",tb1.T41 as tb1_T41"
        strSQL += ",tb1.T42 as tb1_T42"
        strSQL += ",tb1.T43 as tb1_T43"
        strSQL += ",tb1.T51 as tb1_T51"
        strSQL += ",tb1.T52 as tb1_T52"
        strSQL += ",tb1.T53 as tb1_T53"
        strSQL += ",tb1.T54 as tb1_T54"
        strSQL += ",tb1.T55 as tb1_T55"
        strSQL += ",tb1.T56 as tb1_T56"
        strSQL += ",tb1.T61 as tb1_T61"
        strSQL += ",tb1.T62 as tb1_T62"
        strSQL += ",tb1.T63 as tb1_T63"
        strSQL += ",tb1.T64 as tb1_T64"
        strSQL += ",tb1.T65 as tb1_T65"
        strSQL += ",tb1.T66 as tb1_T66"
        strSQL += ",tb1.T71 as tb1_T71"
        strSQL += ",tb1.T72 as tb1_T72"
        strSQL += ",tb1.T73 as tb1_T73"
        strSQL += ",tb1.T74 as tb1_T74"
        strSQL += ",tb1.T75 as tb1_T75"
        strSQL += ",tb1.T76 as tb1_T76"
        strSQL += ",tb1.T81 as tb1_T81"
        strSQL += ",tb1.T82 as tb1_T82"
        strSQL += ",tb1.T83 as tb1_T83"
        strSQL += ",tb1.T84 as tb1_T84"
        strSQL += ",tb1.T85 as tb1_T85"
        strSQL += ",tb1.T86 as tb1_T86"
        strSQL += ",tb1.T91 as tb1_T91"
        strSQL += ",tb1.T92 as tb1_T92"
        strSQL += ",tb1.T93 as tb1_T93"
        strSQL += ",tb1.T94 as tb1_T94"
        strSQL += ",tb1.T95 as tb1_T95"
        strSQL += ",tb1.T96 as tb1_T96"
        strSQL += ",tb1.T101 as tb1_T101"
        strSQL += ",tb1.T102 as tb1_T102"
        strSQL += ",tb1.T103 as tb1_T103"
        strSQL += ",tb1.T104 as tb1_T104"
        strSQL += ",tb1.T105 as tb1_T105"
        strSQL += ",tb1.T106 as tb1_T106"
        strSQL += ",tb1.T111 as tb1_T111"
        strSQL += ",tb1.T112 as tb1_T112"
        strSQL += ",tb1.T113 as tb1_T113"
        strSQL += ",tb1.T114 as tb1_T114"
        strSQL += ",tb1.T115 as tb1_T115"
        strSQL += ",tb1.T116 as tb1_T116"
        strSQL += ",tb1.T121 as tb1_T121"
        strSQL += ",tb1.T122 as tb1_T122"
        strSQL += ",tb1.T123 as tb1_T123"
        strSQL += ",tb1.T124 as tb1_T124"
        strSQL += ",tb1.T125 as tb1_T125"
        strSQL += ",tb1.T126 as tb1_T126"
        strSQL += ",tb1.T131 as tb1_T131"
        strSQL += ",tb1.T132 as tb1_T132"
        strSQL += ",tb1.T133 as tb1_T133"
        strSQL += ",tb1.T134 as tb1_T134"
        strSQL += ",tb1.T135 as tb1_T135"
        strSQL += ",tb1.T136 as tb1_T136"
        strSQL += ",tb1.T141 as tb1_T141"
        strSQL += ",tb1.T142 as tb1_T142"
        strSQL += ",tb1.T143 as tb1_T143"
        strSQL += ",tb1.T144 as tb1_T144"
        strSQL += ",tb1.T145 as tb1_T145"
        strSQL += ",tb1.T146 as tb1_T146"
        strSQL += ",tb1.T151 as tb1_T151"
        strSQL += ",tb1.T152 as tb1_T152"
        strSQL += ",tb1.T153 as tb1_T153"
        strSQL += ",tb1.T154 as tb1_T154"
        strSQL += ",tb1.T155 as tb1_T155"
        strSQL += ",tb1.T156 as tb1_T156"
        strSQL += ",tb1.T161 as tb1_T161"
        strSQL += ",tb1.T162 as tb1_T162"
        strSQL += ",tb1.T163 as tb1_T163"
        strSQL += ",tb1.T164 as tb1_T164"
        strSQL += ",tb1.T165 as tb1_T165"
        strSQL += ",tb1.T166 as tb1_T166"
        strSQL += ",tb1.T171 as tb1_T171"
        strSQL += ",tb1.T172 as tb1_T172"
        strSQL += ",tb1.T173 as tb1_T173"
        strSQL += ",tb1.T174 as tb1_T174"
        strSQL += ",tb1.T175 as tb1_T175"
        strSQL += ",tb1.T176 as tb1_T176"
        strSQL += ",tb1.T181 as tb1_T181"
        strSQL += ",tb1.T182 as tb1_T182"
        strSQL += ",tb1.T183 as tb1_T183"
        strSQL += ",tb1.T184 as tb1_T184"
        strSQL += ",tb1.T185 as tb1_T185"
        strSQL += ",tb1.T186 as tb1_T186"
        strSQL += ",tb1.T191 as tb1_T191"
        strSQL += ",tb1.T192 as tb1_T192"
        strSQL += ",tb1.T193 as tb1_T193"
        strSQL += ",tb1.T194 as tb1_T194"
        strSQL += ",tb1.T195 as tb1_T195"
        strSQL += ",tb1.T196 as tb1_T196"
        strSQL += ",tb1.T201 as tb1_T201"
        strSQL += ",tb1.T202 as tb1_T202"
        strSQL += ",tb1.T203 as tb1_T203"
        strSQL += ",tb1.T204 as tb1_T204"
        strSQL += ",tb1.T205 as tb1_T205"
        strSQL += ",tb1.T206 as tb1_T206"
        strSQL += ",tb1.T211 as tb1_T211"
        strSQL += ",tb1.T212 as tb1_T212"
        strSQL += ",tb1.T213 as tb1_T213"
        strSQL += ",tb1.T214 as tb1_T214"
        strSQL += ",tb1.T215 as tb1_T215"
        strSQL += ",tb1.T216 as tb1_T216"
        strSQL += ",tb1.T221 as tb1_T221"
        strSQL += ",tb1.T222 as tb1_T222"
        strSQL += ",tb1.T223 as tb1_T223"
        strSQL += ",tb1.T224 as tb1_T224"
        strSQL += ",tb1.T225 as tb1_T225"
        strSQL += ",tb1.T226 as tb1_T226"
        strSQL += ",tb1.T231 as tb1_T231"
        strSQL += ",tb1.T232 as tb1_T232"
        strSQL += ",tb1.T233 as tb1_T233"
        strSQL += ",tb1.T234 as tb1_T234"
        strSQL += ",tb1.T235 as tb1_T235"
        strSQL += ",tb1.T236 as tb1_T236"
        strSQL += ",tb1.T241 as tb1_T241"
        strSQL += ",tb1.T242 as tb1_T242"
        strSQL += ",tb1.T243 as tb1_T243"
        strSQL += ",tb1.T244 as tb1_T244"
        strSQL += ",tb1.T245 as tb1_T245"
        strSQL += ",tb1.T246 as tb1_T246"
        strSQL += ",tb1.T251 as tb1_T251"
        strSQL += ",tb1.T252 as tb1_T252"
        strSQL += ",tb1.T253 as tb1_T253"
        strSQL += ",tb1.T254 as tb1_T254"
        strSQL += ",tb1.T255 as tb1_T255"
        strSQL += ",tb1.T256 as tb1_T256"
        strSQL += ",tb1.T261 as tb1_T261"
        strSQL += ",tb1.T262 as tb1_T262"
        strSQL += ",tb1.T263 as tb1_T263"
        strSQL += ",tb1.T264 as tb1_T264"
        strSQL += ",tb1.T265 as tb1_T265"
        strSQL += ",tb1.T266 as tb1_T266"
        strSQL += ",tb1.T271 as tb1_T271"
        strSQL += ",tb1.T272 as tb1_T272"
        strSQL += ",tb1.T273 as tb1_T273"
        strSQL += ",tb1.T274 as tb1_T274"
        strSQL += ",tb1.T275 as tb1_T275"
        strSQL += ",tb1.T276 as tb1_T276"
        strSQL += ",tb1.T281 as tb1_T281"
        strSQL += ",tb1.T282 as tb1_T282"
        strSQL += ",tb1.T283 as tb1_T283"
        strSQL += ",tb1.T284 as tb1_T284"
        strSQL += ",tb1.T285 as tb1_T285"
        strSQL += ",tb1.T286 as tb1_T286"
        ' Key columns of the row: prefecture, insurer, fiscal year and month.
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.T14 as tb1_T14"
        strSQL += ",tb1.T15 as tb1_T15"
        strSQL += ",tb1.T16 as tb1_T16"
        strSQL += ",tb1.T24 as tb1_T24"
        strSQL += ",tb1.T25 as tb1_T25"
        strSQL += ",tb1.T26 as tb1_T26"
        strSQL += ",tb1.T34 as tb1_T34"
        strSQL += ",tb1.T35 as tb1_T35"
        strSQL += ",tb1.T36 as tb1_T36"
        strSQL += ",tb1.T44 as tb1_T44"
        strSQL += ",tb1.T45 as tb1_T45"
        strSQL += ",tb1.T46 as tb1_T46"
        strSQL += ",tb1.T291 as tb1_T291"
        strSQL += ",tb1.T292 as tb1_T292"
        strSQL += ",tb1.T293 as tb1_T293"
        strSQL += ",tb1.T294 as tb1_T294"
        strSQL += ",tb1.T295 as tb1_T295"
        strSQL += ",tb1.T296 as tb1_T296"
        strSQL += ",tb1.T301 as tb1_T301"
        strSQL += ",tb1.T302 as tb1_T302"
        strSQL += ",tb1.T303 as tb1_T303"
        strSQL += ",tb1.T304 as tb1_T304"
        strSQL += ",tb1.T305 as tb1_T305"
        strSQL += ",tb1.T306 as tb1_T306"
        strSQL += ",tb1.T311 as tb1_T311"
        strSQL += ",tb1.T312 as tb1_T312"
        strSQL += ",tb1.T313 as tb1_T313"
        strSQL += ",tb1.T314 as tb1_T314"
        strSQL += ",tb1.T315 as tb1_T315"
        strSQL += ",tb1.T316 as tb1_T316"
        strSQL += ",tb1.T331 as tb1_T331"
        strSQL += ",tb1.T332 as tb1_T332"
        strSQL += ",tb1.T333 as tb1_T333"
        strSQL += ",tb1.T334 as tb1_T334"
        strSQL += ",tb1.T335 as tb1_T335"
        strSQL += ",tb1.T336 as tb1_T336"
        strSQL += ",tb1.T341 as tb1_T341"
        strSQL += ",tb1.T342 as tb1_T342"
        strSQL += ",tb1.T343 as tb1_T343"
        strSQL += ",tb1.T344 as tb1_T344"
        strSQL += ",tb1.T345 as tb1_T345"
        strSQL += ",tb1.T346 as tb1_T346"

        ' Era label of the fiscal year with all spaces removed, emitted as a constant string
        ' column, so every row carries the same value.
        strSQL += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        ' Labels for one to five years after the fiscal year; DateAdd with "yyyy" shifts whole
        ' years.
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"

        ' Labels for one to five years before the fiscal year.
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"
        ' Names come from the left-joined masters and are null when no master row matches.
        strSQL += ", hm1.TNM as hm1_TNM"
        strSQL += ", hm1.HNM as hm1_HNM"
        strSQL += ", tm1.TNM as tm1_TNM"
        ' Prints the old insurer code when it is positive, otherwise the current one, as three
        ' digits; FM drops the leading space to_char reserves for the sign, so hcd 12 with oldhcd
        ' 0 gives '012', and oldhcd 5 gives '005'.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' Era name and start date for the fiscal year (gm1), target month (gm2) and previous month
        ' (gm3).
        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"
        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"
        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"

        ' Previous month; for example, a target month in January yields December of the year
        ' before.
        Dim dt As DateTime = DateAdd("m", -1, gﾈﾝｹﾞﾂ)

        ' Inserted via the default DateTime to String conversion, so the literal follows the
        ' server culture format.
        strSQL += ",'" & dt & "' as stuki"
        strSQL += ", tb1.DIV as tb1_DIV"

        ' Nine lookups, NO 1 to 9, for the same prefecture, insurer and fiscal year; the CD value
        ' is spliced in unquoted as a bare SQL expression, and "" is passed as the default.
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        strSQL += "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"

        ' Business names are quoted, and any single quote inside a name is doubled so it stays
        ' inside the SQL string literal.
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        strSQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        strSQL += " from 徴収金 as tb1"
        ' Left joins keep every matching 徴収金 row even when the insurer or prefecture master has no
        ' entry.
        strSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Picks the era whose SDATE..EDATE range covers the date; dates are compared as yyyyMMdd
        ' strings, whose text order matches calendar order. If two era rows covered the same date,
        ' each 徴収金 row would appear once per match.
        strSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & dt.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt.ToString("yyyyMMdd") & "'"

        ' Filters to the selected month, prefecture, insurer and division; the month is inlined
        ' via the default date-to-string conversion, so TUKI must accept that text form.
        strSQL += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.DIV =  " & gdiv

        ' The trailing semicolon is part of the returned text passed to ExecuteSql3.
        strSQL += " ORDER BY tb1.hcd "
        strSQL += ";"

        Return strSQL

    End Function

    ''' <summary>
    ''' Writes an inline script that pops up both texts separated by a line break;
    ''' JavaScriptStringEncode escapes quotes and control characters so a message cannot end the
    ''' JavaScript string early.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim strMSG As String

        strMSG = "<script language=javascript>"
        strMSG += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strMSG += "</script>"
        Response.Write(strMSG)
    End Sub

End Class
