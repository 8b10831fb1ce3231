' Streams a PDF report built from rows of the 秋田療養費 table for one prefecture, insurer, month and
' division. On load, the page copies the session parameter struct into its fields. Sql_Select_Set
' then builds one SELECT statement from those fields, so it must run only after they are filled.
' The query runs on the "kokuho" ODBC connection, and its first table is bound as "DataSet1" to
' the local report 療養費印.rdlc. The rendered bytes become the whole response. Any error other than
' the thread abort that ends the response is shown as a browser alert through JMsgBox.
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.WebControls

Public Class 療養費印
    Inherits System.Web.UI.Page
    Private guserid As String
    ''' <summary>
    ''' Prefecture and insurer numbers. Both filter tb1 and appear in gchkkey, padded to 2 and 3
    ''' digits. The insurer number also chooses how far back stuki reaches.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Month being printed. It must equal tb1.TUKI exactly, and it is shifted back two or three
    ''' months to give stuki and gm3.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Its year starts gchkkey, and it is the base date for every Wareki column and for the gm1 era
    ''' join.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Filters tb1.DIV and fills the last two digits of gchkkey.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1, gikbn2, gikbn3 As Integer  '伝票一覧で比較する会計区分１保３老２公１
    Private gskbn1, gskbn2, gskbn3 As String    '伝票一覧の出力方法１入力順２科目順
    Private g保険者選択 As Integer
    Private g内訳CD As Integer
    Private g被保CD As Integer
    Private gS_TUKI As Date
    Private gE_TUKI As Date
    Private gchkkey As String             'データーの排他制御用
    Private gupdchk(8) As String
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced wholesale by the struct held in Session("Param") on each load. The default instance
    ''' only matters for the line after a timeout redirect, and the redirect ends the request before
    ''' that line runs.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' Response.Redirect here ends the request with a thread abort, so the field copies below run
    ''' only when a session struct exists.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid                'ユーザーID
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ    '都道府県保険者選択
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv                         'gdiv=0:老監 =1:老一 =2:老外 =3:保国 =4:保一 =5:保二
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1                  '伝票一覧抽出順序1　会計区分１保険２老人３公費
        gikbn2 = pm.gikbn2                  '伝票一覧抽出順序2　会計区分２保険２老人３公費
        gikbn3 = pm.gikbn3                  '伝票一覧末尾      　会計区分３保険２老人３公費
        gskbn1 = pm.gskbn1                  '伝票一覧抽出順序1　０入力順１科目順
        gskbn2 = pm.gskbn2                  '伝票一覧抽出順序2　０入力順１科目順
        gskbn3 = pm.gskbn3                  '伝票一覧末尾順序　０入力順１科目順 
        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI                       '収納日付（開始)
        gE_TUKI = pm.gE_TUKI                       '収納日付（終了）
        '排他制御用
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ''========Report呼び出し===========
        Dim rtp As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim MyDb As OdbcDatabase = New OdbcDatabase
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim rds As ReportDataSource = New ReportDataSource
        Dim strSQL As String
        ' The query text is composed before the Try, so a failure while building it is not caught
        ' by the handlers below.
        strSQL = Sql_Select_Set()
        Try
            ''==============DB接続===========
            MyDb.Connect("kokuho")
            ' Replaces the empty DataSet created above. Only Tables(0) is used later.
            ds = MyDb.ExecuteSql3(strSQL, -1)

            ''=================================
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rtp + "療養費印.rdlc"
            ''==============DataSource定義===========
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)
            Dim bytedata As Byte()                      '追加 18/02/14
            ' Render("PDF") returns the complete document as one byte array, which is written as
            ' the entire response body.
            bytedata = ReportViewer1.LocalReport.Render("PDF") '追加 18/02/14
            Response.ContentType = "Application/pdf"            '追加 18/02/14
            Response.BinaryWrite(bytedata)                      '追加 18/02/14
            ' Response.End raises ThreadAbortException, so the two cleanup lines below do not run.
            ' The Finally block still disconnects.
            Response.End()                              '追加 18/02/14
            ds.Dispose()
            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
            ' 何もしない！

        Catch ex As Exception
            ' The alert script is written into the response. Exit Sub still passes through
            ' Finally, so the connection is closed.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            ''==============切断処理===========
            MyDb.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the query by string concatenation, inserting the page fields directly as literals.
    ''' Every selected column gets an alias, and those aliases are the field names the report
    ''' receives.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""
        strsql = "select "
        ' Each tb1 column is aliased tb1_<name>. Renaming an alias changes the column name the
        ' report sees.
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.RK11 as tb1_RK11"
        strsql = strsql & ",tb1.RK12 as tb1_RK12"
        strsql = strsql & ",tb1.RK13 as tb1_RK13"
        strsql = strsql & ",tb1.RK14 as tb1_RK14"
        strsql = strsql & ",tb1.RK15 as tb1_RK15"
        strsql = strsql & ",tb1.RK21 as tb1_RK21"
        strsql = strsql & ",tb1.RK22 as tb1_RK22"
        strsql = strsql & ",tb1.RK23 as tb1_RK23"
        strsql = strsql & ",tb1.RK24 as tb1_RK24"
        strsql = strsql & ",tb1.RK25 as tb1_RK25"
        strsql = strsql & ",tb1.RK31 as tb1_RK31"
        strsql = strsql & ",tb1.RK32 as tb1_RK32"
        strsql = strsql & ",tb1.RK33 as tb1_RK33"
        strsql = strsql & ",tb1.RK34 as tb1_RK34"
        strsql = strsql & ",tb1.RK35 as tb1_RK35"
        strsql = strsql & ",tb1.RK41 as tb1_RK41"
        strsql = strsql & ",tb1.RK42 as tb1_RK42"
        strsql = strsql & ",tb1.RK43 as tb1_RK43"
        strsql = strsql & ",tb1.RK44 as tb1_RK44"
        strsql = strsql & ",tb1.RK45 as tb1_RK45"
        strsql = strsql & ",tb1.RK51 as tb1_RK51"
        strsql = strsql & ",tb1.RK52 as tb1_RK52"
        strsql = strsql & ",tb1.RK53 as tb1_RK53"
        strsql = strsql & ",tb1.RK54 as tb1_RK54"
        strsql = strsql & ",tb1.RK55 as tb1_RK55"
        strsql = strsql & ",tb1.RK61 as tb1_RK61"
        strsql = strsql & ",tb1.RK62 as tb1_RK62"
        strsql = strsql & ",tb1.RK63 as tb1_RK63"
        strsql = strsql & ",tb1.RK64 as tb1_RK64"
        strsql = strsql & ",tb1.RK65 as tb1_RK65"
        strsql = strsql & ",tb1.RK71 as tb1_RK71"
        strsql = strsql & ",tb1.RK72 as tb1_RK72"
        strsql = strsql & ",tb1.RK73 as tb1_RK73"
        strsql = strsql & ",tb1.RK74 as tb1_RK74"
        strsql = strsql & ",tb1.RK75 as tb1_RK75"
        strsql = strsql & ",tb1.RK301 as tb1_RK301"
        strsql = strsql & ",tb1.RK211 as tb1_RK211"
        strsql = strsql & ",tb1.RK212 as tb1_RK212"
        strsql = strsql & ",tb1.RK213 as tb1_RK213"
        strsql = strsql & ",tb1.RK214 as tb1_RK214"
        strsql = strsql & ",tb1.RK215 as tb1_RK215"
        strsql = strsql & ",tb1.RK221 as tb1_RK221"
        strsql = strsql & ",tb1.RK222 as tb1_RK222"
        strsql = strsql & ",tb1.RK223 as tb1_RK223"
        strsql = strsql & ",tb1.RK224 as tb1_RK224"
        strsql = strsql & ",tb1.RK225 as tb1_RK225"
        strsql = strsql & ",tb1.RK231 as tb1_RK231"
        strsql = strsql & ",tb1.RK232 as tb1_RK232"
        strsql = strsql & ",tb1.RK233 as tb1_RK233"
        strsql = strsql & ",tb1.RK234 as tb1_RK234"
        strsql = strsql & ",tb1.RK235 as tb1_RK235"
        strsql = strsql & ",tb1.RK241 as tb1_RK241"
        strsql = strsql & ",tb1.RK242 as tb1_RK242"
        strsql = strsql & ",tb1.RK243 as tb1_RK243"
        strsql = strsql & ",tb1.RK244 as tb1_RK244"
        strsql = strsql & ",tb1.RK245 as tb1_RK245"
        strsql = strsql & ",tb1.RK251 as tb1_RK251"
        strsql = strsql & ",tb1.RK252 as tb1_RK252"
        strsql = strsql & ",tb1.RK253 as tb1_RK253"
        strsql = strsql & ",tb1.RK254 as tb1_RK254"
        strsql = strsql & ",tb1.RK255 as tb1_RK255"
        strsql = strsql & ",tb1.RK261 as tb1_RK261"
        strsql = strsql & ",tb1.RK262 as tb1_RK262"
        strsql = strsql & ",tb1.RK263 as tb1_RK263"
        strsql = strsql & ",tb1.RK264 as tb1_RK264"
        strsql = strsql & ",tb1.RK265 as tb1_RK265"
        strsql = strsql & ",tb1.RK271 as tb1_RK271"
        strsql = strsql & ",tb1.RK272 as tb1_RK272"
        strsql = strsql & ",tb1.RK273 as tb1_RK273"
        strsql = strsql & ",tb1.RK274 as tb1_RK274"
        strsql = strsql & ",tb1.RK275 as tb1_RK275"
        strsql = strsql & ",tb1.RK111 as tb1_RK111"
        strsql = strsql & ",tb1.RK112 as tb1_RK112"
        strsql = strsql & ",tb1.RK113 as tb1_RK113"
        strsql = strsql & ",tb1.RK114 as tb1_RK114"
        strsql = strsql & ",tb1.RK115 as tb1_RK115"
        strsql = strsql & ",tb1.RK121 as tb1_RK121"
        strsql = strsql & ",tb1.RK122 as tb1_RK122"
        strsql = strsql & ",tb1.RK123 as tb1_RK123"
        strsql = strsql & ",tb1.RK124 as tb1_RK124"
        strsql = strsql & ",tb1.RK125 as tb1_RK125"
        strsql = strsql & ",tb1.RK131 as tb1_RK131"
        strsql = strsql & ",tb1.RK132 as tb1_RK132"
        strsql = strsql & ",tb1.RK133 as tb1_RK133"
        strsql = strsql & ",tb1.RK134 as tb1_RK134"
        strsql = strsql & ",tb1.RK135 as tb1_RK135"
        strsql = strsql & ",tb1.RK141 as tb1_RK141"
        strsql = strsql & ",tb1.RK142 as tb1_RK142"
        strsql = strsql & ",tb1.RK143 as tb1_RK143"
        strsql = strsql & ",tb1.RK144 as tb1_RK144"
        strsql = strsql & ",tb1.RK145 as tb1_RK145"
        strsql = strsql & ",tb1.RK151 as tb1_RK151"
        strsql = strsql & ",tb1.RK152 as tb1_RK152"
        strsql = strsql & ",tb1.RK153 as tb1_RK153"
        strsql = strsql & ",tb1.RK154 as tb1_RK154"
        strsql = strsql & ",tb1.RK155 as tb1_RK155"
        strsql = strsql & ",tb1.RK161 as tb1_RK161"
        strsql = strsql & ",tb1.RK162 as tb1_RK162"
        strsql = strsql & ",tb1.RK163 as tb1_RK163"
        strsql = strsql & ",tb1.RK164 as tb1_RK164"
        strsql = strsql & ",tb1.RK165 as tb1_RK165"
        strsql = strsql & ",tb1.RK171 as tb1_RK171"
        strsql = strsql & ",tb1.RK172 as tb1_RK172"
        strsql = strsql & ",tb1.RK173 as tb1_RK173"
        strsql = strsql & ",tb1.RK174 as tb1_RK174"
        strsql = strsql & ",tb1.RK175 as tb1_RK175"
        ' Shifts tb1.tuki back two months and finds the GENGO row whose SDATE–EDATE range covers
        ' that date. It returns the era name, the era year (calendar year minus SDATE's year plus
        ' 1, right-aligned to 2 characters), 年, the month right-aligned to 2, and 月. For example,
        ' a year two after the era's start year gives era year 3, padded to " 3". If no GENGO row
        ' covers the date, the column is NULL.
        strsql = strsql & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"
        ' The era text GetWarekiR returns for gﾈﾝﾄﾞ, with spaces removed. It is embedded as a
        ' literal, so every row carries the same value. The following lines do the same for one to
        ' five years ahead and one to five years back.
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki1"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki2"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki3"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki4"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki5"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki01"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki02"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki03"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki04"
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki05"

        strsql = strsql & ", hm1.TNM as hm1_TNM"
        strsql = strsql & ", hm1.HNM as hm1_HNM"
        strsql = strsql & ", tm1.TNM as tm1_TNM"

        ' Uses oldhcd when it is positive, otherwise hcd, formatted to three digits. For example,
        ' oldhcd 0 and hcd 7 give "007". A tb1 row with no matching master row yields NULL.
        strsql = strsql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000')"
        strsql = strsql & " else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the eras covering gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and yyyymm, found by the left joins
        ' below.
        strsql = strsql & ", gm1.GENGO as gm1_GENGO"
        strsql = strsql & ", gm1.SDATE as gm1_SDATE"
        strsql = strsql & ", gm2.GENGO as gm2_GENGO"
        strsql = strsql & ", gm2.SDATE as gm2_SDATE"
        strsql = strsql & ", gm3.GENGO as gm3_GENGO"
        strsql = strsql & ", gm3.SDATE as gm3_SDATE"
        '支払月の先月のﾃﾞｰﾀよみとる　　(被２老２強制３公入院４公外５保３)"
        Dim yyyymm As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' yyyymm is converted to text implicitly, so its format follows the current culture,
        ' unlike the yyyyMMdd format used in the joins.
        strsql += ",'" & yyyymm & "' as stuki"
        strsql = strsql & ", tb1.DIV as tb1_DIV"

        ' Left joins keep every filtered tb1 row even when a master or era row is missing. Such
        ' rows get NULLs in the joined columns.
        strsql = strsql & " from 秋田療養費 as tb1"
        strsql = strsql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and "
        strsql = strsql & " hm1.HCD = tb1.HCD"
        strsql = strsql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' SDATE and EDATE are compared as strings against yyyyMMdd text. The ranges match
        ' correctly only when those columns hold the same 8-digit form.
        strsql = strsql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm3 on gm3.SDATE <= '" & yyyymm.ToString("yyyyMMdd") & "'"
        strsql = strsql & " AND gm3.EDATE >= '" & yyyymm.ToString("yyyyMMdd") & "'"
        ' Restricts the rows to one month, prefecture, insurer and division. The month is written
        ' in its culture-dependent default string form.
        strsql = strsql & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  "
        strsql = strsql & " and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        strsql = strsql & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        strsql = strsql & " and   tb1.DIV =  " & gdiv
        strsql = strsql & " ORDER BY tb1.hcd "
        strsql = strsql & ";"
        Return strsql
    End Function
    '   JavaScript のアラートを呼び出し
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim strScript As String = "<script language=javascript>"
        strScript = strScript + "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        strScript += "<" & "/script>"
        Response.Write(strScript)
    End Sub
End Class
