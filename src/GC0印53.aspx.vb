' Builds a PDF report from database rows and writes it straight to the HTTP response instead of
' rendering a page. Page_Load copies the Param_Struct kept in session into page fields. It then
' asks Sql_Select_Set for one SELECT, runs it over the "kokuho" ODBC connection, binds the first
' result table to the local GC0印53.rdlc report, and renders it as PDF. Sql_Select_Set reads the
' fields that Page_Load fills, so it must be called only after they are set. Errors other than the
' abort raised by Response.End are shown as a JavaScript alert through JMsgBox.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Text           'ADD 2019/08/09
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Public Class GC0印53
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level copies of the session Param_Struct fields, refilled on every request by
    ''' Page_Load; Sql_Select_Set reads them to build its WHERE clause and GENGO joins.
    ''' </summary>
    Dim guserid As String
    'ReportViewer用
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String

    '抽出指定
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    ''' <summary>
    ''' Key built in Page_Load from the year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ and three
    ''' zero-padded numbers.
    ''' </summary>
    Dim gchkkey As String
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session Param_Struct the user is sent to the login page in timeout mode;
        ' Response.Redirect with one argument ends the request, so the copying below runs only
        ' with a valid pm.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '引数初期設定
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        '抽出指定
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        'チェックキー設定
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' Physical path of the application root; the .rdlc file is looked up directly under it.
        Dim fs As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim DbConText As New OdbcDatabase
        Dim ds As New DataSet("DataSet1")
        Dim rs As New ReportDataSource
        Dim sSqlStr As String

        'SQL作成（SELECT文）
        sSqlStr = Sql_Select_Set()

        Try
            ' Disconnect in Finally runs even when the query, rendering or Response.End throws, so
            ' the connection is closed on every path once this point is reached.
            DbConText.Connect("kokuho")

            'データセットへ取得データ格納
            ds = DbConText.ExecuteSql3(sSqlStr, -1)

            'レポート表示
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = fs & "GC0印53.rdlc"
            ' This name must match the dataset name declared inside the .rdlc file, or the report
            ' finds no data.
            rs.Name = "DataSet1"
            rs.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rs)

            'ＰＤＦ出力
            Dim mimeType As String
            ' Renders the whole report to PDF in memory with no device info; mimeType is filled by
            ' the call but the content type below is set explicitly.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF",
                                                                   Nothing,
                                                                   mimeType,
                                                                   Nothing,
                                                                   Nothing,
                                                                   Nothing,
                                                                   Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the page by raising ThreadAbortException. The first Catch
            ' swallows it so a finished PDF is not followed by an error alert, and Finally still
            ' disconnects.
            Response.End()

            ds.Dispose()
            rs = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, such as a connection, SQL or report error, is reported to the
            ' browser as an alert that names this method.
            Call JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            DbConText.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one SELECT over five monthly tables joined one-to-one on TCD, HCD and TUKI, plus
    ''' lookup tables. Each column is aliased with its table prefix, such as tb2_G0C438, so the
    ''' names stay unique in the DataTable and match the fields the report expects.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sSqlStr As String = ""

        sSqlStr = "select "

        sSqlStr &= " tb1.NENDO as tb1_NENDO"
        sSqlStr &= ",tb1.TUKI as tb1_TUKI"
        sSqlStr &= ",tb1.TCD as tb1_TCD"
        sSqlStr &= ",tb1.HCD as tb1_HCD"
        sSqlStr &= ",tb1.G0C075 as tb1_G0C075"
        sSqlStr &= ",tb1.G0C076 as tb1_G0C076"
        sSqlStr &= ",tb1.G0C077 as tb1_G0C077"
        sSqlStr &= ",tb1.G0C078 as tb1_G0C078"
        sSqlStr &= ",tb1.G0C079 as tb1_G0C079"
        sSqlStr &= ",tb1.G0C080 as tb1_G0C080"
        sSqlStr &= ",tb1.G0C081 as tb1_G0C081"
        sSqlStr &= ",tb1.G0C082 as tb1_G0C082"
        sSqlStr &= ",tb1.G0C083 as tb1_G0C083"
        sSqlStr &= ",tb1.G0C084 as tb1_G0C084"
        sSqlStr &= ",tb1.G0C085 as tb1_G0C085"
        sSqlStr &= ",tb1.G0C086 as tb1_G0C086"
        sSqlStr &= ",tb1.G0C087 as tb1_G0C087"
        sSqlStr &= ",tb1.G0C088 as tb1_G0C088"
        sSqlStr &= ",tb1.G0C089 as tb1_G0C089"

        sSqlStr &= ",tb1.G0C107 as tb1_G0C107"
        sSqlStr &= ",tb1.G0C108 as tb1_G0C108"
        sSqlStr &= ",tb1.G0C109 as tb1_G0C109"
        sSqlStr &= ",tb1.G0C110 as tb1_G0C110"
        sSqlStr &= ",tb1.G0C111 as tb1_G0C111"
        sSqlStr &= ",tb1.G0C112 as tb1_G0C112"

        sSqlStr &= ",tb1.G0C090 as tb1_G0C090"
        sSqlStr &= ",tb1.G0C091 as tb1_G0C091"
        sSqlStr &= ",tb1.G0C092 as tb1_G0C092"

        sSqlStr &= ",tb1.MSG301 as tb1_MSG301"
        sSqlStr &= ",tb1.MSG302 as tb1_MSG302"
        sSqlStr &= ",tb1.MSG303 as tb1_MSG303"

        sSqlStr &= ",tb2.G0C438 as tb2_G0C438"
        sSqlStr &= ",tb2.G0C439 as tb2_G0C439"
        sSqlStr &= ",tb2.G0C440 as tb2_G0C440"
        sSqlStr &= ",tb2.G0C441 as tb2_G0C441"
        sSqlStr &= ",tb2.G0C442 as tb2_G0C442"
        sSqlStr &= ",tb2.G0C443 as tb2_G0C443"
        sSqlStr &= ",tb2.G0C444 as tb2_G0C444"
        sSqlStr &= ",tb2.G0C445 as tb2_G0C445"
        sSqlStr &= ",tb2.G0C446 as tb2_G0C446"
        sSqlStr &= ",tb2.G0C447 as tb2_G0C447"
        sSqlStr &= ",tb2.G0C448 as tb2_G0C448"
        sSqlStr &= ",tb2.G0C449 as tb2_G0C449"
        sSqlStr &= ",tb2.G0C450 as tb2_G0C450"
        sSqlStr &= ",tb2.G0C451 as tb2_G0C451"
        sSqlStr &= ",tb2.G0C452 as tb2_G0C452"

        sSqlStr &= ",tb2.G0C454 as tb2_G0C454"
        sSqlStr &= ",tb2.G0C455 as tb2_G0C455"
        sSqlStr &= ",tb2.G0C456 as tb2_G0C456"
        sSqlStr &= ",tb2.G0C457 as tb2_G0C457"
        sSqlStr &= ",tb2.G0C458 as tb2_G0C458"
        sSqlStr &= ",tb2.G0C459 as tb2_G0C459"
        sSqlStr &= ",tb2.G0C460 as tb2_G0C460"
        sSqlStr &= ",tb2.G0C461 as tb2_G0C461"

        sSqlStr &= ",tb2.G0C453 as tb2_G0C453"

        sSqlStr &= ",tb3.G0C462 as tb3_G0C462"
        sSqlStr &= ",tb3.G0C463 as tb3_G0C463"
        sSqlStr &= ",tb3.G0C464 as tb3_G0C464"
        sSqlStr &= ",tb3.G0C465 as tb3_G0C465"
        sSqlStr &= ",tb3.G0C466 as tb3_G0C466"
        sSqlStr &= ",tb3.G0C467 as tb3_G0C467"
        sSqlStr &= ",tb3.G0C468 as tb3_G0C468"
        sSqlStr &= ",tb3.G0C469 as tb3_G0C469"
        sSqlStr &= ",tb3.G0C470 as tb3_G0C470"
        sSqlStr &= ",tb3.G0C471 as tb3_G0C471"
        sSqlStr &= ",tb3.G0C472 as tb3_G0C472"
        sSqlStr &= ",tb3.G0C473 as tb3_G0C473"
        sSqlStr &= ",tb3.G0C474 as tb3_G0C474"
        sSqlStr &= ",tb3.G0C475 as tb3_G0C475"
        sSqlStr &= ",tb3.G0C476 as tb3_G0C476"
        sSqlStr &= ",tb3.G0C477 as tb3_G0C477"
        sSqlStr &= ",tb3.G0C478 as tb3_G0C478"
        sSqlStr &= ",tb3.G0C479 as tb3_G0C479"
        sSqlStr &= ",tb3.G0C480 as tb3_G0C480"
        sSqlStr &= ",tb3.G0C481 as tb3_G0C481"
        sSqlStr &= ",tb3.G0C482 as tb3_G0C482"
        sSqlStr &= ",tb3.G0C483 as tb3_G0C483"
        sSqlStr &= ",tb3.G0C484 as tb3_G0C484"
        sSqlStr &= ",tb3.G0C485 as tb3_G0C485"

        sSqlStr &= ",tb4.G0C486 as tb4_G0C486"
        sSqlStr &= ",tb4.G0C487 as tb4_G0C487"
        sSqlStr &= ",tb4.G0C488 as tb4_G0C488"
        sSqlStr &= ",tb4.G0C489 as tb4_G0C489"
        sSqlStr &= ",tb4.G0C490 as tb4_G0C490"
        sSqlStr &= ",tb4.G0C491 as tb4_G0C491"
        sSqlStr &= ",tb4.G0C492 as tb4_G0C492"
        sSqlStr &= ",tb4.G0C493 as tb4_G0C493"
        sSqlStr &= ",tb4.G0C494 as tb4_G0C494"
        sSqlStr &= ",tb4.G0C495 as tb4_G0C495"
        sSqlStr &= ",tb4.G0C496 as tb4_G0C496"
        sSqlStr &= ",tb4.G0C497 as tb4_G0C497"
        sSqlStr &= ",tb4.G0C498 as tb4_G0C498"
        sSqlStr &= ",tb4.G0C499 as tb4_G0C499"
        sSqlStr &= ",tb4.G0C500 as tb4_G0C500"
        sSqlStr &= ",tb4.G0C501 as tb4_G0C501"
        sSqlStr &= ",tb4.G0C502 as tb4_G0C502"
        sSqlStr &= ",tb4.G0C503 as tb4_G0C503"
        sSqlStr &= ",tb4.G0C504 as tb4_G0C504"
        sSqlStr &= ",tb4.G0C505 as tb4_G0C505"
        sSqlStr &= ",tb4.G0C506 as tb4_G0C506"
        sSqlStr &= ",tb4.G0C507 as tb4_G0C507"
        sSqlStr &= ",tb4.G0C508 as tb4_G0C508"
        sSqlStr &= ",tb4.G0C509 as tb4_G0C509"

        sSqlStr &= ",tb5.G0C603 as tb5_G0C603"
        sSqlStr &= ",tb5.G0C604 as tb5_G0C604"
        sSqlStr &= ",tb5.G0C605 as tb5_G0C605"
        sSqlStr &= ",tb5.G0C606 as tb5_G0C606"
        sSqlStr &= ",tb5.G0C607 as tb5_G0C607"
        sSqlStr &= ",tb5.G0C608 as tb5_G0C608"
        sSqlStr &= ",tb5.G0C609 as tb5_G0C609"
        sSqlStr &= ",tb5.G0C610 as tb5_G0C610"
        sSqlStr &= ",tb5.G0C611 as tb5_G0C611"
        sSqlStr &= ",tb5.G0C612 as tb5_G0C612"
        sSqlStr &= ",tb5.G0C613 as tb5_G0C613"
        sSqlStr &= ",tb5.G0C614 as tb5_G0C614"
        sSqlStr &= ",tb5.G0C615 as tb5_G0C615"
        sSqlStr &= ",tb5.G0C616 as tb5_G0C616"
        sSqlStr &= ",tb5.G0C617 as tb5_G0C617"
        sSqlStr &= ",tb5.G0C618 as tb5_G0C618"
        sSqlStr &= ",tb5.G0C619 as tb5_G0C619"
        sSqlStr &= ",tb5.G0C620 as tb5_G0C620"
        sSqlStr &= ",tb5.G0C621 as tb5_G0C621"
        sSqlStr &= ",tb5.G0C622 as tb5_G0C622"
        sSqlStr &= ",tb5.G0C623 as tb5_G0C623"
        sSqlStr &= ",tb5.G0C624 as tb5_G0C624"
        sSqlStr &= ",tb5.G0C625 as tb5_G0C625"
        sSqlStr &= ",tb5.G0C626 as tb5_G0C626"

        sSqlStr &= ", hm1.TNM as hm1_TNM"
        sSqlStr &= ", hm1.HNM as hm1_HNM"
        sSqlStr &= ", tm1.TNM as tm1_TNM"
        ' Prints the old insurer code when one is set, otherwise the current one, as three digits:
        ' oldhcd 0 with hcd 7 gives "007", and oldhcd 12 gives "012".
        sSqlStr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sSqlStr &= ", jm1.印刷F as jm1_印刷F"
        sSqlStr &= ", jm1.ﾁｪｯｸ日付 as jm1_ﾁｪｯｸ日付"
        ' The check time is formatted as text, so the report receives "HH24:MI:SS" rather than a
        ' time value.
        sSqlStr &= ", to_char(jm1.ﾁｪｯｸ時間,'HH24:MI:SS') as jm1_ﾁｪｯｸ時間"
        sSqlStr &= ", sm1.NAME as sm1_NAME"
        sSqlStr &= ", gm1.GENGO as gm1_GENGO"
        sSqlStr &= ", gm1.SDATE as gm1_SDATE"
        sSqlStr &= ", gm2.GENGO as gm2_GENGO"
        sSqlStr &= ", gm2.SDATE as gm2_SDATE"

        sSqlStr &= " from GETUC0 as tb1"

        ' Inner joins: a GETUC0 row is reported only when GETUC02 through GETUC05 all have a row
        ' with the same TCD, HCD and TUKI.
        sSqlStr &= " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        sSqlStr &= " inner join GETUC03 as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI"
        sSqlStr &= " inner join GETUC04 as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI"
        sSqlStr &= " inner join GETUC05 as tb5 on tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD and tb1.TUKI =  tb5.TUKI"

        ' Lookup tables are left-joined, so a missing master, status or author row leaves its
        ' columns null instead of dropping the report row.
        sSqlStr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSqlStr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Status row is restricted to DIV 'G', and the author row to SCD 1 with DIV 'C'.
        sSqlStr &= " left join 状況F as jm1 on jm1.TUKI=tb1.TUKI and jm1.TCD=tb1.TCD and jm1.HCD=tb1.HCD and jm1.DIV='G'"
        sSqlStr &= " left join 作成者マスタ as sm1 on sm1.TCD=tb1.TCD and sm1.HCD=tb1.HCD and sm1.SCD=1 and sm1.DIV='C'"
        ' Picks the GENGO row whose SDATE to EDATE range contains gﾈﾝﾄﾞ, and gm2 does the same for
        ' gﾈﾝｹﾞﾂ. The comparison is done on yyyyMMdd text, which orders the same way as the dates
        ' because the width is fixed.
        sSqlStr &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sSqlStr &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' gikbn1 is inlined as a literal and selects the mode: 0 keeps only the insurer
        ' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 1 keeps every insurer whose SEL is 1 in its master row, and any other
        ' value matches no rows. HCD is always limited to 1 through 887 within the chosen TCD and
        ' month.
        sSqlStr &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & _
                   " and  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & _
                   " and  tb1.HCD between 001 and 887 " & _
                   " and  (( " & gikbn1.ToString() & " = 0  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & ")" & _
                   "  or  ( " & gikbn1.ToString() & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.TCD and HCD = tb1.HCD)  = 1))"

        ' Rows come out by TCD, then HCD, which sets the page order of the PDF.
        sSqlStr &= " order by tb1.tcd, tb1.hcd"

        sSqlStr &= ";"

        Return sSqlStr

    End Function

    ''' <summary>
    ''' Shows an alert in the browser by writing a script block to the response ahead of the page
    ''' output. pMsg2 has CR, LF and both quote characters removed so it cannot end the JavaScript
    ''' string literal early. pMsg1 is inserted unchanged, and "\n" puts the two messages on
    ''' separate lines of the alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        pMsg2 = pMsg2.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "").Replace("'", "").Replace("""", "")

        Dim sb As String = ""
        sb = "<script language=javascript>"
        sb &= "alert('" & pMsg1 & "\n" & pMsg2 & "');"
        sb &= "</scr" & "ipt>"

        Response.Write(sb)

    End Sub

End Class
