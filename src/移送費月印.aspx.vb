' Renders 移送費月印.rdlc as a PDF of 分解ファイル rows for one TCD/HCD pair across the month range gS_TUKI
' to gE_TUKI, filtered by the session's 被保CD and 内訳CD. Page_Load copies the session parameters
' into fields, and Sql_Select_Set reads them to build the query. The first table is bound as
' DataSet1, rendered to PDF and written to the response before it is ended. Errors other than that
' end-of-response abort appear as a script alert, and the connection is closed in Finally.
Imports Microsoft.Reporting.WebForms
Imports System
Imports System.Web
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports itextsharp.text.html

Public Class 移送費月印 : Inherits System.Web.UI.Page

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
            ' Redirect(url) ends the response, so the field copies below run only when a session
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

        ' Same layout as the key on the other print page: year, yyyyMM, then TCD, HCD and DIV
        ' zero-padded to 2, 3 and 2 digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + _
                  gﾈﾝｹﾞﾂ.ToString("yyyyMM") + _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + _
                  gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + _
                  gdiv.ToString("d2")

        '****************************************************************************
        '帳票プリント
        '****************************************************************************
        Dim ReportPath As String
        ReportPath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        'レポートファイル
        Dim dbif As New OdbcDatabase     ' DB接続ｸﾗｽ
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        ' Built after the fields above are filled, because the query reads gS_TUKI, gE_TUKI, 被保CD
        ' and 内訳CD from them.
        Dim strSP As String = Sql_Select_Set()

        Try
            dbif.Connect("kokuho")          ' DB接続

            '********************************************************************
            '保健者ﾒｲﾝﾃﾞｰﾀﾃｰﾌﾞﾙから必要データを取得する
            '********************************************************************
            ds = dbif.ExecuteSql3(strSP, -1)
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = ReportPath + "移送費月印.rdlc"
            ' Must match the dataset name declared in the .rdlc; only the first returned table is
            ' bound.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)

            'rdlcにデータソースを設定する
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'バイナリデータ作成
            Dim bytesPDF As Byte()
            bytesPDF = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytesPDF)
            ' Raises ThreadAbortException to stop the request; the first Catch swallows it, and
            ' Finally still disconnects.
            Response.End()                                      'この行は必須

            ds.Dispose()
            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
            Exit Try
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            dbif.Disconnect()           ' DB切断
        End Try

    End Sub

    ''' <summary>
    ''' 保険者ﾃﾞｰﾀSQL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' Builds one statement text with all parameters inlined; the aliases become the column
        ' names the report sees.
        Dim strSQL As String = ""

        'select文
        strSQL = "select "
        strSQL &= " tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.内訳NM as tb1_内訳NM"
        strSQL &= ",tb1.被保CD as tb1_被保CD"
        strSQL &= ",tb1.件数 as tb1_件数"
        strSQL &= ",tb1.費用額 as tb1_費用額"
        strSQL &= ",tb1.保険者負担 as tb1_保険者負担"
        strSQL &= ",tb1.一部負担 as tb1_一部負担"
        strSQL &= ",tb1.他法負担 as tb1_他法負担"
        ' Both subqueries find the GENGO row whose YYYYMMDD range contains the date and write
        ' GENGO text, era year (calendar year minus SDATE's year plus 1) and month, each
        ' space-padded to 2. Unlike the other page, there is no two-month shift. If no row
        ' matches, the result is NULL.
        strSQL &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        strSQL &= ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"
        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        'SQL文に変数を追加
        Dim glast_Year2 As Date
        ' And binds tighter than Or, so HCD 0 to 299 and 999 go three months back from gﾈﾝｹﾞﾂ and
        ' every other HCD two.
        glast_Year2 = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or _
                          gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or _
                          gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                          DateAdd("m", -3, gﾈﾝｹﾞﾂ), _
                          DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSQL &= ",'" & glast_Year2 & "' as stuki"

        ' The month text gets one leading space before cm.Right(…, 3), so a one-digit month such
        ' as " 3月" is already three characters; both labels are constants repeated on every row.
        strSQL &= ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        strSQL &= ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"

        'ﾃｰﾌﾞﾙ名
        strSQL &= " from 分解ファイル as tb1"

        '結合条件_保険者ﾏｽﾀ
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        '結合条件_都道府県ﾏｽﾀ
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '条件指定はこの間に追加していく
        strSQL &= "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'"
        ' The between above is inclusive at both ends, and its dates are inlined in the current
        ' culture's format, so the database must parse that text.
        strSQL &= "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        strSQL &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' With TCD and HCD fixed by these filters, the ORDER BY below effectively sorts rows by
        ' TUKI, oldest month first.
        strSQL &= "   and   tb1.帳票CD = 4"
        strSQL &= "   and   tb1.被保CD =  " & g被保CD
        strSQL &= "   and   tb1.内訳CD =  " & g内訳CD

        'ORDER BY は後に続けたら良いと思います。
        strSQL &= " ORDER BY  tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"

        'SQL文終了
        strSQL &= ";"
        Return strSQL

    End Function

    ''' <summary>
    ''' Shows an alert; both parts are escaped for a JavaScript string, and \n separates them onto
    ''' two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim strMsg As String = "<script language=javascript>"

        strMsg &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strMsg &= "</script>"
        Response.Write(strMsg)
    End Sub

End Class
