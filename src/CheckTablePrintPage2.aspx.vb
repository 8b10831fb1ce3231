' Builds a one-off PDF for the check table C report. Page_Load first copies the session
' Param_Struct into the g-prefixed fields, and Sql_Select_Set then reads those fields, so the copy
' must happen before the query is built. The query runs over ODBC, and the first result table is
' bound to the local RDLC report. The report is rendered to PDF and written straight to the
' response. Errors other than the thread abort from Response.End reach the browser as an alert
' written by JMsgBox.
Imports System.Web

Public Class CheckTablePrintPage2
    Inherits System.Web.UI.Page

    '共通クラス
    Dim guserid As String
    ''' <summary>
    ''' Filled from the session at the start of Page_Load. The year (gﾈﾝﾄﾞ), month (gﾈﾝｹﾞﾂ),
    ''' prefecture number and insurer number drive the WHERE clause, the era joins and the date
    ''' labels.
    ''' </summary>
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

    ''' <summary>
    ''' Built in Page_Load as yyyy of gﾈﾝﾄﾞ, yyyyMM of gﾈﾝｹﾞﾂ, the prefecture as 2 digits, the
    ''' insurer as 3 and gdiv as 2. For example, 2023-04-01, 2024-03, 13, 5 and 1 give
    ''' "20232024031300501", which is 17 characters.
    ''' </summary>
    Dim gchkkey As String
    Dim gupdchk(8) As String

    ''' <summary>
    ''' Supplies GetWarekiR and Right for the calendar labels in the SELECT list.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect(url) ends the response by default, so pm is not read when the session
        ' has expired.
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

        'チェックマスタキー
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        Dim appPath As String


        Dim strSQL As String
        Dim ds As DataSet

        Dim ReportSource As Microsoft.Reporting.WebForms.ReportDataSource

        ' Physical application root ending in a slash, so the report file name can be appended
        ' directly.
        appPath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim odbc_db As New OdbcDatabase
        ' Replaced by the DataSet that ExecuteSql3 returns.
        ds = New DataSet("DataSet1")
        ReportSource = New Microsoft.Reporting.WebForms.ReportDataSource

        strSQL = Sql_Select_Set()
        Try
            odbc_db.Connect("kokuho")
            ds = odbc_db.ExecuteSql3(strSQL, -1)

            ' Reset clears any earlier report definition and data sources before the new path and
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = appPath & "ﾁｪｯｸ表C2印2.rdlc"

            'データソース名();　ReportViewer上のデータセット名と、プロパティの名前を必ず同じにする。

            ReportSource.Name = "DataSet1"
            ' Only the first table of the result is given to the report.
            ReportSource.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(ReportSource)

            ' Rendering with all optional arguments Nothing uses the default PDF device settings
            ' and returns the whole file as one byte array.
            Dim getByte() As Byte = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(getByte)

            ' Response.End stops the page by raising ThreadAbortException. The empty catch below
            ' absorbs it, so a successful render is not reported as an error.
            Response.End()

            ds.Dispose()
            ReportSource = Nothing


        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' Any other failure, from connecting, querying or rendering, is shown as an alert with
            ' the method name and the message.
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on every path, including the abort raised by Response.End, so the ODBC
            ' connection is always released.
            odbc_db.Disconnect()
        End Try


    End Sub


    'SQL文編集　SELECT
    Private Function Sql_Select_Set() As String

        Sql_Select_Set = ""

        Dim strSQL As String

        ' The tb1_ aliases become the column names of the DataTable handed to the report.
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
        strSQL = strSQL & ",tb1.T155 as tb1_T155"
        strSQL = strSQL & ",tb1.T161 as tb1_T161"
        strSQL = strSQL & ",tb1.T162 as tb1_T162"
        strSQL = strSQL & ",tb1.T164 as tb1_T164"
        strSQL = strSQL & ",tb1.T163 as tb1_T163"
        strSQL = strSQL & ",tb1.T166 as tb1_T166"
        strSQL = strSQL & ",tb1.T171 as tb1_T171"
        strSQL = strSQL & ",tb1.T172 as tb1_T172"
        strSQL = strSQL & ",tb1.T174 as tb1_T174"
        strSQL = strSQL & ",tb1.T173 as tb1_T173"
        strSQL = strSQL & ",tb1.T176 as tb1_T176"
        strSQL = strSQL & ",tb1.T181 as tb1_T181"
        strSQL = strSQL & ",tb1.T182 as tb1_T182"
        strSQL = strSQL & ",tb1.T184 as tb1_T184"
        strSQL = strSQL & ",tb1.T183 as tb1_T183"
        strSQL = strSQL & ",tb1.T186 as tb1_T186"
        strSQL = strSQL & ",tb1.T191 as tb1_T191"
        strSQL = strSQL & ",tb1.T192 as tb1_T192"
        strSQL = strSQL & ",tb1.T194 as tb1_T194"
        strSQL = strSQL & ",tb1.T193 as tb1_T193"
        strSQL = strSQL & ",tb1.T196 as tb1_T196"
        strSQL = strSQL & ",tb1.T901 as tb1_T901"
        strSQL = strSQL & ",tb1.T902 as tb1_T902"
        strSQL = strSQL & ",tb1.T903 as tb1_T903"
        strSQL = strSQL & ",tb1.T906 as tb1_T906"
        strSQL = strSQL & ",tb1.T907 as tb1_T907"
        strSQL = strSQL & ",tb1.T908 as tb1_T908"
        strSQL = strSQL & ",tb1.T909 as tb1_T909"
        strSQL = strSQL & ",tb1.T912 as tb1_T912"
        strSQL = strSQL & ",tb1.T1011 as tb1_T1011"
        strSQL = strSQL & ",tb1.T1021 as tb1_T1021"
        strSQL = strSQL & ",tb1.T1031 as tb1_T1031"
        strSQL = strSQL & ",tb1.T1041 as tb1_T1041"
        strSQL = strSQL & ",tb1.T1211 as tb1_T1211"
        strSQL = strSQL & ",tb1.T1221 as tb1_T1221"
        strSQL = strSQL & ",tb1.T1231 as tb1_T1231"
        strSQL = strSQL & ",tb1.T1241 as tb1_T1241"

        ' Fixed labels are embedded as string literals, so every row carries the same values. 年度R
        ' uses gﾈﾝﾄﾞ plus 5 months. 年度01 uses gﾈﾝﾄﾞ plus 16 months; for 2023-04-01 that is
        ' 2024-08-01, and Right(" 8月", 3) keeps " 8月", padding one-digit months to width 3, while
        ' " 12月" becomes "12月".
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度' as 年度R"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 16, gﾈﾝﾄﾞ), False) & "年" & cm.Right(" " & DateAdd("m", 16, gﾈﾝﾄﾞ).ToString("M月"), 3) & "' as 年度01"

        ' Era names for gﾈﾝﾄﾞ and for each year from five before to five after it, with spaces
        ' removed.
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
        ' Shows the old insurer code when it is positive, otherwise the current one, zero-padded
        ' to three digits by FM000, so 7 becomes "007".
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE–EDATE range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' stuki. The dates are compared as yyyyMMdd strings.
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        Dim stuki As Date
        ' And binds tighter than Or, so insurers 1–299, 0 and 999 take three months back and any
        ' other insurer takes two. For gﾈﾝｹﾞﾂ 2024-03-01, insurer 100 gives 2023-12-01 and insurer
        ' 300 gives 2024-01-01. IIf evaluates both DateAdd calls.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is concatenated with the default Date string conversion, which follows the current
        ' culture.
        strSQL = strSQL & ",'" & stuki & "' as stuki"

        strSQL = strSQL & " from ﾁｪｯｸ表C as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' NENDO is matched against gﾈﾝﾄﾞ in its default string form, while TCD and HCD are
        ' compared as numbers. This restricts the rows to one year, one prefecture and one
        ' insurer.
        strSQL = strSQL & "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & " ORDER BY tb1.hcd "

        strSQL = strSQL & ";"

        Return strSQL


    End Function

    'Msgbox
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' JavaScriptStringEncode escapes quotes and line breaks in both parts, so neither can end
        ' the alert literal. The "\n" between them is a JavaScript newline.
        Dim buf As String
        buf = "<script language=javascript>"
        buf = buf & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        buf = buf & "</script>"
        ' Written into the response stream at the point of the call.
        Response.Write(buf)
    End Sub

End Class
