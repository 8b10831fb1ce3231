' Builds a PDF for one prefecture, insurer and fiscal year taken from the session and writes it
' straight to the response. Page_Load copies the session parameters into the page fields and then
' calls Sql_Select_Set, which reads those fields, so the copy has to come first. The query runs
' over ODBC, its first table feeds a local report, and the rendered bytes go out as the whole
' response. Errors other than a thread abort are shown through JMsgBox as a script alert.
Imports System.Web
Imports System.Web.Security.AntiXss
Imports System.Security.Permissions
Imports Microsoft.Reporting.WebForms

'''<summary>
''' ﾁｪｯｸ表C3印
''' </summary>
''' <remarks></remarks>
''' <summary>
''' Renders the check table for the session's prefecture, insurer and fiscal year as a PDF and
''' writes it straight into the response instead of showing the viewer.
''' </summary>
Public Class ﾁｪｯｸ表C3印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from the session object at the start of each request; the year, month, prefecture and
    ''' insurer fields decide both the row filter and the computed columns in the SQL.
    ''' </summary>
    Dim guserid As String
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

    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    ''' <summary>
    ''' ロードイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' With no session parameters the request is redirected to the login page in timeout mode;
        ' that Redirect ends the response before any field is read.
        If Session("Param") Is Nothing Then
            'セッションタイムアウト
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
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
        ' Five fixed-width parts are joined, e.g. year 2023-04-01, month 2023-06-01, prefecture 5,
        ' insurer 12, gdiv 1 give "2023"+"202306"+"05"+"012"+"01" = "20232023060501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim url As String
        Dim db As OdbcDatabase
        Dim ds As New DataSet("DataSet1")
        Dim datasource As New ReportDataSource

        '実行パス設定
        url = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        db = New OdbcDatabase

        '帳票用情報取得
        Dim strSQL As String
        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")

            ds = db.ExecuteSql3(strSQL, -1)

            '帳票作成
            '05/11 修正 起動時のディレクトリをDEBUGにて指定する不具合回避
            'LocalReport.ReportPathをMapPathに変更
            '05/16 帳票のキャッシュを制御するReset()をLocalReport.ReportPathの前に追加
            ReportViewer1.Reset()
            ' The .rdlc file is expected in the application's root folder under this exact name.
            ReportViewer1.LocalReport.ReportPath = url & "ﾁｪｯｸ表C3印.rdlc"
            ' This name has to match the dataset name the report definition uses, or the report
            ' finds no data.
            datasource.Name = "DataSet1"
            ' Only the first table of the result set is bound; any further tables are ignored.
            datasource.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(datasource)

            '帳票内容出力。
            Dim byteViewer As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(byteViewer)
            ' Response.End raises ThreadAbortException, which the first Catch swallows so no alert
            ' is written after the PDF, while Finally still closes the connection.
            Response.End()


            ds.Dispose()
            datasource = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The alert script is written into the response and the page then renders as usual.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on error and on the abort from Response.End.
            db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' SQL作成
    ''' </summary>
    ''' <returns></returns>
    Private Function Sql_Select_Set() As String

        Dim strSQL As String
        strSQL = ""

        '********************************************************
        strSQL = "select "

        ' Column aliases become the DataTable column names handed to the report, so renaming one
        ' changes what the report receives.
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.ALL_OK as tb1_ALL_OK"
        strSQL = strSQL & ",tb1.T221 as tb1_T221"
        strSQL = strSQL & ",tb1.T222 as tb1_T222"
        strSQL = strSQL & ",tb1.T224 as tb1_T224"
        strSQL = strSQL & ",tb1.T223 as tb1_T223"
        strSQL = strSQL & ",tb1.T226 as tb1_T226"
        strSQL = strSQL & ",tb1.T231 as tb1_T231"
        strSQL = strSQL & ",tb1.T232 as tb1_T232"
        strSQL = strSQL & ",tb1.T234 as tb1_T234"
        strSQL = strSQL & ",tb1.T233 as tb1_T233"
        strSQL = strSQL & ",tb1.T236 as tb1_T236"
        strSQL = strSQL & ",tb1.T241 as tb1_T241"
        strSQL = strSQL & ",tb1.T242 as tb1_T242"
        strSQL = strSQL & ",tb1.T244 as tb1_T244"
        strSQL = strSQL & ",tb1.T243 as tb1_T243"
        strSQL = strSQL & ",tb1.T246 as tb1_T246"
        strSQL = strSQL & ",tb1.T251 as tb1_T251"
        strSQL = strSQL & ",tb1.T252 as tb1_T252"
        strSQL = strSQL & ",tb1.T254 as tb1_T254"
        strSQL = strSQL & ",tb1.T253 as tb1_T253"
        strSQL = strSQL & ",tb1.T256 as tb1_T256"
        strSQL = strSQL & ",tb1.T201 as tb1_T201"
        strSQL = strSQL & ",tb1.T202 as tb1_T202"
        strSQL = strSQL & ",tb1.T203 as tb1_T203"
        strSQL = strSQL & ",tb1.T204 as tb1_T204"
        strSQL = strSQL & ",tb1.T205 as tb1_T205"
        strSQL = strSQL & ",tb1.T214 as tb1_T214"
        strSQL = strSQL & ",tb1.T216 as tb1_T216"

        ' The computed labels are string literals built here and sent as constant columns, so
        ' every row carries the same values. With a year start of 2023-04-01, +5 months gives
        ' 2023-09-01 and +16 months gives 2024-08-01; the month text " 8月" keeps a leading space,
        ' while "12月" has none.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度' as 年度R"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 16, gﾈﾝﾄﾞ), False) & "年" & cm.Right(" " & DateAdd("m", 16, gﾈﾝﾄﾞ).ToString("M月"), 3) & "' as 年度01"
        ' Wareki through Wareki5 are the base year and the five following years, and Wareki01 to
        ' Wareki05 are the five years before it, with all spaces removed.
        strSQL = strSQL & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive and the current code otherwise, padded to
        ' three digits, e.g. old 0 and current 7 give "007".
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        Dim stuki As Date
        ' And binds tighter than Or, so insurers 1–299, 0 and 999 go back three months and every
        ' other insurer goes back two. With month 2023-06-01, insurer 12 gives 2023-03-01 and
        ' insurer 300 gives 2023-04-01.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is turned into text by implicit conversion, so its format follows the server's
        ' current culture.
        strSQL = strSQL & ",'" & stuki & "' as stuki"

        strSQL = strSQL & " from ﾁｪｯｸ表C as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " & _
            " hm1.HCD = tb1.HCD"

        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era whose SDATE–EDATE range contains a date, compared as
        ' yyyyMMdd text: gm1 for the year start, gm2 for the month and gm3 for stuki. If more than
        ' one era row covers a date, each tb1 row repeats once per match.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'" & " AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'" & " AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "'" & " AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Rows are limited to one year, prefecture and insurer. The year is embedded through
        ' implicit Date-to-string conversion, unlike the yyyyMMdd text used in the era joins.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & gﾈﾝﾄﾞ & "'" & "  " & " and " & "  tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and " & "  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        strSQL = strSQL & " ORDER BY tb1.hcd "

        strSQL = strSQL & ";"

        Return strSQL

    End Function

    ''' <summary>
    '''     MsgBox表示処理
    ''' </summary>
    ''' <param name="pMsg1">メッセージ内容１</param>
    ''' <param name="pMsg2">メッセージ内容２</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        ' Both parts are escaped with JavaScriptStringEncode so quotes or line breaks in an
        ' exception message cannot end the alert's string early; the literal \n shows them on two
        ' lines.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"
        Response.Write(msg)
    End Sub


End Class
