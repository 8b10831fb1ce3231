' Builds the print page for insurance benefit totals over a month range. On load it copies the
' session parameter structure into page fields and builds a SELECT from them through
' Sql_Select_Set, so the fields must be filled before the query is built. It runs the query over
' ODBC, binds the first result table to the local report, renders it to PDF and writes the bytes
' as the whole response. Failures other than the request being ended are shown as a browser alert.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports Microsoft.Reporting.WebForms

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class 保険給付月印
    Inherits System.Web.UI.Page

    '---------------------------------------------------------グローバル変数
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer       '医科１
    Dim gikbn2 As Integer       '医科２
    Dim gikbn3 As Integer       '歯科
    Dim gskbn1 As String        '医科内容
    Dim gskbn2 As String        '歯科内容
    Dim gskbn3 As String        '調剤内容
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date

    '隠し項目
    Dim gchkkey As String
    Dim gupdchk(8) As String    'データ更新用          

    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    '★プロパティの内容をセッションから取得する
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '-------------------------
        'セッション情報確認
        '-------------------------
        'セッション無しでアクセス → タイムアウトへ飛ばす
        If IsNothing(Session("Param")) Then
            ' Redirect with its default arguments ends the current request, so nothing below runs
            ' when no session exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every field assigned below comes from this structure, so it must hold the caller's
            ' selection.
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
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
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        '-------------------------

        Dim reppath As String

        Dim odb As New OdbcDatabase
        Dim ds1 As New DataSet("DataSet1")
        Dim ss As New ReportDataSource
        Dim strSQL As String

        ' レポート参照
        reppath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        ' Built before connecting because it reads the fields just copied from the session.
        strSQL = Sql_Select_Set()    'SQL文取得

        Try

            odb.Connect("kokuho")   'DB接続

            ds1 = odb.ExecuteSql3(strSQL, -1)

            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = reppath & "保険給付月印.rdlc"
            ' The data source name has to match the dataset name used inside the report
            ' definition, or rendering finds no data.
            ss.Name = "DataSet1"
            ss.Value = ds1.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ss)
            Dim bytedata() As Byte = ReportViewer1.LocalReport.Render(format:="PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytedata)
            ' Ending the response raises ThreadAbortException, so the cleanup lines below are
            ' skipped on success; the empty catch absorbs it and Finally still closes the
            ' connection.
            Response.End()


            '後始末
            ds1.Dispose()
            ss = Nothing

        Catch endex As Threading.ThreadAbortException
            'PDF出力時のエラー回避
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            odb.Disconnect()
        End Try

    End Sub

    '   --------------------------------------------------------------
    '   機能：Select文生成関数 - Set
    '   引数：なし
    '   戻値：SQL文
    '   備考：
    '   --------------------------------------------------------------
    Private Function Sql_Select_Set() As String

        Dim sql As String = ""

        sql = "select "

        sql += " tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.内訳NM as tb1_内訳NM"
        sql += ",tb1.被保CD as tb1_被保CD"
        sql += ",tb1.件数 as tb1_件数"
        sql += ",tb1.日数 as tb1_日数"
        sql += ",tb1.費用額 as tb1_費用額"
        sql += ",tb1.保険者負担 as tb1_保険者負担"
        sql += ",tb1.一部負担 as tb1_一部負担"
        sql += ",tb1.他法負担 as tb1_他法負担"
        ' Finds the GENGO row whose SDATE to EDATE range contains the month and counts the era
        ' year from that start year. For example, a month in 2020-05 against a row starting
        ' 20190501 gives 2020 - 2019 + 1 = 2, and year and month are each padded to two
        ' characters.
        sql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        ' Same era conversion, applied to the tuki_s column.
        sql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"

        ' In VB And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 step back three
        ' months and all others two. With gﾈﾝｹﾞﾂ of June 2023, insurer 150 gives March 2023 and
        ' insurer 300 gives April 2023.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date goes in as a constant column in its default string form, repeated on every row.
        sql += ",'" & stuki & "' as stuki"

        ' The start and end months become constant label columns, built with the same era
        ' conversion helpers for the report heading.
        sql += ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " + gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        sql += ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " + gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"


        ' Left joins keep a row even when no master entry exists; its names then come back null.
        sql += " from 分解ファイル as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The month range is inclusive at both ends, and report code 1 is fixed; the other filter
        ' values come from the session.
        sql += "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'" _
                & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                & "   and   tb1.帳票CD = 1" _
                & "   and   tb1.被保CD =  " & g被保CD & "" _
                & "   and   tb1.内訳CD =  " & g内訳CD & ""

        sql += " ORDER BY  tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"

        sql += ";"

        Return sql

    End Function

    '   --------------------------------------------------------------
    '   機能：メッセージボックス表示関数
    '   引数：pMsg1 = タイトル
    '       ：pMsg2 = メッセージ
    '   戻値：なし
    '   備考：
    '   --------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim s As String = "<script language=javascript>"
        ' Encoding keeps quotes and line breaks in the messages from ending the alert literal; the
        ' \n escape puts title and message on separate lines.
        s += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        s += "</script>"
        Response.Write(s)
    End Sub


End Class
