' Builds a PDF report from the 秋田療養費 table for the month, prefecture code, insurer code and
' division held in the session. Page_Load copies the session's Param_Struct into page fields, and
' Sql_Select_Set reads those fields, so the copy must come first. The returned SQL runs over ODBC,
' and its first table is bound as "DataSet1" to the local 療養費印1.rdlc report. The report is
' rendered to PDF bytes and written straight to the response. Errors other than the request-ending
' abort reach the browser as a JavaScript alert through JMsgBox.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Microsoft.Reporting.WebForms

Public Class 療養費印1
    Inherits System.Web.UI.Page

    '共通クラス"
    Dim guserid As String
    ''' <summary>
    ''' These session values are filled in Page_Load. Sql_Select_Set reads the year, month,
    ''' prefecture, insurer and division fields to build its WHERE clause, era joins and era-label
    ''' columns.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date

    '共通保険者　対象テーブル検索キー
    Dim gchkkey As String
    '更新チェック用内部変数
    Dim gupdchk(8) As String

    ''' <summary>
    ''' cm supplies GetWarekiR for the era-label columns in the SQL. pm is replaced by the session
    ''' object in Page_Load before any field is read from it.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' Runs the whole request in order: session check, field copy, SQL build, query, report bind,
    ''' PDF render and response end. Nothing is rendered as HTML when this succeeds.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim mpath As String
        Dim dbif As OdbcDatabase
        Dim ds As DataSet
        Dim rds As ReportDataSource
        Dim sql As String

        'セッション取得
        If (Session("Param") Is Nothing) Then
            'ログイン画面へ
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' This runs only when a session exists. Response.Redirect with a single argument ends
            ' the request, so on timeout none of the code below executes.
            pm = Session("Param")
        End If

        '共通項目
        guserid = pm.guserid '
        ' Everything after this point relies on these copies, because Sql_Select_Set reads the
        ' fields and not pm.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ '
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ '
        gdiv = pm.gdiv '
        gmenu = pm.gmenu '
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        '------------------------------
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        '------------------------------
        g保険者選択 = pm.g保険者選択

        '検索値
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI


        '対象テーブル検索キー
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical path of the application root, with a trailing separator. The .rdlc file is
        ' expected directly under it.
        mpath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        dbif = New OdbcDatabase
        ' This empty DataSet is replaced by the result of ExecuteSql3 once the query runs.
        ds = New DataSet("DataSet1")
        rds = New ReportDataSource

        'データ取得SQL
        sql = Sql_Select_Set()

        Try
            ' Everything from the connection through the response write sits inside the Try, so
            ' the Finally below always disconnects, even after Response.End.
            dbif.Connect("kokuho")
            ' Only Tables(0) of the returned set is used by the report.
            ds = dbif.ExecuteSql3(sql, -1)           'SQL実行

            ' Reset clears any earlier report definition and data sources, so the Add below does
            ' not stack a second "DataSet1".
            Me.ReportViewer1.Reset()
            Me.ReportViewer1.LocalReport.ReportPath = mpath & "療養費印1.rdlc"
            ' The data source name must match the dataset name declared inside the .rdlc, or the
            ' report finds no data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            Me.ReportViewer1.LocalReport.DataSources.Add(rds)

            'PDF出力
            Dim byteViewer As Byte()
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Rendered with no device info. The out parameters are required by the Render
            ' signature, and their results are not used.
            byteViewer = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(byteViewer)
            ' Response.End raises ThreadAbortException. The empty catch below absorbs it, so a
            ' normal finish is not shown as an error.
            Response.End()


            ds.Dispose()
            rds = Nothing


        Catch ex2 As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, such as a connection, SQL or rendering error, is written as an
            ' alert titled with the method name.
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on success, on the abort from Response.End and on errors alike.
            dbif.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' データセットット処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String

        ' The result is built by appending to the function name itself, and the complete string
        ' becomes the return value.
        Sql_Select_Set = ""
        Sql_Select_Set = "select "
        ' The key columns come first. Every tb1 column is aliased with a "tb1_" prefix so the
        ' report fields can refer to it by that name.
        Sql_Select_Set &= " tb1.NENDO as tb1_NENDO"
        Sql_Select_Set &= ",tb1.TUKI as tb1_TUKI"
        Sql_Select_Set &= ",tb1.TCD as tb1_TCD"
        Sql_Select_Set &= ",tb1.HCD as tb1_HCD"
        ' This block has tens digits 1 to 7 and units digits 1 to 5, giving thirty-five RK
        ' columns. The two blocks below follow the same pattern with 2 and 1 prefixes.
        Sql_Select_Set &= ",tb1.RK11 as tb1_RK11"
        Sql_Select_Set &= ",tb1.RK12 as tb1_RK12"
        Sql_Select_Set &= ",tb1.RK13 as tb1_RK13"
        Sql_Select_Set &= ",tb1.RK14 as tb1_RK14"
        Sql_Select_Set &= ",tb1.RK15 as tb1_RK15"
        Sql_Select_Set &= ",tb1.RK21 as tb1_RK21"
        Sql_Select_Set &= ",tb1.RK22 as tb1_RK22"
        Sql_Select_Set &= ",tb1.RK23 as tb1_RK23"
        Sql_Select_Set &= ",tb1.RK24 as tb1_RK24"
        Sql_Select_Set &= ",tb1.RK25 as tb1_RK25"
        Sql_Select_Set &= ",tb1.RK31 as tb1_RK31"
        Sql_Select_Set &= ",tb1.RK32 as tb1_RK32"
        Sql_Select_Set &= ",tb1.RK33 as tb1_RK33"
        Sql_Select_Set &= ",tb1.RK34 as tb1_RK34"
        Sql_Select_Set &= ",tb1.RK35 as tb1_RK35"
        Sql_Select_Set &= ",tb1.RK41 as tb1_RK41"
        Sql_Select_Set &= ",tb1.RK42 as tb1_RK42"
        Sql_Select_Set &= ",tb1.RK43 as tb1_RK43"
        Sql_Select_Set &= ",tb1.RK44 as tb1_RK44"
        Sql_Select_Set &= ",tb1.RK45 as tb1_RK45"
        Sql_Select_Set &= ",tb1.RK51 as tb1_RK51"
        Sql_Select_Set &= ",tb1.RK52 as tb1_RK52"
        Sql_Select_Set &= ",tb1.RK53 as tb1_RK53"
        Sql_Select_Set &= ",tb1.RK54 as tb1_RK54"
        Sql_Select_Set &= ",tb1.RK55 as tb1_RK55"
        Sql_Select_Set &= ",tb1.RK61 as tb1_RK61"
        Sql_Select_Set &= ",tb1.RK62 as tb1_RK62"
        Sql_Select_Set &= ",tb1.RK63 as tb1_RK63"
        Sql_Select_Set &= ",tb1.RK64 as tb1_RK64"
        Sql_Select_Set &= ",tb1.RK65 as tb1_RK65"
        Sql_Select_Set &= ",tb1.RK71 as tb1_RK71"
        Sql_Select_Set &= ",tb1.RK72 as tb1_RK72"
        Sql_Select_Set &= ",tb1.RK73 as tb1_RK73"
        Sql_Select_Set &= ",tb1.RK74 as tb1_RK74"
        Sql_Select_Set &= ",tb1.RK75 as tb1_RK75"

        ' RK301 stands alone, ahead of the RK2xx block.
        Sql_Select_Set &= ",tb1.RK301 as tb1_RK301"
        Sql_Select_Set &= ",tb1.RK211 as tb1_RK211"
        Sql_Select_Set &= ",tb1.RK212 as tb1_RK212"
        Sql_Select_Set &= ",tb1.RK213 as tb1_RK213"
        Sql_Select_Set &= ",tb1.RK214 as tb1_RK214"
        Sql_Select_Set &= ",tb1.RK215 as tb1_RK215"
        Sql_Select_Set &= ",tb1.RK221 as tb1_RK221"
        Sql_Select_Set &= ",tb1.RK222 as tb1_RK222"
        Sql_Select_Set &= ",tb1.RK223 as tb1_RK223"
        Sql_Select_Set &= ",tb1.RK224 as tb1_RK224"
        Sql_Select_Set &= ",tb1.RK225 as tb1_RK225"
        Sql_Select_Set &= ",tb1.RK231 as tb1_RK231"
        Sql_Select_Set &= ",tb1.RK232 as tb1_RK232"
        Sql_Select_Set &= ",tb1.RK233 as tb1_RK233"
        Sql_Select_Set &= ",tb1.RK234 as tb1_RK234"
        Sql_Select_Set &= ",tb1.RK235 as tb1_RK235"
        Sql_Select_Set &= ",tb1.RK241 as tb1_RK241"
        Sql_Select_Set &= ",tb1.RK242 as tb1_RK242"
        Sql_Select_Set &= ",tb1.RK243 as tb1_RK243"
        Sql_Select_Set &= ",tb1.RK244 as tb1_RK244"
        Sql_Select_Set &= ",tb1.RK245 as tb1_RK245"
        Sql_Select_Set &= ",tb1.RK251 as tb1_RK251"
        Sql_Select_Set &= ",tb1.RK252 as tb1_RK252"
        Sql_Select_Set &= ",tb1.RK253 as tb1_RK253"
        Sql_Select_Set &= ",tb1.RK254 as tb1_RK254"
        Sql_Select_Set &= ",tb1.RK255 as tb1_RK255"
        Sql_Select_Set &= ",tb1.RK261 as tb1_RK261"
        Sql_Select_Set &= ",tb1.RK262 as tb1_RK262"
        Sql_Select_Set &= ",tb1.RK263 as tb1_RK263"
        Sql_Select_Set &= ",tb1.RK264 as tb1_RK264"
        Sql_Select_Set &= ",tb1.RK265 as tb1_RK265"
        Sql_Select_Set &= ",tb1.RK271 as tb1_RK271"
        Sql_Select_Set &= ",tb1.RK272 as tb1_RK272"
        Sql_Select_Set &= ",tb1.RK273 as tb1_RK273"
        Sql_Select_Set &= ",tb1.RK274 as tb1_RK274"
        Sql_Select_Set &= ",tb1.RK275 as tb1_RK275"

        Sql_Select_Set &= ",tb1.RK111 as tb1_RK111"
        Sql_Select_Set &= ",tb1.RK112 as tb1_RK112"
        Sql_Select_Set &= ",tb1.RK113 as tb1_RK113"
        Sql_Select_Set &= ",tb1.RK114 as tb1_RK114"
        Sql_Select_Set &= ",tb1.RK115 as tb1_RK115"
        Sql_Select_Set &= ",tb1.RK121 as tb1_RK121"
        Sql_Select_Set &= ",tb1.RK122 as tb1_RK122"
        Sql_Select_Set &= ",tb1.RK123 as tb1_RK123"
        Sql_Select_Set &= ",tb1.RK124 as tb1_RK124"
        Sql_Select_Set &= ",tb1.RK125 as tb1_RK125"
        Sql_Select_Set &= ",tb1.RK131 as tb1_RK131"
        Sql_Select_Set &= ",tb1.RK132 as tb1_RK132"
        Sql_Select_Set &= ",tb1.RK133 as tb1_RK133"
        Sql_Select_Set &= ",tb1.RK134 as tb1_RK134"
        Sql_Select_Set &= ",tb1.RK135 as tb1_RK135"
        Sql_Select_Set &= ",tb1.RK141 as tb1_RK141"
        Sql_Select_Set &= ",tb1.RK142 as tb1_RK142"
        Sql_Select_Set &= ",tb1.RK143 as tb1_RK143"
        Sql_Select_Set &= ",tb1.RK144 as tb1_RK144"
        Sql_Select_Set &= ",tb1.RK145 as tb1_RK145"
        Sql_Select_Set &= ",tb1.RK151 as tb1_RK151"
        Sql_Select_Set &= ",tb1.RK152 as tb1_RK152"
        Sql_Select_Set &= ",tb1.RK153 as tb1_RK153"
        Sql_Select_Set &= ",tb1.RK154 as tb1_RK154"
        Sql_Select_Set &= ",tb1.RK155 as tb1_RK155"
        Sql_Select_Set &= ",tb1.RK161 as tb1_RK161"
        Sql_Select_Set &= ",tb1.RK162 as tb1_RK162"
        Sql_Select_Set &= ",tb1.RK163 as tb1_RK163"
        Sql_Select_Set &= ",tb1.RK164 as tb1_RK164"
        Sql_Select_Set &= ",tb1.RK165 as tb1_RK165"
        Sql_Select_Set &= ",tb1.RK171 as tb1_RK171"
        Sql_Select_Set &= ",tb1.RK172 as tb1_RK172"
        Sql_Select_Set &= ",tb1.RK173 as tb1_RK173"
        Sql_Select_Set &= ",tb1.RK174 as tb1_RK174"
        Sql_Select_Set &= ",tb1.RK175 as tb1_RK175"

        ' This scalar subquery builds an era year-and-month label for the date two months before
        ' tb1.tuki. The era year is shifted year − SDATE year + 1, and it and the month are each
        ' left-padded with spaces to width 2. For example, a shifted date in year 2021, month 4,
        ' under an era whose SDATE starts with 2019 gives 2021−2019+1 = 3, producing " 3年 4月"
        ' after the era name.
        Sql_Select_Set &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' "
        Sql_Select_Set &= "FROM GENGO "
        ' The era row is chosen by comparing yyyymmdd strings, which order correctly because both
        ' sides are fixed-width. When no GENGO row covers the date, the label is null.
        Sql_Select_Set &= "Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        ' These are era labels for the fiscal year itself and for offsets of one to five years
        ' before and after it. Each is computed in VB, stripped of spaces and embedded as a
        ' constant column. For example, Wareki3 is GetWarekiR of gﾈﾝﾄﾞ plus three years.
        Sql_Select_Set &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        Sql_Select_Set &= ", hm1.TNM as hm1_TNM"
        Sql_Select_Set &= ", hm1.HNM as hm1_HNM"
        Sql_Select_Set &= ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes precedence over hcd, and both are zero-padded to three digits,
        ' so oldhcd 7 gives "007". A zero or null oldhcd fails the > 0 test, and hcd is used
        ' instead.
        Sql_Select_Set &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the eras covering the fiscal-year date, the target month and the
        ' month two months earlier, matching the three GENGO joins below.
        Sql_Select_Set &= ", gm1.GENGO as gm1_GENGO"
        Sql_Select_Set &= ", gm1.SDATE as gm1_SDATE"
        Sql_Select_Set &= ", gm2.GENGO as gm2_GENGO"
        Sql_Select_Set &= ", gm2.SDATE as gm2_SDATE"
        Sql_Select_Set &= ", gm3.GENGO as gm3_GENGO"
        Sql_Select_Set &= ", gm3.SDATE as gm3_SDATE"
        ' stuki is two months before gﾈﾝｹﾞﾂ, so a gﾈﾝｹﾞﾂ of 1 May gives 1 March. It is embedded
        ' using VB's default Date-to-String conversion, unlike the yyyyMMdd form used in the join
        ' below.
        Dim stuki As Date = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        Sql_Select_Set &= ",'" & stuki & "' as stuki"
        Sql_Select_Set &= ", tb1.DIV as tb1_DIV"

        ' Left joins keep every matching tb1 row even when the insurer or prefecture master has no
        ' entry. In that case the hm1_ and tm1_ columns are null.
        Sql_Select_Set &= " from 秋田療養費 as tb1"
        Sql_Select_Set &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and "
        Sql_Select_Set &= " hm1.HCD = tb1.HCD"
        Sql_Select_Set &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins compare against constant dates, not tb1 columns, so every row receives
        ' the same era values. Each additional GENGO row covering the same date would repeat the
        ' tb1 rows.
        Sql_Select_Set &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The filter is the session's month, prefecture code, insurer code and division. The month
        ' is embedded through the default Date-to-String conversion.
        Sql_Select_Set = Sql_Select_Set & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.DIV =  " & gdiv
        Sql_Select_Set &= " ORDER BY tb1.hcd "
        Sql_Select_Set &= ";"

    End Function

    ''' <summary>
    ''' Writes an inline script that shows pMsg1 and pMsg2 on two lines of an alert.
    ''' JavaScriptStringEncode escapes quotes and control characters, so message text cannot end the
    ''' JavaScript string early.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim vbMsg As String

        vbMsg = "<script language=javascript>"
        vbMsg = vbMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        vbMsg = vbMsg & "</script>"

        Response.Write(vbMsg)
    End Sub
End Class
