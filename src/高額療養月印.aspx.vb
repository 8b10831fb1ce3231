' Renders a monthly report as a PDF and writes it straight into the HTTP response. On load the
' page copies the search parameters kept in session under "Param" into its fields. Sql_Select_Set
' builds one SELECT from those fields, and the query runs over the ODBC connection named "kokuho".
' The first result table is bound to an .rdlc file in the application root. The fields must be
' filled before Sql_Select_Set runs, because the query text is built from them. Any error other
' than the thread abort that ends the response is shown as a browser alert through JMsgBox.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Xml.Serialization
Imports Microsoft.Reporting.WebForms


Public Class 高額療養月印
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ObjectDataSource1 As Global.System.Web.UI.WebControls.ObjectDataSource

    Dim guserid As String
    ''' <summary>
    ''' These two codes are compared with tb1.TCD and tb1.HCD in the query, and the second one also
    ''' decides how far back stuki goes.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    ''' <summary>
    ''' Inclusive range for the BETWEEN filter on tb1.TUKI, and the source of the S_TUKI and E_TUKI
    ''' heading columns.
    ''' </summary>
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date
    Dim gchkkey As String
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct


    ''' <summary>
    ''' The page does everything in this one handler and never checks IsPostBack, so every request
    ''' rebuilds the query and renders the PDF again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' Redirect with only a URL ends the response by raising a thread abort, so the copying
            ' below runs only when the session holds a Param value.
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
        ' For example, year 2023, month 2023-05, codes 7 and 12 and div 1 give "2023" & "202305" &
        ' "07" & "012" & "01" = "20232023050701201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
            ToString("d3") & gdiv.ToString("d2")

        Dim sCurrPath As String
        ' Physical path of the application root, where the report definition is looked up by file
        ' name.
        sCurrPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim oDb As New OdbcDatabase
        Dim oDs As New DataSet("DataSet1")
        Dim oRdts As New ReportDataSource
        ' The query is built before the Try from the fields set above, so an error here is not
        ' handled by the Catch blocks below.
        Dim strSql As String = Sql_Select_Set()
        Try
            '*データベースに接続する
            oDb.Connect("kokuho")
            ' Only Tables(0) of the returned set is bound to the report.
            oDs = oDb.ExecuteSql3(strSql, -1)
            '帳票を表示
            Me.ReportViewer1.Reset()
            Me.ReportViewer1.LocalReport.ReportPath = sCurrPath + "高額療養月印.rdlc"

            With oRdts
                ' This name must match the dataset name declared in the .rdlc file, or the report
                ' cannot find its rows.
                .Name = "DataSet1"
                .Value = oDs.Tables(0)
            End With

            ReportViewer1.LocalReport.DataSources.Add(oRdts)

            ' The six Nothing arguments give no device info and ignore the out values (MIME type,
            ' encoding, extension, streams and warnings), so default PDF settings apply.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render(
    "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' End raises ThreadAbortException, and the empty Catch below swallows it so that it is
            ' not reported as an error; Finally still closes the connection.
            Response.End()



            oDs.Dispose()

            oRdts = Nothing

        Catch thx As Threading.ThreadAbortException
        Catch ex As Exception
            'キャッチした例外の処理
            JMsgBox("Page_Load", ex.Message)
        Finally
            '切断
            oDb.Disconnect()
        End Try

    End Sub


    Private Function Sql_Select_Set() As String
        Dim strSql As String = ""

        strSql = "select "
        strSql += " tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"

        strSql += ",tb1.内訳NM as tb1_内訳NM"
        strSql += ",tb1.被保CD as tb1_被保CD"

        strSql += ",tb1.支払義務 as tb1_支払義務"
        strSql += ",tb1.支払済 as tb1_支払済"
        ' The next two columns are built by subqueries on GENGO: for the row whose SDATE..EDATE
        ' range holds the month, the era year is the month's year minus the first four digits of
        ' SDATE plus one, padded to two characters. For example, 2021-04 in a range starting
        ' 20190501 gives 2021-2019+1=3, so the text is gengo & " 3年 4月".
        strSql += ",tb1.徴収金 as tb1_徴収金"
        '対象月
        strSql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki,'YYYYMMDD')) as tb1_TUKI"
        '処理順対象月
        strSql += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki_s,'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki_s,'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki_s,'YYYYMMDD') AND EDATE >= to_char(tb1.tuki_s,'YYYYMMDD')) as tb1_TUKI_S"

        strSql += ", hm1.TNM as hm1_TNM"
        strSql += ", hm1.HNM as hm1_HNM"
        strSql += ", tm1.TNM as tm1_TNM"
        Dim stuki As Date
        ' And binds tighter than Or, so the rule is: codes 1 to 299, 0 or 999 go back three
        ' months, and any other code goes back two. For example, month 2023-05-01 gives 2023-02-01
        ' for code 150 and 2023-03-01 for code 300.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
            DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' The implicit Date-to-String conversion turns stuki into text, so its format follows the
        ' server's current culture.
        strSql += ",'" & stuki & "' as stuki"

        ' The space before the month lets one-digit months fill the same three characters as
        ' two-digit ones: April becomes " 4月" and December becomes "12月".
        strSql += ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        strSql += ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"
        strSql += " from 分解ファイル as tb1"

        strSql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The dates go into the text through implicit conversion, and BETWEEN includes both end
        ' months.
        strSql += "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'"
        strSql += "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' 帳票CD is fixed at 5 here, while the other filters come from the session values.
        strSql += "   and   tb1.帳票CD = 5"
        strSql += "   and   tb1.被保CD =  " & g被保CD
        strSql += "   and   tb1.内訳CD =  " & g内訳CD

        strSql += " ORDER BY  tb1.TCD ASC,tb1.HCD ASC,tb1.TUKI ASC"
        strSql += ";"


        Sql_Select_Set = strSql
    End Function
    '------------------------------------------------------------------------------------
    'java script関数定義
    '------------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String

        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and backslashes in both parts so they stay inside
        ' the single-quoted literal; the \n between them is a JavaScript escape that splits the
        ' alert into two lines.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        ' This is reached only from the general Catch in Page_Load, so the script goes into
        ' whatever the response already holds.
        Response.Write(msg)
    End Sub
End Class
