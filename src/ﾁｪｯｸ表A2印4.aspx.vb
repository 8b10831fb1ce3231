' Builds a PDF of one prefecture and insurer's ﾁｪｯｸ表A row for the fiscal year held in the session,
' rendered through a local RDLC report. Page_Load copies the session's Param_Struct into page
' fields, then calls Sql_Select_Set, which reads those fields to build the query, so the copies
' must finish before the query is built. The query result's first table feeds the report, and the
' PDF bytes are written directly as the response. Failures other than the thread abort raised by
' ending the response are shown to the user through JMsgBox as a script alert.
Option Strict Off
Option Explicit On
Imports Microsoft.Reporting.WebForms
Imports System
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports System.Threading.Thread
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class ﾁｪｯｸ表A2印4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session parameters, refilled on every load; the page keeps no
    ''' state between requests.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As DateTime
    Dim gﾈﾝﾄﾞ As DateTime
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim g保険者選択 As Integer  '0:市町村 1:組合 
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As DateTime
    Dim gE_TUKI As DateTime
    Dim gchkkey As String
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds nine elements, indexes 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Supplies GetWarekiR, which produces the era-year labels embedded in the query.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Sessionの設定チェック
        If Session("Param") Is Nothing Then
            ' Redirect with its default arguments ends the request here, so the field copies below
            ' run only when a session parameter exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            'Param の取得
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
        ' Concatenates fixed-width parts into one key, e.g. fiscal year 2020, month 2020-06,
        ' prefecture 13, insurer 5, div 1 gives "2020" & "202006" & "13" & "005" & "01" =
        ' "20202020061300501" (17 characters).
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root; the .rdlc file is looked up in that folder.
        Dim ﾘﾎﾟｰﾄﾊﾟｽ As String = Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim db As New OdbcDatabase
        Dim ds As New Data.DataSet("DataSet1")
        Dim rptDataSource As New ReportDataSource

        'SELECT句文字列作成
        Dim SqlStr As String
        ' Built before connecting, from the fields filled above.
        SqlStr = Sql_Select_Set()

        Try
            ' Connects to the ODBC data source "kokuho"; Disconnect in Finally runs whether or not
            ' the steps below succeed.
            db.Connect("kokuho")

            'データ取得
            ds = db.ExecuteSql3(SqlStr, -1)

            'レポートビューアのリセット
            ReportViewer1.Reset()

            'レポートの場所
            ReportViewer1.LocalReport.ReportPath = ﾘﾎﾟｰﾄﾊﾟｽ + "ﾁｪｯｸ表A2印4.rdlc"

            ' The report data source name must match the dataset name declared inside the .rdlc,
            ' or the report cannot bind; only the first result table is passed.
            rptDataSource.Name = "DataSet1"
            rptDataSource.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rptDataSource)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings() As Warning = Nothing
            ' Renders to PDF with no device settings; the out parameters receive MIME type,
            ' encoding, extension, stream ids and warnings, none of which are used afterwards.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings) 'PDF

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End finishes the output by aborting the thread, which is why
            ' ThreadAbortException is caught separately and ignored below.
            Response.End()

            ds.Dispose()
            rptDataSource = Nothing

        Catch ex As System.Threading.ThreadAbortException
            '空キャッチ
        Catch ex As Exception
            ' Any other failure is reported as a browser alert naming this method and the
            ' exception message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            db.Disconnect()
        End Try

    End Sub

    '***************************************
    ' SELECT文字列作成
    '***************************************
    Private Function Sql_Select_Set() As String
        ' Every selected column carries a table prefix in its alias, so same-named columns such as
        ' hm1.TNM and tm1.TNM stay distinct in the result.
        Dim strRtn As String = ""

        strRtn = "select "
        strRtn += " tb1.T91 as tb1_T91"
        strRtn += ",tb1.T92 as tb1_T92"
        strRtn += ",tb1.T93 as tb1_T93"
        strRtn += ",tb1.T94 as tb1_T94"
        strRtn += ",tb1.T101 as tb1_T101"
        strRtn += ",tb1.T102 as tb1_T102"
        strRtn += ",tb1.T103 as tb1_T103"
        strRtn += ",tb1.T104 as tb1_T104"
        strRtn += ",tb1.T111 as tb1_T111"
        strRtn += ",tb1.T112 as tb1_T112"
        strRtn += ",tb1.T113 as tb1_T113"
        strRtn += ",tb1.T114 as tb1_T114"
        strRtn += ",tb1.T211 as tb1_T211"
        strRtn += ",tb1.T212 as tb1_T212"
        strRtn += ",tb1.T213 as tb1_T213"
        strRtn += ",tb1.T214 as tb1_T214"
        strRtn += ",tb1.T221 as tb1_T221"
        strRtn += ",tb1.T222 as tb1_T222"
        strRtn += ",tb1.T223 as tb1_T223"
        strRtn += ",tb1.T224 as tb1_T224"
        strRtn += ",tb1.NENDO as tb1_NENDO"
        strRtn += ",tb1.TCD as tb1_TCD"
        strRtn += ",tb1.HCD as tb1_HCD"
        strRtn += ",tb1.ALL_OK as tb1_ALL_OK"
        strRtn += ",tb1.T121 as tb1_T121"
        strRtn += ",tb1.T122 as tb1_T122"
        strRtn += ",tb1.T123 as tb1_T123"
        strRtn += ",tb1.T124 as tb1_T124"
        strRtn += ",tb1.T131 as tb1_T131"
        strRtn += ",tb1.T132 as tb1_T132"
        strRtn += ",tb1.T133 as tb1_T133"
        strRtn += ",tb1.T134 as tb1_T134"
        strRtn += ",tb1.T144 as tb1_T144"
        strRtn += ",tb1.T141 as tb1_T141"
        strRtn += ",tb1.T142 as tb1_T142"
        strRtn += ",tb1.T143 as tb1_T143"
        strRtn += ",tb1.T150 as tb1_T150"
        strRtn += ",tb1.T151 as tb1_T151"
        strRtn += ",tb1.T152 as tb1_T152"
        strRtn += ",tb1.T153 as tb1_T153"
        strRtn += ",tb1.T154 as tb1_T154"
        strRtn += ",tb1.T156 as tb1_T156"
        strRtn += ",tb1.T161 as tb1_T161"
        strRtn += ",tb1.T162 as tb1_T162"
        strRtn += ",tb1.T163 as tb1_T163"
        strRtn += ",tb1.T164 as tb1_T164"
        strRtn += ",tb1.T170 as tb1_T170"
        strRtn += ",tb1.T174 as tb1_T174"
        strRtn += ",tb1.T176 as tb1_T176"
        strRtn += ",tb1.T181 as tb1_T181"
        strRtn += ",tb1.T182 as tb1_T182"
        strRtn += ",tb1.T183 as tb1_T183"
        strRtn += ",tb1.T184 as tb1_T184"
        strRtn += ",tb1.T191 as tb1_T191"
        strRtn += ",tb1.T192 as tb1_T192"
        strRtn += ",tb1.T193 as tb1_T193"
        strRtn += ",tb1.T194 as tb1_T194"
        strRtn += ",tb1.T201 as tb1_T201"
        strRtn += ",tb1.T202 as tb1_T202"
        strRtn += ",tb1.T203 as tb1_T203"
        strRtn += ",tb1.T204 as tb1_T204"
        strRtn += ",tb1.T230 as tb1_T230"
        strRtn += ",tb1.T234 as tb1_T234"
        strRtn += ",tb1.T939 as tb1_T939"
        strRtn += ",tb1.T236 as tb1_T236"
        strRtn += ",tb1.T940 as tb1_T940"
        strRtn += ",tb1.T941 as tb1_T941"
        strRtn += ",tb1.T942 as tb1_T942"
        strRtn += ",tb1.T943 as tb1_T943"
        strRtn += ",tb1.T944 as tb1_T944"
        strRtn += ",tb1.T945 as tb1_T945"
        strRtn += ",tb1.T946 as tb1_T946"
        strRtn += ",tb1.T947 as tb1_T947"
        strRtn += ",tb1.T9441 as tb1_T9441"
        strRtn += ",tb1.T9451 as tb1_T9451"
        strRtn += ",tb1.T9461 as tb1_T9461"
        strRtn += ",tb1.T9471 as tb1_T9471"
        strRtn += ",tb1.T1011 as tb1_T1011"
        strRtn += ",tb1.T1021 as tb1_T1021"
        strRtn += ",tb1.T1031 as tb1_T1031"
        strRtn += ",tb1.T1041 as tb1_T1041"
        strRtn += ",tb1.T1211 as tb1_T1211"
        strRtn += ",tb1.T1221 as tb1_T1221"
        strRtn += ",tb1.T1231 as tb1_T1231"
        strRtn += ",tb1.T1241 as tb1_T1241"
        strRtn += ",tb1.T1911 as tb1_T1911"
        strRtn += ",tb1.T1921 as tb1_T1921"
        strRtn += ",tb1.T1931 as tb1_T1931"
        strRtn += ",tb1.T1941 as tb1_T1941"
        ' Era labels for the fiscal year and five years either side are computed here and embedded
        ' as string literals with spaces removed, so every row carries the same values.
        strRtn += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strRtn += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"
        strRtn += ", hm1.TNM as hm1_TNM"
        strRtn += ", hm1.HNM as hm1_HNM"
        strRtn += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive, otherwise the current one, as three
        ' zero-padded digits: oldhcd 0 and hcd 7 give '007', oldhcd 12 gives '012'.
        strRtn += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strRtn += ", gm1.GENGO as gm1_GENGO"
        strRtn += ", gm1.SDATE as gm1_SDATE"
        strRtn += ", gm2.GENGO as gm2_GENGO"
        strRtn += ", gm2.SDATE as gm2_SDATE"
        strRtn += ", gm3.GENGO as gm3_GENGO"
        strRtn += ", gm3.SDATE as gm3_SDATE"

        Dim stuki As Date
        ' Insurer numbers 0, 1 to 299 and 999 step back three months from the processing month;
        ' any other number steps back two. E.g. month 2021-06-01 with insurer 150 gives
        ' 2021-03-01, with insurer 300 gives 2021-04-01.
        stuki = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' The date becomes text via the default Date-to-String conversion, so its format follows
        ' the current culture, unlike the yyyyMMdd form used in the era joins.
        strRtn += ",'" & stuki & "' as stuki"

        strRtn += " from ﾁｪｯｸ表A as tb1"

        strRtn += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strRtn += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era row whose SDATE..EDATE range contains the fiscal year, the
        ' processing month and stuki respectively, passing the dates as yyyyMMdd text; being left
        ' joins, a date with no matching era leaves those columns null instead of dropping the
        ' row.
        strRtn += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strRtn += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strRtn += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Limits the result to one fiscal year, prefecture and insurer; NENDO is compared with
        ' gﾈﾝﾄﾞ in its default string form, while the two codes are compared as numbers.
        strRtn += "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" & _
                  "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                  "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strRtn += " ORDER BY tb1.hcd "
        strRtn += ";"

        Return strRtn

    End Function

    ''' <summary>
    ''' Both parts pass through JavaScriptStringEncode so quotes or line breaks in a message cannot
    ''' end the script string early; the literal \n between them becomes a line break in the alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim buf As String

        buf = "<script language=javascript>"
        buf += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        buf += "</script>"

        Response.Write(buf)
    End Sub


End Class
