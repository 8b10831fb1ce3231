' Turns the reporting parameters held in the session into a PDF summary report that is streamed
' straight back as the response. Page_Load copies the session's Param structure into page fields,
' and Sql_Select_Set then builds one aggregate SELECT from those fields. The query runs over the
' "kokuho" ODBC connection, and its first table is bound as "DataSet1" to the local report
' 電算集計表印.rdlc. The report is rendered to PDF bytes and written out. Sql_Select_Set depends on the
' fields that Page_Load fills, so it must only be called after that copy.
Imports System
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.Reporting.WebForms
Imports System.Data

Public Class 電算集計表印
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session Param values. A new page instance is created for every
    ''' request, so these are set again by each Page_Load.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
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
    ''' A nine-element array, indexes 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String

    ''' <summary>
    ''' Helper whose GetWarekiR, Right, Refer and Refer2 supply the literal pieces that
    ''' Sql_Select_Set splices into the query text.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Holds a fresh structure only until Page_Load replaces it with the one stored in
    ''' Session("Param").
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ｾｯｼｮﾝ情報の取得

        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response, so a request without session
            ' parameters never reaches the report code below.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        '変数の初期化
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ       'ｾｯｼｮﾝから読込
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ           'ｾｯｼｮﾝから読込
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ        'ｾｯｼｮﾝから読込
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ       'ｾｯｼｮﾝから読込
        gdiv = pm.gdiv       'ｾｯｼｮﾝから読込
        gmenu = pm.gmenu       'ｾｯｼｮﾝから読込

        gikbn1 = pm.gikbn1       'ｾｯｼｮﾝから読込
        gikbn2 = pm.gikbn2       'ｾｯｼｮﾝから読込
        gikbn3 = pm.gikbn3       'ｾｯｼｮﾝから読込

        gskbn1 = pm.gskbn1      'ｾｯｼｮﾝから読込
        gskbn2 = pm.gskbn2      'ｾｯｼｮﾝから読込
        gskbn3 = pm.gskbn3      'ｾｯｼｮﾝから読込

        g保険者選択 = pm.g保険者選択
        g内訳CD = pm.g内訳CD
        g被保CD = pm.g被保CD
        gS_TUKI = pm.gS_TUKI
        gE_TUKI = pm.gE_TUKI

        ' The key is five fixed-width parts joined together. For example, year 2023, month
        ' 2023-05, prefecture 7, insurer 12 and div 3 give "2023" & "202305" & "07" & "012" &
        ' "03".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical application root folder, where the .rdlc file is looked up.
        Dim pPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim dbsql As New OdbcDatabase
        Dim ds As New Data.DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource

        'SQL設定
        Dim sql As String = Sql_Select_Set()

        Try
            dbsql.Connect("kokuho")

            ' The returned DataSet replaces the empty one created above, and its first table feeds
            ' the report.
            ds = dbsql.ExecuteSql3(sql, -1)
            ' Clears any earlier report definition and data sources before the path and the single
            ' data source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = pPath & "電算集計表印.rdlc"
            ' The local report matches data sources by name, so this name must be the dataset name
            ' the report definition uses.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim mimeTypeNaam As String = Nothing
            Dim encodingNaam As String = Nothing
            Dim fileNameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' Renders with no device info. The ByRef arguments receive the MIME type, encoding,
            ' extension, stream ids and warnings, and the PDF itself comes back as the byte array.
            Dim bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeTypeNaam, encodingNaam, fileNameExtension, streams, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the request by raising ThreadAbortException. The first Catch
            ' below swallows it, so a successful render is not reported as an error, and Finally
            ' still disconnects.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' Any other failure, including a bad query or a missing report file, is shown as a
            ' browser alert carrying the method name and the message, instead of a PDF.
            Call JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on every path out of the Try, including the abort raised by Response.End.
            dbsql.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the complete SQL text, with every parameter spliced in as a literal, so the caller
    ''' passes no parameters to ExecuteSql3. The result is one row per TCD/HCD/DIV combination
    ''' within the month range, with every T column summed over that range.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sql As String = ""
        sql = "select "
        ' Each aggregate is aliased as tb1_ plus the column name, and these aliases are the column
        ' names the report's DataSet1 receives. Their order in the list does not matter because
        ' they are bound by name.
        sql &= " sum(tb1.T11) as tb1_T11"
        sql &= ",sum(tb1.T12) as tb1_T12"
        sql &= ",sum(tb1.T13) as tb1_T13"
        sql &= ",sum(tb1.T21) as tb1_T21"
        sql &= ",sum(tb1.T22) as tb1_T22"
        sql &= ",sum(tb1.T23) as tb1_T23"
        sql &= ",sum(tb1.T31) as tb1_T31"
        sql &= ",sum(tb1.T32) as tb1_T32"
        sql &= ",sum(tb1.T33) as tb1_T33"
        sql &= ",sum(tb1.T41) as tb1_T41"
        sql &= ",sum(tb1.T42) as tb1_T42"
        sql &= ",sum(tb1.T43) as tb1_T43"
        sql &= ",sum(tb1.T51) as tb1_T51"
        sql &= ",sum(tb1.T52) as tb1_T52"
        sql &= ",sum(tb1.T53) as tb1_T53"
        sql &= ",sum(tb1.T54) as tb1_T54"
        sql &= ",sum(tb1.T55) as tb1_T55"
        sql &= ",sum(tb1.T57) as tb1_T57"
        sql &= ",sum(tb1.T56) as tb1_T56"
        sql &= ",sum(tb1.T58) as tb1_T58"
        sql &= ",sum(tb1.T61) as tb1_T61"
        sql &= ",sum(tb1.T62) as tb1_T62"
        sql &= ",sum(tb1.T63) as tb1_T63"
        sql &= ",sum(tb1.T64) as tb1_T64"
        sql &= ",sum(tb1.T67) as tb1_T67"
        sql &= ",sum(tb1.T65) as tb1_T65"
        sql &= ",sum(tb1.T66) as tb1_T66"
        sql &= ",sum(tb1.T68) as tb1_T68"
        sql &= ",sum(tb1.T71) as tb1_T71"
        sql &= ",sum(tb1.T72) as tb1_T72"
        sql &= ",sum(tb1.T73) as tb1_T73"
        sql &= ",sum(tb1.T74) as tb1_T74"
        sql &= ",sum(tb1.T77) as tb1_T77"
        sql &= ",sum(tb1.T75) as tb1_T75"
        sql &= ",sum(tb1.T76) as tb1_T76"
        sql &= ",sum(tb1.T78) as tb1_T78"
        sql &= ",sum(tb1.T81) as tb1_T81"
        sql &= ",sum(tb1.T82) as tb1_T82"
        sql &= ",sum(tb1.T83) as tb1_T83"
        sql &= ",sum(tb1.T84) as tb1_T84"
        sql &= ",sum(tb1.T87) as tb1_T87"
        sql &= ",sum(tb1.T85) as tb1_T85"
        sql &= ",sum(tb1.T86) as tb1_T86"
        sql &= ",sum(tb1.T88) as tb1_T88"
        sql &= ",sum(tb1.T91) as tb1_T91"
        sql &= ",sum(tb1.T92) as tb1_T92"
        sql &= ",sum(tb1.T93) as tb1_T93"
        sql &= ",sum(tb1.T94) as tb1_T94"
        sql &= ",sum(tb1.T97) as tb1_T97"
        sql &= ",sum(tb1.T95) as tb1_T95"
        sql &= ",sum(tb1.T96) as tb1_T96"
        sql &= ",sum(tb1.T98) as tb1_T98"
        sql &= ",sum(tb1.T101) as tb1_T101"
        sql &= ",sum(tb1.T102) as tb1_T102"
        sql &= ",sum(tb1.T103) as tb1_T103"
        sql &= ",sum(tb1.T104) as tb1_T104"
        sql &= ",sum(tb1.T107) as tb1_T107"
        sql &= ",sum(tb1.T105) as tb1_T105"
        sql &= ",sum(tb1.T106) as tb1_T106"
        sql &= ",sum(tb1.T108) as tb1_T108"
        sql &= ",sum(tb1.T111) as tb1_T111"
        sql &= ",sum(tb1.T112) as tb1_T112"
        sql &= ",sum(tb1.T113) as tb1_T113"
        sql &= ",sum(tb1.T114) as tb1_T114"
        sql &= ",sum(tb1.T117) as tb1_T117"
        sql &= ",sum(tb1.T115) as tb1_T115"
        sql &= ",sum(tb1.T116) as tb1_T116"
        sql &= ",sum(tb1.T118) as tb1_T118"
        sql &= ",sum(tb1.T121) as tb1_T121"
        sql &= ",sum(tb1.T122) as tb1_T122"
        sql &= ",sum(tb1.T123) as tb1_T123"
        sql &= ",sum(tb1.T124) as tb1_T124"
        sql &= ",sum(tb1.T127) as tb1_T127"
        sql &= ",sum(tb1.T125) as tb1_T125"
        sql &= ",sum(tb1.T126) as tb1_T126"
        sql &= ",sum(tb1.T128) as tb1_T128"
        sql &= ",sum(tb1.T131) as tb1_T131"
        sql &= ",sum(tb1.T132) as tb1_T132"
        sql &= ",sum(tb1.T133) as tb1_T133"
        sql &= ",sum(tb1.T134) as tb1_T134"
        sql &= ",sum(tb1.T137) as tb1_T137"
        sql &= ",sum(tb1.T135) as tb1_T135"
        sql &= ",sum(tb1.T136) as tb1_T136"
        sql &= ",sum(tb1.T138) as tb1_T138"
        sql &= ",sum(tb1.T141) as tb1_T141"
        sql &= ",sum(tb1.T142) as tb1_T142"
        sql &= ",sum(tb1.T143) as tb1_T143"
        sql &= ",sum(tb1.T144) as tb1_T144"
        sql &= ",sum(tb1.T147) as tb1_T147"
        sql &= ",sum(tb1.T145) as tb1_T145"
        sql &= ",sum(tb1.T146) as tb1_T146"
        sql &= ",sum(tb1.T148) as tb1_T148"
        sql &= ",sum(tb1.T151) as tb1_T151"
        sql &= ",sum(tb1.T152) as tb1_T152"
        sql &= ",sum(tb1.T153) as tb1_T153"
        sql &= ",sum(tb1.T154) as tb1_T154"
        sql &= ",sum(tb1.T157) as tb1_T157"
        sql &= ",sum(tb1.T155) as tb1_T155"
        sql &= ",sum(tb1.T156) as tb1_T156"
        sql &= ",sum(tb1.T158) as tb1_T158"
        sql &= ",sum(tb1.T161) as tb1_T161"
        sql &= ",sum(tb1.T162) as tb1_T162"
        sql &= ",sum(tb1.T163) as tb1_T163"
        sql &= ",sum(tb1.T164) as tb1_T164"
        sql &= ",sum(tb1.T165) as tb1_T165"
        sql &= ",sum(tb1.T166) as tb1_T166"
        sql &= ",sum(tb1.T171) as tb1_T171"
        sql &= ",sum(tb1.T172) as tb1_T172"
        sql &= ",sum(tb1.T173) as tb1_T173"
        sql &= ",sum(tb1.T174) as tb1_T174"
        sql &= ",sum(tb1.T175) as tb1_T175"
        sql &= ",sum(tb1.T176) as tb1_T176"
        sql &= ",sum(tb1.T181) as tb1_T181"
        sql &= ",sum(tb1.T182) as tb1_T182"
        sql &= ",sum(tb1.T183) as tb1_T183"
        sql &= ",sum(tb1.T184) as tb1_T184"
        sql &= ",sum(tb1.T185) as tb1_T185"
        sql &= ",sum(tb1.T186) as tb1_T186"
        sql &= ",sum(tb1.T191) as tb1_T191"
        sql &= ",sum(tb1.T192) as tb1_T192"
        sql &= ",sum(tb1.T193) as tb1_T193"
        sql &= ",sum(tb1.T194) as tb1_T194"
        sql &= ",sum(tb1.T195) as tb1_T195"
        sql &= ",sum(tb1.T196) as tb1_T196"
        sql &= ",sum(tb1.T201) as tb1_T201"
        sql &= ",sum(tb1.T202) as tb1_T202"
        sql &= ",sum(tb1.T203) as tb1_T203"
        sql &= ",sum(tb1.T204) as tb1_T204"
        sql &= ",sum(tb1.T205) as tb1_T205"
        sql &= ",sum(tb1.T206) as tb1_T206"
        sql &= ",sum(tb1.T211) as tb1_T211"
        sql &= ",sum(tb1.T212) as tb1_T212"
        sql &= ",sum(tb1.T213) as tb1_T213"
        sql &= ",sum(tb1.T214) as tb1_T214"
        sql &= ",sum(tb1.T215) as tb1_T215"
        sql &= ",sum(tb1.T216) as tb1_T216"
        sql &= ",sum(tb1.T221) as tb1_T221"
        sql &= ",sum(tb1.T222) as tb1_T222"
        sql &= ",sum(tb1.T223) as tb1_T223"
        sql &= ",sum(tb1.T224) as tb1_T224"
        sql &= ",sum(tb1.T225) as tb1_T225"
        sql &= ",sum(tb1.T226) as tb1_T226"
        sql &= ",sum(tb1.T231) as tb1_T231"
        sql &= ",sum(tb1.T232) as tb1_T232"
        sql &= ",sum(tb1.T233) as tb1_T233"
        sql &= ",sum(tb1.T234) as tb1_T234"
        sql &= ",sum(tb1.T235) as tb1_T235"
        sql &= ",sum(tb1.T236) as tb1_T236"
        sql &= ",sum(tb1.T241) as tb1_T241"
        sql &= ",sum(tb1.T242) as tb1_T242"
        sql &= ",sum(tb1.T243) as tb1_T243"
        sql &= ",sum(tb1.T244) as tb1_T244"
        sql &= ",sum(tb1.T245) as tb1_T245"
        sql &= ",sum(tb1.T246) as tb1_T246"
        sql &= ",sum(tb1.T251) as tb1_T251"
        sql &= ",sum(tb1.T252) as tb1_T252"
        sql &= ",sum(tb1.T253) as tb1_T253"
        sql &= ",sum(tb1.T254) as tb1_T254"
        sql &= ",sum(tb1.T255) as tb1_T255"
        sql &= ",sum(tb1.T256) as tb1_T256"
        sql &= ",sum(tb1.T261) as tb1_T261"
        sql &= ",sum(tb1.T262) as tb1_T262"
        sql &= ",sum(tb1.T263) as tb1_T263"
        sql &= ",sum(tb1.T264) as tb1_T264"
        sql &= ",sum(tb1.T265) as tb1_T265"
        sql &= ",sum(tb1.T266) as tb1_T266"
        sql &= ",sum(tb1.T271) as tb1_T271"
        sql &= ",sum(tb1.T272) as tb1_T272"
        sql &= ",sum(tb1.T273) as tb1_T273"
        sql &= ",sum(tb1.T274) as tb1_T274"
        sql &= ",sum(tb1.T275) as tb1_T275"
        sql &= ",sum(tb1.T276) as tb1_T276"
        sql &= ",sum(tb1.T281) as tb1_T281"
        sql &= ",sum(tb1.T282) as tb1_T282"
        sql &= ",sum(tb1.T283) as tb1_T283"
        sql &= ",sum(tb1.T284) as tb1_T284"
        sql &= ",sum(tb1.T287) as tb1_T287"
        sql &= ",sum(tb1.T285) as tb1_T285"
        sql &= ",sum(tb1.T286) as tb1_T286"
        sql &= ",sum(tb1.T288) as tb1_T288"
        ' The grouping keys, also returned so the report can show which prefecture, insurer and
        ' division each row belongs to.
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        ' Maps DIV to a display order: 1→1, 5→2, 2→3, 3→4, 4→5. ORDER BY uses this value, so
        ' division 5 sorts second. Any DIV value outside '1' to '5' gives NULL.
        sql &= ",CASE WHEN tb1.DIV = '1' THEN '1' WHEN tb1.DIV = '2' THEN '3' " &
                      " WHEN tb1.DIV = '3' THEN '4' " &
                      " WHEN tb1.DIV = '4' THEN '5' " &
                      " WHEN tb1.DIV = '5' THEN '2' " &
                      " END as tb1_DIV2"

        ' The start month becomes a constant column. The month text is padded to three characters,
        ' so May becomes " 5月" while December stays "12月" (" 12月" trimmed from the right), keeping
        ' the labels aligned.
        sql &= ",'" & cm.GetWarekiR(gS_TUKI, False) & "年" & cm.Right(" " & gS_TUKI.ToString("M月"), 3) & "' as S_TUKI"
        sql &= ",'" & cm.GetWarekiR(gE_TUKI, False) & "年" & cm.Right(" " & gE_TUKI.ToString("M月"), 3) & "' as E_TUKI"

        ' Names come from the left-joined masters and are also in GROUP BY. They are NULL when a
        ' code has no master row.
        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"


        ' Refer's name text is embedded as a quoted SQL literal, so any single quote in it is
        ' doubled first. For example, O'Hara becomes 'O''Hara'.
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他名"
        ' Refer2's result is inserted without quotes, so it appears in the query as a bare
        ' expression rather than a string.
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他１"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他１名"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_その他２"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_その他２名"

        ' Slots NO=1 to 6 each get a name column here and a code column below, all looked up with
        ' the same prefecture, insurer and fiscal-year filter as NO=7 to 9.
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_高齢身障名"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_重度身障名"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_乳幼児名"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_母子家庭名"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_父子家庭名"
        sql &= ",'" & Replace(cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", ""), "'", "''") & "' as tb1_単独名"

        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_高齢身障"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_重度身障"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_乳幼児"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_母子家庭"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_父子家庭"
        sql &= "," & cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "") & " as tb1_単独"

        ' The left joins keep data rows even when the insurer or prefecture master has no matching
        ' entry.
        sql &= " from TFPDDATA as tb1"
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The dates are concatenated using their default string form inside quotes. TCD and HCD
        ' are compared as numbers without quotes.
        sql &= "  where tb1.TUKI between '" & gS_TUKI & "' and '" & gE_TUKI & "'" &
                    " and tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " &
                    " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' A gdiv of 0 means every division is included. Any other value limits the rows to that
        ' one division.
        If gdiv <> 0 Then
            sql = sql & " and tb1.DIV = " & gdiv
        End If


        ' Every non-aggregated column from a table must appear here. The constant and looked-up
        ' columns need no grouping because they are literals.
        sql &= " Group BY tb1.TCD, tb1.HCD, tb1.DIV, hm1.TNM, hm1.HNM, tm1.TNM"

        ' Sorts by prefecture, then insurer, then the display order from tb1_DIV2 rather than the
        ' raw DIV.
        sql &= " ORDER BY tb1.tcd,tb1.hcd,tb1_div2"

        ' The statement is terminated with a semicolon before it is returned.
        sql = sql & ";"


        Return sql

    End Function
    ''' <summary>
    ''' Reports an error by writing an inline script that raises an alert. The first argument is
    ''' shown on one line and the second on the next.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim script As String = "<script language=javascript>"
        ' Both texts are JavaScript-string-encoded, so quotes or line breaks in an exception
        ' message cannot end the single-quoted literal early. The "\n" stays a JavaScript escape
        ' that splits the alert into two lines.
        script = script & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        script &= "<" & "/script>"

        Response.Write(script)
    End Sub
End Class
