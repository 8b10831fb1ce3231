' Builds a PDF of 保険給付 rows when the page loads and sends it back as the whole response. Page_Load
' copies the session's Param_Struct into private fields. Sql_Select_Set then builds one SELECT
' from those fields, so the fields must be filled first. The result table feeds the 保険給付印.rdlc
' local report, which is rendered to PDF and written to the client. Any failure other than the
' request being ended is shown as a browser alert through JMsgBox.
Imports Microsoft.Reporting.WebForms

Partial Public Class 保険給付印
    Inherits System.Web.UI.Page

    '共通 --------------------------------------------------------------------------------
    Private guserid As String

    ''' <summary>
    ''' Filters tb1.TCD and the 地単事業設定 lookups, and forms the two-digit part of gchkkey.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Selects tb1.TUKI, picks the gm2 era row, and is the base that sd3 is counted back from.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Only its year is used for gchkkey. The full value feeds the Wareki columns, the gm1 era join
    ''' and the NENDO condition of every 地単事業設定 lookup.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Matched against tb1.DIV, so one call prints one division only.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String

    '条件指示選択
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private g保険者選択 As Integer
    '内訳CD
    Private g内訳CD As Integer
    Private g被保CD As Integer

    Private gS_TUKI As Date
    Private gE_TUKI As Date

    Private gchkkey As String
    Private gupdchk(8) As String

    ''' <summary>
    ''' Supplies GetWarekiR, Refer and Refer2 to Sql_Select_Set, so the report columns depend on
    ''' their results.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy on each load, since ASP.NET builds a new page instance per
    ''' request.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    '共通 --------------------------------------------------------------------------------


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '共通 --------------------------------------------------------------------------------
        If Session("Param") Is Nothing Then
            ' 保存データがない場合ログインへ
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' 保存データがある場合取得
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Every field is copied again on each request, so nothing carries over from an earlier
        ' call of this page.
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        '条件指示選択
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        g保険者選択 = pm.g保険者選択
        '内訳CD
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD

        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        ' Each part is padded by its format, for example 2020 + 202005 + "07" + "045" + "01" gives
        ' "20202020050704501". A "d2" or "d3" value with more digits is not cut, so the key length
        ' can vary.
        Me.gchkkey = Me.gﾈﾝﾄﾞ.ToString("yyyy") & Me.gﾈﾝｹﾞﾂ.ToString("yyyyMM") & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & Me.gdiv.ToString("d2")

        '共通 --------------------------------------------------------------------------------


        Dim FOLDER As String = ""
        ' Mapping the application root keeps the report path independent of the folder this page
        ' is served from.
        FOLDER = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim dbif As New OdbcDatabase
        Dim dts As New Data.DataSet("DataSet1")
        Dim rd As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim Sql As String

        ' The SQL is built before the try block, so a failure inside Sql_Select_Set is not caught
        ' by the handler below.
        Sql = Sql_Select_Set()

        Try

            dbif.Connect("kokuho")
            ' Only the first table of the returned DataSet is bound to the report.
            dts = dbif.ExecuteSql3(Sql, -1)

            ' 呼び出し元のレポートを指定
            Me.ReportViewer1.Reset()
            ' The Reset just before this drops any earlier report definition and data sources, so
            ' the Add below does not pile up sources.
            ReportViewer1.LocalReport.ReportPath = FOLDER & "保険給付印.rdlc"

            'データを連携してレポートに設定
            rd.Name = "DataSet1"
            ' The name "DataSet1" must match the dataset name defined inside the rdlc, or the
            ' local report cannot find its data.
            rd.Value = dts.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rd)

            ' PDFとして出力
            Dim PdfBytes As Byte()
            ' Rendering happens on the server and returns the whole PDF as a byte array, so
            ' nothing of the viewer control is sent.
            PdfBytes = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(PdfBytes)

            '終了
            dbif.Disconnect()
            dts.Dispose()
            rd = Nothing

            ' Ending the response stops the page from appending its own HTML after the PDF bytes.
            ' It does this by raising ThreadAbortException, which the empty catch below swallows
            ' so it is not reported as an error.
            Response.End()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Writes an alert script into the response. If the content type was already set to
            ' PDF, the client receives that script under the PDF type.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on both success and error paths, so the connection is released even when the
            ' query or rendering fails.
            dbif.Disconnect()
        End Try


    End Sub
    ''' <summary>
    ''' Returns one SELECT string that mixes table columns with literal values computed here. Those
    ''' literals are identical on every row of the result.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Sql_Select_Set = ""

        'sql
        Dim SQL As String
        SQL = ""

        ' Each tb1 column is aliased with a "tb1_" prefix, and the rdlc fields are expected to use
        ' these aliases.
        SQL = "select "
        SQL += " tb1.T11 as tb1_T11"
        SQL += ",tb1.T12 as tb1_T12"
        SQL += ",tb1.T13 as tb1_T13"
        SQL += ",tb1.T21 as tb1_T21"
        SQL += ",tb1.T22 as tb1_T22"
        SQL += ",tb1.T23 as tb1_T23"
        SQL += ",tb1.T31 as tb1_T31"
        SQL += ",tb1.T32 as tb1_T32"
        SQL += ",tb1.T33 as tb1_T33"
        SQL += ",tb1.T41 as tb1_T41"
        SQL += ",tb1.T42 as tb1_T42"
        SQL += ",tb1.T43 as tb1_T43"
        SQL += ",tb1.T51 as tb1_T51"
        SQL += ",tb1.T52 as tb1_T52"
        SQL += ",tb1.T53 as tb1_T53"
        SQL += ",tb1.T54 as tb1_T54"
        SQL += ",tb1.T55 as tb1_T55"
        SQL += ",tb1.T56 as tb1_T56"
        SQL += ",tb1.T61 as tb1_T61"
        SQL += ",tb1.T62 as tb1_T62"
        SQL += ",tb1.T63 as tb1_T63"
        SQL += ",tb1.T64 as tb1_T64"
        SQL += ",tb1.T65 as tb1_T65"
        SQL += ",tb1.T66 as tb1_T66"
        SQL += ",tb1.T71 as tb1_T71"
        SQL += ",tb1.T72 as tb1_T72"
        SQL += ",tb1.T73 as tb1_T73"
        SQL += ",tb1.T74 as tb1_T74"
        SQL += ",tb1.T75 as tb1_T75"
        SQL += ",tb1.T76 as tb1_T76"
        SQL += ",tb1.T81 as tb1_T81"
        SQL += ",tb1.T82 as tb1_T82"
        SQL += ",tb1.T83 as tb1_T83"
        SQL += ",tb1.T84 as tb1_T84"
        SQL += ",tb1.T85 as tb1_T85"
        SQL += ",tb1.T86 as tb1_T86"
        SQL += ",tb1.T91 as tb1_T91"
        SQL += ",tb1.T92 as tb1_T92"
        SQL += ",tb1.T93 as tb1_T93"
        SQL += ",tb1.T94 as tb1_T94"
        SQL += ",tb1.T95 as tb1_T95"
        SQL += ",tb1.T96 as tb1_T96"
        SQL += ",tb1.T101 as tb1_T101"
        SQL += ",tb1.T102 as tb1_T102"
        SQL += ",tb1.T103 as tb1_T103"
        SQL += ",tb1.T104 as tb1_T104"
        SQL += ",tb1.T105 as tb1_T105"
        SQL += ",tb1.T106 as tb1_T106"
        SQL += ",tb1.T111 as tb1_T111"
        SQL += ",tb1.T112 as tb1_T112"
        SQL += ",tb1.T113 as tb1_T113"
        SQL += ",tb1.T114 as tb1_T114"
        SQL += ",tb1.T115 as tb1_T115"
        SQL += ",tb1.T116 as tb1_T116"
        SQL += ",tb1.T121 as tb1_T121"
        SQL += ",tb1.T122 as tb1_T122"
        SQL += ",tb1.T123 as tb1_T123"
        SQL += ",tb1.T124 as tb1_T124"
        SQL += ",tb1.T125 as tb1_T125"
        SQL += ",tb1.T126 as tb1_T126"
        SQL += ",tb1.T131 as tb1_T131"
        SQL += ",tb1.T132 as tb1_T132"
        SQL += ",tb1.T133 as tb1_T133"
        SQL += ",tb1.T134 as tb1_T134"
        SQL += ",tb1.T135 as tb1_T135"
        SQL += ",tb1.T136 as tb1_T136"
        SQL += ",tb1.T141 as tb1_T141"
        SQL += ",tb1.T142 as tb1_T142"
        SQL += ",tb1.T143 as tb1_T143"
        SQL += ",tb1.T144 as tb1_T144"
        SQL += ",tb1.T145 as tb1_T145"
        SQL += ",tb1.T146 as tb1_T146"
        SQL += ",tb1.T151 as tb1_T151"
        SQL += ",tb1.T152 as tb1_T152"
        SQL += ",tb1.T153 as tb1_T153"
        SQL += ",tb1.T154 as tb1_T154"
        SQL += ",tb1.T155 as tb1_T155"
        SQL += ",tb1.T156 as tb1_T156"
        SQL += ",tb1.T161 as tb1_T161"
        SQL += ",tb1.T162 as tb1_T162"
        SQL += ",tb1.T163 as tb1_T163"
        SQL += ",tb1.T164 as tb1_T164"
        SQL += ",tb1.T165 as tb1_T165"
        SQL += ",tb1.T166 as tb1_T166"
        SQL += ",tb1.T171 as tb1_T171"
        SQL += ",tb1.T172 as tb1_T172"
        SQL += ",tb1.T173 as tb1_T173"
        SQL += ",tb1.T174 as tb1_T174"
        SQL += ",tb1.T175 as tb1_T175"
        SQL += ",tb1.T176 as tb1_T176"
        SQL += ",tb1.T181 as tb1_T181"
        SQL += ",tb1.T182 as tb1_T182"
        SQL += ",tb1.T183 as tb1_T183"
        SQL += ",tb1.T184 as tb1_T184"
        SQL += ",tb1.T185 as tb1_T185"
        SQL += ",tb1.T186 as tb1_T186"
        SQL += ",tb1.T191 as tb1_T191"
        SQL += ",tb1.T192 as tb1_T192"
        SQL += ",tb1.T193 as tb1_T193"
        SQL += ",tb1.T194 as tb1_T194"
        SQL += ",tb1.T195 as tb1_T195"
        SQL += ",tb1.T196 as tb1_T196"
        SQL += ",tb1.T201 as tb1_T201"
        SQL += ",tb1.T202 as tb1_T202"
        SQL += ",tb1.T203 as tb1_T203"
        SQL += ",tb1.T204 as tb1_T204"
        SQL += ",tb1.T205 as tb1_T205"
        SQL += ",tb1.T206 as tb1_T206"
        SQL += ",tb1.T211 as tb1_T211"
        SQL += ",tb1.T212 as tb1_T212"
        SQL += ",tb1.T213 as tb1_T213"
        SQL += ",tb1.T214 as tb1_T214"
        SQL += ",tb1.T215 as tb1_T215"
        SQL += ",tb1.T216 as tb1_T216"
        SQL += ",tb1.T221 as tb1_T221"
        SQL += ",tb1.T222 as tb1_T222"
        SQL += ",tb1.T223 as tb1_T223"
        SQL += ",tb1.T224 as tb1_T224"
        SQL += ",tb1.T225 as tb1_T225"
        SQL += ",tb1.T226 as tb1_T226"
        SQL += ",tb1.T231 as tb1_T231"
        SQL += ",tb1.T232 as tb1_T232"
        SQL += ",tb1.T233 as tb1_T233"
        SQL += ",tb1.T234 as tb1_T234"
        SQL += ",tb1.T235 as tb1_T235"
        SQL += ",tb1.T236 as tb1_T236"
        SQL += ",tb1.T241 as tb1_T241"
        SQL += ",tb1.T242 as tb1_T242"
        SQL += ",tb1.T243 as tb1_T243"
        SQL += ",tb1.T244 as tb1_T244"
        SQL += ",tb1.T245 as tb1_T245"
        SQL += ",tb1.T246 as tb1_T246"
        SQL += ",tb1.T251 as tb1_T251"
        SQL += ",tb1.T252 as tb1_T252"
        SQL += ",tb1.T253 as tb1_T253"
        SQL += ",tb1.T254 as tb1_T254"
        SQL += ",tb1.T255 as tb1_T255"
        SQL += ",tb1.T256 as tb1_T256"
        SQL += ",tb1.T261 as tb1_T261"
        SQL += ",tb1.T262 as tb1_T262"
        SQL += ",tb1.T263 as tb1_T263"
        SQL += ",tb1.T264 as tb1_T264"
        SQL += ",tb1.T265 as tb1_T265"
        SQL += ",tb1.T266 as tb1_T266"
        SQL += ",tb1.T271 as tb1_T271"
        SQL += ",tb1.T272 as tb1_T272"
        SQL += ",tb1.T273 as tb1_T273"
        SQL += ",tb1.T274 as tb1_T274"
        SQL += ",tb1.T275 as tb1_T275"
        SQL += ",tb1.T276 as tb1_T276"
        SQL += ",tb1.T281 as tb1_T281"
        SQL += ",tb1.T282 as tb1_T282"
        SQL += ",tb1.T283 as tb1_T283"
        SQL += ",tb1.T284 as tb1_T284"
        SQL += ",tb1.T285 as tb1_T285"
        SQL += ",tb1.T286 as tb1_T286"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"

        '和暦追加
        SQL += ",'" & cm.GetWarekiR(CType(gﾈﾝﾄﾞ, String), False).Replace(" ", "") & "' as Wareki"
        ' The offsets +1 to +5 and -1 to -5 give ten more Wareki columns around gﾈﾝﾄﾞ. Each
        ' GetWarekiR result has its spaces removed and is embedded as a quoted literal.
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", +1, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki1"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", +2, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki2"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", +3, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki3"

        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", +4, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki4"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", +5, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki5"

        ' DateAdd keeps the month and day, except that 29 February moves to 28 February in a
        ' non-leap target year.
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki01"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki02"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki03"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki04"
        SQL += ",'" & cm.GetWarekiR(CType(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), String), False).Replace(" ", "") & "' as Wareki05"

        SQL += ", hm1.TNM as hm1_TNM"
        SQL += ", hm1.HNM as hm1_HNM"
        ' The hm1_hcd column that follows prints oldhcd when it is above zero, otherwise hcd, as
        ' three digits. For example, oldhcd 7 gives "007", and oldhcd 0 with hcd 45 gives "045".
        SQL += ", tm1.TNM as tm1_TNM"

        'ADD 2019/11/18 -------------------------------------------------↓
        SQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        'ADD 2019/11/18 -------------------------------------------------↑

        '元号追加
        SQL += ", gm1.GENGO as gm1_GENGO"
        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE to EDATE range holds gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' sd3. If no range matches, their columns are null.
        SQL += ", gm1.SDATE as gm1_SDATE"
        SQL += ", gm2.GENGO as gm2_GENGO"
        SQL += ", gm2.SDATE as gm2_SDATE"
        SQL += ", gm3.GENGO as gm3_GENGO"
        SQL += ", gm3.SDATE as gm3_SDATE"

        ' DateAdd clamps the day to the target month, for example 31 May 2020 gives 29 February
        ' 2020.
        Dim sd3 As Date = DateAdd("m", -3, gﾈﾝｹﾞﾂ)
        ' sd3 goes in as text through the default Date to String conversion, not as a yyyyMMdd
        ' string like the GENGO joins.
        SQL += ",'" & CType(sd3, String) & "' as stuki"

        SQL += ", tb1.DIV as tb1_DIV"

        ' Refer2's result is placed without quotes, so it must already be a valid SQL value. NO=1
        ' to 9 each give one flag column for the same TCD, HCD and NENDO.
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        SQL += "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"
        ' Refer's result is wrapped in quotes, and each apostrophe is doubled first so the name
        ' stays a single SQL string literal.
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        SQL += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        ' Left joins keep every 保険給付 row even when a master row is missing. The GENGO joins do not
        ' refer to tb1, so more than one matching era row would repeat each row.
        SQL += " from 保険給付 as tb1"
        SQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The yyyyMMdd text sorts in the same order as the dates, so the string comparison works
        ' as a date range test as long as SDATE and EDATE use the same form.
        SQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm3 on gm3.SDATE <= '" & sd3.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sd3.ToString("yyyyMMdd") & "'"

        ' gﾈﾝｹﾞﾂ is concatenated through the default Date to String conversion, so this match
        ' depends on how TUKI is stored.
        SQL += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"

        SQL += "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        SQL += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        SQL += "   and   tb1.DIV =  " & gdiv
        ' HCD is already fixed by the filter above, so this ordering leaves rows with equal HCD in
        ' whatever order the database returns them.
        SQL += " ORDER BY tb1.hcd "
        SQL += ";"

        Sql_Select_Set = SQL

    End Function
    '-----------------------------------------------------------------------------------
    'MsgBox表示（Script）
    '-----------------------------------------------------------------------------------
    '  pMsg1      : 見出し
    '  pMsg2      : メッセージ
    '-----------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' The alert is built as a script block, so it shows only when the response is rendered as
        ' an HTML page.
        Dim WRK_SkriptString As String = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks in both texts so they cannot end
        ' the alert literal early. The "\n" between them reaches the script as an escape, putting
        ' the heading and message on separate lines.
        WRK_SkriptString += "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        WRK_SkriptString += "</script>"
        ' Written straight into the response stream, ahead of any page markup that is rendered
        ' later.
        Response.Write(WRK_SkriptString)

    End Sub

End Class
