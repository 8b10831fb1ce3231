' On every load, this page turns session parameters into a PDF report and writes it as the whole
' response. Page_Load copies the session's Param_Struct into page fields. Sql_Select_Set reads
' those fields to build a query against 分解ファイル, joined to 保険者マスタ and 都道府県ﾏｽﾀ. The query runs over
' ODBC, and its first result table feeds the local rdlc report, which is rendered to PDF. Any
' error other than the abort raised by Response.End is shown in a browser alert instead of a PDF.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Threading

Public Class 移送費月印納
    Inherits System.Web.UI.Page
    '選択した帳票の情報
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ's month decides the stuki value that Sql_Select_Set computes, and gﾈﾝﾄﾞ's year starts
    ''' gchkkey.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
    'gdivはｱﾌﾟﾘ振り分けように使用。1：国保 、2：特会 3:後期高齢歯科
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    ''' <summary>
    ''' gS_TUKI and gE_TUKI bound tb1.TUKI inclusively through BETWEEN, and they are also printed as
    ''' the S_TUKI and E_TUKI columns.
    ''' </summary>
    Dim g保険者選択, g内訳CD, g被保CD As Integer, gS_TUKI, gE_TUKI As Date
    Dim gchkkey As String 'キー保存
    Dim gupdchk(8) As String

    Dim cm As ClsCommon = New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '別ウインドウで起動した場合の情報を取得
        If Session("Param") Is Nothing Then
            ' Redirect with one argument ends the response, so the field copying below never runs
            ' without a session.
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
        ' The key is built from the four-digit year of gﾈﾝﾄﾞ, the six-digit year and month of
        ' gﾈﾝｹﾞﾂ, and zero-padded codes. For example, TCD 1, HCD 5 and gdiv 2 add "01", "005" and
        ' "02".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' This gives the physical folder of the application root, where the rdlc file is expected
        ' to be.
        Dim sReportPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim odbc_ As New OdbcDatabase
        Dim L_dst As New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        Dim sql As String
        ' ------------------------
        '   検索処理ボタン処理   
        ' ------------------------
        sql = Sql_Select_Set()          '実行するSQL文取り出し
        Try
            '接続１  左が接続名 中央がログイン名 右がパスワード
            odbc_.Connect("kokuho")
            L_dst = odbc_.ExecuteSql3(sql, -1)            'SELECT 文実行

            '帳票出力に渡すための準備

            '既存rdlcファイルは呼ばないようにするため、
            'ReportViewer1.Reset() は必要！
            ReportViewer1.Reset()

            'rdlcファイルのセット
            ReportViewer1.LocalReport.ReportPath = sReportPath & "移送費月印納.rdlc"

            'rdlc Version 2008 > 2010 に変えたため
            'rptDataSet の Name は "_" が使われないため DataSet1に変更
            rds.Name = "DataSet1"

            'SQLの実行結果をデータソースとして登録
            rds.Value = L_dst.Tables(0)

            'この登録は1レポート毎にやらないと、どんどん追加されてしまう
            ReportViewer1.LocalReport.DataSources.Add(rds)

            '以下はレポート単位で変えることは全くない
            'ExportのPDFフォーマットに対する出力処理を追加
            '他の出力フォーマットについては下記を参照のこと
            'https://msdn.microsoft.com/ja-jp/library/ms252091%28v=vs.110%29.aspx#Anchor_0

            Dim myBytes As Byte()
            ' Render returns the whole PDF as one byte array, and the Nothing arguments leave the
            ' remaining render options at their defaults.
            myBytes = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            odbc_.Disconnect()
            L_dst.Dispose()
            rds = Nothing

            'レスポンスヘッダーのクリアとバイナリ出力
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(myBytes)
            ' Response.End raises ThreadAbortException, which the first Catch swallows, and the
            ' Finally block still disconnects.
            Response.End()

        Catch aex As System.Threading.ThreadAbortException
            'Response.End()した際にこのエラーStackTraceにアラートが
            'でるのを抑えるためのキャッチ
        Catch ex As Exception
            ' No PDF is written in this case, so the user sees only the alert with the exception
            ' message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            odbc_.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' The query text is built by concatenating field values, so Page_Load must fill the fields
    ''' before calling this.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        '全てのレコードを取り出す場合の保険者番号による絞込みは行わない
        Dim sRet As String = ""

        sRet = "select "
        sRet = sRet & " tb1.TCD as tb1_TCD"
        sRet = sRet & ",tb1.HCD as tb1_HCD"
        sRet = sRet & ",tb1.内訳NM as tb1_内訳NM"
        sRet = sRet & ",tb1.被保CD as tb1_被保CD"
        sRet = sRet & ",tb1.出納額 as tb1_出納額"
        ' The era name comes from the GENGO row whose SDATE to EDATE range contains tuki. The year
        ' is the calendar year minus the era's start year plus one, so the fifth year of an era
        ' gives " 5年", and months are padded to two characters the same way.
        sRet = sRet & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        sRet = sRet & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"
        ' This works like the TUKI column but uses NENDO and prints only the fiscal year with 年度.
        sRet = sRet & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.NENDO,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年度' FROM GENGO Where SDATE <= to_char(tb1.NENDO,'YYYYMMDD') AND EDATE >= to_char(tb1.NENDO,'YYYYMMDD')) as tb1_NENDO"
        sRet = sRet & ", hm1.TNM as hm1_TNM"
        sRet = sRet & ", hm1.HNM as hm1_HNM"
        sRet = sRet & ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes the place of hcd, and either one is printed as three digits, so
        ' 7 becomes "007".
        sRet = sRet & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        Dim stuki As Date
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 and 999 go back three months
        ' from gﾈﾝｹﾞﾂ, and any other number, such as 300, goes back two months.
        stuki = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        sRet = sRet & ",'" & CStr(stuki) & "' as stuki"
        ' Padding the month text to three characters keeps single-digit months aligned, so month 4
        ' becomes " 4月".
        sRet = sRet & ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        sRet = sRet & ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"

        ' Rows are limited below to the month range, TCD, HCD, 帳票CD 4, 被保CD and 内訳CD, then sorted
        ' by TCD, HCD and TUKI.
        sRet = sRet & " from 分解ファイル as tb1"

        sRet = sRet & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' Left joins keep rows that have no matching master row, and those rows get null name
        ' columns.
        sRet = sRet & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' ''#################################
        ' '' 検索条件指定がある場合の条件文 
        ' ''#################################


        sRet = sRet & "  where " _
         & "tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'" _
       & "   and " _
       & "  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
       & "   and " _
       & "  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
       & "   and " _
       & "  tb1.帳票CD = 4" _
       & "   and " _
       & "  tb1.被保CD =  " & g被保CD _
       & "   and " _
       & "  tb1.内訳CD =  " & g内訳CD

        ' ''#################################
        ' ''#################################

        sRet = sRet & " ORDER BY " _
       & " tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"

        sRet = sRet & ";"

        Return sRet
    End Function

    ''' <summary>
    ''' JavaScriptStringEncode escapes quotes inside the messages, and the "\n" in the literal puts
    ''' the two messages on separate alert lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)
    End Sub


End Class
