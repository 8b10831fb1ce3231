' Renders a yearly check sheet as a PDF and writes it straight into the HTTP response. On load the
' page copies the parameters kept in session under "Param" into its fields. Sql_Select_Set turns
' those fields into a single SELECT over ﾁｪｯｸ表A, adding heading text worked out in VB and era rows
' joined from GENGO. The query runs over the ODBC connection named "kokuho", and its first table
' is bound as "DataSet1" to the .rdlc file in the application root. Fields must be set before the
' query is built. Errors other than the abort raised when the response ends are shown through
' JMsgBox.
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


Public Class ﾁｪｯｸ表A1印2
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ObjectDataSource1 As Global.System.Web.UI.WebControls.ObjectDataSource

    Dim guserid As String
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
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date
    Dim gchkkey As String
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct


    ''' <summary>
    ''' There is no IsPostBack check, so each request reads the session, queries the database and
    ''' renders the PDF again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' A Redirect given only a URL raises a thread abort, so the code below runs only when
            ' Param exists.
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
        ' For example, year 2024, month 2024-06, codes 13 and 5 and div 2 give "2024" & "202406" &
        ' "13" & "005" & "02" = "20242024061300502".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
            ToString("d3") & gdiv.ToString("d2")

        Dim sCurrPath As String

        ' The .rdlc file is looked up by name under this physical root path.
        sCurrPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim oDb As New OdbcDatabase
        Dim oDs As New DataSet("DataSet1")
        Dim oRdts As New ReportDataSource
        ' The SQL is built outside the Try, so an exception raised while building it skips both
        ' the alert and the Finally.
        Dim strSql As String = Sql_Select_Set()

        Try
            '*データベースに接続する
            oDb.Connect("kokuho")
            ' The report uses only Tables(0) of the returned set.
            oDs = oDb.ExecuteSql3(strSql, -1)
            '帳票を表示
            Me.ReportViewer1.Reset()
            ' Reset drops any earlier definition and data sources, so the path set here and the
            ' source added below are the only ones in use.
            Me.ReportViewer1.LocalReport.ReportPath = sCurrPath + "ﾁｪｯｸ表A1印2.rdlc"

            With oRdts
                ' This name must equal the dataset name inside the .rdlc, or the report finds no
                ' data.
                .Name = "DataSet1"
                .Value = oDs.Tables(0)
            End With

            ReportViewer1.LocalReport.DataSources.Add(oRdts)

            ' No device info is given and every out value is discarded, so the PDF uses default
            ' settings.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render(
    "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' End raises ThreadAbortException, which the empty Catch swallows so it is not
            ' reported as an error; Finally still disconnects.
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


    ''' <summary>
    ''' Every tb1 column is given a "tb1_" alias, and the report fields refer to those aliases
    ''' rather than the raw column names.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSql As String = ""

        strSql = "select "
        strSql += " tb1.T11 as tb1_T11"
        strSql += ",tb1.T12 as tb1_T12"
        strSql += ",tb1.T21 as tb1_T21"
        strSql += ",tb1.T22 as tb1_T22"
        strSql += ",tb1.T31 as tb1_T31"
        strSql += ",tb1.T32 as tb1_T32"
        strSql += ",tb1.T41 as tb1_T41"
        strSql += ",tb1.T42 as tb1_T42"
        strSql += ",tb1.T51 as tb1_T51"
        strSql += ",tb1.T52 as tb1_T52"
        strSql += ",tb1.T53 as tb1_T53"
        strSql += ",tb1.T55 as tb1_T55"
        strSql += ",tb1.T63 as tb1_T63"
        strSql += ",tb1.T65 as tb1_T65"
        strSql += ",tb1.T73 as tb1_T73"
        strSql += ",tb1.T75 as tb1_T75"
        strSql += ",tb1.T83 as tb1_T83"
        strSql += ",tb1.T85 as tb1_T85"
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.ALL_OK as tb1_ALL_OK"
        '追加仕様＠Ｐ１印字項目（１４２０～１４５２）
        strSql += ",tb1.T56 as tb1_T56"         '国出納保管機関納付金収入言及【件数】
        strSql += ",tb1.T66 as tb1_T66"         '国出納保管機関納付金収入言及【金額】
        strSql += ",tb1.T76 as tb1_T76"         '前期繰越金合計【件数 】
        strSql += ",tb1.T86 as tb1_T86"         '前期繰越金合計【金額】
        'ＤＢに追加されている項目のみ
        strSql += ",tb1.T631 as tb1_T631"         '１歳～６歳現役並み所得の人（３割）居国【件数】
        strSql += ",tb1.T632 as tb1_T632"         '１歳～６歳現役並み所得の人（３割）世国【件数】
        strSql += ",tb1.T633 as tb1_T633"         '１歳～６歳現役並み所得の人（３割）居国【金額】
        strSql += ",tb1.T634 as tb1_T634"         '１歳～６歳現役並み所得の人（３割）世国【金額】
        strSql += ",tb1.T731 as tb1_T731"         '１歳～６歳低所得２の人（４割）居国【件数】
        strSql += ",tb1.T732 as tb1_T732"         '１歳～６歳低所得２の人（４割）世国【件数】
        strSql += ",tb1.T733 as tb1_T733"         '１歳～６歳低所得２の人（４割）居国【金額】
        strSql += ",tb1.T734 as tb1_T734"         '１歳～６歳低所得２の人（４割）世国【金額】
        strSql += ",tb1.T831 as tb1_T831"         '１６歳以上の人の一般所得の人（３割）居国【件数】
        strSql += ",tb1.T832 as tb1_T832"         '１６歳以上の人の一般所得の人（３割）世国【件数】
        strSql += ",tb1.T833 as tb1_T833"         '１６歳以上の人の一般所得の人（３割）居国【金額】
        strSql += ",tb1.T834 as tb1_T834"         '１６歳以上の人の一般所得の人（３割）世国【金額】
        strSql += ",tb1.T935 as tb1_T935"         '旧被保険者であって一般所得の人（２割）国保【件数】
        strSql += ",tb1.T937 as tb1_T937"         '旧被保険者であって一般所得の人（２割）世国保【件数】
        strSql += ",tb1.T938 as tb1_T938"         '旧被保険者（一般所得）の件数・金額（国保）359と369の（１）、（２）の合計額（467、477）
        strSql += ",tb1.T931 as tb1_T931"         '旧被保険者であって一般所得の人（２割）国保【件数】
        strSql += ",tb1.T932 as tb1_T932"         '旧被保険者であって一般所得の人（２割）世国保【件数】
        strSql += ",tb1.T933 as tb1_T933"         '旧被保険者（一般所得）の本人の負担額（２割）国保【金額】
        strSql += ",tb1.T934 as tb1_T934"         '旧被保険者（一般所得）の本人の負担額（２割）世国【金額】
        strSql += ",tb1.T237 as tb1_T237"         '１２月１９日の政令改正（一般所得を旧ただし書所得者に範囲拡張）国保【件数】
        strSql += ",tb1.T246 as tb1_T246"         '１２月１９日の政令改正（一般所得を旧ただし書所得者に範囲拡張）国保【件数】
        strSql += ",tb1.T238 as tb1_T238"         '１２月１９日の政令改正（一般所得を旧ただし書所得者に範囲拡張）国保【金額】
        strSql += ",tb1.T239 as tb1_T239"         '１２月１９日の政令改正（一般所得を旧ただし書所得者に範囲拡張）世国【件数】
        strSql += ",tb1.T240 as tb1_T240"         '１２月１９日の政令改正（一般所得を旧ただし書所得者に範囲拡張）世国【件数】
        strSql += ",tb1.T248 as tb1_T248"         '１２月１９日の政令改正（上位所得を旧単一世帯にて年収８３０万から年収１０１０万に範囲拡張）件数
        strSql += ",tb1.T250 as tb1_T250"         '１２月１９日の政令改正（上位所得を旧単一世帯にて年収８３０万から年収１０１０万に範囲拡張）金額
        strSql += ",tb1.T252 as tb1_T252"         '世帯合算対象国保資格画面引き継ぎ後の外来・入院自己負担額
        ' The date is moved forward five months before GetWarekiR is called; for example,
        ' 2024-01-01 is passed as 2024-06-01, and "年度" is appended to the result.
        strSql += ",'" & cm.GetWarekiR(DateAdd("m", 5, gﾈﾝﾄﾞ), False) & "年度" & "' as 年度R"
        ' Wareki holds the label for gﾈﾝﾄﾞ itself, and Wareki1 to Wareki5 hold the labels for one
        ' to five years later, each with every space removed.
        strSql += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        ' Wareki01 to Wareki05 hold the labels for one to five years earlier, so together the
        ' columns cover eleven consecutive years.
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        strSql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"
        strSql += ", hm1.TNM as hm1_TNM"
        strSql += ", hm1.HNM as hm1_HNM"
        strSql += ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes the place of hcd, and either value is zero-padded to three
        ' digits, so oldhcd 7 prints "007". A zero or null oldhcd falls to hcd, and when the join
        ' finds no insurer both are null.
        strSql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki, matched by the joins
        ' below.
        strSql += ", gm1.GENGO as gm1_GENGO"
        strSql += ", gm1.SDATE as gm1_SDATE"
        strSql += ", gm2.GENGO as gm2_GENGO"
        strSql += ", gm2.SDATE as gm2_SDATE"
        strSql += ", gm3.GENGO as gm3_GENGO"
        strSql += ", gm3.SDATE as gm3_SDATE"
        Dim stuki As Date
        ' And binds tighter than Or, so codes 1 to 299, 0 or 999 give three months back and any
        ' other code gives two; for example, 2024-06-01 gives 2024-03-01 for code 200 and
        ' 2024-04-01 for code 500.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
            DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' Here stuki becomes text through the implicit Date-to-String conversion, which uses the
        ' server's current culture.
        strSql += ",'" & stuki & "' as stuki"

        strSql += " from ﾁｪｯｸ表A as tb1"

        strSql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These joins do not reference tb1, so every tb1 row gets the same era values. Comparing
        ' fixed-width yyyyMMdd text orders dates correctly. Because the joins are left joins, a
        ' date outside every range yields nulls instead of dropping rows.
        strSql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' stuki is matched here in yyyyMMdd form, separately from the culture-formatted stuki
        ' column above.
        strSql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' gﾈﾝﾄﾞ is turned into text by implicit conversion in the current culture, so the match
        ' depends on that text being read as the stored NENDO value.
        strSql += "  where tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        strSql += "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString


        ' The filter fixes a single HCD, so this ordering only matters if several rows share it.
        strSql += " ORDER BY tb1.hcd "
        strSql += ";"


        Sql_Select_Set = strSql
    End Function
    '------------------------------------------------------------------------------------
    'java script関数定義
    '------------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String

        msg = "<script language=javascript>"
        ' Both parts are escaped for a single-quoted JavaScript string, and the \n inside the
        ' literal puts them on separate lines of the alert.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        ' This is called only from the general Catch, so the script is written into whatever
        ' output the response already has.
        Response.Write(msg)
    End Sub
End Class
