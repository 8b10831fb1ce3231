' Renders a PDF of the 食事差額 rows for one month, prefecture code, insurer number and division, all
' taken from the session's Param_Struct. Page_Load copies those session values into page fields
' and then calls Sql_Select_Set, which reads the fields to build one SELECT. The query result is
' bound as "DataSet1" to the local report 食事差額印.rdlc, and the rendered bytes are written directly
' to the response. Errors other than a thread abort are shown through JMsgBox as a browser alert.
' The fields must be filled before Sql_Select_Set runs, because the SQL text is built from them.
Imports System

Imports System.Data
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl

Imports Microsoft.Reporting.WebForms

Partial Public Class 食事差額印
    Inherits System.Web.UI.Page

    Private guserid As String

    ''' <summary>
    ''' These are refilled from the session Param_Struct on every load, so their values never carry
    ''' over between requests.
    ''' </summary>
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
    ''' Key of fixed-width parts: fiscal year, month, two-digit prefecture code, three-digit insurer
    ''' number and two-digit division.
    ''' </summary>
    Private gchkkey As String
    Private gupdchk(8) As String

    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without session parameters there is nothing to query, so the user is sent to the login
        ' page with mode=timeout.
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

        ' Example: gﾈﾝﾄﾞ 2020-04-01, gﾈﾝｹﾞﾂ 2020-05-01, prefecture 3, insurer 7, division 1 gives
        ' "2020" & "202005" & "03" & "007" & "01" = "20202020050300701".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '帳票メイン
        Dim server_root As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim getCon As New OdbcDatabase
        Dim dataset As New System.Data.DataSet("DataSet1")
        Dim reportdatasource As New Microsoft.Reporting.WebForms.ReportDataSource()
        ' Sql_Select_Set runs before the Try, so an exception while the text is being built is not
        ' handled below, and the Finally block does not run for it.
        Dim strSql As String = Sql_Select_Set()

        Try

            getCon.Connect("kokuho")

            ' The dataset created above is replaced by the one ExecuteSql3 returns, and only its
            ' first table is used.
            dataset = getCon.ExecuteSql3(strSql, -1)

            ' Reset clears any earlier report definition and data sources, so the single source
            ' added below is the only one bound.
            Me.ReportViewer1.Reset()

            Me.ReportViewer1.LocalReport.ReportPath = server_root & "食事差額印.rdlc"

            ' This name has to match the dataset name declared in the rdlc file, or the report
            ' cannot find its data.
            reportdatasource.Name = "DataSet1"
            reportdatasource.Value = dataset.Tables(0)
            Me.ReportViewer1.LocalReport.DataSources.Add(reportdatasource)
            ' The PDF format is requested with no device info, and the output parameters are
            ' ignored.
            Dim bytes As Byte() = Me.ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the request by raising ThreadAbortException, which is caught
            ' below, so execution leaves the Try block here.
            Response.End()

            dataset.Dispose()
            reportdatasource = Nothing

        Catch tha As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is reported to the browser as an alert that names this method.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' The connection is closed after every outcome, including the abort raised by
            ' Response.End.
            getCon.Disconnect()
        End Try


    End Sub
    ''' <summary>
    ''' Builds one SELECT statement as text, with every filter and lookup result concatenated
    ''' directly in. The column aliases are the field names the report expects.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim Sql As String = ""

        Sql = "select "
        Sql += " tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TUKI as tb1_TUKI"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"

        Sql += ",tb1.T11 as tb1_T11"
        Sql += ",tb1.T12 as tb1_T12"
        Sql += ",tb1.T14 as tb1_T14"
        Sql += ",tb1.T15 as tb1_T15"
        Sql += ",tb1.T16 as tb1_T16"
        Sql += ",tb1.T121 as tb1_T121"
        Sql += ",tb1.T21 as tb1_T21"
        Sql += ",tb1.T22 as tb1_T22"
        Sql += ",tb1.T24 as tb1_T24"
        Sql += ",tb1.T25 as tb1_T25"
        Sql += ",tb1.T26 as tb1_T26"
        Sql += ",tb1.T31 as tb1_T31"
        Sql += ",tb1.T32 as tb1_T32"
        Sql += ",tb1.T34 as tb1_T34"
        Sql += ",tb1.T35 as tb1_T35"
        Sql += ",tb1.T36 as tb1_T36"
        Sql += ",tb1.T41 as tb1_T41"
        Sql += ",tb1.T42 as tb1_T42"
        Sql += ",tb1.T44 as tb1_T44"
        Sql += ",tb1.T45 as tb1_T45"
        Sql += ",tb1.T46 as tb1_T46"
        Sql += ",tb1.T51 as tb1_T51"
        Sql += ",tb1.T52 as tb1_T52"
        Sql += ",tb1.T54 as tb1_T54"
        Sql += ",tb1.T55 as tb1_T55"
        Sql += ",tb1.T56 as tb1_T56"
        Sql += ",tb1.T61 as tb1_T61"
        Sql += ",tb1.T62 as tb1_T62"
        Sql += ",tb1.T64 as tb1_T64"
        Sql += ",tb1.T65 as tb1_T65"
        Sql += ",tb1.T66 as tb1_T66"
        Sql += ",tb1.T71 as tb1_T71"
        Sql += ",tb1.T72 as tb1_T72"
        Sql += ",tb1.T74 as tb1_T74"
        Sql += ",tb1.T75 as tb1_T75"
        Sql += ",tb1.T76 as tb1_T76"
        Sql += ",tb1.T81 as tb1_T81"
        Sql += ",tb1.T82 as tb1_T82"
        Sql += ",tb1.T84 as tb1_T84"
        Sql += ",tb1.T85 as tb1_T85"
        Sql += ",tb1.T86 as tb1_T86"
        Sql += ",tb1.T91 as tb1_T91"
        Sql += ",tb1.T92 as tb1_T92"
        Sql += ",tb1.T94 as tb1_T94"
        Sql += ",tb1.T95 as tb1_T95"
        Sql += ",tb1.T96 as tb1_T96"
        Sql += ",tb1.T101 as tb1_T101"
        Sql += ",tb1.T102 as tb1_T102"
        Sql += ",tb1.T104 as tb1_T104"
        Sql += ",tb1.T105 as tb1_T105"
        Sql += ",tb1.T106 as tb1_T106"
        Sql += ",tb1.T111 as tb1_T111"
        Sql += ",tb1.T112 as tb1_T112"
        Sql += ",tb1.T114 as tb1_T114"
        Sql += ",tb1.T115 as tb1_T115"
        Sql += ",tb1.T116 as tb1_T116"
        Sql += ",tb1.T131 as tb1_T131"
        Sql += ",tb1.T141 as tb1_T141"

        ' Era label for three months before tb1.tuki. For example, tuki 2020-05-01 becomes
        ' 2020-02-01, and the GENGO row whose SDATE-EDATE range holds 20200201 is chosen. If its
        ' SDATE starts with 2019, the year is 2020-2019+1 = 2, so the label is the era name, " 2",
        ' 年, " 2", 月. Both the year and the month are left-padded to two characters.
        Sql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'MM'),'FM99'),2) || '月' " & _
                "FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"
        ' Era labels for the fiscal year and for each offset from +5 to -5 years, computed once in
        ' VB with spaces removed. Every row carries the same constant values.
        Sql += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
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
        ' The old insurer number is shown when it is positive, otherwise the current one, always
        ' as three digits. For example, oldhcd 0 and hcd 7 give "007", and oldhcd 12 gives "012".
        Sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        Sql += ", gm1.GENGO as gm1_GENGO"
        Sql += ", gm1.SDATE as gm1_SDATE"
        Sql += ", gm2.GENGO as gm2_GENGO"
        Sql += ", gm2.SDATE as gm2_SDATE"
        Sql += ", gm3.GENGO as gm3_GENGO"
        Sql += ", gm3.SDATE as gm3_SDATE"

        ' Two months before the target month. For example, 2020-05-01 gives 2020-03-01. It is
        ' embedded in the current culture's default date format, whereas the joins below use
        ' yyyyMMdd.
        Dim stuki As DateTime = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        Sql += ",'" & stuki & "' as stuki"
        Sql += ", tb1.DIV as tb1_DIV"

        ' The Refer2 result is inserted without quotes, so the value it returns becomes a bare SQL
        ' expression. Numbers 1 through 9 each give a separate column.
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        Sql += "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"

        ' The program names from Refer are placed inside quotes, with any single quote doubled so
        ' the name stays one SQL string literal.
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        Sql += ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        Sql += " from 食事差額 as tb1"

        ' Left joins keep a 食事差額 row even when it has no insurer or prefecture master row; the
        ' name columns then come back null.
        Sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' These GENGO joins test only dates, not tb1 columns. Exactly one matching era row per
        ' join keeps the row count unchanged, a gap yields nulls, and overlapping ranges would
        ' repeat rows.
        Sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Rows are limited to one month, prefecture, insurer and division. The month is embedded
        ' with its default string conversion, and the numeric codes are embedded unquoted.
        Sql += "  where tb1.TUKI = " & " '" & gﾈﾝｹﾞﾂ & "' " & "  and  " & " tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & "  and  " & " tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & "  and  " & " tb1.DIV = " & " " & gdiv
        Sql += " ORDER BY tb1.hcd "

        Sql += ";"

        Return Sql


    End Function
    ''' <summary>
    ''' Writes an inline alert script whose two lines are the method name and the message.
    ''' JavaScriptStringEncode escapes quotes and control characters so the text stays inside the
    ''' JavaScript string literal.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim msg As String
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"
        Response.Write(msg)

    End Sub

End Class
