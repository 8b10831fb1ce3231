' Produces a PDF check table for one prefecture, one insurer and one fiscal year, and streams it
' to the browser. Page_Load copies the session parameter structure into the page fields, then
' calls Sql_Select_Set, which reads those fields to build a single SELECT. The result is bound to
' a local RDLC report, rendered as PDF and written to the response. The fields must therefore be
' filled before the query is built. When rendering fails with anything other than the abort raised
' by ending the response, JMsgBox shows the error as a browser alert.
Option Explicit On

Imports System.Web
Imports Microsoft.Reporting.WebForms

Partial Public Class CheckTableB2PrintPage
    Inherits System.Web.UI.Page

    Private guserid As String

    '   内部変数
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Processing month. Sql_Select_Set uses it to derive stuki and to pick the era row joined as
    ''' gm2.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal year date. It drives the WHERE filter on NENDO, every era label column, and the era
    ''' row joined as gm1.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private g保険者選択 As Integer
    Private g内訳CD As Integer
    Private g被保CD As Integer
    Private gS_TUKI As Date
    Private gE_TUKI As Date
    Private gchkkey As String
    Private gupdchk(8) As String


    '   共通クラス
    Private cm As New ClsCommon

    '    共通変数
    Private pm As ClsCommon.Param_Struct = Nothing   '   Aspx ﾊﾟﾗﾒｰﾀー 格納構造体


    ''' <summary>
    ''' Runs on every request. It builds the SQL from the session values, runs it over the "kokuho"
    ''' ODBC connection, renders the report and ends the response.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sops As OdbcDatabase
        Dim ds As DataSet
        Dim rd As Microsoft.Reporting.WebForms.ReportDataSource
        Dim sopspath As String
        Dim sql As String

        ' Response.Redirect with one argument ends the response, so nothing below runs when the
        ' session has expired and pm stays Nothing.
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

        ' 点検作業追加
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        ' Concatenates year, year-month, a 2-digit prefecture code, a 3-digit insurer code and a
        ' 2-digit division. For example, fiscal year 2023, month 2023-06, prefecture 5, insurer 12
        ' and division 1 give "2023" "202306" "05" "012" "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        'NO199 変更------------------------------------------------------------START

        sopspath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")


        ' 帳票表示
        sops = New OdbcDatabase
        '
        ds = New DataSet("DataSet1")
        rd = New Microsoft.Reporting.WebForms.ReportDataSource
        ' Built before the Try block, so it depends only on the fields copied above and not on the
        ' connection.
        sql = Sql_Select_Set()
        Try
            sops.Connect("kokuho")
            ds = sops.ExecuteSql3(sql, -1)

            ' Clears any earlier report definition and data sources, so the data source added
            ' below is the only one bound.
            ReportViewer1.Reset()
            ' The report file is resolved from the physical application root mapped above.
            ReportViewer1.LocalReport.ReportPath = sopspath & "ﾁｪｯｸ表B2印3.rdlc"

            ' This name has to match the dataset name declared inside the RDLC file, or the report
            ' finds no data. Only the first table of the result is bound.
            rd.Name = "DataSet1"
            rd.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rd)

            Dim bytes As Byte()
            ' Renders the whole report in memory as a PDF byte array, using default device info
            ' and ignoring the outputs for MIME type, encoding, extension, streams and warnings.
            bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) ' LocalReportが持っているRenderメソッドで Mimeタイプ を指定して、バイト配列で取得する
            Response.ContentType = "Application/pdf"   ' Mimeタイプのレスポンス作る
            Response.BinaryWrite(bytes)   '  ブラウザへ渡す
            ' Response.End raises ThreadAbortException, which the first Catch swallows. The
            ' Finally block still runs, so the ODBC connection is closed even after a successful
            ' render.
            Response.End()


            ds.Dispose()
            rd = Nothing

        Catch ex2 As System.Threading.ThreadAbortException
            '    処理なし
        Catch ex As Exception
            ' Any other failure, such as a SQL error, a missing report file or no table returned,
            ' is written into the page as an alert instead of a PDF.
            JMsgBox("Page_Load", ex.Message)
        Finally
            sops.Disconnect()
        End Try

        'NO199---------------------------------------------------------------------END

    End Sub

    ''' <summary>
    ''' Builds the report query by string concatenation from the page fields. Table columns are
    ''' aliased with a tb1_ prefix, and computed Japanese-era labels are added as literal string
    ''' columns, so the report receives them as data.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""
        '
        Dim stuki As Date
        '
        ''   共通項目
        ''SELECT項目
        strSQL = "select "
        strSQL = strSQL & " tb1.T91 as tb1_T91"
        strSQL = strSQL & ",tb1.T92 as tb1_T92"
        strSQL = strSQL & ",tb1.T93 as tb1_T93"
        strSQL = strSQL & ",tb1.T94 as tb1_T94"
        strSQL = strSQL & ",tb1.T101 as tb1_T101"
        strSQL = strSQL & ",tb1.T102 as tb1_T102"
        strSQL = strSQL & ",tb1.T103 as tb1_T103"
        strSQL = strSQL & ",tb1.T104 as tb1_T104"
        strSQL = strSQL & ",tb1.T111 as tb1_T111"
        strSQL = strSQL & ",tb1.T112 as tb1_T112"
        strSQL = strSQL & ",tb1.T113 as tb1_T113"
        strSQL = strSQL & ",tb1.T114 as tb1_T114"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.ALL_OK as tb1_ALL_OK"
        strSQL = strSQL & ",tb1.T121 as tb1_T121"
        strSQL = strSQL & ",tb1.T122 as tb1_T122"
        strSQL = strSQL & ",tb1.T123 as tb1_T123"
        strSQL = strSQL & ",tb1.T124 as tb1_T124"
        strSQL = strSQL & ",tb1.T131 as tb1_T131"
        strSQL = strSQL & ",tb1.T132 as tb1_T132"
        strSQL = strSQL & ",tb1.T133 as tb1_T133"
        strSQL = strSQL & ",tb1.T134 as tb1_T134"
        strSQL = strSQL & ",tb1.T144 as tb1_T144"
        strSQL = strSQL & ",tb1.T141 as tb1_T141"
        strSQL = strSQL & ",tb1.T142 as tb1_T142"
        strSQL = strSQL & ",tb1.T143 as tb1_T143"
        strSQL = strSQL & ",tb1.T150 as tb1_T150"
        strSQL = strSQL & ",tb1.T151 as tb1_T151"
        strSQL = strSQL & ",tb1.T152 as tb1_T152"
        strSQL = strSQL & ",tb1.T153 as tb1_T153"
        strSQL = strSQL & ",tb1.T154 as tb1_T154"
        strSQL = strSQL & ",tb1.T155 as tb1_T155"
        strSQL = strSQL & ",tb1.T156 as tb1_T156"
        strSQL = strSQL & ",tb1.T161 as tb1_T161"
        strSQL = strSQL & ",tb1.T162 as tb1_T162"
        strSQL = strSQL & ",tb1.T163 as tb1_T163"
        strSQL = strSQL & ",tb1.T164 as tb1_T164"
        strSQL = strSQL & ",tb1.T171 as tb1_T171"
        strSQL = strSQL & ",tb1.T158 as tb1_T158"
        strSQL = strSQL & ",tb1.T174 as tb1_T174"
        strSQL = strSQL & ",tb1.T181 as tb1_T181"
        strSQL = strSQL & ",tb1.T182 as tb1_T182"
        strSQL = strSQL & ",tb1.T183 as tb1_T183"
        strSQL = strSQL & ",tb1.T184 as tb1_T184"
        strSQL = strSQL & ",tb1.T191 as tb1_T191"
        strSQL = strSQL & ",tb1.T192 as tb1_T192"
        strSQL = strSQL & ",tb1.T193 as tb1_T193"
        strSQL = strSQL & ",tb1.T194 as tb1_T194"
        strSQL = strSQL & ",tb1.T190 as tb1_T190"
        strSQL = strSQL & ",tb1.T120 as tb1_T120"
        strSQL = strSQL & ",tb1.T195 as tb1_T195"
        strSQL = strSQL & ",tb1.T196 as tb1_T196"
        strSQL = strSQL & ",tb1.T198 as tb1_T198"
        strSQL = strSQL & ",tb1.T172 as tb1_T172"
        strSQL = strSQL & ",tb1.T173 as tb1_T173"
        strSQL = strSQL & ",tb1.T136 as tb1_T136"
        strSQL = strSQL & ",tb1.T138 as tb1_T138"
        strSQL = strSQL & ",tb1.T135 as tb1_T135"
        strSQL = strSQL & ",tb1.T125 as tb1_T125"
        strSQL = strSQL & ",tb1.T943 as tb1_T943"
        strSQL = strSQL & ",tb1.T944 as tb1_T944"
        strSQL = strSQL & ",tb1.T945 as tb1_T945"
        strSQL = strSQL & ",tb1.T946 as tb1_T946"
        strSQL = strSQL & ",tb1.T947 as tb1_T947"
        strSQL = strSQL & ",tb1.T948 as tb1_T948"
        strSQL = strSQL & ",tb1.T949 as tb1_T949"
        strSQL = strSQL & ",tb1.T950 as tb1_T950"
        strSQL = strSQL & ",tb1.T951 as tb1_T951"
        strSQL = strSQL & ",tb1.T952 as tb1_T952"
        strSQL = strSQL & ",tb1.T953 as tb1_T953"

        strSQL = strSQL & ",tb1.T939 as tb1_T939"
        strSQL = strSQL & ",tb1.T940 as tb1_T940"
        strSQL = strSQL & ",tb1.T941 as tb1_T941"
        strSQL = strSQL & ",tb1.T942 as tb1_T942"

        ' GetWarekiR converts the fiscal year date into its Japanese era form, and the same value
        ' is used for both ends of the label.
        strSQL = strSQL & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ) & ".1月～" & cm.GetWarekiR(gﾈﾝﾄﾞ) & ".3月支給決定分' as T159"

        ' 精密チェック B2
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("y", -1, gﾈﾝﾄﾞ)) & ".12月～" & cm.GetWarekiR(gﾈﾝﾄﾞ) & ".2月診療分' as T139"
        ' The date is shifted forward five months before conversion. For example, a fiscal year
        ' date of 2023-11-01 becomes 2024-04-01, so the label shows 2024's era year.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度' as 年度R"

        ' Spaces are stripped from each era string. Wareki1 to Wareki5 label the next one to five
        ' years after the fiscal year.
        strSQL = strSQL & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"

        ' 精密チェック 和暦２(-1年)
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        ' Together with Wareki01 above, these label one to five years before the fiscal year.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive, otherwise the current one, zero-padded to
        ' three digits. An old code of 7 gives "007". A NULL or 0 old code falls to the current
        ' code.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        ' And binds tighter than Or, so the test is insurer 1–299, 0 or 999. With a month of
        ' 2024-06-01, insurer 150 gives 2024-03-01 and insurer 300 gives 2024-04-01.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                     DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Embedded through the Date's default string conversion, which follows the server culture,
        ' unlike the yyyyMMdd form used in the gm3 join.
        strSQL = strSQL & ",'" & stuki & "' as stuki"

        'FROM
        strSQL = strSQL & " from ﾁｪｯｸ表B as tb1"

        ' Left joins keep every check-table row even when no master row matches. The master
        ' columns are then NULL.
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join selects the era whose SDATE..EDATE range covers the given date,
        ' comparing yyyyMMdd strings. If no range covers it, the era columns are NULL. Overlapping
        ' ranges would duplicate report rows.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        '世帯主データ抽出
        strSQL = strSQL & "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        'ORDER BY
        strSQL = strSQL & " ORDER BY tb1.hcd "

        ' Terminates the single statement before it is passed to ExecuteSql3.
        strSQL = strSQL & ";"
        '
        Return strSQL
        '
    End Function

    ''' <summary>
    ''' Shows two messages in one browser alert, joined by a newline.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, pMsg2 As String)
        Dim strHTML As String
        strHTML = "<script language=javascript>"
        ' Both parts are JavaScript-string-encoded, so quotes or line breaks in an exception
        ' message cannot end the alert literal early.
        strHTML = strHTML & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strHTML = strHTML & "</script>"

        ' Written directly to the response, so the script appears ahead of any page markup
        ' rendered afterwards.
        Response.Write(strHTML)

    End Sub


End Class
