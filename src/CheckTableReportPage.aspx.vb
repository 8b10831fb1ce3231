' Builds a PDF report for one selection held in session state and sends it back as the HTTP
' response. Page_Load copies the session parameter structure into page fields, and Sql_Select_Set
' turns those fields into a single SELECT over ﾁｪｯｸ表C joined to master tables. OdbcDatabase runs
' that query, and its first result table is bound as DataSet1 to a local RDLC report, which is
' rendered to PDF. The fields must be filled before Sql_Select_Set runs, because it reads them
' directly. Errors reach the browser as a script alert written by JMsgBox.
Imports System.Web
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Partial Public Class CheckTableReportPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are set only in Page_Load, from the session structure, and the SQL builder
    ''' reads them from here.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect ends the request at this point, so none of the field copying below
        ' runs without a session structure.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType throws if the session holds a value of another type; this happens outside the
            ' Try, so JMsgBox does not report it.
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
        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        ' Example: a year of 2020, a month of 2021-03, 13, 5 and 1 give
        ' "2020"+"202103"+"13"+"005"+"01". The d2 and d3 formats set only a minimum width, so
        ' larger values make the key longer.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The trailing "/" lets the report file name be appended directly when ReportPath is set.
        Dim saOutDir As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        'データベース接続 
        Dim OdbcDb As New OdbcDatabase
        Dim MyDataSet As New DataSet("DataSet1")
        Dim MyDataSource As New ReportDataSource

        Dim sql As String

        ' The SQL is built before the Try, so an exception while building it bypasses both the
        ' Catch and the Finally.
        sql = Sql_Select_Set()

        Try
            OdbcDb.Connect("kokuho")

            'オーナー権限でﾃﾞｰﾀの読込み
            MyDataSet = OdbcDb.ExecuteSql3(sql, -1)

            ' Reset clears any earlier report definition and data sources before the path and data
            ' source are set.
            ReportViewer1.Reset()

            'ReportViewer設定
            ReportViewer1.LocalReport.ReportPath = saOutDir & "ﾁｪｯｸ表C4印3.rdlc"

            ' Only the first result table is bound, under the name DataSet1, so the report reads
            ' the tb1_ and other aliased column names from it.
            MyDataSource.Name = "DataSet1"
            MyDataSource.Value = MyDataSet.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(MyDataSource)


            'PDFのバイナリを変数に格納 
            Dim renderBytes As Byte()
            ' Render fills these output arguments, but only the returned byte array is used
            ' afterwards.
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim fileNameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' ダウンロードの出力, Byte形式でPDFを取得
            renderBytes = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, fileNameExtension, streams, warnings)

            ' The connection is closed before Response.End, because no code in the Try runs after
            ' that call.
            OdbcDb.Disconnect()
            MyDataSet.Dispose()
            MyDataSource = Nothing

            'HTTPレスポンスにバイナリを書き込み 
            Response.ContentType = "Application/pdf"
            ' The whole PDF is written in one call; Response.End then throws ThreadAbortException,
            ' which the empty handler below swallows so that a normal finish shows no alert.
            Response.BinaryWrite(renderBytes)
            'HTTPレスポンスを終了 
            Response.End()

        Catch exTread As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, including a query or render error, is shown as a browser alert
            ' instead of the PDF.
            JMsgBox("Page_Load", ex.Message)
        Finally
            OdbcDb.Disconnect()
        End Try

    End Sub

    'SELECT SQL作成 
    Private Function Sql_Select_Set() As String
        ' The function name acts as the accumulator, and the result is one statement ending in
        ' ";".
        Sql_Select_Set = ""
        Sql_Select_Set = "select "

        ' Each column is aliased with its table prefix so that names from different joined tables
        ' stay distinct in the result table.
        Sql_Select_Set += " tb1.T301 as tb1_T301"
        Sql_Select_Set += ",tb1.T302 as tb1_T302"
        Sql_Select_Set += ",tb1.T303 as tb1_T303"
        Sql_Select_Set += ",tb1.T304 as tb1_T304"
        Sql_Select_Set += ",tb1.NENDO as tb1_NENDO"
        Sql_Select_Set += ",tb1.TCD as tb1_TCD"
        Sql_Select_Set += ",tb1.HCD as tb1_HCD"
        Sql_Select_Set += ",tb1.ALL_OK as tb1_ALL_OK"

        Sql_Select_Set += ",tb1.T261 as tb1_T261"
        Sql_Select_Set += ",tb1.T262 as tb1_T262"
        Sql_Select_Set += ",tb1.T263 as tb1_T263"
        Sql_Select_Set += ",tb1.T264 as tb1_T264"

        Sql_Select_Set += ",tb1.T271 as tb1_T271"
        Sql_Select_Set += ",tb1.T272 as tb1_T272"
        Sql_Select_Set += ",tb1.T273 as tb1_T273"
        Sql_Select_Set += ",tb1.T274 as tb1_T274"

        Sql_Select_Set += ",tb1.T281 as tb1_T281"
        Sql_Select_Set += ",tb1.T282 as tb1_T282"
        Sql_Select_Set += ",tb1.T283 as tb1_T283"
        Sql_Select_Set += ",tb1.T284 as tb1_T284"

        Sql_Select_Set += ",tb1.T310 as tb1_T310"
        Sql_Select_Set += ",tb1.T324 as tb1_T324"
        Sql_Select_Set += ",tb1.T939 as tb1_T939"
        Sql_Select_Set += ",tb1.T326 as tb1_T326"

        Sql_Select_Set += ",tb1.T291 as tb1_T291"
        Sql_Select_Set += ",tb1.T292 as tb1_T292"
        Sql_Select_Set += ",tb1.T293 as tb1_T293"
        Sql_Select_Set += ",tb1.T294 as tb1_T294"
        Sql_Select_Set += ",tb1.T940 as tb1_T940"
        Sql_Select_Set += ",tb1.T941 as tb1_T941"
        Sql_Select_Set += ",tb1.T942 as tb1_T942"
        Sql_Select_Set += ",tb1.T943 as tb1_T943"
        Sql_Select_Set += ",tb1.T944 as tb1_T944"
        Sql_Select_Set += ",tb1.T945 as tb1_T945"
        Sql_Select_Set += ",tb1.T946 as tb1_T946"
        Sql_Select_Set += ",tb1.T947 as tb1_T947"

        Sql_Select_Set += ",tb1.T391 as tb1_T391"
        Sql_Select_Set += ",tb1.T392 as tb1_T392"
        Sql_Select_Set += ",tb1.T393 as tb1_T393"

        Sql_Select_Set += ",tb1.T371 as tb1_T371"
        Sql_Select_Set += ",tb1.T372 as tb1_T372"
        Sql_Select_Set += ",tb1.T373 as tb1_T373"

        Sql_Select_Set += ",tb1.T376 as tb1_T376"
        Sql_Select_Set += ",tb1.T377 as tb1_T377"
        Sql_Select_Set += ",tb1.T378 as tb1_T378"
        Sql_Select_Set += ",tb1.T381 as tb1_T381"
        Sql_Select_Set += ",tb1.T382 as tb1_T382"
        Sql_Select_Set += ",tb1.T383 as tb1_T383"
        Sql_Select_Set += ",tb1.T386 as tb1_T386"
        Sql_Select_Set += ",tb1.T387 as tb1_T387"
        Sql_Select_Set += ",tb1.T388 as tb1_T388"
        Sql_Select_Set += ",tb1.T396 as tb1_T396"
        Sql_Select_Set += ",tb1.T397 as tb1_T397"
        Sql_Select_Set += ",tb1.T398 as tb1_T398"

        Sql_Select_Set += ",tb1.T401 as tb1_T401"
        Sql_Select_Set += ",tb1.T402 as tb1_T402"
        Sql_Select_Set += ",tb1.T403 as tb1_T403"
        Sql_Select_Set += ",tb1.T406 as tb1_T406"
        Sql_Select_Set += ",tb1.T407 as tb1_T407"
        Sql_Select_Set += ",tb1.T408 as tb1_T408"

        Sql_Select_Set += ",tb1.T948 as tb1_T948"
        Sql_Select_Set += ",tb1.T950 as tb1_T950"

        Sql_Select_Set += ",tb1.T2711 as tb1_T2711"
        Sql_Select_Set += ",tb1.T2721 as tb1_T2721"
        Sql_Select_Set += ",tb1.T2731 as tb1_T2731"
        Sql_Select_Set += ",tb1.T2741 as tb1_T2741"

        '年央払い時期
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度'" & " as 年度R"
        '年央払い時期
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("m", 16, gﾈﾝﾄﾞ), False) & "年" & cm.Right(" " & DateAdd("m", 16, gﾈﾝﾄﾞ).ToString("M月"), 3) & "'" & " as 年度01"

        '和暦取得
        Sql_Select_Set += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "'" & " as Wareki"

        ' Like 年度R and 年度01 above, these columns are computed in VB and embedded as quoted
        ' literals, so every row carries the same values; Wareki1 to Wareki5 use gﾈﾝﾄﾞ plus 1 to 5
        ' years, with spaces removed. Example: 2020-04-01 gives Wareki3 from 2023-04-01.
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki1"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki2"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki3"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki4"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki5"

        ' The same pattern runs backwards: Wareki01 to Wareki05 use gﾈﾝﾄﾞ minus 1 to 5 years.
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki01"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki02"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki03"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki04"
        Sql_Select_Set += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki05"

        Sql_Select_Set += ", hm1.TNM as hm1_TNM"
        Sql_Select_Set += ", hm1.HNM as hm1_HNM"
        Sql_Select_Set += ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive and hcd otherwise, zero-padded to three digits (7
        ' becomes "007"); with no matching 保険者マスタ row, the result is null.
        Sql_Select_Set += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose date range covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki, in
        ' that order.
        Sql_Select_Set += ", gm1.GENGO as gm1_GENGO"
        Sql_Select_Set += ", gm1.SDATE as gm1_SDATE"
        Sql_Select_Set += ", gm2.GENGO as gm2_GENGO"
        Sql_Select_Set += ", gm2.SDATE as gm2_SDATE"
        Sql_Select_Set += ", gm3.GENGO as gm3_GENGO"
        Sql_Select_Set += ", gm3.SDATE as gm3_SDATE"

        Dim stuki As Date
        ' And binds tighter than Or, so codes 1–299, 0 or 999 go back three months and all others
        ' go back two. Example: with gﾈﾝｹﾞﾂ 2021-06-01, code 150 gives 2021-03-01 and code 300
        ' gives 2021-04-01.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Here stuki uses the default Date-to-string conversion, while the GENGO join below
        ' formats it as yyyyMMdd.
        Sql_Select_Set += ",'" & stuki & "'" & " as stuki"


        Sql_Select_Set += " from ﾁｪｯｸ表C as tb1"

        ' Left joins keep each ﾁｪｯｸ表C row even when no master row matches; the master columns are
        ' then null.
        Sql_Select_Set += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql_Select_Set += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' SDATE and EDATE are compared with yyyyMMdd strings; if several GENGO ranges cover the
        ' date, each match produces another result row.
        Sql_Select_Set += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' NENDO is compared with gﾈﾝﾄﾞ in its default string form, while TCD and HCD are compared
        ' as bare numbers.
        Sql_Select_Set += "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" _
                       & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                       & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        Sql_Select_Set += " ORDER BY tb1.hcd "
        Sql_Select_Set += ";"

    End Function

    ''' <summary>
    ''' Both messages are JavaScript-string encoded, so quotes or line breaks in an exception
    ''' message cannot end the alert string early; the literal \n separates them into two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        '個別splitはうまくいかない？→全部表示でメッセージ表示
        Dim msg As String = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"

        Response.Write(msg)

    End Sub
End Class
