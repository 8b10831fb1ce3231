' Renders a checklist report as a PDF written straight into the HTTP response. On load the page
' copies the session parameter structure into its fields, builds one SELECT over table ﾁｪｯｸ表C
' joined to the insurer, prefecture and era tables, and runs it on the "kokuho" ODBC connection.
' The first result table is bound as "DataSet1" to the local report ﾁｪｯｸ表C1印2.rdlc and rendered to
' PDF. Japanese era labels are computed in .NET through cm.GetWarekiR and sent back as string
' literal columns. Other errors reach the user as a JavaScript alert.
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.IO

Public Class ﾁｪｯｸ表C1印2
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each g field is refilled from the session Param_Struct in Page_Load; the query below reads
    ''' gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer  '０ 
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer  '同上
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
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
    ''' <summary>
    ''' Upper bound 8, so the array holds nine strings.
    ''' </summary>
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon 'コモン関数クラス作成
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with one argument ends the request, so the copies below run only when
        ' a parameter struct is in the session.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ   'ex.2016/04/01
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ     'ex.2016/01/01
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
        ' Fixed-width key: fiscal year "2016", year-month "201604", prefecture 13 as "13", insurer
        ' 5 as "005", gdiv 1 as "01" give "20162016041300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & _
                  gdiv.ToString("d2")

        ' Physical path of the application root; the RDLC file must sit directly in it.
        Dim dir As String = Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim CLogic As New OdbcDatabase

        Dim PDataSet As New DataSet("DataSet1")

        Dim DataSource1 As New ReportDataSource
        Dim Sqlst As String = Sql_Select_Set()

        Try
            CLogic.Connect("kokuho")
            ' Only Tables(0) of the returned set feeds the report.
            PDataSet = CLogic.ExecuteSql3(Sqlst, -1)

            ' Reset clears any earlier definition and data sources before the path and the single
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = dir + "ﾁｪｯｸ表C1印2.rdlc"

            ' This name must match the dataset name declared inside the RDLC file, or rendering
            ' fails.
            DataSource1.Name = "DataSet1"
            DataSource1.Value = PDataSet.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(DataSource1)
            '-----------------------------------------------------------------------------------------

            'pdfへの書き出し------------------------------
            'Export to pdf
            Dim bytes As Byte() = Me.ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            'Clear the response stream and write the bytes to the outputstream
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End ends the request by raising ThreadAbortException, which the first Catch
            ' absorbs; the two lines after it are then not reached, while Finally still
            ' disconnects.
            Response.End()

            PDataSet.Dispose()
            DataSource1 = Nothing

        Catch ex As System.Threading.ThreadAbortException
            '処理なし

        Catch ex As System.Exception
            ' Errors from connecting, querying or rendering show as an alert with this method name
            ' and the message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including the abort raised by Response.End.
            CLogic.Disconnect()
        End Try
    End Sub

    '------------------------
    '   SQL Select 文の設定
    '------------------------
    Private Function Sql_Select_Set() As String
        ' Builds the whole statement as one string; all parameter values are concatenated in as
        ' literals, not bound.
        Dim strSQL As String = ""

        ' Every table column is aliased with a tb1_ prefix, so the report refers to fields such as
        ' tb1_T11.
        strSQL = "select "
        strSQL = strSQL & " tb1.T11" & " as tb1_T11"
        strSQL = strSQL & ",tb1.T12" & " as tb1_T12"
        strSQL = strSQL & ",tb1.T21" & " as tb1_T21"
        strSQL = strSQL & ",tb1.T22" & " as tb1_T22"
        strSQL = strSQL & ",tb1.T31" & " as tb1_T31"
        strSQL = strSQL & ",tb1.T32" & " as tb1_T32"
        strSQL = strSQL & ",tb1.T41" & " as tb1_T41"
        strSQL = strSQL & ",tb1.T42" & " as tb1_T42"
        strSQL = strSQL & ",tb1.T51" & " as tb1_T51"
        strSQL = strSQL & ",tb1.T52" & " as tb1_T52"
        strSQL = strSQL & ",tb1.T53" & " as tb1_T53"
        strSQL = strSQL & ",tb1.T55" & " as tb1_T55"
        strSQL = strSQL & ",tb1.T63" & " as tb1_T63"
        strSQL = strSQL & ",tb1.T65" & " as tb1_T65"
        strSQL = strSQL & ",tb1.T73" & " as tb1_T73"
        strSQL = strSQL & ",tb1.T75" & " as tb1_T75"
        strSQL = strSQL & ",tb1.T83" & " as tb1_T83"
        strSQL = strSQL & ",tb1.T85" & " as tb1_T85"
        strSQL = strSQL & ",tb1.NENDO" & " as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD" & " as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD" & " as tb1_HCD"
        strSQL = strSQL & ",tb1.ALL_OK" & " as tb1_ALL_OK"
        strSQL = strSQL & ",tb1.T56" & " as tb1_T56"
        strSQL = strSQL & ",tb1.T66" & " as tb1_T66"
        strSQL = strSQL & ",tb1.T76" & " as tb1_T76"
        strSQL = strSQL & ",tb1.T86" & " as tb1_T86"
        strSQL = strSQL & ",tb1.T631" & " as tb1_T631"
        strSQL = strSQL & ",tb1.T632" & " as tb1_T632"
        strSQL = strSQL & ",tb1.T633" & " as tb1_T633"
        strSQL = strSQL & ",tb1.T634" & " as tb1_T634"
        strSQL = strSQL & ",tb1.T731" & " as tb1_T731"
        strSQL = strSQL & ",tb1.T732" & " as tb1_T732"
        strSQL = strSQL & ",tb1.T733" & " as tb1_T733"
        strSQL = strSQL & ",tb1.T734" & " as tb1_T734"
        strSQL = strSQL & ",tb1.T831" & " as tb1_T831"
        strSQL = strSQL & ",tb1.T832" & " as tb1_T832"
        strSQL = strSQL & ",tb1.T833" & " as tb1_T833"
        strSQL = strSQL & ",tb1.T834" & " as tb1_T834"
        strSQL = strSQL & ",tb1.T935" & " as tb1_T935"
        strSQL = strSQL & ",tb1.T937" & " as tb1_T937"
        strSQL = strSQL & ",tb1.T938" & " as tb1_T938"
        strSQL = strSQL & ",tb1.T931" & " as tb1_T931"
        strSQL = strSQL & ",tb1.T932" & " as tb1_T932"
        strSQL = strSQL & ",tb1.T933" & " as tb1_T933"
        strSQL = strSQL & ",tb1.T934" & " as tb1_T934"
        strSQL = strSQL & ",tb1.T331" & " as tb1_T331"
        strSQL = strSQL & ",tb1.T332" & " as tb1_T332"
        strSQL = strSQL & ",tb1.T334" & " as tb1_T334"
        strSQL = strSQL & ",tb1.T341" & " as tb1_T341"
        strSQL = strSQL & ",tb1.T342" & " as tb1_T342"
        strSQL = strSQL & ",tb1.T344" & " as tb1_T344"
        strSQL = strSQL & ",tb1.T351" & " as tb1_T351"
        strSQL = strSQL & ",tb1.T352" & " as tb1_T352"
        strSQL = strSQL & ",tb1.T354" & " as tb1_T354"
        strSQL = strSQL & ",tb1.T361" & " as tb1_T361"
        strSQL = strSQL & ",tb1.T362" & " as tb1_T362"
        strSQL = strSQL & ",tb1.T364" & " as tb1_T364"
        ' Label for the fiscal year taken five months after gﾈﾝﾄﾞ (2016/01/01 gives 2016/06/01),
        ' with 年度 appended.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度'" & " as 年度R"
        ' Sixteen months ahead (2016/01/01 gives 2017/05/01); the month text "5月" gets a leading
        ' space, becoming " 5月", before cm.Right takes three characters, so one- and two-digit
        ' months line up.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("m", 16, gﾈﾝﾄﾞ), True) & _
                          "年" & cm.Right(" " & DateAdd("m", 16, gﾈﾝﾄﾞ).ToString("M月"), 3) & "' as 年度02"
        ' Era year text of gﾈﾝﾄﾞ with every space removed.
        strSQL = strSQL & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "'" & " as Wareki"

        ' Wareki1 to Wareki5 are the next one to five years; Wareki01 to Wareki05 are the previous
        ' one to five years, all with spaces removed.
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki5"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "'" & " as Wareki05"
        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is above zero, otherwise the current one, as three
        ' zero-padded digits: oldhcd 0 and hcd 7 give "007"; with no matching insurer row the
        ' value is null.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' Era name and start date for three dates: gm1 for gﾈﾝﾄﾞ, gm2 for gﾈﾝｹﾞﾂ, gm3 for stuki.
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 and 999 go back three months
        ' and all others go back two: with gﾈﾝｹﾞﾂ 2016/04/01, insurer 100 gives 2016/01/01 and
        ' insurer 300 gives 2016/02/01. IIf returns Object, which is converted to Date here.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' The date is turned into text in the current culture's default format.
        strSQL = strSQL & ",'" & stuki & "' as stuki"

        strSQL = strSQL & " from " & "ﾁｪｯｸ表C" & " as tb1"

        'マスタ名称取得
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' Left joins keep the tb1 row even when a master lacks the code; the name columns are then
        ' null.
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '元号マスター参照
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        ' Era rows are chosen by comparing yyyyMMdd text against SDATE and EDATE, so those columns
        ' must hold the same eight-digit form.
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' NENDO is compared with gﾈﾝﾄﾞ in its default string form, while TCD and HCD are compared
        ' as bare numbers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"
        Return strSQL
    End Function

    '-------------------------------------------------------------------------------
    ' ＭＳＧＢＯＸの表示
    '-------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' JavaScriptStringEncode escapes quotes and line breaks in both messages so they cannot
        ' end the alert literal; the "\n" between them is a literal backslash-n that JavaScript
        ' reads as a newline.
        Dim strScript As String = "<script language=javascript>"
        strScript += "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        strScript += "</script>"
        Response.Write(strScript)
    End Sub
End Class
