Option Explicit On

Partial Public Class 移送費印1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from the session parameter structure on every Page_Load; none of these fields keep
    ''' values between requests.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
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

    ''' <summary>
    ''' Composite key: four-digit fiscal year, then yyyyMM of the target month, prefecture number
    ''' padded to 2 digits, insurer number to 3 and division to 2.
    ''' </summary>
    Private gchkkey As String

    Private gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションタイムアウト
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response by raising
            ' ThreadAbortException, so nothing below runs when the session has expired.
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

        ' Example: fiscal year 2020, month 2021-03, prefecture 5, insurer 12, division 1 gives
        ' "2020" & "202103" & "05" & "012" & "01" = "20202021030501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root; the .rdlc report definition is loaded from this
        ' folder.
        Dim rtPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim dbCls As New OdbcDatabase, ds As System.Data.DataSet = New System.Data.DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim sql As String
        sql = Sql_Select_Set()
        Try
            'データベース接続オープン
            dbCls.Connect("kokuho")

            '印刷処理
            ds = dbCls.ExecuteSql3(sql, -1)

            ' Reset clears any earlier report definition and data sources, so the DataSources.Add
            ' below starts from an empty list.
            Me.ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rtPath & "移送費印1.rdlc"

            ' The name must match the dataset name declared inside 移送費印1.rdlc, or the report finds
            ' no data for its fields.
            rds.Name = "DataSet1"
            ' Only the first result table is bound; every report field comes from the single
            ' SELECT built by Sql_Select_Set.
            rds.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim MyReportType = "PDF"
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim fileNameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim Warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' Renders the whole report to PDF bytes with default device settings; the out
            ' parameters are filled by Render but not used afterwards.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render(MyReportType, Nothing, mimeType, encoding, fileNameExtension, streams, Warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, caught by the empty handler below, so the
            ' two cleanup lines after it are not reached while Finally still disconnects.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, from connecting, querying or rendering, is reported to the
            ' browser as a script alert.
            JMsgBox("Page_Load", ex.Message)
        Finally
            'データベース切断
            dbCls.Disconnect()
        End Try
    End Sub
    '**************************************
    '**           SQL編集処理            **
    '**************************************
    Private Function Sql_Select_Set() As String

        ' Returns one SELECT over 秋田移送費 for the session's month, prefecture, insurer and division,
        ' with era labels added as extra columns.
        Dim Sql As String = ""
        Sql = "select "
        Sql += " tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TUKI as tb1_TUKI"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.IK11 as tb1_IK11"
        Sql += ",tb1.IK12 as tb1_IK12"
        Sql += ",tb1.IK13 as tb1_IK13"
        Sql += ",tb1.IK14 as tb1_IK14"
        Sql += ",tb1.IK15 as tb1_IK15"
        Sql += ",tb1.IK41 as tb1_IK41"
        Sql += ",tb1.IK31 as tb1_IK31"
        Sql += ",tb1.IK32 as tb1_IK32"
        Sql += ",tb1.IK33 as tb1_IK33"
        Sql += ",tb1.IK34 as tb1_IK34"
        Sql += ",tb1.IK35 as tb1_IK35"
        Sql += ",tb1.IK21 as tb1_IK21"
        Sql += ",tb1.IK22 as tb1_IK22"
        Sql += ",tb1.IK23 as tb1_IK23"
        Sql += ",tb1.IK24 as tb1_IK24"
        Sql += ",tb1.IK25 as tb1_IK25"
        ' Era label for two months before each row's TUKI: the GENGO row whose SDATE..EDATE covers
        ' that date gives the era name, and era year = calendar year − start year + 1, each number
        ' left-padded with spaces to width 2. Example: TUKI 2021-03-01 with an era starting
        ' 20190501 gives 2021−2019+1 = 3, shown as " 3年 1月".
        Sql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        '和暦
        Sql += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        ' Era labels for the fiscal year and the five years after and before it are computed here
        ' in VB, spaces removed, and returned as constant columns on every row.
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"

        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        Sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        Sql += ", hm1.TNM as hm1_TNM"
        Sql += ", hm1.HNM as hm1_HNM"
        Sql += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when one is set (greater than 0), else the current one,
        ' zero-padded to three digits: 7 becomes '007'.
        Sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        Sql += ", gm1.GENGO as gm1_GENGO"
        Sql += ", gm1.SDATE as gm1_SDATE"
        Sql += ", gm2.GENGO as gm2_GENGO"
        Sql += ", gm2.SDATE as gm2_SDATE"
        Sql += ", gm3.GENGO as gm3_GENGO"
        Sql += ", gm3.SDATE as gm3_SDATE"
        ''対象 "ST月 の 算出
        Dim sDate As Date
        ' Same two-month offset as tb1_TUKI2: month 2021-03-01 gives 2021-01-01.
        sDate = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        Sql += ",'" & sDate & "' as stuki"
        Sql += ", tb1.DIV as tb1_DIV"

        Sql += " from 秋田移送費 as tb1"
        Sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These GENGO joins do not refer to tb1; each picks the era whose yyyyMMdd range contains
        ' the given date, and string order matches date order. If several rows match, every data
        ' row repeats.
        Sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql += " left join GENGO as gm3 on gm3.SDATE <= '" & sDate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sDate.ToString("yyyyMMdd") & "'"
        ' Restricts rows to the session's target month, prefecture, insurer and division.
        Sql += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        Sql += "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        Sql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        Sql += "   and   tb1.DIV =  " & gdiv
        Sql += " ORDER BY tb1.hcd "
        Sql += ";"

        Return Sql
    End Function

    '***************************************
    '**           Msgbox表示処理          **
    '** pMsg1 : メッセージタイトル        **
    '** pMsg2 : メッセージ内容            **
    '***************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks so the text cannot end the alert
        ' literal early; the \n puts the title and message on separate lines.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"
        Response.Write(msg)
    End Sub

End Class
