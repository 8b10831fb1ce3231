' Serves a PDF of 高額療養 data for one TUKI, TCD, HCD and DIV. Page_Load copies the session
' Param_Struct into page fields, Sql_Select_Set builds one SELECT from those fields, and the
' result table is bound as DataSet1 to the 高額療養印.rdlc local report, rendered as PDF and written
' straight to the response. The page fields are the only state the two methods share, so the SQL
' can only be built after the session copy; Page_Load keeps that order by calling Sql_Select_Set
' in the declaration of strSql, after the copy. A missing session sends the user to the login
' page, and other failures reach the browser as an alert through JMsgBox.
Imports System.Web
Imports Microsoft.Reporting.WebForms

Partial Public Class 高額療養印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This field and the g fields below are filled only from the session Param_Struct in
    ''' Page_Load, so they hold values only for the current request.
    ''' </summary>
    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Used as a month: it is formatted yyyyMM for the check key and compared with tb1.TUKI in the
    ''' query.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Used as a year: only its yyyy part goes into the check key, and the query shifts it by whole
    ''' years for the Wareki columns.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Selects both the caution text in Sql_Select_Set and the tb1.DIV filter, so one value
    ''' controls both.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String

    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    '保険者選択用
    Dim g保険者選択 As Integer
    Dim g内訳CD As Integer
    Dim g被保CD As Integer
    Dim gS_TUKI As Date
    Dim gE_TUKI As Date

    Dim gchkkey As String

    ''' <summary>
    ''' Dim with an upper bound of 8 gives nine elements, indices 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String    'ロックチェック用発生キー＆担当者コード配列

    ''' <summary>
    ''' Sql_Select_Set uses this instance for era text through GetWarekiR and for lookups through
    ''' Refer and Refer2.
    ''' </summary>
    Dim cm As New ClsCommon '共通クラス
    ''' <summary>
    ''' Starts as a new structure but is replaced by the session copy in Page_Load before any field
    ''' is read.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    '--------------------------------------------------------------------------------
    '　処理概要   :  メインルーチン
    '　関 数 名   :  Page_Load
    '--------------------------------------------------------------------------------
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Response.Redirect ends the response by raising ThreadAbortException, so nothing below
        ' runs when the session has no Param.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every value the query and the report depend on comes from this one session object.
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


        '保険者選択用
        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        ' Joins fixed-width parts: the year of gﾈﾝﾄﾞ (4 digits), the year and month of gﾈﾝｹﾞﾂ (6),
        ' TCD padded to 2, HCD padded to 3 and gdiv padded to 2, giving 17 characters when each
        ' value fits its width. For example, TCD 5 gives "05", HCD 7 gives "007" and gdiv 3 gives
        ' "03". A value with more digits than its width makes the key longer and shifts every
        ' later part.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")   '発生キーを編集   180427


        ' The report definition is looked up under the physical folder of the application root, so
        ' 高額療養印.rdlc has to sit there.
        Dim rpath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim db As New OdbcDatabase
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource()
        ' The query is built here, before the connection opens, so a failure inside Sql_Select_Set
        ' happens outside the Try and is not caught by it.
        Dim strSql As String = Sql_Select_Set()

        Try
            db.Connect("kokuho")

            ds = db.ExecuteSql3(strSql, -1)

            ' Reset clears any earlier report definition and data sources, so the single Add below
            ' leaves exactly one source.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rpath & "高額療養印.rdlc"
            ' The local report binds data sources by name, so this name has to match the dataset
            ' name used inside the rdlc.
            rds.Name = "DataSet1"
            ' Only the first table of the returned DataSet reaches the report.
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamIds As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Passing Nothing as device info uses the default PDF settings. The out arguments
            ' receive the MIME type, encoding, extension, stream ids and warnings, and only the
            ' bytes are used.
            Dim bytes() As Byte = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamIds, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the first Catch below takes, so a
            ' normal PDF response is not shown as an error.
            Response.End()

            ds.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
            'Trap.
        Catch ex As Exception
            ' Any other exception is written into the page as a script alert; the PDF content type
            ' may already be set by then.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including the abort raised by Response.End, so the connection
            ' opened by Connect is closed on each request that reaches the Try.
            db.Disconnect()
        End Try

    End Sub

    '--------------------------------------------------------------------------------
    '　処理概要   :  レポート定義設定
    '　関 数 名   :  Sql_Select_Set
    '　戻 り 値   :  追加したフィールドのSQL定義
    '--------------------------------------------------------------------------------
    Private Function Sql_Select_Set() As String

        ' Builds one SELECT over 高額療養 joined to the insurer, prefecture and GENGO tables. Values
        ' known on the server are added as constant columns, so the report gets all of its data
        ' from one table.
        Dim sql_txt As String = ""
        Dim 備考 As String = ""

        ' A gdiv outside 0 to 5 falls through like case 1 and leaves 備考 empty, which gives an
        ' empty tb1_注意 column.
        Select Case gdiv
            Case 0
                備考 = "注意：【全　体　分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 1
                備考 = ""
            Case 2
                備考 = "注意：【７０歳以上一般分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上一般分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 3
                備考 = "注意：【７０歳以上現役並み所得者分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上現役並み所得者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 4
                備考 = "注意：【未就学児分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　未就学児分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 5
                備考 = "注意：【前期高齢者分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　前期高齢者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
        End Select

        sql_txt = "select "
        ' Each column gets a tb1_ prefix so that its name cannot clash with the TNM, HNM and HCD
        ' columns of the joined tables.
        sql_txt = sql_txt & " tb1.NENDO as tb1_NENDO"
        sql_txt = sql_txt & ",tb1.TUKI as tb1_TUKI"
        sql_txt = sql_txt & ",tb1.TCD as tb1_TCD"
        sql_txt = sql_txt & ",tb1.HCD as tb1_HCD"
        sql_txt = sql_txt & ",tb1.T11 as tb1_T11"
        sql_txt = sql_txt & ",tb1.T12 as tb1_T12"
        sql_txt = sql_txt & ",tb1.T13 as tb1_T13"
        sql_txt = sql_txt & ",tb1.T21 as tb1_T21"
        sql_txt = sql_txt & ",tb1.T22 as tb1_T22"
        sql_txt = sql_txt & ",tb1.T23 as tb1_T23"
        sql_txt = sql_txt & ",tb1.T31 as tb1_T31"
        sql_txt = sql_txt & ",tb1.T32 as tb1_T32"
        sql_txt = sql_txt & ",tb1.T33 as tb1_T33"
        sql_txt = sql_txt & ",tb1.T41 as tb1_T41"
        sql_txt = sql_txt & ",tb1.T42 as tb1_T42"
        sql_txt = sql_txt & ",tb1.T43 as tb1_T43"
        sql_txt = sql_txt & ",tb1.T51 as tb1_T51"
        sql_txt = sql_txt & ",tb1.T52 as tb1_T52"
        sql_txt = sql_txt & ",tb1.T53 as tb1_T53"
        sql_txt = sql_txt & ",tb1.T61 as tb1_T61"
        sql_txt = sql_txt & ",tb1.T62 as tb1_T62"
        sql_txt = sql_txt & ",tb1.T63 as tb1_T63"
        sql_txt = sql_txt & ",tb1.T71 as tb1_T71"
        sql_txt = sql_txt & ",tb1.T72 as tb1_T72"
        sql_txt = sql_txt & ",tb1.T73 as tb1_T73"
        sql_txt = sql_txt & ",tb1.T81 as tb1_T81"
        sql_txt = sql_txt & ",tb1.T82 as tb1_T82"
        sql_txt = sql_txt & ",tb1.T83 as tb1_T83"
        sql_txt = sql_txt & ",tb1.T91 as tb1_T91"
        sql_txt = sql_txt & ",tb1.T92 as tb1_T92"
        sql_txt = sql_txt & ",tb1.T93 as tb1_T93"
        sql_txt = sql_txt & ",tb1.T101 as tb1_T101"
        sql_txt = sql_txt & ",tb1.T102 as tb1_T102"
        sql_txt = sql_txt & ",tb1.T103 as tb1_T103"
        sql_txt = sql_txt & ",tb1.T111 as tb1_T111"
        sql_txt = sql_txt & ",tb1.T112 as tb1_T112"
        sql_txt = sql_txt & ",tb1.T113 as tb1_T113"
        sql_txt = sql_txt & ",tb1.T121 as tb1_T121"
        sql_txt = sql_txt & ",tb1.T122 as tb1_T122"
        sql_txt = sql_txt & ",tb1.T123 as tb1_T123"
        sql_txt = sql_txt & ",tb1.T131 as tb1_T131"
        sql_txt = sql_txt & ",tb1.T132 as tb1_T132"
        sql_txt = sql_txt & ",tb1.T133 as tb1_T133"
        sql_txt = sql_txt & ",tb1.T141 as tb1_T141"
        sql_txt = sql_txt & ",tb1.T142 as tb1_T142"
        sql_txt = sql_txt & ",tb1.T143 as tb1_T143"
        sql_txt = sql_txt & ",tb1.T151 as tb1_T151"
        sql_txt = sql_txt & ",tb1.T152 as tb1_T152"
        sql_txt = sql_txt & ",tb1.T153 as tb1_T153"
        sql_txt = sql_txt & ",tb1.T14 as tb1_T14"
        sql_txt = sql_txt & ",tb1.T15 as tb1_T15"
        sql_txt = sql_txt & ",tb1.T16 as tb1_T16"
        sql_txt = sql_txt & ",tb1.T17 as tb1_T17"
        sql_txt = sql_txt & ",tb1.T24 as tb1_T24"
        sql_txt = sql_txt & ",tb1.T34 as tb1_T34"
        sql_txt = sql_txt & ",tb1.T44 as tb1_T44"
        sql_txt = sql_txt & ",tb1.T54 as tb1_T54"
        sql_txt = sql_txt & ",tb1.T64 as tb1_T64"
        sql_txt = sql_txt & ",tb1.T74 as tb1_T74"
        sql_txt = sql_txt & ",tb1.T84 as tb1_T84"
        sql_txt = sql_txt & ",tb1.T94 as tb1_T94"
        sql_txt = sql_txt & ",tb1.T104 as tb1_T104"
        sql_txt = sql_txt & ",tb1.T114 as tb1_T114"
        sql_txt = sql_txt & ",tb1.T124 as tb1_T124"
        sql_txt = sql_txt & ",tb1.T134 as tb1_T134"
        sql_txt = sql_txt & ",tb1.T144 as tb1_T144"
        sql_txt = sql_txt & ",tb1.T154 as tb1_T154"
        sql_txt = sql_txt & ",tb1.T25 as tb1_T25"
        sql_txt = sql_txt & ",tb1.T35 as tb1_T35"
        sql_txt = sql_txt & ",tb1.T45 as tb1_T45"
        sql_txt = sql_txt & ",tb1.T55 as tb1_T55"
        sql_txt = sql_txt & ",tb1.T65 as tb1_T65"
        sql_txt = sql_txt & ",tb1.T75 as tb1_T75"
        sql_txt = sql_txt & ",tb1.T85 as tb1_T85"
        sql_txt = sql_txt & ",tb1.T95 as tb1_T95"
        sql_txt = sql_txt & ",tb1.T105 as tb1_T105"
        sql_txt = sql_txt & ",tb1.T115 as tb1_T115"
        sql_txt = sql_txt & ",tb1.T125 as tb1_T125"
        sql_txt = sql_txt & ",tb1.T135 as tb1_T135"
        sql_txt = sql_txt & ",tb1.T145 as tb1_T145"
        sql_txt = sql_txt & ",tb1.T155 as tb1_T155"
        sql_txt = sql_txt & ",tb1.T26 as tb1_T26"
        sql_txt = sql_txt & ",tb1.T36 as tb1_T36"
        sql_txt = sql_txt & ",tb1.T46 as tb1_T46"
        sql_txt = sql_txt & ",tb1.T56 as tb1_T56"
        sql_txt = sql_txt & ",tb1.T66 as tb1_T66"
        sql_txt = sql_txt & ",tb1.T76 as tb1_T76"
        sql_txt = sql_txt & ",tb1.T86 as tb1_T86"
        sql_txt = sql_txt & ",tb1.T96 as tb1_T96"
        sql_txt = sql_txt & ",tb1.T106 as tb1_T106"
        sql_txt = sql_txt & ",tb1.T116 as tb1_T116"
        sql_txt = sql_txt & ",tb1.T126 as tb1_T126"
        sql_txt = sql_txt & ",tb1.T136 as tb1_T136"
        sql_txt = sql_txt & ",tb1.T146 as tb1_T146"
        sql_txt = sql_txt & ",tb1.T156 as tb1_T156"
        sql_txt = sql_txt & ",tb1.T27 as tb1_T27"
        sql_txt = sql_txt & ",tb1.T37 as tb1_T37"
        sql_txt = sql_txt & ",tb1.T47 as tb1_T47"
        sql_txt = sql_txt & ",tb1.T57 as tb1_T57"
        sql_txt = sql_txt & ",tb1.T67 as tb1_T67"
        sql_txt = sql_txt & ",tb1.T77 as tb1_T77"
        sql_txt = sql_txt & ",tb1.T87 as tb1_T87"
        sql_txt = sql_txt & ",tb1.T97 as tb1_T97"
        sql_txt = sql_txt & ",tb1.T107 as tb1_T107"
        sql_txt = sql_txt & ",tb1.T117 as tb1_T117"
        sql_txt = sql_txt & ",tb1.T127 as tb1_T127"
        sql_txt = sql_txt & ",tb1.T137 as tb1_T137"
        sql_txt = sql_txt & ",tb1.T147 as tb1_T147"
        sql_txt = sql_txt & ",tb1.T157 as tb1_T157"
        sql_txt = sql_txt & ",tb1.CHK01 as tb1_CHK01"
        sql_txt = sql_txt & ",tb1.CHK02 as tb1_CHK02"
        sql_txt = sql_txt & ",tb1.CHK03 as tb1_CHK03"
        sql_txt = sql_txt & ",tb1.CHK04 as tb1_CHK04"
        sql_txt = sql_txt & ",tb1.CHK05 as tb1_CHK05"
        sql_txt = sql_txt & ",tb1.CHK06 as tb1_CHK06"
        sql_txt = sql_txt & ",tb1.CHK07 as tb1_CHK07"
        sql_txt = sql_txt & ",tb1.CHK08 as tb1_CHK08"
        sql_txt = sql_txt & ",tb1.CHK09 as tb1_CHK09"
        sql_txt = sql_txt & ",tb1.CHK10 as tb1_CHK10"
        sql_txt = sql_txt & ",tb1.CHK11 as tb1_CHK11"
        sql_txt = sql_txt & ",tb1.CHK12 as tb1_CHK12"
        sql_txt = sql_txt & ",tb1.CHK13 as tb1_CHK13"
        sql_txt = sql_txt & ",tb1.CHK14 as tb1_CHK14"
        sql_txt = sql_txt & ",tb1.CHK15 as tb1_CHK15"
        sql_txt = sql_txt & ",tb1.CHK16 as tb1_CHK16"
        sql_txt = sql_txt & ",tb1.CHK17 as tb1_CHK17"
        sql_txt = sql_txt & ",tb1.CHK18 as tb1_CHK18"
        sql_txt = sql_txt & ",tb1.CHK19 as tb1_CHK19"
        sql_txt = sql_txt & ",tb1.CHK20 as tb1_CHK20"
        sql_txt = sql_txt & ",tb1.CHK21 as tb1_CHK21"
        sql_txt = sql_txt & ",tb1.CHK22 as tb1_CHK22"
        sql_txt = sql_txt & ",tb1.CHK23 as tb1_CHK23"
        sql_txt = sql_txt & ",tb1.CHK24 as tb1_CHK24"
        sql_txt = sql_txt & ",tb1.CHK25 as tb1_CHK25"
        sql_txt = sql_txt & ",tb1.CHK26 as tb1_CHK26"
        sql_txt = sql_txt & ",tb1.CHK27 as tb1_CHK27"
        sql_txt = sql_txt & ",tb1.CHK28 as tb1_CHK28"
        sql_txt = sql_txt & ",tb1.CHK29 as tb1_CHK29"
        sql_txt = sql_txt & ",tb1.CHK30 as tb1_CHK30"
        ' Each Wareki column is the GetWarekiR text for gﾈﾝﾄﾞ shifted by whole years, with spaces
        ' removed. The columns cover five years forward (Wareki1 to Wareki5) and five back
        ' (Wareki01 to Wareki05), and each goes into the SQL as a quoted literal.
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki1"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki2"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki3"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki4"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki5"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki01"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki02"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki03"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki04"
        sql_txt = sql_txt & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)), False).Replace(" ", "") & "' as Wareki05"

        sql_txt = sql_txt & ", hm1.TNM as hm1_TNM"
        sql_txt = sql_txt & ", hm1.HNM as hm1_HNM"
        sql_txt = sql_txt & ", tm1.TNM as tm1_TNM"

        ' Prefers oldhcd when it is greater than zero and pads it to three digits with FM000, so
        ' oldhcd 12 gives '012'. When oldhcd is zero, null or the join finds no row, the current
        ' hcd is used, so hcd 7 gives '007'.
        sql_txt = sql_txt & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        sql_txt = sql_txt & ", gm1.GENGO as gm1_GENGO"
        sql_txt = sql_txt & ", gm1.SDATE as gm1_SDATE"
        sql_txt = sql_txt & ", gm2.GENGO as gm2_GENGO"
        sql_txt = sql_txt & ", gm2.SDATE as gm2_SDATE"
        sql_txt = sql_txt & ", gm3.GENGO as gm3_GENGO"
        sql_txt = sql_txt & ", gm3.SDATE as gm3_SDATE"

        Dim d_stuki As Date
        ' Two months before gﾈﾝｹﾞﾂ. DateAdd keeps the day where it can and moves it back to the
        ' last valid day when the target month is shorter.
        d_stuki = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        ' The date goes into the SQL through the default Date to String conversion, so its text
        ' follows the server culture rather than a fixed format.
        sql_txt = sql_txt & ",'" & d_stuki & "' as stuki"


        sql_txt = sql_txt & ", tb1.DIV as tb1_DIV"
        ' Each Refer2 result is added without quotes, so it becomes part of the SQL text itself.
        ' Rows 1 to 9 of 地単事業設定 for the same TCD, HCD and NENDO each give one column.
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        sql_txt = sql_txt & "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"

        ' Program names go into single-quoted literals, with any quote in a name doubled.
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        sql_txt = sql_txt & ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        ' 備考 is added without quote doubling; the texts set in the Select Case contain no single
        ' quote.
        sql_txt = sql_txt & ",'" & 備考 & "' as tb1_注意"

        sql_txt = sql_txt & " from 高額療養 as tb1"
        ' Left joins keep the 高額療養 row when no master row matches; the joined columns are then
        ' null.
        sql_txt = sql_txt & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql_txt = sql_txt & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join matches rows whose SDATE to EDATE range, compared as yyyyMMdd text,
        ' covers the date. gm1 uses gﾈﾝﾄﾞ, gm2 uses gﾈﾝｹﾞﾂ and gm3 uses d_stuki. If no row covers
        ' a date, that alias is null. If two ranges overlap, the result rows are multiplied.
        sql_txt = sql_txt & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql_txt = sql_txt & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql_txt = sql_txt & " left join GENGO as gm3 on gm3.SDATE <= '" & d_stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & d_stuki.ToString("yyyyMMdd") & "'"

        ' TUKI is compared as a quoted string built from the default Date conversion, while TCD,
        ' HCD and DIV are added as bare numbers.
        sql_txt = sql_txt & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.DIV =  " & gdiv

        ' HCD is fixed by the filter above, so this ordering does not change the order of rows
        ' that share it.
        sql_txt = sql_txt & " ORDER BY tb1.hcd "  '180311

        sql_txt = sql_txt & ";"

        Return sql_txt

    End Function

    ''' <summary>
    ''' Shows two messages as one browser alert, separated by a newline. JavaScriptStringEncode
    ''' escapes quotes and backslashes, so an exception message cannot break out of the string
    ''' literal.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim msg As String

        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        ' The script is written into the response wherever output currently stands; in Page_Load
        ' that is after any output already written.
        Response.Write(msg)


    End Sub

End Class
