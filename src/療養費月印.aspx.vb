' Builds a monthly 療養費 report as a PDF and writes it straight into the HTTP response. Page_Load
' copies the login-session parameters into page fields. Sql_Select_Set turns those fields into one
' SELECT over 分解ファイル with prefecture and insurer names joined in. The result table then feeds the
' local report 療養費月印.rdlc. Page_Load must copy the fields before calling Sql_Select_Set, because
' the query text is built from them, and any failure other than the thread abort is shown to the
' browser by JMsgBox as a script alert.
Imports Microsoft.Reporting.WebForms
Imports Microsoft.AspNet.FriendlyUrls
Imports System.Security.Policy
Imports System.Security.Permissions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.ObjectDataSource
Imports System.Threading

Public Class 療養費月印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load fills every field below from the Param_Struct held in Session("Param"), and they
    ''' live only for the current request.
    ''' </summary>
    Dim guserid As String                       'ようーざーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer                         '明細書出力帳票制御ファイル
    Dim gmenu As String                         'にゅーめにゅーID
    Dim gikbn1 As Integer                       '抽出区分１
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

    Dim cm As New ClsCommon               '帳票作成共通 Class

    Dim pm As New ClsCommon.Param_Struct   '引き継ぎパラメータ

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with only a URL ends the response by throwing ThreadAbortException, so
        ' the copying below runs only when the session still holds parameters.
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

        ' Key of fixed-width parts: the year of gﾈﾝﾄﾞ, yyyyMM of gﾈﾝｹﾞﾂ, the prefecture in 2
        ' digits, the insurer in 3 and gdiv in 2; prefecture 5, insurer 12 and gdiv 3 give the
        ' tail "0501203", 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim gAfile As String
        ' Physical folder of the application root; the .rdlc file is looked up directly under it.
        gAfile = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim gODBC = New OdbcDatabase          'データベースインタフェースのインスタンス作成

        Dim dst As DataSet = New DataSet("DataSet1")
        Dim rd As ReportDataSource = New ReportDataSource()

        Dim s_sql As String
        s_sql = Sql_Select_Set()

        '　データベース操作処理呼び出し
        Try
            '　データベースオープン
            gODBC.Connect("kokuho")
            dst = gODBC.ExecuteSql3(s_sql, -1)        'データセットの読み込み
            ' Reset drops any earlier report definition and data sources, so the path and the
            ' single data source set next are the only ones used.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = gAfile & "療養費月印.rdlc"
            ' This name must equal the dataset name defined inside the .rdlc, or rendering finds
            ' no data for it.
            rd.Name = "DataSet1"
            rd.Value = dst.Tables(0)
            Me.ReportViewer1.LocalReport.DataSources.Add(rd)

            Dim bytes() As Byte
            bytes = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            'データベースクローズ
            gODBC.Disconnect()

            dst.Dispose()        'データセットクリア
            rd = Nothing

            ' Response.End stops the page after the PDF bytes so no page markup follows them; it
            ' raises ThreadAbortException, which the empty Catch below swallows so it is not
            ' reported as an error.
            Response.End()

        Catch eee As Threading.ThreadAbortException
        Catch ee As Exception
            ' Failures in connecting, querying or rendering appear as an alert labelled Page_Load.
            JMsgBox("Page_Load", ee.Message)
        Finally
            ' Runs also when Connect, the query or Render throws, so the connection is released on
            ' every path.
            gODBC.Disconnect()
        End Try

    End Sub

    '*********************************************************************************
    'メソッド名    : 抽出用ＳＱＬ編集処理
    '機能          : ＳＱＬ文を編集する。
    '返り値        : ＳＱＬ文字列
    '機能説明      : 
    '備考          : 
    '*********************************************************************************
    Private Function Sql_Select_Set() As String

        Dim Sql_Select As String = ""

        Sql_Select = "select "
        Sql_Select &= " tb1.TCD as tb1_TCD"
        Sql_Select &= ",tb1.HCD as tb1_HCD"
        Sql_Select &= ",tb1.内訳NM as tb1_内訳NM"
        Sql_Select &= ",tb1.被保CD as tb1_被保CD"
        Sql_Select &= ",tb1.件数 as tb1_件数"
        Sql_Select &= ",tb1.費用額 as tb1_費用額"
        Sql_Select &= ",tb1.保険者負担 as tb1_保険者負担"
        Sql_Select &= ",tb1.一部負担 as tb1_一部負担"
        Sql_Select &= ",tb1.他法負担 as tb1_他法負担"
        ' Era label for the month: the GENGO row whose SDATE..EDATE range (compared as YYYYMMDD
        ' text) covers tuki gives the era name, and the era year is tuki's year minus the SDATE
        ' year plus one, right-aligned to 2 characters; month 3 in the fifth year of an era gives
        ' "<era> 5年 3月". With no covering row the value is null.
        Sql_Select &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        ' Same era conversion applied to tuki_s.
        Sql_Select &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"
        Sql_Select &= ", hm1.TNM as hm1_TNM"
        Sql_Select &= ", hm1.HNM as hm1_HNM"
        Sql_Select &= ", tm1.TNM as tm1_TNM"
        ' Insurer number as 3 digits, taking oldhcd when it is positive: oldhcd 7 gives "007",
        ' otherwise hcd is formatted the same way.
        Sql_Select &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        '
        Dim st_date As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' st_date, computed above, is three months before gﾈﾝｹﾞﾂ when the insurer is 0, 999 or
        ' within 1..299 (And binds tighter than Or), else two; for gﾈﾝｹﾞﾂ in month 5, insurer 150
        ' gives month 2 and insurer 300 gives month 3. It goes out as a constant text column
        ' through the default Date-to-String conversion.
        Sql_Select &= ",'" & st_date & "' as stuki"                 '帳票作成月
        ' The start and end months travel as display text repeated on every row; the month part
        ' passed to cm.Right with 3 is " " plus "M月".
        Sql_Select &= ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"                 '帳票作成月
        Sql_Select &= ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"                 '帳票作成月
        Sql_Select &= " from 分解ファイル as tb1"
        ' Left joins keep every 分解ファイル row even when no master row matches; the name columns are
        ' then null.
        Sql_Select &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        Sql_Select &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Both ends are inclusive; the dates enter the SQL as text from the default Date-to-String
        ' conversion, so the database has to accept that format.
        Sql_Select &= "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'"
        '
        Sql_Select &= "  " & " and " & "  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString         '都道府県
        '
        Sql_Select &= "  " & " and " & "  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString       '保険者
        '
        Sql_Select &= "  " & " and " & "  tb1.帳票CD = 3"             '帳票CD
        '
        Sql_Select &= "  " & " and " & "  tb1.被保CD =  " & g被保CD         '被保検索区分
        '
        Sql_Select &= "  " & " and " & "  tb1.内訳CD =  " & g内訳CD
        '
        Sql_Select &= " ORDER BY "
        ' Rows reach the report grouped by prefecture, then insurer, in ascending month order.
        Sql_Select &= " tb1.TCD ASC"
        Sql_Select &= ",tb1.HCD ASC"
        Sql_Select &= ",tb1.TUKI ASC"
        '
        Sql_Select &= ";"
        '
        Sql_Select_Set = Sql_Select
        '
    End Function

    '*********************************************************************************
    '   メッセージボックス表示関数
    '機能  　　:小ウィンドウにエラーメッセージを表示するためのもの
    '返り値　　:なし
    '機能説明　:
    '備考　　　:
    '*********************************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' JavaScriptStringEncode escapes quotes and line breaks so each message stays inside the
        ' alert's string literal; the "\n" between them is sent as backslash-n, which the script
        ' turns into a line break.
        Dim jscript As String = "<script language=javascript>" +
        "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');" +
        "</script>"
        ' Written straight into the response output, ahead of any page markup.
        Response.Write(jscript)

    End Sub
End Class
