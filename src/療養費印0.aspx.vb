' Builds a PDF report for one month, prefecture, insurer and division, and streams it straight
' back to the browser. Page_Load takes those keys from the Param_Struct held in Session and copies
' them into page fields. It then asks Sql_Select_Set for one SELECT over 秋田療養費 and its master
' tables. The query runs over ODBC, and its first result table becomes the data source for
' 療養費印0.rdlc. That report is rendered to PDF bytes and written as the whole response; any error is
' shown in a browser alert instead.
Imports Microsoft.Reporting.WebForms

Public Class 療養費印0
    Inherits System.Web.UI.Page

    '共通 パラメータ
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
    '画面固有 
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Helper whose GetWarekiR supplies the era-style year labels that Sql_Select_Set embeds as
    ''' literal columns.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '引継ぎパラメータのチェック
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '引き継ぎパラメータの設定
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

        ' Concatenates fixed-width key parts, e.g. fiscal year 2020, month 2021-03, prefecture 5,
        ' insurer 7 and division 1 give "2020" & "202103" & "05" & "007" & "01" =
        ' "20202021030500701".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical application root; the .rdlc file is expected to sit directly in it.
        Dim rootPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim cn As New OdbcDatabase
        Dim ds1 As New DataSet("DataSet1")
        Dim rd As ReportDataSource = New ReportDataSource()
        Dim strSQL1 As String

        ' The SQL is built before the connection opens, so a failure there reaches the Catch with
        ' no connection made.
        strSQL1 = Sql_Select_Set()

        Try
            cn.Connect("kokuho")

            ds1 = cn.ExecuteSql3(strSQL1, -1)

            ' Reset clears any earlier report definition and data sources so only the data source
            ' added below is bound.
            ReportViewer1.Reset()
            'レポートの既定パスを同じくする
            ReportViewer1.LocalReport.ReportPath = rootPath + "療養費印0.rdlc"

            ' This name must match the dataset name used inside 療養費印0.rdlc, or the report finds no
            ' data.
            rd.Name = "DataSet1"
            rd.Value = ds1.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rd)

            ' Renders the whole report in memory as a PDF byte array, which is then written as the
            ' entire response body.
            Dim aa = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(aa)
            ' Response.End raises ThreadAbortException, so control jumps straight to the matching
            ' Catch and then to Finally.
            Response.End()

            ds1.Dispose()
            rd = Nothing
        Catch th As System.Threading.ThreadAbortException
            'Response.End()を発行するとスローされる特別な例外Threadabortexception
            'catch文で捕捉してもスローしなおされるので何もしない

        Catch ex As Exception
            ' Any other failure writes an alert script into the response instead of a PDF.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including after the abort raised by Response.End, so the ODBC
            ' connection is released each time.
            cn.Disconnect()                                                             'コネクション解放
        End Try
    End Sub
    '
    ' データセット用sqlの作成
    '
    Private Function Sql_Select_Set() As String
        ' Builds the report query as one string; every filter and label value is concatenated in
        ' as a literal rather than passed as a parameter.
        Dim cSQL As String = ""
        cSQL = "select "
        cSQL = cSQL + " tb1.NENDO as tb1_NENDO"
        cSQL = cSQL + ",tb1.TUKI as tb1_TUKI"
        cSQL = cSQL + ",tb1.TCD as tb1_TCD"
        cSQL = cSQL + ",tb1.HCD as tb1_HCD"
        cSQL = cSQL + ",tb1.RK11 as tb1_RK11"
        cSQL = cSQL + ",tb1.RK12 as tb1_RK12"
        cSQL = cSQL + ",tb1.RK13 as tb1_RK13"
        cSQL = cSQL + ",tb1.RK14 as tb1_RK14"
        cSQL = cSQL + ",tb1.RK15 as tb1_RK15"
        cSQL = cSQL + ",tb1.RK21 as tb1_RK21"
        cSQL = cSQL + ",tb1.RK22 as tb1_RK22"
        cSQL = cSQL + ",tb1.RK23 as tb1_RK23"
        cSQL = cSQL + ",tb1.RK24 as tb1_RK24"
        cSQL = cSQL + ",tb1.RK25 as tb1_RK25"
        cSQL = cSQL + ",tb1.RK31 as tb1_RK31"
        cSQL = cSQL + ",tb1.RK32 as tb1_RK32"
        cSQL = cSQL + ",tb1.RK33 as tb1_RK33"
        cSQL = cSQL + ",tb1.RK34 as tb1_RK34"
        cSQL = cSQL + ",tb1.RK35 as tb1_RK35"
        cSQL = cSQL + ",tb1.RK41 as tb1_RK41"
        cSQL = cSQL + ",tb1.RK42 as tb1_RK42"
        cSQL = cSQL + ",tb1.RK43 as tb1_RK43"
        cSQL = cSQL + ",tb1.RK44 as tb1_RK44"
        cSQL = cSQL + ",tb1.RK45 as tb1_RK45"
        cSQL = cSQL + ",tb1.RK51 as tb1_RK51"
        cSQL = cSQL + ",tb1.RK52 as tb1_RK52"
        cSQL = cSQL + ",tb1.RK53 as tb1_RK53"
        cSQL = cSQL + ",tb1.RK54 as tb1_RK54"
        cSQL = cSQL + ",tb1.RK55 as tb1_RK55"
        cSQL = cSQL + ",tb1.RK61 as tb1_RK61"
        cSQL = cSQL + ",tb1.RK62 as tb1_RK62"
        cSQL = cSQL + ",tb1.RK63 as tb1_RK63"
        cSQL = cSQL + ",tb1.RK64 as tb1_RK64"
        cSQL = cSQL + ",tb1.RK65 as tb1_RK65"
        cSQL = cSQL + ",tb1.RK71 as tb1_RK71"
        cSQL = cSQL + ",tb1.RK72 as tb1_RK72"
        cSQL = cSQL + ",tb1.RK73 as tb1_RK73"
        cSQL = cSQL + ",tb1.RK74 as tb1_RK74"
        cSQL = cSQL + ",tb1.RK75 as tb1_RK75"
        cSQL = cSQL + ",tb1.RK301 as tb1_RK301"
        cSQL = cSQL + ",tb1.RK211 as tb1_RK211"
        cSQL = cSQL + ",tb1.RK212 as tb1_RK212"
        cSQL = cSQL + ",tb1.RK213 as tb1_RK213"
        cSQL = cSQL + ",tb1.RK214 as tb1_RK214"
        cSQL = cSQL + ",tb1.RK215 as tb1_RK215"
        cSQL = cSQL + ",tb1.RK221 as tb1_RK221"
        cSQL = cSQL + ",tb1.RK222 as tb1_RK222"
        cSQL = cSQL + ",tb1.RK223 as tb1_RK223"
        cSQL = cSQL + ",tb1.RK224 as tb1_RK224"
        cSQL = cSQL + ",tb1.RK225 as tb1_RK225"
        cSQL = cSQL + ",tb1.RK231 as tb1_RK231"
        cSQL = cSQL + ",tb1.RK232 as tb1_RK232"
        cSQL = cSQL + ",tb1.RK233 as tb1_RK233"
        cSQL = cSQL + ",tb1.RK234 as tb1_RK234"
        cSQL = cSQL + ",tb1.RK235 as tb1_RK235"
        cSQL = cSQL + ",tb1.RK241 as tb1_RK241"
        cSQL = cSQL + ",tb1.RK242 as tb1_RK242"
        cSQL = cSQL + ",tb1.RK243 as tb1_RK243"
        cSQL = cSQL + ",tb1.RK244 as tb1_RK244"
        cSQL = cSQL + ",tb1.RK245 as tb1_RK245"
        cSQL = cSQL + ",tb1.RK251 as tb1_RK251"
        cSQL = cSQL + ",tb1.RK252 as tb1_RK252"
        cSQL = cSQL + ",tb1.RK253 as tb1_RK253"
        cSQL = cSQL + ",tb1.RK254 as tb1_RK254"
        cSQL = cSQL + ",tb1.RK255 as tb1_RK255"
        cSQL = cSQL + ",tb1.RK261 as tb1_RK261"
        cSQL = cSQL + ",tb1.RK262 as tb1_RK262"
        cSQL = cSQL + ",tb1.RK263 as tb1_RK263"
        cSQL = cSQL + ",tb1.RK264 as tb1_RK264"
        cSQL = cSQL + ",tb1.RK265 as tb1_RK265"
        cSQL = cSQL + ",tb1.RK271 as tb1_RK271"
        cSQL = cSQL + ",tb1.RK272 as tb1_RK272"
        cSQL = cSQL + ",tb1.RK273 as tb1_RK273"
        cSQL = cSQL + ",tb1.RK274 as tb1_RK274"
        cSQL = cSQL + ",tb1.RK275 as tb1_RK275"
        cSQL = cSQL + ",tb1.RK111 as tb1_RK111"
        cSQL = cSQL + ",tb1.RK112 as tb1_RK112"
        cSQL = cSQL + ",tb1.RK113 as tb1_RK113"
        cSQL = cSQL + ",tb1.RK114 as tb1_RK114"
        cSQL = cSQL + ",tb1.RK115 as tb1_RK115"
        cSQL = cSQL + ",tb1.RK121 as tb1_RK121"
        cSQL = cSQL + ",tb1.RK122 as tb1_RK122"
        cSQL = cSQL + ",tb1.RK123 as tb1_RK123"
        cSQL = cSQL + ",tb1.RK124 as tb1_RK124"
        cSQL = cSQL + ",tb1.RK125 as tb1_RK125"
        cSQL = cSQL + ",tb1.RK131 as tb1_RK131"
        cSQL = cSQL + ",tb1.RK132 as tb1_RK132"
        cSQL = cSQL + ",tb1.RK133 as tb1_RK133"
        cSQL = cSQL + ",tb1.RK134 as tb1_RK134"
        cSQL = cSQL + ",tb1.RK135 as tb1_RK135"
        cSQL = cSQL + ",tb1.RK141 as tb1_RK141"
        cSQL = cSQL + ",tb1.RK142 as tb1_RK142"
        cSQL = cSQL + ",tb1.RK143 as tb1_RK143"
        cSQL = cSQL + ",tb1.RK144 as tb1_RK144"
        cSQL = cSQL + ",tb1.RK145 as tb1_RK145"
        cSQL = cSQL + ",tb1.RK151 as tb1_RK151"
        cSQL = cSQL + ",tb1.RK152 as tb1_RK152"
        cSQL = cSQL + ",tb1.RK153 as tb1_RK153"
        cSQL = cSQL + ",tb1.RK154 as tb1_RK154"
        cSQL = cSQL + ",tb1.RK155 as tb1_RK155"
        cSQL = cSQL + ",tb1.RK161 as tb1_RK161"
        cSQL = cSQL + ",tb1.RK162 as tb1_RK162"
        cSQL = cSQL + ",tb1.RK163 as tb1_RK163"
        cSQL = cSQL + ",tb1.RK164 as tb1_RK164"
        cSQL = cSQL + ",tb1.RK165 as tb1_RK165"
        cSQL = cSQL + ",tb1.RK171 as tb1_RK171"
        cSQL = cSQL + ",tb1.RK172 as tb1_RK172"
        cSQL = cSQL + ",tb1.RK173 as tb1_RK173"
        cSQL = cSQL + ",tb1.RK174 as tb1_RK174"
        cSQL = cSQL + ",tb1.RK175 as tb1_RK175"
        ' Era label for the row's month shifted back two months: era name, then year within era
        ' (year − era start year + 1), then month, each right-aligned to width 2 and followed by 年
        ' or 月. E.g. TUKI 2021-03-01 gives 2021-01; with an era row whose SDATE starts "2019", the
        ' year is 2021−2019+1 = 3, giving " 3年 1月" after the name.
        cSQL = cSQL + ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO "
        ' SDATE and EDATE are compared as YYYYMMDD strings, so they must be stored in that
        ' 8-character form; if no era covers the date the column is NULL.
        cSQL = cSQL + "Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        ' Eleven label columns, for the fiscal year and each of the five years before and after,
        ' computed on the application side with spaces stripped; they are identical on every row.
        cSQL = cSQL + ",'" & cm.GetWarekiR(CType(gﾈﾝﾄﾞ, String), False).Replace(" ", "") & "' as Wareki"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        cSQL = cSQL + ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"
        cSQL = cSQL + ", hm1.TNM as hm1_TNM"
        cSQL = cSQL + ", hm1.HNM as hm1_HNM"
        cSQL = cSQL + ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive, zero-padded to three digits: oldhcd 12
        ' gives "012", while oldhcd 0 with hcd 7 gives "007"; with no master row the result is
        ' NULL.
        cSQL = cSQL + ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        cSQL = cSQL + ", gm1.GENGO as gm1_GENGO"
        cSQL = cSQL + ", gm1.SDATE as gm1_SDATE"
        cSQL = cSQL + ", gm2.GENGO as gm2_GENGO"
        cSQL = cSQL + ", gm2.SDATE as gm2_SDATE"
        cSQL = cSQL + ", gm3.GENGO as gm3_GENGO"
        cSQL = cSQL + ", gm3.SDATE as gm3_SDATE"
        ' Two months before the report month; DateAdd clamps the day, so 2021-04-30 becomes
        ' 2021-02-28.
        Dim dt As Date = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        ' Embedded using Visual Basic's default Date-to-string conversion, so the text format
        ' follows the current culture.
        cSQL = cSQL + ",'" & dt & "' as stuki"
        cSQL = cSQL + ", tb1.DIV as tb1_DIV"
        cSQL = cSQL + " from 秋田療養費 as tb1"
        ' Left joins keep every 秋田療養費 row even when the insurer or prefecture master has no match;
        ' those name columns then come back NULL.
        cSQL = cSQL + " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        cSQL = cSQL + " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These three era joins do not reference tb1; they pick the era covering a fixed date
        ' (fiscal year, report month, and two months earlier). Exactly one covering row keeps one
        ' row per record, none gives NULLs, and overlaps would duplicate rows.
        cSQL = cSQL + " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        cSQL = cSQL + " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        cSQL = cSQL + " left join GENGO as gm3 on gm3.SDATE <= '" & dt.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt.ToString("yyyyMMdd") & "'"
        ' Restricts rows to the single month, prefecture, insurer and division passed in from the
        ' session; the month is again inserted via the default Date-to-string conversion.
        cSQL = cSQL + "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
                        & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                        & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                        & "   and   tb1.DIV =  " & gdiv & ""
        cSQL = cSQL + " ORDER BY tb1.hcd "

        cSQL = cSQL + ";"

        Sql_Select_Set = cSQL
    End Function
    ''' <summary>
    ''' Shows a two-part message as a browser alert by writing an inline script into the response at
    ''' the current output position.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sMsg As String

        sMsg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks in both parts so they stay inside
        ' the alert string; the literal \n puts the two parts on separate lines.
        sMsg = sMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sMsg = sMsg & "</script>"
        Response.Write(sMsg)
    End Sub

End Class
