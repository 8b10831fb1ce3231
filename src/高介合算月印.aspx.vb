' Builds a monthly PDF report for the prefecture and insurer held in the session parameters and
' sends it back as the HTTP response. Page_Load copies the session's Param_Struct into page
' fields. Sql_Select_Set then reads those fields to build one SQL query over 分解ファイル, joined to the
' insurer and prefecture masters. The first result table feeds the local report 高介合算月印.rdlc, which
' is rendered to PDF bytes and written out before the response is ended. Any error other than the
' thread abort raised by ending the response is shown as a browser alert through JMsgBox.
Imports System.Web
Imports Microsoft.Owin

Public Class 高介合算月印
    Inherits System.Web.UI.Page

    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer

    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date

    Private gdiv As Integer
    Private gmenu As String

    Private gikbn1 As Integer '印字　処理年月
    Private gikbn2 As Integer '印字　審査支払区分
    Private gikbn3 As Integer '印字　統計処理区分
    Private gskbn1 As String '選択　処理年月
    Private gskbn2 As String '選択　審査支払区分
    Private gskbn3 As String '選択　統計処理区分

    Private g保険者選択 As Integer '保険者　選択
    Private g内訳CD As Integer '内訳CD
    Private g被保CD As Integer '被保CD

    Private gS_TUKI As Date '指定　開始月
    Private gE_TUKI As Date '指定　終了月

    Private gchkkey As String '一覧表・履歴ファイル検索キー
    Private gupdchk(8) As String '一覧表・履歴ファイル件数取得

    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct
    ''' <summary>
    ''' A missing session Param means a timed-out login. Response.Redirect ends the request there,
    ''' so the copies below only run once pm has been loaded from the session.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '引き渡しパラメーター取得
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ '処理年月（西暦）
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ '処理年度（西暦）

        gdiv = pm.gdiv
        gmenu = pm.gmenu '1:決定時　2：登録時

        gikbn1 = pm.gikbn1 '印字　処理年月
        gikbn2 = pm.gikbn2 '印字　審査支払区分
        gikbn3 = pm.gikbn3 '印字　統計処理区分
        gskbn1 = pm.gskbn1 '選択　処理年月
        gskbn2 = pm.gskbn2 '選択　審査支払区分
        gskbn3 = pm.gskbn3 '選択　統計処理区分

        g保険者選択 = pm.g保険者選択 '保険者　選択
        g内訳CD = pm.g内訳CD '内訳CD
        g被保CD = pm.g被保CD '被保CD

        gS_TUKI = pm.gS_TUKI '指定　開始月
        gE_TUKI = pm.gE_TUKI '指定　終了月

        'ＫＥＹワーク作成
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & _
                    gﾈﾝｹﾞﾂ.ToString("yyyyMM") & _
                    gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
                    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & _
                    gdiv.ToString("d2")

        Dim svPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim db_BRINOVAN As New OdbcDatabase
        Dim ds_BRINOVAN As New DataSet("DataSet1")
        Dim objDs As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim sqlstr As String = Sql_Select_Set()
        Try
            '   データベース接続 
            db_BRINOVAN.Connect("kokuho")

            'データ取得
            ds_BRINOVAN = db_BRINOVAN.ExecuteSql3(sqlstr, -1)

            ' Reset clears any earlier report definition and data sources, so the path and the
            ' single data source below start from an empty viewer.
            Me.ReportViewer1.Reset()                                '初期化
            ReportViewer1.LocalReport.ReportPath = _
                svPath & "高介合算月印.rdlc"

            ' This name has to match the dataset name the .rdlc binds its fields to, or the report
            ' finds no data.
            objDs.Name = "DataSet1"                                 'DataSet名称指定
            objDs.Value = ds_BRINOVAN.Tables(0)                             'SQLデータセット接続
            Me.ReportViewer1.LocalReport.DataSources.Add(objDs)     'データソース指定

            Dim bytes As Byte() = Me.ReportViewer1.LocalReport.Render("PDF")    'PDF作成
            Response.ContentType = "Application/pdf"                'ContentType設定
            Response.BinaryWrite(bytes)                             '出力指定

            '   データベース切断
            db_BRINOVAN.Disconnect()
            ds_BRINOVAN.Dispose()
            objDs = Nothing

            ' Response.End raises ThreadAbortException. The first Catch swallows it so a
            ' successful render never triggers the error alert.
            Response.End()                                          '出力実行

        Catch ex As Threading.ThreadAbortException
            '   例外が発生
        Catch ex As Exception
            '   例外が発生
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every exit path, including a failed connect or query, so the connection is
            ' closed even when the Try body stops early.
            db_BRINOVAN.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole statement as text from the page fields, so it must only be called after
    ''' Page_Load has copied them from pm.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sqlstr As String = ""

        sqlstr = "select "
        'tb1 分解ファイル
        sqlstr = sqlstr & " tb1.TCD as tb1_TCD"
        sqlstr = sqlstr & ",tb1.HCD as tb1_HCD"
        sqlstr = sqlstr & ",tb1.内訳NM as tb1_内訳NM"
        sqlstr = sqlstr & ",tb1.被保CD as tb1_被保CD"
        sqlstr = sqlstr & ",tb1.支払義務 as tb1_支払義務"
        sqlstr = sqlstr & ",tb1.支払済 as tb1_支払済"
        sqlstr = sqlstr & ",tb1.徴収金 as tb1_徴収金"
        ' The era year is the date's year minus the year of the matching GENGO row's SDATE, plus
        ' 1, padded to two characters. For example, a tuki in 2021-04 with an SDATE of 20190501
        ' gives 2021 − 2019 + 1 = 3. That yields the era name followed by " 3年 4月".
        sqlstr = sqlstr & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月'" _
                   + " FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        sqlstr = sqlstr & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月'" _
                   + " FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"

        'hm1 保険者マスタ 
        sqlstr = sqlstr & ", hm1.TNM as hm1_TNM"
        sqlstr = sqlstr & ", hm1.HNM as hm1_HNM"
        'tm1 都道府県ﾏｽﾀ 
        sqlstr = sqlstr & ", tm1.TNM as tm1_TNM"
        '   前月取得
        Dim DATE_FROM As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sqlstr = sqlstr & ",'" & DATE_FROM & "' as stuki"
        ' The start and end labels are constant columns, so every row carries the same range text
        ' for the report to print.
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"
        sqlstr = sqlstr & " from 分解ファイル as tb1"
        sqlstr = sqlstr & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr = sqlstr & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' BETWEEN includes both months. 帳票CD is always fixed to 7, while the other filters come
        ' from the session fields.
        sqlstr = sqlstr & "  where tb1.TUKI between '" & gS_TUKI & "'" _
                        & " and '" & gE_TUKI & "'" _
                        & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                        & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                        & "   and   tb1.帳票CD = 7" _
                        & "   and   tb1.被保CD =  " & g被保CD _
                        & "   and   tb1.内訳CD =  " & g内訳CD
        sqlstr = sqlstr & " ORDER BY  tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"
        sqlstr = sqlstr & ";"

        Return sqlstr

    End Function

    ''' <summary>
    ''' Both parts are JavaScript-encoded so quotes or line breaks in an exception message cannot
    ''' break the alert literal. They are shown on two lines joined by \n.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sMsg As String
        sMsg = "<script language=javascript>"
        sMsg = sMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sMsg = sMsg & "</script>"
        Response.Write(sMsg)
    End Sub

End Class
