' Produces a PDF report from the 高介合算 table for one month, prefecture, insurer and division, and
' sends it back as the response body instead of an HTML page. Page_Load copies the selection
' criteria from the session Param_Struct into page fields. Sql_Select_Set reads those fields to
' build a single SELECT string. Page_Load then runs that string over ODBC, binds the first result
' table to the local report as DataSet1 and renders it. The fields must be filled before
' Sql_Select_Set is called, because it reads them instead of taking arguments, and errors other
' than the abort from ending the response are shown through JMsgBox.
Imports System.Web.HttpContext
Imports Microsoft.Reporting.WebForms
Imports BRINOVAN.ClsCommon

Public Class 高介合算印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields hold per-request copies of the session parameters; Page_Load assigns each of
    ''' them from pm before Sql_Select_Set reads any of them.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private g保険者選択 As Integer
    Private g内訳CD As Integer
    Private g被保CD As Integer
    Private gS_TUKI As Date
    Private gE_TUKI As Date
    Private gchkkey As String
    Private gupdchk(8) As String
    ''' <summary>
    ''' Shared helper instance that Sql_Select_Set uses for era-style year text and for single-value
    ''' lookups in the 地単事業設定 table.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' This default instance is replaced by the session copy on load.
    ''' </summary>
    Dim pm As Param_Struct = New Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションの取得
        If Session("Param") Is Nothing Then
            ' Without session parameters the criteria are unknown, so the user is sent back to
            ' login. Response.Redirect with its default argument ends the response, so the field
            ' assignments below do not run on this path.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), Param_Struct)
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
        ' The key is built from fixed-width parts: 4 digits of fiscal year, 6 of year and month,
        ' then prefecture, insurer and division zero-padded to 2, 3 and 2 digits. Prefecture 5,
        ' insurer 7 and division 1 end in "05", "007", "01", so the key is always 17 characters
        ' while each code fits its width.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim loc As String
        ' Physical path of the application root, ending in a separator so the report file name can
        ' be appended directly.
        loc = Current.Server.MapPath(Request.ApplicationPath & "/")

        ' ***************************************************************
        ' DBデータクラスの宣言
        Dim db As OdbcDatabase = New OdbcDatabase
        ' The name given here does not last, because the variable is replaced by whatever
        ' ExecuteSql3 returns.
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim s_ds As ReportDataSource = New ReportDataSource


        ' データの取得
        Dim sql_reportcs1 As String = Sql_Select_Set()

        ' The connection is opened inside the Try so that the Finally block disconnects on every
        ' exit, including the abort raised by Response.End.
        Try
            '  データベースへ接続
            db.Connect("kokuho")

            '  データの取得
            ds = db.ExecuteSql3(sql_reportcs1, -1)

            '  Viewerタグの初期化
            ReportViewer1.Reset()

            '  帳票ファイル名をViewerにセット
            ReportViewer1.LocalReport.ReportPath = loc & "高介合算印.rdlc"

            '  データソースの設定
            s_ds.Name = "DataSet1"
            ' Only the first result table is bound. The report definition binds fields by name
            ' under the DataSet1 source, so renaming any column alias in Sql_Select_Set breaks the
            ' matching report field.
            s_ds.Value = ds.Tables(0)

            ' レポートにデータソースを接続
            ReportViewer1.LocalReport.DataSources.Add(s_ds)

            '  帳票の出力
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Passing Nothing as device info renders with default PDF settings and returns the
            ' whole document as one byte array. The ByRef arguments receive the MIME type,
            ' encoding, extension, stream ids and warnings.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)

            ' PDF出力
            Response.ContentType = "Application/pdf"

            ' PDFを書き出し
            Response.BinaryWrite(bytes)

            ' 後処理
            Response.End()

            ' ***************************************************************
            '  データクラスの破棄
            ds.Dispose()
            s_ds = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other error becomes a script alert written into the response. The empty
            ' ThreadAbortException catch above keeps the abort from Response.End out of this
            ' handler, so no alert is appended after the PDF bytes.
            Call JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            '  データベースの切断
            db.Disconnect()
        End Try
    End Sub

    '*******************************************************************************
    '　機能：　印刷用高額介護合算療養費一覧表のSELECT文の設定
    '　引数：　なし
    '　戻値：　SELECT文
    '　備考：　
    '*******************************************************************************
    Private Function Sql_Select_Set() As String

        ' The statement is built by string concatenation and returned as one string ending in a
        ' semicolon. No command parameters are used, so every criterion is embedded either as a
        ' quoted literal or as a bare number.
        Dim SELECTCMD As String = ""
        Dim descC As String = ""
        ' Only division 0 gets a cautionary note printed on the report. Divisions 1 to 5, and any
        ' value outside 0 to 5, leave descC as it was initialised.
        Select Case gdiv
            Case Is = 0
                descC = "注意：【全　体　分】の支払義務額の合計が月報Ｃ表（２）の「３．高額介護合算療養費の状況」における「給付額」の額と一致していることを確認すること！"
            Case Is = 1
                descC = ""
            Case Is = 2
                descC = ""
            Case Is = 3
                descC = ""
            Case Is = 4
                descC = ""
            Case Is = 5
                descC = ""
        End Select


        ' Each alias starts with its source table's alias (tb1_, hm1_, tm1_, gm1_ and so on) so
        ' that the report can tell same-named columns apart, for example hm1_TNM and tm1_TNM.
        SELECTCMD = "select "
        SELECTCMD &= " tb1.NENDO as tb1_NENDO"
        SELECTCMD &= ",tb1.TUKI as tb1_TUKI"
        SELECTCMD &= ",tb1.TCD as tb1_TCD"
        SELECTCMD &= ",tb1.HCD as tb1_HCD"
        SELECTCMD &= ",tb1.T11 as tb1_T11"
        SELECTCMD &= ",tb1.T12 as tb1_T12"
        SELECTCMD &= ",tb1.T13 as tb1_T13"
        SELECTCMD &= ",tb1.T21 as tb1_T21"
        SELECTCMD &= ",tb1.T22 as tb1_T22"
        SELECTCMD &= ",tb1.T23 as tb1_T23"
        SELECTCMD &= ",tb1.T31 as tb1_T31"
        SELECTCMD &= ",tb1.T32 as tb1_T32"
        SELECTCMD &= ",tb1.T33 as tb1_T33"
        SELECTCMD &= ",tb1.T41 as tb1_T41"
        SELECTCMD &= ",tb1.T42 as tb1_T42"
        SELECTCMD &= ",tb1.T43 as tb1_T43"
        SELECTCMD &= ",tb1.T51 as tb1_T51"
        SELECTCMD &= ",tb1.T52 as tb1_T52"
        SELECTCMD &= ",tb1.T53 as tb1_T53"
        SELECTCMD &= ",tb1.T61 as tb1_T61"
        SELECTCMD &= ",tb1.T62 as tb1_T62"
        SELECTCMD &= ",tb1.T63 as tb1_T63"
        SELECTCMD &= ",tb1.T71 as tb1_T71"
        SELECTCMD &= ",tb1.T72 as tb1_T72"
        SELECTCMD &= ",tb1.T73 as tb1_T73"
        SELECTCMD &= ",tb1.T81 as tb1_T81"
        SELECTCMD &= ",tb1.T82 as tb1_T82"
        SELECTCMD &= ",tb1.T83 as tb1_T83"
        SELECTCMD &= ",tb1.T91 as tb1_T91"
        SELECTCMD &= ",tb1.T92 as tb1_T92"
        SELECTCMD &= ",tb1.T93 as tb1_T93"
        SELECTCMD &= ",tb1.T101 as tb1_T101"
        SELECTCMD &= ",tb1.T102 as tb1_T102"
        SELECTCMD &= ",tb1.T103 as tb1_T103"
        SELECTCMD &= ",tb1.T111 as tb1_T111"
        SELECTCMD &= ",tb1.T112 as tb1_T112"
        SELECTCMD &= ",tb1.T113 as tb1_T113"
        SELECTCMD &= ",tb1.T121 as tb1_T121"
        SELECTCMD &= ",tb1.T122 as tb1_T122"
        SELECTCMD &= ",tb1.T123 as tb1_T123"
        SELECTCMD &= ",tb1.T131 as tb1_T131"
        SELECTCMD &= ",tb1.T132 as tb1_T132"
        SELECTCMD &= ",tb1.T133 as tb1_T133"
        SELECTCMD &= ",tb1.T141 as tb1_T141"
        SELECTCMD &= ",tb1.T142 as tb1_T142"
        SELECTCMD &= ",tb1.T143 as tb1_T143"
        SELECTCMD &= ",tb1.T151 as tb1_T151"
        SELECTCMD &= ",tb1.T152 as tb1_T152"
        SELECTCMD &= ",tb1.T153 as tb1_T153"

        SELECTCMD &= ",tb1.T14 as tb1_T14"
        SELECTCMD &= ",tb1.T15 as tb1_T15"
        SELECTCMD &= ",tb1.T16 as tb1_T16"
        SELECTCMD &= ",tb1.T17 as tb1_T17"
        SELECTCMD &= ",tb1.T24 as tb1_T24"
        SELECTCMD &= ",tb1.T34 as tb1_T34"
        SELECTCMD &= ",tb1.T44 as tb1_T44"
        SELECTCMD &= ",tb1.T54 as tb1_T54"
        SELECTCMD &= ",tb1.T64 as tb1_T64"
        SELECTCMD &= ",tb1.T74 as tb1_T74"
        SELECTCMD &= ",tb1.T84 as tb1_T84"
        SELECTCMD &= ",tb1.T94 as tb1_T94"
        SELECTCMD &= ",tb1.T104 as tb1_T104"
        SELECTCMD &= ",tb1.T114 as tb1_T114"
        SELECTCMD &= ",tb1.T124 as tb1_T124"
        SELECTCMD &= ",tb1.T134 as tb1_T134"
        SELECTCMD &= ",tb1.T144 as tb1_T144"
        SELECTCMD &= ",tb1.T154 as tb1_T154"

        SELECTCMD &= ",tb1.T25 as tb1_T25"
        SELECTCMD &= ",tb1.T35 as tb1_T35"
        SELECTCMD &= ",tb1.T45 as tb1_T45"
        SELECTCMD &= ",tb1.T55 as tb1_T55"
        SELECTCMD &= ",tb1.T65 as tb1_T65"
        SELECTCMD &= ",tb1.T75 as tb1_T75"
        SELECTCMD &= ",tb1.T85 as tb1_T85"
        SELECTCMD &= ",tb1.T95 as tb1_T95"
        SELECTCMD &= ",tb1.T105 as tb1_T105"
        SELECTCMD &= ",tb1.T115 as tb1_T115"
        SELECTCMD &= ",tb1.T125 as tb1_T125"
        SELECTCMD &= ",tb1.T135 as tb1_T135"
        SELECTCMD &= ",tb1.T145 as tb1_T145"
        SELECTCMD &= ",tb1.T155 as tb1_T155"

        SELECTCMD &= ",tb1.T26 as tb1_T26"
        SELECTCMD &= ",tb1.T36 as tb1_T36"
        SELECTCMD &= ",tb1.T46 as tb1_T46"
        SELECTCMD &= ",tb1.T56 as tb1_T56"
        SELECTCMD &= ",tb1.T66 as tb1_T66"
        SELECTCMD &= ",tb1.T76 as tb1_T76"
        SELECTCMD &= ",tb1.T86 as tb1_T86"
        SELECTCMD &= ",tb1.T96 as tb1_T96"
        SELECTCMD &= ",tb1.T106 as tb1_T106"
        SELECTCMD &= ",tb1.T116 as tb1_T116"
        SELECTCMD &= ",tb1.T126 as tb1_T126"
        SELECTCMD &= ",tb1.T136 as tb1_T136"
        SELECTCMD &= ",tb1.T146 as tb1_T146"
        SELECTCMD &= ",tb1.T156 as tb1_T156"

        SELECTCMD &= ",tb1.T27 as tb1_T27"
        SELECTCMD &= ",tb1.T37 as tb1_T37"
        SELECTCMD &= ",tb1.T47 as tb1_T47"
        SELECTCMD &= ",tb1.T57 as tb1_T57"
        SELECTCMD &= ",tb1.T67 as tb1_T67"
        SELECTCMD &= ",tb1.T77 as tb1_T77"
        SELECTCMD &= ",tb1.T87 as tb1_T87"
        SELECTCMD &= ",tb1.T97 as tb1_T97"
        SELECTCMD &= ",tb1.T107 as tb1_T107"
        SELECTCMD &= ",tb1.T117 as tb1_T117"
        SELECTCMD &= ",tb1.T127 as tb1_T127"
        SELECTCMD &= ",tb1.T137 as tb1_T137"
        SELECTCMD &= ",tb1.T147 as tb1_T147"
        SELECTCMD &= ",tb1.T157 as tb1_T157"

        SELECTCMD &= ",tb1.CHK01 as tb1_CHK01"
        SELECTCMD &= ",tb1.CHK02 as tb1_CHK02"
        SELECTCMD &= ",tb1.CHK03 as tb1_CHK03"
        SELECTCMD &= ",tb1.CHK04 as tb1_CHK04"
        SELECTCMD &= ",tb1.CHK05 as tb1_CHK05"
        SELECTCMD &= ",tb1.CHK06 as tb1_CHK06"
        SELECTCMD &= ",tb1.CHK07 as tb1_CHK07"
        SELECTCMD &= ",tb1.CHK08 as tb1_CHK08"
        SELECTCMD &= ",tb1.CHK09 as tb1_CHK09"
        SELECTCMD &= ",tb1.CHK10 as tb1_CHK10"
        SELECTCMD &= ",tb1.CHK11 as tb1_CHK11"
        SELECTCMD &= ",tb1.CHK12 as tb1_CHK12"
        SELECTCMD &= ",tb1.CHK13 as tb1_CHK13"
        SELECTCMD &= ",tb1.CHK14 as tb1_CHK14"
        SELECTCMD &= ",tb1.CHK15 as tb1_CHK15"
        SELECTCMD &= ",tb1.CHK16 as tb1_CHK16"
        SELECTCMD &= ",tb1.CHK17 as tb1_CHK17"
        SELECTCMD &= ",tb1.CHK18 as tb1_CHK18"
        SELECTCMD &= ",tb1.CHK19 as tb1_CHK19"
        SELECTCMD &= ",tb1.CHK20 as tb1_CHK20"
        SELECTCMD &= ",tb1.CHK21 as tb1_CHK21"
        SELECTCMD &= ",tb1.CHK22 as tb1_CHK22"
        SELECTCMD &= ",tb1.CHK23 as tb1_CHK23"
        SELECTCMD &= ",tb1.CHK24 as tb1_CHK24"
        SELECTCMD &= ",tb1.CHK25 as tb1_CHK25"
        SELECTCMD &= ",tb1.CHK26 as tb1_CHK26"
        SELECTCMD &= ",tb1.CHK27 as tb1_CHK27"
        SELECTCMD &= ",tb1.CHK28 as tb1_CHK28"
        SELECTCMD &= ",tb1.CHK29 as tb1_CHK29"
        SELECTCMD &= ",tb1.CHK30 as tb1_CHK30"
        ' Eleven constant columns give the era-style year text for the fiscal year: Wareki1 to
        ' Wareki5 are the five years after it and Wareki01 to Wareki05 the five years before.
        ' Spaces are removed from each helper result before it is quoted.
        SELECTCMD &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ, False).Replace(" ", "") & "' as Wareki"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki1"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki2"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki3"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki4"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki5"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki01"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki02"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki03"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki04"
        SELECTCMD &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ), False).Replace(" ", "") & "' as Wareki05"

        SELECTCMD &= ", hm1.TNM as hm1_TNM"
        SELECTCMD &= ", hm1.HNM as hm1_HNM"
        SELECTCMD &= ", tm1.TNM as tm1_TNM"
        ' The old insurer code is used when it is above zero; otherwise the current code is used.
        ' The FM000 format pads to three digits, so 7 prints as 007 and 123 stays 123.
        SELECTCMD &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' These are the era name and start date for the fiscal year (gm1), the selected month
        ' (gm2) and the month two before it (gm3), each taken from the GENGO joins further down.
        SELECTCMD &= ", gm1.GENGO as gm1_GENGO"
        SELECTCMD &= ", gm1.SDATE as gm1_SDATE"
        SELECTCMD &= ", gm2.GENGO as gm2_GENGO"
        SELECTCMD &= ", gm2.SDATE as gm2_SDATE"
        SELECTCMD &= ", gm3.GENGO as gm3_GENGO"
        SELECTCMD &= ", gm3.SDATE as gm3_SDATE"

        ' The date two months before the selected month. A March month gives January, and a
        ' January month gives November of the previous year.
        Dim stuki As Date = DateAdd("m", -2, gﾈﾝｹﾞﾂ)
        ' This value uses the default Date-to-String conversion, which follows the current
        ' culture, unlike the yyyyMMdd text used in the GENGO join conditions.
        SELECTCMD &= ",'" & stuki & "' as stuki"

        SELECTCMD &= ", tb1.DIV as tb1_DIV"
        ' Refer2's result is spliced in without added quotes, so it has to come back as a valid
        ' SQL expression. The nine lookups differ only in NO, 1 to 9, and each one matches on
        ' prefecture, insurer and fiscal year.
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        SELECTCMD &= "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"

        ' The business names are wrapped in quotes here, and every single quote inside a name is
        ' doubled. A name that contains an apostrophe therefore stays one SQL string literal.
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        SELECTCMD &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        ' descC holds no quote characters, so it is embedded without escaping.
        SELECTCMD &= ",'" & descC & "' as tb1_注意"


        ' Only tb1 decides which rows appear. The master tables are left-joined, so a missing
        ' master entry produces nulls instead of dropping the row.
        SELECTCMD &= " from 高介合算 as tb1"
        SELECTCMD &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SELECTCMD &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins have no condition on tb1, only a date-range test. Each tb1 row therefore
        ' repeats once per era whose SDATE to EDATE range covers the date, and the dates are
        ' compared as yyyyMMdd text.
        SELECTCMD &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SELECTCMD &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SELECTCMD &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' TUKI is compared with the default string form of the month date, so whether it matches
        ' depends on how the database parses that text.
        SELECTCMD &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        ' Prefecture, insurer and division are integers and are inserted without quotes.
        SELECTCMD &= "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & ""
        SELECTCMD &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & ""
        SELECTCMD &= "   and   tb1.DIV =  " & gdiv
        SELECTCMD &= " ORDER BY tb1.hcd "

        SELECTCMD &= ";"
        Return SELECTCMD

    End Function

    '********************************************************************************
    '　機能：　メッセージ表示
    '　引数：　pMsg1 見出し、pMsg2 メッセージ
    '　戻値：　なし
    '　備考：　
    '********************************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Both parts are JavaScript-string-encoded, so quotes or line breaks in an exception
        ' message cannot end the alert literal early. The \n between them reaches the browser as
        ' backslash-n, which the script reads as a line break.
        Dim s As String = "<script language=javascript>"
        s += "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        s += "<" & "/script>"
        ' The script is written straight to the response stream, so it appears ahead of any page
        ' markup rendered after it.
        Response.Write(s)

    End Sub


End Class
