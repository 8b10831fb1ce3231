' Renders the 秋田移送費 rows for one month, prefecture, insurer and division as a PDF written straight
' into the HTTP response. Page_Load first copies the caller's values from the session Param
' structure into the fields. Sql_Select_Set reads those fields, so it must run after them. The
' query result goes through OdbcDatabase, and its first table is bound as DataSet1 to 移送費印0.rdlc
' and rendered. Any error other than the abort from Response.End appears as a browser alert
' through JMsgBox.
Imports Microsoft.Reporting.WebForms
Imports System.Data.Odbc
Public Class 移送費印0
    Inherits System.Web.UI.Page

    '呼出し元
    Private guserid As String     'ﾕｰｻﾞｰID
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String

    '呼出し文字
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
    '共通
    Private gchkkey As String
    Private gupdchk(8) As String

    Private cm As New ClsCommon

    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no Param in the session, Redirect ends the request, so the field copies below never
        ' run with an empty structure.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = Session("Param")
        End If

        guserid = pm.guserid     'ﾕｰｻﾞｰID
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
        ' Concatenates the year of gﾈﾝﾄﾞ (4 digits), the year-month of gﾈﾝｹﾞﾂ (6), the prefecture
        ' code padded to 2, the insurer code padded to 3 and gdiv padded to 2. For example, codes
        ' 5, 12 and 1 end the 17-character key with "0501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        ' The report file is looked up in the application root's physical folder.
        Dim sPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim wDBA As New OdbcDatabase
        Dim wDs As New DataSet("DataSet1")
        Dim rds As New ReportDataSource

        Dim wSql As String
        wSql = Sql_Select_Set()

        Try
            wDBA.Connect("kokuho")
            ' Only Tables(0) of the returned DataSet is used for the report.
            wDs = wDBA.ExecuteSql3(wSql, -1)

            'ReportViewer1 設定
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sPath + "移送費印0.rdlc"
            ' This name must match the dataset name the rdlc report refers to, or rendering fails
            ' for lack of data.
            rds.Name = "DataSet1"
            rds.Value = wDs.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim arrbyte() As Byte = ReportViewer1.LocalReport.Render("PDF")

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(arrbyte)
            ' Response.End raises ThreadAbortException. The first Catch absorbs it, so a
            ' successful render is not reported as an error, and Finally still disconnects.
            Response.End()

            'ウィンドウ遷移時
            wDs.Dispose()
            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            wDBA.Disconnect()
        End Try

    End Sub

    Private Function Sql_Select_Set() As String
        Dim wSql As String = ""

        wSql = "select "
        wSql += " tb1.NENDO as tb1_NENDO"
        wSql += ",tb1.TUKI as tb1_TUKI"
        wSql += ",tb1.TCD as tb1_TCD"
        wSql += ",tb1.HCD as tb1_HCD"
        wSql += ",tb1.IK11 as tb1_IK11"
        wSql += ",tb1.IK12 as tb1_IK12"
        wSql += ",tb1.IK13 as tb1_IK13"
        wSql += ",tb1.IK14 as tb1_IK14"
        wSql += ",tb1.IK15 as tb1_IK15"
        wSql += ",tb1.IK41 as tb1_IK41"

        '　現年
        wSql += ",tb1.IK31 as tb1_IK31"
        wSql += ",tb1.IK32 as tb1_IK32"
        wSql += ",tb1.IK33 as tb1_IK33"
        wSql += ",tb1.IK34 as tb1_IK34"
        wSql += ",tb1.IK35 as tb1_IK35"
        '　過年度
        wSql += ",tb1.IK21 as tb1_IK21"
        wSql += ",tb1.IK22 as tb1_IK22"
        wSql += ",tb1.IK23 as tb1_IK23"
        wSql += ",tb1.IK24 as tb1_IK24"
        wSql += ",tb1.IK25 as tb1_IK25"
        ' Builds an era label for TUKI minus two months. It finds the GENGO row whose SDATE to
        ' EDATE range holds that date and takes the era year as that year minus the era's start
        ' year plus 1. Year and month are each right-aligned to two characters. For example, the
        ' fifth year, third month gives gengo + " 5年" + " 3月".
        wSql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        'データ年
        wSql += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"                 'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"  'データ年

        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"  'データ年

        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"  'データ年
        wSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"  'データ年

        wSql += ", hm1.TNM as hm1_TNM"
        wSql += ", hm1.HNM as hm1_HNM"
        wSql += ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when oldhcd is above 0, zero-padded to three digits. For
        ' example, oldhcd 0 and hcd 7 give "007".
        wSql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        wSql += ", gm1.GENGO as gm1_GENGO"

        wSql += ", gm1.SDATE as gm1_SDATE"

        wSql += ", gm2.GENGO as gm2_GENGO"
        wSql += ", gm2.SDATE as gm2_SDATE"

        wSql += ", gm3.GENGO as gm3_GENGO"
        wSql += ", gm3.SDATE as gm3_SDATE"
        ' Uses the same two-month offset as tb1_TUKI2. It is sent as a string in the default Date
        ' format and also drives the gm3 join.
        Dim stuki As Date = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        wSql += ",'" & stuki & "' as stuki"
        wSql += ", tb1.DIV as tb1_DIV"

        wSql += " from 秋田移送費 as tb1"
        wSql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        wSql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These era joins compare yyyyMMdd text with SDATE and EDATE, so those columns are matched
        ' as strings. As left joins, they leave the era columns null when no range matches.
        wSql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wSql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wSql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' gﾈﾝｹﾞﾂ is inserted in the default Date-to-string format, so TUKI matching depends on
        ' that format.
        wSql += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
              & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
              & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
              & "   and   tb1.DIV =  " & gdiv


        wSql += " ORDER BY tb1.hcd "
        wSql += ";"

        Return wSql

    End Function

#Region "データセット"
    ''' <summary>
    ''' Unlike ClientScript registration, Response.Write puts the script directly into the output at
    ''' the point of the call. A null pMsg2 is passed through without cleanup.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'メッセージ中の改行・クォートを除去し、アラート動作とする
        If pMsg2 IsNot Nothing Then
            pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        End If
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
        sb.Append("<script language=javascript>")
        sb.Append("alert('" & pMsg1 & "\n" & pMsg2 & "');")
        sb.Append("</script>")
        Response.Write(sb.ToString())
    End Sub
#End Region
End Class
