' Renders a PDF report from 移送費印.rdlc for one month, one TCD/HCD pair and one DIV, using keys
' taken from the session parameter structure. Page_Load copies the session values into page
' fields. Sql_Select_Set then reads those fields to build one SELECT over 秋田移送費, joined to 保険者マスタ,
' 都道府県ﾏｽﾀ and GENGO, with era labels inlined as constants. The first result table is bound as
' DataSet1 to ReportViewer1, rendered to PDF bytes and written to the response, which is then
' ended. Other errors surface through JMsgBox as a script alert, and the connection is closed in
' Finally.
Imports Microsoft.Reporting.WebForms
Imports System
Imports System.Web
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports itextsharp.text.html

Public Class 移送費印 : Inherits System.Web.UI.Page

    Private guserid As String                                       'PC-LOGIN-ﾕｰｻﾞｰID

    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer

    Private gmenu As String                                         'ﾒﾆｭｰ参照用
    Private gikbn1 As Integer                                       'ﾒﾆｭｰ参照用
    Private gikbn2 As Integer                                       'ﾒﾆｭｰ参照用
    Private gikbn3 As Integer                                       'ﾒﾆｭｰ参照用
    Private gskbn1 As String                                        'ﾒﾆｭｰ参照用
    Private gskbn2 As String                                        'ﾒﾆｭｰ参照用
    Private gskbn3 As String                                        'ﾒﾆｭｰ参照用

    Private g保険者選択 As Integer

    Private g内訳CD As Integer
    Private g被保CD As Integer
    Private gS_TUKI As Date
    Private gE_TUKI As Date

    Private gchkkey As String

    Dim gupdchk(8) As String                                        'チェック用
    Dim cm As New ClsCommon                                         ' ｽﾃｰﾄｽｸﾗｽ 

    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct   '画面間パラメーター

    ''' <summary>
    ''' ページのロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        'プライベートパラメータを取得する
        If Session("Param") Is Nothing Then
            ' Redirect(url) ends the response, so the copies from pm below run only when a session
            ' parameter exists.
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

        ' The key is the year of gﾈﾝﾄﾞ, then gﾈﾝｹﾞﾂ as yyyyMM, then TCD, HCD and DIV zero-padded
        ' to 2, 3 and 2 digits. For TCD 5, HCD 12 and DIV 1 the tail is "05" "012" "01", so the
        ' key is 17 characters while each number fits its width.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + _
                  gﾈﾝｹﾞﾂ.ToString("yyyyMM") + _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + _
                  gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + _
                  gdiv.ToString("d2")

        '****************************************************************************
        '帳票プリント
        '****************************************************************************
        Dim ReportPath As String
        ' Physical path of the application root with a trailing separator, so the .rdlc file name
        ' appended below must sit directly in that folder.
        ReportPath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        'レポートファイル
        Dim dbif As New OdbcDatabase     ' DB接続ｸﾗｽ
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        ' The SQL is built after the fields above are filled, because it reads them, and before
        ' connecting.
        Dim strSP As String = Sql_Select_Set()

        Try
            dbif.Connect("kokuho")          ' DB接続

            '********************************************************************
            '保健者ﾒｲﾝﾃﾞｰﾀﾃｰﾌﾞﾙから必要データを取得する
            '********************************************************************
            ds = dbif.ExecuteSql3(strSP, -1)
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = ReportPath + "移送費印.rdlc"
            ' The name must match the dataset name declared in the .rdlc for the report to find
            ' its rows; only the first returned table is bound.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)

            'rdlcにデータソースを設定する
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'バイナリデータ作成
            Dim bytesPDF As Byte()
            bytesPDF = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytesPDF)
            ' Response.End stops the request by raising ThreadAbortException, which the first
            ' Catch below absorbs so it is not reported as an error.
            Response.End()                                      'この行は必須

            ds.Dispose()
            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
            Exit Try
        Catch ex As Exception
            ' Other failures, such as connection, query or rendering errors, reach the browser as
            ' an alert naming Page_Load plus the exception message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs after the abort from Response.End as well, so the connection is released on
            ' success and on failure.
            dbif.Disconnect()           ' DB切断
        End Try

    End Sub

    ''' <summary>
    ''' 保険者ﾃﾞｰﾀSQL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' Builds one statement as text with every parameter inlined as a literal; the aliases
        ' become the DataSet1 column names the report sees.
        Dim strSQL As String = ""

        'select文
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.IK11 as tb1_IK11"
        strSQL &= ",tb1.IK12 as tb1_IK12"
        strSQL &= ",tb1.IK13 as tb1_IK13"
        strSQL &= ",tb1.IK14 as tb1_IK14"
        strSQL &= ",tb1.IK15 as tb1_IK15"
        strSQL &= ",tb1.IK41 as tb1_IK41"
        strSQL &= ",tb1.IK31 as tb1_IK31"
        strSQL &= ",tb1.IK32 as tb1_IK32"
        strSQL &= ",tb1.IK33 as tb1_IK33"
        strSQL &= ",tb1.IK34 as tb1_IK34"
        strSQL &= ",tb1.IK35 as tb1_IK35"
        strSQL &= ",tb1.IK21 as tb1_IK21"
        strSQL &= ",tb1.IK22 as tb1_IK22"
        strSQL &= ",tb1.IK23 as tb1_IK23"
        strSQL &= ",tb1.IK24 as tb1_IK24"
        strSQL &= ",tb1.IK25 as tb1_IK25"
        ' tb1_TUKI2 moves tb1.tuki back two months and picks the GENGO row whose SDATE..EDATE
        ' YYYYMMDD text range contains that date; fixed-width text compares in date order. It
        ' writes the GENGO text, then the era year (calendar year minus SDATE's year plus 1), then
        ' the month, each space-padded to 2. A date in month 7, three calendar years after SDATE's
        ' year, gives ' 4年 7月' after the GENGO text. If no row matches, the result is NULL.
        strSQL &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        '和暦年(ゼロサプレス)
        strSQL &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"      'H27/1/5変更 和暦は全て右詰のため
        ' With the line above, Wareki to Wareki5 hold gﾈﾝﾄﾞ shifted by 0 to +5 years, and Wareki01
        ' to Wareki05 below hold -1 to -5 years. Each is a quoted constant repeated on every
        ' result row.
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"     'H27/1/5変更 和暦は全て右詰のため

        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"     'H27/1/5変更 和暦は全て右詰のため
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"     'H27/1/5変更 和暦は全て右詰のため


        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive and hcd otherwise, as three zero-padded digits (7
        ' becomes '007'); when no 保険者マスタ row matches, the value is NULL.
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"

        'SQL文に変数を追加
        Dim glast_Year2 As Date
        ' And binds tighter than Or, so the test holds for HCD 0 to 299 and for 999. Those go
        ' three months back from gﾈﾝｹﾞﾂ and all others two: HCD 150 gives three months back, HCD
        ' 300 gives two. IIf evaluates both DateAdd calls before choosing.
        glast_Year2 = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or _
                          gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or _
                          gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                          DateAdd("m", -3, gﾈﾝｹﾞﾂ), _
                          DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date becomes text by implicit conversion in the current culture, so this column
        ' carries that culture's date format.
        strSQL &= ",'" & glast_Year2 & "' as stuki"
        strSQL &= ", tb1.DIV as tb1_DIV"
        'ﾃｰﾌﾞﾙ名
        strSQL &= " from 秋田移送費 as tb1"
        '結合条件_保険者ﾏｽﾀ
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        '結合条件_都道府県ﾏｽﾀ
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' GENGO is joined three times with no link to tb1: gm1 covers gﾈﾝﾄﾞ, gm2 covers gﾈﾝｹﾞﾂ and
        ' gm3 covers glast_Year2, which must already be computed above. A date no row covers
        ' leaves those columns NULL, and overlapping rows repeat each tb1 row.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & glast_Year2.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & glast_Year2.ToString("yyyyMMdd") & "'"

        '条件指定はこの間に追加していく
        strSQL &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' The TUKI literal above is gﾈﾝｹﾞﾂ in the current culture's date format, so the database
        ' must parse that text; TCD, HCD and DIV are compared as plain numbers.
        strSQL &= "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        strSQL &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        strSQL &= "   and   tb1.DIV =  " & gdiv

        'ORDER BY は後に続けたら良いと思います。
        strSQL &= " ORDER BY tb1.hcd "

        'SQL文終了
        strSQL &= ";"
        Return strSQL

    End Function

    ''' <summary>
    ''' Writes an inline alert script. JavaScriptStringEncode escapes quotes and line breaks in both
    ''' parts so they stay inside the literal, and the \n between them becomes a line break in the
    ''' alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim strMsg As String = "<script language=javascript>"

        strMsg &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strMsg &= "</script>"
        Response.Write(strMsg)
    End Sub

End Class
