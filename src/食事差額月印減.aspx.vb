' Builds a PDF of monthly reduction amounts (減免額１ to ３) and streams it to the browser on page
' load. The data flow matches the page-load pattern: session Param_Struct, then page fields, then
' the SQL from Sql_Select_Set, then the first result table bound to 食事差額月印減.rdlc, then rendered
' bytes. The query also returns the insurer number formatted for printing. Errors other than the
' abort raised by ending the response appear as a JavaScript alert.
Option Explicit On

Imports System.Web
Imports System.Web.Security
Imports System
Imports System.Math
Imports Microsoft.Reporting.WebForms
'引数の型は「Param_Struct」に統一すること

Public Class 食事差額月印減
    Inherits System.Web.UI.Page
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer   '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer     '保険者番号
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

    Dim gchkkey As String
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' Page_Loadイベントルーチン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object means there is nothing to filter on, so the request is
        ' redirected to login with mode=timeout.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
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

        ' Concatenates zero-padded parts: fiscal year as yyyy, month as yyyyMM, prefecture as 2
        ' digits, insurer as 3 and division as 2. For example, insurer 7 contributes 007.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '------------------------------------------------------------------------------------------------
        '帳票出力
        '------------------------------------------------------------------------------------------------
        Dim vpath As String
        ' Maps the application root to a disk path; the report file name is appended to it.
        vpath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim objDbIf As New OdbcDatabase
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        Dim sqlSelect As String

        ' Query text depends on every field assigned above, so it must come after them.
        sqlSelect = Sql_Select_Set()

        Try

            'Odbc接続
            objDbIf.Connect("kokuho")
            'Select実行
            ds = objDbIf.ExecuteSql3(sqlSelect, -1)

            ' Resets the viewer so no previous data source or report path lingers.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = vpath & "食事差額月印減.rdlc"
            ' DataSource名を指定 (レポートの 1 番目の DataSource を想定)
            rds.Name = "DataSet1"
            ' DataTable 名を指定
            rds.Value = ds.Tables(0)
            ' レポートに DataSource を設定
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim bytes As Byte()
            ' PDF output with default device info; the resulting byte array is the whole response.
            bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            'Odbc切断
            objDbIf.Disconnect()

            ds.Dispose()

            rds = Nothing

            ' Ends the response here. The resulting ThreadAbortException is caught and ignored
            ' below, so nothing follows the PDF bytes.
            Response.End()

        Catch thx As System.Threading.ThreadAbortException
        Catch exp As Exception
            ' Failures in connecting, querying or rendering produce an alert instead of a report.
            JMsgBox("Page_Load", exp.Message)
        Finally
            ' Guarantees disconnection even when an exception skips the disconnect inside the try.
            objDbIf.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' 印刷データ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String

        Dim sqlstr As String = ""

        sqlstr = "select "

        sqlstr &= " tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.内訳NM as tb1_内訳NM"
        sqlstr &= ",tb1.被保CD as tb1_被保CD"
        sqlstr &= ",tb1.減免額１ as tb1_減免額１"
        sqlstr &= ",tb1.減免額２ as tb1_減免額２"
        sqlstr &= ",tb1.減免額３ as tb1_減免額３"
        ' Era label for tuki: the GENGO row covering the month supplies the era name, and the era
        ' year is the year difference from SDATE's first four digits plus 1. For example, the
        ' era's first year gives ' 1'. No covering row gives null.
        sqlstr &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        ' The same era label, built for tuki_s.
        sqlstr &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"
        sqlstr &= ", hm1.TNM as hm1_TNM"
        sqlstr &= ", hm1.HNM as hm1_HNM"
        sqlstr &= ", tm1.TNM as tm1_TNM"
        ' The printed insurer number prefers hm1.oldhcd when it is above 0 and otherwise uses hcd,
        ' zero-padded to three digits. For example, oldhcd 0 with hcd 7 gives 007, and oldhcd 41
        ' gives 041. Without a master row both are null, so the result is null.
        sqlstr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        '印字対象月を求める
        Dim yy As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Embedded as text using the culture's default date format.
        sqlstr &= ",'" & yy & "' as stuki"

        ' Start and end headings join GetWarekiR output, '年', and cm.Right(..., 3) of a space plus
        ' 'M月', as in ' 9月' or ' 11月'.
        sqlstr &= ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        sqlstr &= ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"

        sqlstr &= " from 分解ファイル as tb1"
        ' With left joins, rows lacking a master entry still print, with null names and a null
        ' hm1_hcd.
        sqlstr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Filters to months from gS_TUKI through gE_TUKI inclusive, plus the session prefecture
        ' and insurer, report code 2, 被保CD and 内訳CD, all concatenated as literals.
        sqlstr &= "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.帳票CD = 2   and   tb1.被保CD =  " & g被保CD & "   and   tb1.内訳CD =  " & g内訳CD

        ' Sorts by prefecture, then insurer, then month.
        sqlstr &= " ORDER BY  tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"

        sqlstr &= ";"

        Return sqlstr

    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="pMsg1">エラー項目</param>
    ''' <param name="pMsg2">エラーメッセージ</param>
    ''' <remarks>停止エラー</remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim msgstr As String

        ' Messages are JavaScript-string-encoded so embedded quotes cannot break the alert call,
        ' and '\n' shows the item and the message on two lines.
        msgstr = "<script language=javascript>"

        'alert出力
        msgstr &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"

        msgstr &= "</script>"

        Response.Write(msgstr)

    End Sub

End Class
