' Renders a PDF report from one SQL query and streams it to the browser. On load, the page copies
' request parameters from the session into fields. Sql_Select_Set reads those fields, so it must
' run after they are filled. The query joins five monthly tables with master tables, runs over
' ODBC, and its first result table is bound to a local RDLC report, which is rendered as PDF and
' written to the response. If anything other than the normal end of the response fails, JMsgBox
' writes a JavaScript alert instead.
Imports Microsoft.Reporting.WebForms
Imports System.Data.Odbc

Public Class GC0印53_AK
    Inherits System.Web.UI.Page

    Dim guserid As String
    ''' <summary>
    ''' The prefecture code, insurer code, year and month below are all copied from the session in
    ''' Page_Load. They are then placed directly into the SQL text built by Sql_Select_Set.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' An upper bound of 8 declares nine elements, indexed 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    ''' <summary>
    ''' This starts as a fresh structure and is replaced by the session's copy on every load that
    ''' has a session.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect with one argument ends the request by raising ThreadAbortException, so
        ' nothing below runs when the session has no parameters.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Copies into page fields because Sql_Select_Set takes no arguments and reads these values
        ' directly.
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


        ' Builds a key from fixed-width parts. For example, year 2020-04-01, month 2020-05-01,
        ' prefecture 13, insurer 5 and div 1 give "2020" & "202005" & "13" & "005" & "01" =
        ' "20202020051300501". The d2 and d3 formats pad with zeros but do not truncate, so
        ' insurer 1234 yields four digits and lengthens the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Maps the application root with a trailing slash, so appending the .rdlc file name below
        ' gives a full physical path.
        Dim spath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim cnDb As New OdbcDatabase
        Dim ds As New DataSet("DataSet1")
        Dim dsrep As New ReportDataSource
        ' The SQL is built outside the Try, so an exception here is not turned into an alert and
        ' the Finally block does not run for it.
        Dim selectSql As String = Sql_Select_Set()
        Try
            cnDb.Connect("kokuho")
            ' Only the first table of the returned DataSet is handed to the report.
            ds = cnDb.ExecuteSql3(selectSql, -1)

            ' Reset clears any earlier report definition and data sources, so the path and the
            ' single "DataSet1" source set next are the only ones used. That name must match the
            ' dataset name in the RDLC file.
            ReportViewer1.Reset()

            'レポートファイルのパス指定
            ReportViewer1.LocalReport.ReportPath = spath & "GC0印53_AK.rdlc"
            'レポート データソースの名前
            dsrep.Name = "DataSet1"
            'レポートのデータソースの値
            dsrep.Value = ds.Tables.Item(0)
            'レポートに データセットを追加する
            ReportViewer1.LocalReport.DataSources.Add(dsrep)

            ' These are ByRef outputs that Render fills in. None of them is read afterwards.
            Dim mimetype As String = Nothing              ' MIME type
            Dim encoding As String = Nothing
            Dim filenameExtension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing

            ' Passing Nothing as device info renders with default PDF settings. The whole document
            ' is produced in memory as one byte array.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimetype, encoding, filenameExtension, streamids, warnings)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the request by raising ThreadAbortException. That exception is
            ' caught by the empty handler below, so the client receives only the PDF bytes, and
            ' the Finally block still disconnects.
            Response.End()

            ds.Dispose()
            dsrep = Nothing

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' Any other failure, such as a connect, query or render error, becomes a browser
            ' alert. The Finally block still calls Disconnect, even when Connect itself failed.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            cnDb.Disconnect()
        End Try
    End Sub

    '***********************************************************************************
    '      機能: FromからSQL文作成
    '      引数: なし
    '  戻り値:sSelectSql
    '      備考:
    ' 
    '***********************************************************************************
    Private Function Sql_Select_Set() As String

        ' Gives the function a defined result before the text is built. It is overwritten with the
        ' full statement at the end.
        Sql_Select_Set = ""

        Dim sSelectSql As String = ""
        sSelectSql = "select "

        ' Every column is aliased with its table prefix, such as tb1_ or hm1_. This keeps
        ' same-named columns distinct in the DataTable and in the report fields, for example TNM
        ' from both hm1 and tm1.
        sSelectSql = sSelectSql & " tb1.NENDO as tb1_NENDO"
        sSelectSql = sSelectSql & ",tb1.TUKI as tb1_TUKI"
        sSelectSql = sSelectSql & ",tb1.TCD as tb1_TCD"
        sSelectSql = sSelectSql & ",tb1.HCD as tb1_HCD"

        sSelectSql = sSelectSql & ",tb1.G0C075 as tb1_G0C075"
        sSelectSql = sSelectSql & ",tb1.G0C076 as tb1_G0C076"
        sSelectSql = sSelectSql & ",tb1.G0C077 as tb1_G0C077"
        sSelectSql = sSelectSql & ",tb1.G0C078 as tb1_G0C078"
        sSelectSql = sSelectSql & ",tb1.G0C079 as tb1_G0C079"
        sSelectSql = sSelectSql & ",tb1.G0C080 as tb1_G0C080"
        sSelectSql = sSelectSql & ",tb1.G0C081 as tb1_G0C081"
        sSelectSql = sSelectSql & ",tb1.G0C082 as tb1_G0C082"
        sSelectSql = sSelectSql & ",tb1.G0C083 as tb1_G0C083"
        sSelectSql = sSelectSql & ",tb1.G0C084 as tb1_G0C084"
        sSelectSql = sSelectSql & ",tb1.G0C085 as tb1_G0C085"
        sSelectSql = sSelectSql & ",tb1.G0C086 as tb1_G0C086"
        sSelectSql = sSelectSql & ",tb1.G0C087 as tb1_G0C087"
        sSelectSql = sSelectSql & ",tb1.G0C088 as tb1_G0C088"
        sSelectSql = sSelectSql & ",tb1.G0C089 as tb1_G0C089"
        sSelectSql = sSelectSql & ",tb1.G0C107 as tb1_G0C107"
        sSelectSql = sSelectSql & ",tb1.G0C108 as tb1_G0C108"
        sSelectSql = sSelectSql & ",tb1.G0C109 as tb1_G0C109"
        sSelectSql = sSelectSql & ",tb1.G0C110 as tb1_G0C110"
        sSelectSql = sSelectSql & ",tb1.G0C111 as tb1_G0C111"
        sSelectSql = sSelectSql & ",tb1.G0C112 as tb1_G0C112"
        sSelectSql = sSelectSql & ",tb1.G0C090 as tb1_G0C090"
        sSelectSql = sSelectSql & ",tb1.G0C091 as tb1_G0C091"
        sSelectSql = sSelectSql & ",tb1.G0C092 as tb1_G0C092"
        sSelectSql = sSelectSql & ",tb1.MSG301 as tb1_MSG301"
        sSelectSql = sSelectSql & ",tb1.MSG302 as tb1_MSG302"
        sSelectSql = sSelectSql & ",tb1.MSG303 as tb1_MSG303"

        sSelectSql = sSelectSql & ",tb2.G0C438 as tb2_G0C438"
        sSelectSql = sSelectSql & ",tb2.G0C439 as tb2_G0C439"
        sSelectSql = sSelectSql & ",tb2.G0C440 as tb2_G0C440"
        sSelectSql = sSelectSql & ",tb2.G0C441 as tb2_G0C441"
        sSelectSql = sSelectSql & ",tb2.G0C442 as tb2_G0C442"
        sSelectSql = sSelectSql & ",tb2.G0C443 as tb2_G0C443"
        sSelectSql = sSelectSql & ",tb2.G0C444 as tb2_G0C444"
        sSelectSql = sSelectSql & ",tb2.G0C445 as tb2_G0C445"
        sSelectSql = sSelectSql & ",tb2.G0C446 as tb2_G0C446"
        sSelectSql = sSelectSql & ",tb2.G0C447 as tb2_G0C447"
        sSelectSql = sSelectSql & ",tb2.G0C448 as tb2_G0C448"
        sSelectSql = sSelectSql & ",tb2.G0C449 as tb2_G0C449"
        sSelectSql = sSelectSql & ",tb2.G0C450 as tb2_G0C450"
        sSelectSql = sSelectSql & ",tb2.G0C451 as tb2_G0C451"
        sSelectSql = sSelectSql & ",tb2.G0C452 as tb2_G0C452"
        sSelectSql = sSelectSql & ",tb2.G0C454 as tb2_G0C454"
        sSelectSql = sSelectSql & ",tb2.G0C455 as tb2_G0C455"
        sSelectSql = sSelectSql & ",tb2.G0C456 as tb2_G0C456"
        sSelectSql = sSelectSql & ",tb2.G0C457 as tb2_G0C457"
        sSelectSql = sSelectSql & ",tb2.G0C458 as tb2_G0C458"
        sSelectSql = sSelectSql & ",tb2.G0C459 as tb2_G0C459"
        sSelectSql = sSelectSql & ",tb2.G0C460 as tb2_G0C460"
        sSelectSql = sSelectSql & ",tb2.G0C461 as tb2_G0C461"
        sSelectSql = sSelectSql & ",tb2.G0C453 as tb2_G0C453"

        sSelectSql = sSelectSql & ",tb3.G0C462 as tb3_G0C462"
        sSelectSql = sSelectSql & ",tb3.G0C463 as tb3_G0C463"
        sSelectSql = sSelectSql & ",tb3.G0C464 as tb3_G0C464"
        sSelectSql = sSelectSql & ",tb3.G0C465 as tb3_G0C465"
        sSelectSql = sSelectSql & ",tb3.G0C466 as tb3_G0C466"
        sSelectSql = sSelectSql & ",tb3.G0C467 as tb3_G0C467"
        sSelectSql = sSelectSql & ",tb3.G0C468 as tb3_G0C468"

        sSelectSql = sSelectSql & ",tb3.G0C469 as tb3_G0C469"
        sSelectSql = sSelectSql & ",tb3.G0C470 as tb3_G0C470"
        sSelectSql = sSelectSql & ",tb3.G0C471 as tb3_G0C471"
        sSelectSql = sSelectSql & ",tb3.G0C472 as tb3_G0C472"
        sSelectSql = sSelectSql & ",tb3.G0C473 as tb3_G0C473"
        sSelectSql = sSelectSql & ",tb3.G0C474 as tb3_G0C474"

        sSelectSql = sSelectSql & ",tb3.G0C475 as tb3_G0C475"
        sSelectSql = sSelectSql & ",tb3.G0C476 as tb3_G0C476"
        sSelectSql = sSelectSql & ",tb3.G0C477 as tb3_G0C477"
        sSelectSql = sSelectSql & ",tb3.G0C478 as tb3_G0C478"
        sSelectSql = sSelectSql & ",tb3.G0C479 as tb3_G0C479"
        sSelectSql = sSelectSql & ",tb3.G0C480 as tb3_G0C480"
        sSelectSql = sSelectSql & ",tb3.G0C481 as tb3_G0C481"

        sSelectSql = sSelectSql & ",tb3.G0C482 as tb3_G0C482"
        sSelectSql = sSelectSql & ",tb3.G0C483 as tb3_G0C483"
        sSelectSql = sSelectSql & ",tb3.G0C484 as tb3_G0C484"
        sSelectSql = sSelectSql & ",tb3.G0C485 as tb3_G0C485"

        sSelectSql = sSelectSql & ",tb4.G0C486 as tb4_G0C486"
        sSelectSql = sSelectSql & ",tb4.G0C487 as tb4_G0C487"
        sSelectSql = sSelectSql & ",tb4.G0C488 as tb4_G0C488"
        sSelectSql = sSelectSql & ",tb4.G0C489 as tb4_G0C489"
        sSelectSql = sSelectSql & ",tb4.G0C490 as tb4_G0C490"
        sSelectSql = sSelectSql & ",tb4.G0C491 as tb4_G0C491"
        sSelectSql = sSelectSql & ",tb4.G0C492 as tb4_G0C492"

        sSelectSql = sSelectSql & ",tb4.G0C493 as tb4_G0C493"
        sSelectSql = sSelectSql & ",tb4.G0C494 as tb4_G0C494"
        sSelectSql = sSelectSql & ",tb4.G0C495 as tb4_G0C495"
        sSelectSql = sSelectSql & ",tb4.G0C496 as tb4_G0C496"
        sSelectSql = sSelectSql & ",tb4.G0C497 as tb4_G0C497"
        sSelectSql = sSelectSql & ",tb4.G0C498 as tb4_G0C498"
        sSelectSql = sSelectSql & ",tb4.G0C499 as tb4_G0C499"

        sSelectSql = sSelectSql & ",tb4.G0C500 as tb4_G0C500"
        sSelectSql = sSelectSql & ",tb4.G0C501 as tb4_G0C501"
        sSelectSql = sSelectSql & ",tb4.G0C502 as tb4_G0C502"
        sSelectSql = sSelectSql & ",tb4.G0C503 as tb4_G0C503"
        sSelectSql = sSelectSql & ",tb4.G0C504 as tb4_G0C504"
        sSelectSql = sSelectSql & ",tb4.G0C505 as tb4_G0C505"
        sSelectSql = sSelectSql & ",tb4.G0C506 as tb4_G0C506"

        sSelectSql = sSelectSql & ",tb4.G0C507 as tb4_G0C507"
        sSelectSql = sSelectSql & ",tb4.G0C508 as tb4_G0C508"
        sSelectSql = sSelectSql & ",tb4.G0C509 as tb4_G0C509"

        sSelectSql = sSelectSql & ",tb5.G0C603 as tb5_G0C603"
        sSelectSql = sSelectSql & ",tb5.G0C604 as tb5_G0C604"
        sSelectSql = sSelectSql & ",tb5.G0C605 as tb5_G0C605"
        sSelectSql = sSelectSql & ",tb5.G0C606 as tb5_G0C606"
        sSelectSql = sSelectSql & ",tb5.G0C607 as tb5_G0C607"
        sSelectSql = sSelectSql & ",tb5.G0C608 as tb5_G0C608"
        sSelectSql = sSelectSql & ",tb5.G0C609 as tb5_G0C609"

        sSelectSql = sSelectSql & ",tb5.G0C610 as tb5_G0C610"
        sSelectSql = sSelectSql & ",tb5.G0C611 as tb5_G0C611"
        sSelectSql = sSelectSql & ",tb5.G0C612 as tb5_G0C612"
        sSelectSql = sSelectSql & ",tb5.G0C613 as tb5_G0C613"
        sSelectSql = sSelectSql & ",tb5.G0C614 as tb5_G0C614"
        sSelectSql = sSelectSql & ",tb5.G0C615 as tb5_G0C615"
        sSelectSql = sSelectSql & ",tb5.G0C616 as tb5_G0C616"

        sSelectSql = sSelectSql & ",tb5.G0C617 as tb5_G0C617"
        sSelectSql = sSelectSql & ",tb5.G0C618 as tb5_G0C618"
        sSelectSql = sSelectSql & ",tb5.G0C619 as tb5_G0C619"
        sSelectSql = sSelectSql & ",tb5.G0C620 as tb5_G0C620"
        sSelectSql = sSelectSql & ",tb5.G0C621 as tb5_G0C621"
        sSelectSql = sSelectSql & ",tb5.G0C622 as tb5_G0C622"
        sSelectSql = sSelectSql & ",tb5.G0C623 as tb5_G0C623"

        sSelectSql = sSelectSql & ",tb5.G0C624 as tb5_G0C624"
        sSelectSql = sSelectSql & ",tb5.G0C625 as tb5_G0C625"
        sSelectSql = sSelectSql & ",tb5.G0C626 as tb5_G0C626"

        sSelectSql = sSelectSql & ", hm1.TNM as hm1_TNM"
        sSelectSql = sSelectSql & ", hm1.HNM as hm1_HNM"
        sSelectSql = sSelectSql & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive, otherwise the current one. Both are
        ' zero-padded to three digits with no leading blank, so 7 becomes "007".
        sSelectSql = sSelectSql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sSelectSql = sSelectSql & ", jm1.印刷F as jm1_印刷F"
        sSelectSql = sSelectSql & ", jm1.ﾁｪｯｸ日付 as jm1_ﾁｪｯｸ日付"
        ' The time column is returned as a 24-hour text string such as "14:05:09", so the report
        ' receives text rather than a time value.
        sSelectSql = sSelectSql & ", to_char(jm1.ﾁｪｯｸ時間,'HH24:MI:SS') as jm1_ﾁｪｯｸ時間"
        sSelectSql = sSelectSql & ", sm1.NAME as sm1_NAME"
        sSelectSql = sSelectSql & ", gm1.GENGO as gm1_GENGO"
        sSelectSql = sSelectSql & ", gm1.SDATE as gm1_SDATE"
        sSelectSql = sSelectSql & ", gm2.GENGO as gm2_GENGO"
        sSelectSql = sSelectSql & ", gm2.SDATE as gm2_SDATE"

        ' The four inner joins on TCD, HCD and TUKI keep a row only when all five monthly tables
        ' have that key. The left joins keep the row even when a master record is missing, leaving
        ' its columns null.
        sSelectSql = sSelectSql & " from GETUC0_AK as tb1"
        sSelectSql = sSelectSql & " inner join GETUC02_AK as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        sSelectSql = sSelectSql & " inner join GETUC03_AK as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI"
        sSelectSql = sSelectSql & " inner join GETUC04_AK as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI"
        sSelectSql = sSelectSql & " inner join GETUC05_AK as tb5 on tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD and tb1.TUKI =  tb5.TUKI"
        sSelectSql = sSelectSql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSelectSql = sSelectSql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Only status rows with DIV 'G' are matched, and only creator rows with SCD 1 and DIV 'C'.
        sSelectSql = sSelectSql & " left join 状況F as jm1 on jm1.TUKI=tb1.TUKI and jm1.TCD=tb1.TCD and jm1.HCD=tb1.HCD and jm1.DIV='G'"
        sSelectSql = sSelectSql & " left join 作成者マスタ as sm1 on sm1.TCD=tb1.TCD and sm1.HCD=tb1.HCD and sm1.SCD=1 and sm1.DIV='C'"
        ' Matches the GENGO rows whose SDATE to EDATE range contains the date. Both sides are
        ' compared as fixed-width yyyyMMdd text, so the text order equals date order; for example,
        ' 20190501 <= 20200401 <= 20991231. gm1 uses the year date and gm2 uses the month date. If
        ' no row matches, those columns are null.
        sSelectSql = sSelectSql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sSelectSql = sSelectSql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' The month date is concatenated through Visual Basic's implicit Date-to-String
        ' conversion. This depends on the current culture, unlike the yyyyMMdd formats above. All
        ' values are placed directly into the SQL text rather than passed as parameters.
        sSelectSql = sSelectSql & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & _
                                           " and  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & _
                                           " and  tb1.HCD between 001 and 887 " & _
                                           " and  (( " & gikbn1.ToString() & " = 0  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & ")" & _
                                           "  or  ( " & gikbn1.ToString() & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.TCD and HCD = tb1.HCD)  = 1))"
        ' Orders rows by prefecture, then insurer, which is the order they appear in the report.
        sSelectSql = sSelectSql & " order by tb1.tcd, tb1.hcd"
        sSelectSql = sSelectSql & ";"

        Sql_Select_Set = sSelectSql
    End Function

    '*****************************************************************************************
    '   機能: JavaScriptへ渡す文字事項の「'」や「"」を除く
    '   引数: pMsg1  メッセージ１
    '         pMsg2  メッセージ２
    '   返値: 
    '     備考: 
    ' *****************************************************************************************
    Private Sub JMsgBox(
                  ByVal pMsg1 As String,
                  ByVal pMsg2 As String)

        'JavaScriptへ渡す文字事項の「'」や「"」を除く
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ' The quote and line-break removal above is needed because pMsg2 is embedded in a
        ' single-quoted JavaScript string. pMsg1 is not cleaned, and the only shown caller passes
        ' the constant "Page_Load".
        Dim sScript As String = "<script language=javascript>"
        ' The Visual Basic text "\n" is a literal backslash and n, which JavaScript reads as a
        ' line break between the two messages in the alert.
        sScript = sScript & "alert('" & pMsg1 & "\n" & pMsg2 & "');"
        sScript = sScript & "<" & "/script>"
        ' The script is written into the response at the current output position. After a failure
        ' in Page_Load, the alert appears in place of the PDF.
        Response.Write(sScript)
    End Sub
End Class
