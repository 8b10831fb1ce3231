' Serves a PDF report. On load the page reads the caller's parameters from the session and builds
' one SQL query from them. It runs that query over the "kokuho" ODBC connection, binds the first
' result table to the local report GC0印61_AK.rdlc, and writes the rendered PDF bytes straight into
' the response. Page_Load drives the whole flow, and Sql_Select_Set reads the page fields that
' Page_Load has just filled, so it must be called after those assignments. JMsgBox turns any other
' failure into a browser alert. No state survives between requests: each request reloads the
' session parameters and rebuilds the report from scratch.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Microsoft.Reporting.WebForms
Imports System.Data.Odbc
Imports System.Web

Public Class GC0印61_AK
    Inherits System.Web.UI.Page

    '----- 共通参照情報 -----
    Dim guserid As String                                  ' ﾕｰｻﾞｰID
    ''' <summary>
    ''' Goes into the query as the tb1.TCD filter, and into the exclusive-control key as two padded
    ''' digits, e.g. 5 becomes "05".
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                          ' 都道府県番号
    ''' <summary>
    ''' Filters tb1.HCD only when gikbn1 is 0. In the key it is padded to three digits, e.g. 12
    ''' becomes "012".
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                            ' 保険者番号
    ''' <summary>
    ''' Used three ways: as the TUKI filter on tb1, as the date that picks era row gm2, and as the
    ''' yyyyMM part of the key.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As DateTime                                 ' 年月(作成年月日)
    ''' <summary>
    ''' Only its four-digit year goes into the key, while its full yyyyMMdd form selects era row
    ''' gm1.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As DateTime                                  ' 年度(作成年月日) 
    ''' <summary>
    ''' Division code copied from the session parameters, whose two padded digits end the
    ''' exclusive-control key, e.g. 1 becomes "01".
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String                                    ' 呼出しﾒﾆｭｰ
    ''' <summary>
    ''' Chooses the insurer filter in the query. 0 keeps only gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 1 keeps every insurer
    ''' whose master SEL is 1, and any other value matches no rows.
    ''' </summary>
    Dim gikbn1 As Integer                                  ' 印刷区分1
    Dim gikbn2 As Integer                                  ' 印刷区分2
    Dim gikbn3 As Integer                                  ' 印刷区分3
    Dim gskbn1 As String                                   ' 選択区分1
    Dim gskbn2 As String                                   ' 選択区分2
    Dim gskbn3 As String                                   ' 選択区分3

    ''' <summary>
    ''' Built in Page_Load from 4 year digits, 6 year-month digits, then 2, 3 and 2 padded digits,
    ''' which gives 17 characters when each number fits its width; a wider number just adds digits.
    ''' </summary>
    Dim gchkkey As String                                  '   排他制御ｷｰ

    '排他制御
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Starts as an empty structure and is replaced with the session's "Param" value in Page_Load
    ''' before any field is read from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct


    ''' <summary>
    ''' Runs the whole request: it copies the session parameters into the page fields, builds the
    ''' query, fills the report and streams it as PDF. The page never renders normal markup on
    ''' success, because the response is ended right after the bytes are written.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ''---------- 他画面からの情報受取 ----------
        If Session("Param") Is Nothing Then
            ' Redirect ends the current response, so the copying below runs only when a Param
            ' value is present in the session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid                                        ' ﾕｰｻﾞｰID(上書きする)
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                                ' 都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                                  ' 保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                                          ' 年月(作成年月日)
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                            ' 年度(作成年月日)
        gdiv = pm.gdiv
        gmenu = pm.gmenu                                            ' 呼出しﾒﾆｭｰ
        gikbn1 = pm.gikbn1                                          ' 印刷区分1
        gikbn2 = pm.gikbn2                                          ' 印刷区分2
        gikbn3 = pm.gikbn3                                          ' 印刷区分3
        gskbn1 = pm.gskbn1                                          ' 選択区分1
        gskbn2 = pm.gskbn2                                          ' 選択区分2
        gskbn3 = pm.gskbn3                                          ' 選択区分3

        '   排他制御キーセット
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") &
                    gﾈﾝｹﾞﾂ.ToString("yyyyMM") &
                    gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") &
                    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") &
                    gdiv.ToString("d2")

        Dim appPath As String
        ' MapPath of the application root plus "/" yields a physical folder path ending in a
        ' separator, so the report file name can be appended directly.
        appPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        '帳票作成
        Dim oDbDef As New OdbcDatabase
        ' Replaced by ExecuteSql3's result. This initial empty set is the one disposed in Finally
        ' only when the query fails before returning.
        Dim oDs As New System.Data.DataSet("DataSet1")
        Dim data1 As New ReportDataSource
        Dim LSSQL As String

        ' The SQL is built before the Try block, so an error raised while building it is not
        ' handled by the Catch clauses below.
        LSSQL = Sql_Select_Set()

        Try

            ' Opens the connection that both the query and the Disconnect call in Finally rely on.
            oDbDef.Connect("kokuho")

            ' Only the first table of the returned DataSet is bound to the report below.
            oDs = oDbDef.ExecuteSql3(LSSQL, -1)

            'レポートのローカルパスを設定
            ReportViewer1.Reset()
            ' Reset just before clears the viewer's previous report definition and data sources,
            ' so the source added next is the only one the report sees.
            ReportViewer1.LocalReport.ReportPath = appPath + "GC0印61_AK.rdlc"

            ' The report looks up its data by dataset name, so this name has to match the one
            ' declared in the .rdlc file.
            data1.Name = "DataSet1"                 'データセット名：固定
            data1.Value = oDs.Tables(0)             '使用するテーブル名を設定
            ReportViewer1.LocalReport.DataSources.Add(data1)


            Dim renderByte As Byte()
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' A Nothing device-info argument renders with the default PDF settings. The out
            ' arguments receive the MIME type, encoding, extension, stream ids and warnings, but
            ' none of them is read afterwards.
            renderByte = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streams, warnings)
            Response.ContentType = "Application/pdf"
            ' Response.End next raises ThreadAbortException. The first Catch absorbs it so that no
            ' error alert is appended after the PDF bytes, and Finally still disconnects and
            ' disposes.
            Response.BinaryWrite(renderByte)
            'レスポンスの終了
            Response.End()

        Catch thx As System.Threading.ThreadAbortException
            '' Response.End時に発生するエラーを捕捉
        Catch ex As Exception
            ' Runs for every failure other than the abort, e.g. a connection error or a missing
            ' report file. It writes an alert script into the response instead of a PDF.
            JMsgBox("Page_Load", ex.Message)
        Finally
            '*** 終了処理 ***
            oDbDef.Disconnect()
            ' Disposes whichever DataSet oDs holds at this point: the query result on success, or
            ' the initial empty set if ExecuteSql3 never returned.
            oDs.Dispose()
            data1 = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds one SELECT over five monthly tables and several masters, with the filter values
    ''' written into the SQL text. It reads gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1,
    ''' so it returns a meaningful query only after Page_Load has filled them.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim LS_SQL As String = ""

        LS_SQL = "select "
        ' Each column is aliased as table alias plus "_" plus column name. These aliases become
        ' the DataTable column names handed to the report, so renaming one changes what the report
        ' receives.
        LS_SQL = LS_SQL & " tb1.NENDO as tb1_NENDO"
        LS_SQL = LS_SQL & ",tb1.TUKI as tb1_TUKI"
        LS_SQL = LS_SQL & ",tb1.TCD as tb1_TCD"
        LS_SQL = LS_SQL & ",tb1.HCD as tb1_HCD"
        LS_SQL = LS_SQL & ",tb1.G0C003 as tb1_G0C003"
        LS_SQL = LS_SQL & ",tb1.G0C004 as tb1_G0C004"
        LS_SQL = LS_SQL & ",tb1.G0C006 as tb1_G0C006"
        LS_SQL = LS_SQL & ",tb1.G0C002 as tb1_G0C002"
        LS_SQL = LS_SQL & ",tb1.G0C001 as tb1_G0C001"
        LS_SQL = LS_SQL & ",tb1.G0C096 as tb1_G0C096"
        LS_SQL = LS_SQL & ",tb1.G0C094 as tb1_G0C094"
        LS_SQL = LS_SQL & ",tb1.G0C095 as tb1_G0C095"
        LS_SQL = LS_SQL & ",tb1.G0C098 as tb1_G0C098"
        LS_SQL = LS_SQL & ",tb1.G0C007 as tb1_G0C007"
        LS_SQL = LS_SQL & ",tb1.G0C008 as tb1_G0C008"
        LS_SQL = LS_SQL & ",tb1.G0C009 as tb1_G0C009"
        LS_SQL = LS_SQL & ",tb1.G0C010 as tb1_G0C010"
        LS_SQL = LS_SQL & ",tb1.G0C012 as tb1_G0C012"
        LS_SQL = LS_SQL & ",tb1.G0C013 as tb1_G0C013"
        LS_SQL = LS_SQL & ",tb1.G0C014 as tb1_G0C014"
        LS_SQL = LS_SQL & ",tb1.G0C015 as tb1_G0C015"
        LS_SQL = LS_SQL & ",tb1.G0C016 as tb1_G0C016"
        LS_SQL = LS_SQL & ",tb1.G0C018 as tb1_G0C018"
        LS_SQL = LS_SQL & ",tb1.G0C019 as tb1_G0C019"
        LS_SQL = LS_SQL & ",tb1.G0C020 as tb1_G0C020"
        LS_SQL = LS_SQL & ",tb1.G0C021 as tb1_G0C021"
        LS_SQL = LS_SQL & ",tb1.G0C022 as tb1_G0C022"
        LS_SQL = LS_SQL & ",tb1.G0C024 as tb1_G0C024"
        LS_SQL = LS_SQL & ",tb1.G0C099 as tb1_G0C099"
        LS_SQL = LS_SQL & ",tb1.G0C100 as tb1_G0C100"
        LS_SQL = LS_SQL & ",tb1.G0C101 as tb1_G0C101"
        LS_SQL = LS_SQL & ",tb1.G0C102 as tb1_G0C102"
        LS_SQL = LS_SQL & ",tb1.G0C104 as tb1_G0C104"
        LS_SQL = LS_SQL & ",tb1.G0C025 as tb1_G0C025"
        LS_SQL = LS_SQL & ",tb1.G0C026 as tb1_G0C026"
        LS_SQL = LS_SQL & ",tb1.G0C027 as tb1_G0C027"
        LS_SQL = LS_SQL & ",tb1.G0C028 as tb1_G0C028"
        LS_SQL = LS_SQL & ",tb1.G0C030 as tb1_G0C030"
        LS_SQL = LS_SQL & ",tb1.G0C181 as tb1_G0C181"
        LS_SQL = LS_SQL & ",tb1.G0C182 as tb1_G0C182"
        LS_SQL = LS_SQL & ",tb1.G0C183 as tb1_G0C183"
        LS_SQL = LS_SQL & ",tb1.G0C184 as tb1_G0C184"
        LS_SQL = LS_SQL & ",tb1.G0C186 as tb1_G0C186"
        LS_SQL = LS_SQL & ",tb1.G0C144 as tb1_G0C144"
        LS_SQL = LS_SQL & ",tb1.G0C145 as tb1_G0C145"
        LS_SQL = LS_SQL & ",tb1.G0C146 as tb1_G0C146"
        LS_SQL = LS_SQL & ",tb1.G0C147 as tb1_G0C147"
        LS_SQL = LS_SQL & ",tb1.G0C150 as tb1_G0C150"
        LS_SQL = LS_SQL & ",tb1.MSG101 as tb1_MSG101"
        LS_SQL = LS_SQL & ",tb1.MSG102 as tb1_MSG102"
        LS_SQL = LS_SQL & ",tb1.MSG103 as tb1_MSG103"
        ' The tb2 columns come from GETUC02_AK and follow the same alias pattern. Columns from the
        ' five tables stay distinct because of the tbN_ prefix.
        LS_SQL = LS_SQL & ",tb2.G0C189 as tb2_G0C189"
        LS_SQL = LS_SQL & ",tb2.G0C190 as tb2_G0C190"
        LS_SQL = LS_SQL & ",tb2.G0C192 as tb2_G0C192"
        LS_SQL = LS_SQL & ",tb2.G0C188 as tb2_G0C188"
        LS_SQL = LS_SQL & ",tb2.G0C187 as tb2_G0C187"
        LS_SQL = LS_SQL & ",tb2.G0C201 as tb2_G0C201"
        LS_SQL = LS_SQL & ",tb2.G0C199 as tb2_G0C199"
        LS_SQL = LS_SQL & ",tb2.G0C200 as tb2_G0C200"
        LS_SQL = LS_SQL & ",tb2.G0C203 as tb2_G0C203"
        LS_SQL = LS_SQL & ",tb2.G0C216 as tb2_G0C216"
        LS_SQL = LS_SQL & ",tb2.G0C217 as tb2_G0C217"
        LS_SQL = LS_SQL & ",tb2.G0C218 as tb2_G0C218"
        LS_SQL = LS_SQL & ",tb2.G0C219 as tb2_G0C219"
        LS_SQL = LS_SQL & ",tb2.G0C221 as tb2_G0C221"
        LS_SQL = LS_SQL & ",tb2.G0C228 as tb2_G0C228"
        LS_SQL = LS_SQL & ",tb2.G0C229 as tb2_G0C229"
        LS_SQL = LS_SQL & ",tb2.G0C230 as tb2_G0C230"
        LS_SQL = LS_SQL & ",tb2.G0C231 as tb2_G0C231"
        LS_SQL = LS_SQL & ",tb2.G0C233 as tb2_G0C233"
        LS_SQL = LS_SQL & ",tb2.G0C234 as tb2_G0C234"
        LS_SQL = LS_SQL & ",tb2.G0C235 as tb2_G0C235"
        LS_SQL = LS_SQL & ",tb2.G0C236 as tb2_G0C236"
        LS_SQL = LS_SQL & ",tb2.G0C237 as tb2_G0C237"
        LS_SQL = LS_SQL & ",tb2.G0C239 as tb2_G0C239"
        LS_SQL = LS_SQL & ",tb2.G0C193 as tb2_G0C193"
        LS_SQL = LS_SQL & ",tb2.G0C194 as tb2_G0C194"
        LS_SQL = LS_SQL & ",tb2.G0C195 as tb2_G0C195"
        LS_SQL = LS_SQL & ",tb2.G0C196 as tb2_G0C196"
        LS_SQL = LS_SQL & ",tb2.G0C198 as tb2_G0C198"
        LS_SQL = LS_SQL & ",tb2.G0C222 as tb2_G0C222"
        LS_SQL = LS_SQL & ",tb2.G0C223 as tb2_G0C223"
        LS_SQL = LS_SQL & ",tb2.G0C224 as tb2_G0C224"
        LS_SQL = LS_SQL & ",tb2.G0C225 as tb2_G0C225"
        LS_SQL = LS_SQL & ",tb2.G0C227 as tb2_G0C227"
        ' The tb3 columns come from GETUC03_AK and are matched to tb1 on the same three key
        ' columns.
        LS_SQL = LS_SQL & ",tb3.G0C243 as tb3_G0C243"
        LS_SQL = LS_SQL & ",tb3.G0C244 as tb3_G0C244"
        LS_SQL = LS_SQL & ",tb3.G0C246 as tb3_G0C246"
        LS_SQL = LS_SQL & ",tb3.G0C242 as tb3_G0C242"
        LS_SQL = LS_SQL & ",tb3.G0C241 as tb3_G0C241"
        LS_SQL = LS_SQL & ",tb3.G0C255 as tb3_G0C255"
        LS_SQL = LS_SQL & ",tb3.G0C253 as tb3_G0C253"
        LS_SQL = LS_SQL & ",tb3.G0C254 as tb3_G0C254"
        LS_SQL = LS_SQL & ",tb3.G0C257 as tb3_G0C257"
        LS_SQL = LS_SQL & ",tb3.G0C270 as tb3_G0C270"
        LS_SQL = LS_SQL & ",tb3.G0C271 as tb3_G0C271"
        LS_SQL = LS_SQL & ",tb3.G0C272 as tb3_G0C272"
        LS_SQL = LS_SQL & ",tb3.G0C273 as tb3_G0C273"
        LS_SQL = LS_SQL & ",tb3.G0C275 as tb3_G0C275"
        LS_SQL = LS_SQL & ",tb3.G0C282 as tb3_G0C282"
        LS_SQL = LS_SQL & ",tb3.G0C283 as tb3_G0C283"
        LS_SQL = LS_SQL & ",tb3.G0C284 as tb3_G0C284"
        LS_SQL = LS_SQL & ",tb3.G0C285 as tb3_G0C285"
        LS_SQL = LS_SQL & ",tb3.G0C287 as tb3_G0C287"
        LS_SQL = LS_SQL & ",tb3.G0C288 as tb3_G0C288"
        LS_SQL = LS_SQL & ",tb3.G0C289 as tb3_G0C289"
        LS_SQL = LS_SQL & ",tb3.G0C290 as tb3_G0C290"
        LS_SQL = LS_SQL & ",tb3.G0C291 as tb3_G0C291"
        LS_SQL = LS_SQL & ",tb3.G0C293 as tb3_G0C293"
        LS_SQL = LS_SQL & ",tb3.G0C247 as tb3_G0C247"
        LS_SQL = LS_SQL & ",tb3.G0C248 as tb3_G0C248"
        LS_SQL = LS_SQL & ",tb3.G0C249 as tb3_G0C249"
        LS_SQL = LS_SQL & ",tb3.G0C250 as tb3_G0C250"
        LS_SQL = LS_SQL & ",tb3.G0C252 as tb3_G0C252"
        LS_SQL = LS_SQL & ",tb3.G0C276 as tb3_G0C276"
        LS_SQL = LS_SQL & ",tb3.G0C277 as tb3_G0C277"
        LS_SQL = LS_SQL & ",tb3.G0C278 as tb3_G0C278"
        LS_SQL = LS_SQL & ",tb3.G0C279 as tb3_G0C279"
        LS_SQL = LS_SQL & ",tb3.G0C281 as tb3_G0C281"
        ' The tb4 columns come from GETUC04_AK and are joined on TCD, HCD and TUKI like the
        ' others.
        LS_SQL = LS_SQL & ",tb4.G0C297 as tb4_G0C297"
        LS_SQL = LS_SQL & ",tb4.G0C298 as tb4_G0C298"
        LS_SQL = LS_SQL & ",tb4.G0C300 as tb4_G0C300"
        LS_SQL = LS_SQL & ",tb4.G0C296 as tb4_G0C296"
        LS_SQL = LS_SQL & ",tb4.G0C295 as tb4_G0C295"
        LS_SQL = LS_SQL & ",tb4.G0C309 as tb4_G0C309"
        LS_SQL = LS_SQL & ",tb4.G0C307 as tb4_G0C307"
        LS_SQL = LS_SQL & ",tb4.G0C308 as tb4_G0C308"
        LS_SQL = LS_SQL & ",tb4.G0C311 as tb4_G0C311"
        LS_SQL = LS_SQL & ",tb4.G0C324 as tb4_G0C324"
        LS_SQL = LS_SQL & ",tb4.G0C325 as tb4_G0C325"
        LS_SQL = LS_SQL & ",tb4.G0C326 as tb4_G0C326"
        LS_SQL = LS_SQL & ",tb4.G0C327 as tb4_G0C327"
        LS_SQL = LS_SQL & ",tb4.G0C329 as tb4_G0C329"
        LS_SQL = LS_SQL & ",tb4.G0C336 as tb4_G0C336"
        LS_SQL = LS_SQL & ",tb4.G0C337 as tb4_G0C337"
        LS_SQL = LS_SQL & ",tb4.G0C338 as tb4_G0C338"
        LS_SQL = LS_SQL & ",tb4.G0C339 as tb4_G0C339"
        LS_SQL = LS_SQL & ",tb4.G0C341 as tb4_G0C341"
        LS_SQL = LS_SQL & ",tb4.G0C342 as tb4_G0C342"
        LS_SQL = LS_SQL & ",tb4.G0C343 as tb4_G0C343"
        LS_SQL = LS_SQL & ",tb4.G0C344 as tb4_G0C344"
        LS_SQL = LS_SQL & ",tb4.G0C345 as tb4_G0C345"
        LS_SQL = LS_SQL & ",tb4.G0C347 as tb4_G0C347"
        LS_SQL = LS_SQL & ",tb4.G0C301 as tb4_G0C301"
        LS_SQL = LS_SQL & ",tb4.G0C302 as tb4_G0C302"
        LS_SQL = LS_SQL & ",tb4.G0C303 as tb4_G0C303"
        LS_SQL = LS_SQL & ",tb4.G0C304 as tb4_G0C304"
        LS_SQL = LS_SQL & ",tb4.G0C306 as tb4_G0C306"
        LS_SQL = LS_SQL & ",tb4.G0C330 as tb4_G0C330"
        LS_SQL = LS_SQL & ",tb4.G0C331 as tb4_G0C331"
        LS_SQL = LS_SQL & ",tb4.G0C332 as tb4_G0C332"
        LS_SQL = LS_SQL & ",tb4.G0C333 as tb4_G0C333"
        LS_SQL = LS_SQL & ",tb4.G0C335 as tb4_G0C335"
        ' The tb5 columns come from GETUC05_AK and are the last block of monthly data before the
        ' master lookups.
        LS_SQL = LS_SQL & ",tb5.G0C532 as tb5_G0C532"
        LS_SQL = LS_SQL & ",tb5.G0C533 as tb5_G0C533"
        LS_SQL = LS_SQL & ",tb5.G0C534 as tb5_G0C534"
        LS_SQL = LS_SQL & ",tb5.G0C531 as tb5_G0C531"
        LS_SQL = LS_SQL & ",tb5.G0C530 as tb5_G0C530"
        LS_SQL = LS_SQL & ",tb5.G0C542 as tb5_G0C542"
        LS_SQL = LS_SQL & ",tb5.G0C540 as tb5_G0C540"
        LS_SQL = LS_SQL & ",tb5.G0C541 as tb5_G0C541"
        LS_SQL = LS_SQL & ",tb5.G0C543 as tb5_G0C543"
        LS_SQL = LS_SQL & ",tb5.G0C544 as tb5_G0C544"
        LS_SQL = LS_SQL & ",tb5.G0C545 as tb5_G0C545"
        LS_SQL = LS_SQL & ",tb5.G0C546 as tb5_G0C546"
        LS_SQL = LS_SQL & ",tb5.G0C547 as tb5_G0C547"
        LS_SQL = LS_SQL & ",tb5.G0C548 as tb5_G0C548"
        LS_SQL = LS_SQL & ",tb5.G0C549 as tb5_G0C549"
        LS_SQL = LS_SQL & ",tb5.G0C550 as tb5_G0C550"
        LS_SQL = LS_SQL & ",tb5.G0C551 as tb5_G0C551"
        LS_SQL = LS_SQL & ",tb5.G0C552 as tb5_G0C552"
        LS_SQL = LS_SQL & ",tb5.G0C553 as tb5_G0C553"
        LS_SQL = LS_SQL & ",tb5.G0C554 as tb5_G0C554"
        LS_SQL = LS_SQL & ",tb5.G0C555 as tb5_G0C555"
        LS_SQL = LS_SQL & ",tb5.G0C556 as tb5_G0C556"
        LS_SQL = LS_SQL & ",tb5.G0C557 as tb5_G0C557"
        LS_SQL = LS_SQL & ",tb5.G0C558 as tb5_G0C558"
        LS_SQL = LS_SQL & ",tb5.G0C535 as tb5_G0C535"
        LS_SQL = LS_SQL & ",tb5.G0C536 as tb5_G0C536"
        LS_SQL = LS_SQL & ",tb5.G0C537 as tb5_G0C537"
        LS_SQL = LS_SQL & ",tb5.G0C538 as tb5_G0C538"
        LS_SQL = LS_SQL & ",tb5.G0C539 as tb5_G0C539"
        LS_SQL = LS_SQL & ",tb5.G0C510 as tb5_G0C510"
        LS_SQL = LS_SQL & ",tb5.G0C511 as tb5_G0C511"
        LS_SQL = LS_SQL & ",tb5.G0C512 as tb5_G0C512"
        LS_SQL = LS_SQL & ",tb5.G0C513 as tb5_G0C513"
        LS_SQL = LS_SQL & ",tb5.G0C514 as tb5_G0C514"
        LS_SQL = LS_SQL & ",tb5.G0C515 as tb5_G0C515"
        LS_SQL = LS_SQL & ",tb5.G0C516 as tb5_G0C516"
        LS_SQL = LS_SQL & ",tb5.G0C517 as tb5_G0C517"
        LS_SQL = LS_SQL & ",tb5.G0C518 as tb5_G0C518"
        LS_SQL = LS_SQL & ",tb5.G0C519 as tb5_G0C519"
        LS_SQL = LS_SQL & ",tb5.G0C520 as tb5_G0C520"
        LS_SQL = LS_SQL & ",tb5.G0C521 as tb5_G0C521"
        LS_SQL = LS_SQL & ",tb5.G0C522 as tb5_G0C522"
        LS_SQL = LS_SQL & ",tb5.G0C523 as tb5_G0C523"
        LS_SQL = LS_SQL & ",tb5.G0C524 as tb5_G0C524"
        LS_SQL = LS_SQL & ",tb5.G0C525 as tb5_G0C525"
        LS_SQL = LS_SQL & ",tb5.G0C526 as tb5_G0C526"
        LS_SQL = LS_SQL & ",tb5.G0C527 as tb5_G0C527"
        LS_SQL = LS_SQL & ",tb5.G0C528 as tb5_G0C528"
        LS_SQL = LS_SQL & ",tb5.G0C529 as tb5_G0C529"
        LS_SQL = LS_SQL & ",tb5.G0C627 as tb5_G0C627"
        LS_SQL = LS_SQL & ",tb5.G0C628 as tb5_G0C628"
        LS_SQL = LS_SQL & ",tb5.G0C629 as tb5_G0C629"
        LS_SQL = LS_SQL & ",tb5.G0C630 as tb5_G0C630"
        LS_SQL = LS_SQL & ",tb5.G0C631 as tb5_G0C631"
        ' The master columns come from left joins, so they are NULL when the matching master row
        ' is missing while the data row itself is kept.
        LS_SQL = LS_SQL & ", hm1.TNM as hm1_TNM"
        LS_SQL = LS_SQL & ", hm1.HNM as hm1_HNM"
        LS_SQL = LS_SQL & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive and the current one otherwise, as three
        ' digits. For example, oldhcd 0 with hcd 7 gives "007", and oldhcd 45 gives "045".
        LS_SQL = LS_SQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        LS_SQL = LS_SQL & ", jm1.印刷F as jm1_印刷F"
        LS_SQL = LS_SQL & ", jm1.ﾁｪｯｸ日付 as jm1_ﾁｪｯｸ日付"
        ' Formats the check time as 24-hour text, so 3:05:09 p.m. prints as "15:05:09".
        LS_SQL = LS_SQL & ", to_char(jm1.ﾁｪｯｸ時間,'HH24:MI:SS') as jm1_ﾁｪｯｸ時間"
        LS_SQL = LS_SQL & ", sm1.NAME as sm1_NAME"
        ' gm1 holds the era covering the fiscal-year date, and gm2 the era covering the month
        ' date.
        LS_SQL = LS_SQL & ", gm1.GENGO as gm1_GENGO"
        LS_SQL = LS_SQL & ", gm1.SDATE as gm1_SDATE"
        LS_SQL = LS_SQL & ", gm2.GENGO as gm2_GENGO"
        LS_SQL = LS_SQL & ", gm2.SDATE as gm2_SDATE"
        LS_SQL = LS_SQL & " from GETUC0_AK as tb1"
        ' Inner joins keep a row only when all five monthly tables have the same TCD, HCD and
        ' TUKI, so a key missing from any one of them drops out of the report.
        LS_SQL = LS_SQL & " inner join GETUC02_AK as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        LS_SQL = LS_SQL & " inner join GETUC03_AK as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI"
        LS_SQL = LS_SQL & " inner join GETUC04_AK as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI"
        LS_SQL = LS_SQL & " inner join GETUC05_AK as tb5 on tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD and tb1.TUKI =  tb5.TUKI"


        ' A left join keeps the row even when no insurer master exists; the name columns then come
        ' back NULL.
        LS_SQL = LS_SQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        LS_SQL = LS_SQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Only status rows with DIV 'G' are joined. If more than one matches a key, the data row
        ' repeats once per match.
        LS_SQL = LS_SQL & " left join 状況F as jm1 on jm1.TUKI=tb1.TUKI and jm1.TCD=tb1.TCD and jm1.HCD=tb1.HCD and jm1.DIV='G'"

        ' Only the creator row with SCD 1 and DIV 'C' is used for the name printed on the report.
        LS_SQL = LS_SQL & " left join 作成者マスタ as sm1 on sm1.TCD=tb1.TCD and sm1.HCD=tb1.HCD and sm1.SCD=1 and sm1.DIV='C'"

        ' The era is found by comparing fixed-width yyyyMMdd text, which orders the same way as
        ' the dates. A date covered by two GENGO rows would repeat every data row.
        LS_SQL = LS_SQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        LS_SQL = LS_SQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        ' TUKI is matched against gﾈﾝｹﾞﾂ in VB's default DateTime-to-String form, while the era
        ' joins use yyyyMMdd. HCD is limited to 1 through 887. Because gikbn1 is written in as a
        ' literal, exactly one branch can be true. With gikbn1 0 and insurer 12, only HCD 12 is
        ' kept. With gikbn1 1, every insurer whose master SEL equals 1 is kept. When the subquery
        ' finds no master row, the NULL it returns never equals 1.
        LS_SQL = LS_SQL & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " &
                          " and  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " &
                          " and  tb1.HCD between 001 and 887  and  (( " & gikbn1.ToString() & " = 0 " &
                          " and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & ")  or  ( " & gikbn1.ToString() & "= 1 " &
                          " and   (select SEL from 保険者マスタ where  TCD = tb1.TCD and HCD = tb1.HCD)  = 1))"

        ' Sorting by prefecture and then insurer fixes the order in which the rows reach the
        ' report.
        LS_SQL = LS_SQL & " order by tb1.tcd, tb1.hcd"
        LS_SQL = LS_SQL & ";"

        Return LS_SQL
    End Function

    ''' <summary>
    ''' Reports an error by writing a JavaScript alert into the response. pMsg1 names the failing
    ''' routine and pMsg2 carries the message text.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removing CR, LF and both quote characters keeps the message on one line inside the
        ' single-quoted JavaScript string literal. For example, "can't open" becomes "cant open".
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        '----- MessageBox作成 -----
        Dim JS As String = "<script language=javascript>"
        ' The VB literal "\n" is a plain backslash and n, which JavaScript reads as a line break,
        ' so the alert shows the routine name above the message.
        JS = JS & "alert('" & pMsg1 & "\n" & pMsg2 & "');"
        JS = JS & "</script>"
        ' The script goes into the response body at whatever point output has reached, after any
        ' content already written.
        Response.Write(JS)

    End Sub

End Class
