' Builds one SELECT for each check-table print job and passes it, with a fixed report name, to
' PrintExec; each function returns whether that call reported success. The three functions read
' different column sets from ﾁｪｯｸ表C for one FiscalYear, PrefectureNumber and InsurerNumber. Each
' adds the same computed columns: era-year labels around FiscalYear, a processing month derived
' from YearMonth, and the GENGO rows whose date ranges cover FiscalYear, YearMonth and that
' processing month. All inputs are class members read when the call is made, so their values at
' that moment decide the result. Exceptions are rethrown with the report name prefixed to the
' message.
Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    '----------------------------------------------------
    'KANRI　 : インスタンスの宣言
    '----------------------------------------------------


    '----------------------------------------------------
    'KANRI　 : PrintCheckTableC2
    '処理概要: 各種一覧表,チェック表PDFの印刷処理
    '----------------------------------------------------
    Public Function PrintCheckTableC2() As Boolean

        ' The function result starts as False, so it stays False unless PrintExec returns True; an
        ' exception leaves through the Catch instead.
        PrintCheckTableC2 = False

        Dim P_SQL As String = ""
        ' The query is built as one string, piece by piece. Every alias carries its source prefix
        ' (tb1_, hm1_, tm1_, gm1_ …), and the rows are handed to PrintExec under these column
        ' names.
        P_SQL = "select "
        P_SQL &= " tb1.T91 as tb1_T91"
        P_SQL &= ",tb1.T92 as tb1_T92"
        P_SQL &= ",tb1.T93 as tb1_T93"
        P_SQL &= ",tb1.T94 as tb1_T94"
        P_SQL &= ",tb1.T101 as tb1_T101"
        P_SQL &= ",tb1.T102 as tb1_T102"
        P_SQL &= ",tb1.T103 as tb1_T103"
        P_SQL &= ",tb1.T104 as tb1_T104"
        P_SQL &= ",tb1.T111 as tb1_T111"
        P_SQL &= ",tb1.T112 as tb1_T112"
        P_SQL &= ",tb1.T113 as tb1_T113"
        P_SQL &= ",tb1.T114 as tb1_T114"
        P_SQL &= ",tb1.NENDO as tb1_NENDO"
        P_SQL &= ",tb1.TCD as tb1_TCD"
        P_SQL &= ",tb1.HCD as tb1_HCD"
        P_SQL &= ",tb1.ALL_OK as tb1_ALL_OK"
        P_SQL &= ",tb1.T121 as tb1_T121"
        P_SQL &= ",tb1.T122 as tb1_T122"
        P_SQL &= ",tb1.T123 as tb1_T123"
        P_SQL &= ",tb1.T124 as tb1_T124"
        P_SQL &= ",tb1.T131 as tb1_T131"
        P_SQL &= ",tb1.T132 as tb1_T132"
        P_SQL &= ",tb1.T133 as tb1_T133"
        P_SQL &= ",tb1.T134 as tb1_T134"
        P_SQL &= ",tb1.T144 as tb1_T144"
        P_SQL &= ",tb1.T141 as tb1_T141"
        P_SQL &= ",tb1.T142 as tb1_T142"
        P_SQL &= ",tb1.T143 as tb1_T143"
        P_SQL &= ",tb1.T150 as tb1_T150"
        P_SQL &= ",tb1.T151 as tb1_T151"
        P_SQL &= ",tb1.T152 as tb1_T152"
        P_SQL &= ",tb1.T153 as tb1_T153"
        P_SQL &= ",tb1.T155 as tb1_T155"
        P_SQL &= ",tb1.T161 as tb1_T161"
        P_SQL &= ",tb1.T162 as tb1_T162"
        P_SQL &= ",tb1.T164 as tb1_T164"
        P_SQL &= ",tb1.T163 as tb1_T163"
        P_SQL &= ",tb1.T166 as tb1_T166"
        P_SQL &= ",tb1.T171 as tb1_T171"
        P_SQL &= ",tb1.T172 as tb1_T172"
        P_SQL &= ",tb1.T174 as tb1_T174"
        P_SQL &= ",tb1.T173 as tb1_T173"
        P_SQL &= ",tb1.T176 as tb1_T176"
        P_SQL &= ",tb1.T181 as tb1_T181"
        P_SQL &= ",tb1.T182 as tb1_T182"
        P_SQL &= ",tb1.T184 as tb1_T184"
        P_SQL &= ",tb1.T183 as tb1_T183"
        P_SQL &= ",tb1.T186 as tb1_T186"
        P_SQL &= ",tb1.T191 as tb1_T191"
        P_SQL &= ",tb1.T192 as tb1_T192"
        P_SQL &= ",tb1.T194 as tb1_T194"
        P_SQL &= ",tb1.T193 as tb1_T193"
        P_SQL &= ",tb1.T196 as tb1_T196"
        P_SQL &= ",tb1.T901 as tb1_T901"
        P_SQL &= ",tb1.T902 as tb1_T902"
        P_SQL &= ",tb1.T903 as tb1_T903"
        P_SQL &= ",tb1.T906 as tb1_T906"
        P_SQL &= ",tb1.T907 as tb1_T907"
        P_SQL &= ",tb1.T908 as tb1_T908"
        P_SQL &= ",tb1.T909 as tb1_T909"
        P_SQL &= ",tb1.T912 as tb1_T912"
        P_SQL &= ",tb1.T1011 as tb1_T1011"
        P_SQL &= ",tb1.T1021 as tb1_T1021"
        P_SQL &= ",tb1.T1031 as tb1_T1031"
        P_SQL &= ",tb1.T1041 as tb1_T1041"
        P_SQL &= ",tb1.T1211 as tb1_T1211"
        P_SQL &= ",tb1.T1221 as tb1_T1221"
        P_SQL &= ",tb1.T1231 as tb1_T1231"
        P_SQL &= ",tb1.T1241 as tb1_T1241"
        ' The label is computed in VB and embedded as a quoted string literal, so the database
        ' only echoes it. For example, if FiscalYear were 2023-04-01, adding 5 months gives
        ' 2023-09-01, and the era year of that date is followed by 年度.
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        ' Uses FiscalYear plus 16 months, so with 2023-04-01 this is 2024-08-01. The month text
        ' gets a leading space and the last three characters are kept: " 8月" stays padded and "
        ' 12月" becomes "12月". The month part is therefore always three characters wide.
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 16, FiscalYear), False) & "年" & _common.Right(" " & DateAdd("m", 16, FiscalYear).ToString("M月"), 3) & "' as 年度01"
        ' Spaces are removed from each era-year string, so these labels are compact, unlike 年度R
        ' and 年度01 above, which keep GetWarekiR's spacing.
        P_SQL &= ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"     '和暦年
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        ' The numeric suffix gives the offset from FiscalYear: Wareki1–Wareki5 are +1 to +5 years,
        ' and the 0-prefixed Wareki01–Wareki05 are −1 to −5 years.
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"
        P_SQL &= ", hm1.TNM as hm1_TNM"
        P_SQL &= ", hm1.HNM as hm1_HNM"
        P_SQL &= ", tm1.TNM as tm1_TNM"
        ' Prints the insurer code as three zero-padded digits without a sign blank ('FM000'), so 7
        ' becomes '007'. oldhcd is used only when it is positive. A null oldhcd makes the
        ' comparison unknown and falls to hcd, and with no matching 保険者マスタ row both are null and
        ' so is the result.
        P_SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the era rows matched for FiscalYear, YearMonth and the processing
        ' month respectively. Each contributes its GENGO name and SDATE.
        P_SQL &= ", gm1.GENGO as gm1_GENGO"
        P_SQL &= ", gm1.SDATE as gm1_SDATE"
        P_SQL &= ", gm2.GENGO as gm2_GENGO"
        P_SQL &= ", gm2.SDATE as gm2_SDATE"
        P_SQL &= ", gm3.GENGO as gm3_GENGO"
        ' The processing month (stuki, and the gm3 join) depends on InsurerNumber. For 0, 999 or
        ' 1–299 it is YearMonth minus 3 months; otherwise it is minus 2. For example, YearMonth
        ' 2024-06-01 gives 2024-03-01 for insurer 5 and 2024-04-01 for insurer 300. IIf evaluates
        ' both DateAdd calls and returns Object, which is converted back to Date.
        P_SQL &= ", gm3.SDATE as gm3_SDATE"

        '処理月
        Dim 処理月 As Date = IIf((InsurerNumber >= 1 And InsurerNumber <= 299) Or InsurerNumber = 0 Or InsurerNumber = 999,
               DateAdd("m", -3, YearMonth),
               DateAdd("m", -2, YearMonth))    '処理月 　※審査支払システム(48)/(49)解決【H29.12】

        ' 処理月 is inlined with the default Date-to-string conversion, not the yyyyMMdd form
        ' used in the GENGO joins.
        P_SQL &= ",'" & 処理月 & "' as stuki"
        ' ﾁｪｯｸ表C is the only driving table. The other tables are left-joined, so a missing master
        ' or era row yields null columns rather than dropping the check-table row.
        P_SQL &= " from ﾁｪｯｸ表C as tb1"

        ' Matches on both prefecture and insurer code, so a 保険者マスタ row from another prefecture
        ' with the same HCD is not picked up.
        P_SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' If 都道府県ﾏｽﾀ holds more than one row per TCD, each check-table row is repeated once per
        ' match.
        P_SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' These joins have no link to tb1; they select every GENGO row whose SDATE..EDATE range
        ' contains the date, written as an 8-digit yyyyMMdd literal. A date covered by two
        ' overlapping ranges duplicates the output rows, and a date covered by none leaves gm
        ' columns null.
        P_SQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        ' gm2 uses YearMonth unchanged, so it can fall in a different era than gm3, whose date is
        ' 2 or 3 months earlier.
        P_SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        ' Must come after the 処理月 assignment, since it formats that date. Moving the GENGO joins
        ' above it would not compile.
        P_SQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & 処理月.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & 処理月.ToString("yyyyMMdd") & "'"

        ' NENDO is compared with FiscalYear in its default Date-to-string form, and TCD and HCD
        ' are compared as bare numbers. Together they narrow the result to one fiscal year,
        ' prefecture and insurer.
        P_SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                       & "  and   tb1.TCD =  " & PrefectureNumber.ToString _
                       & "   and   tb1.HCD =  " & InsurerNumber.ToString
        ' All returned rows share the single HCD from the filter, so this ordering decides nothing
        ' between them; row order among duplicates is left to the database.
        P_SQL &= " ORDER BY tb1.hcd "
        P_SQL &= ";"

        ' Only the PrintExec call is guarded; building the query above runs outside the Try.
        Try
            ' The first argument names the report for PrintExec; the same text is reused in the
            ' error message below.
            If PrintExec("ﾁｪｯｸ表C2印2", P_SQL) = True Then
                PrintCheckTableC2 = True
            End If
        Catch ex As Exception
            ' The new message is the report name followed directly by the original message, with
            ' no separator, and the original exception is kept as InnerException.
            Throw New Exception("ﾁｪｯｸ表C2印2" & ex.Message, ex)
        End Try

    End Function

    '----------------------------------------------------
    'KANRI　 : PrintCheckTableC3
    '処理概要: 各種一覧表,チェック表PDFの印刷処理
    '----------------------------------------------------
    Public Function PrintCheckTableC3() As Boolean

        ' Same structure as PrintCheckTableC2: the result defaults to False and only a True from
        ' PrintExec changes it.
        PrintCheckTableC3 = False

        Dim P_SQL As String = ""
        P_SQL = "select "
        ' Selects the key columns, ALL_OK and the T2xx series from the same ﾁｪｯｸ表C row that
        ' PrintCheckTableC2 reads.
        P_SQL &= " tb1.NENDO as tb1_NENDO"
        P_SQL &= ",tb1.TCD as tb1_TCD"
        P_SQL &= ",tb1.HCD as tb1_HCD"
        P_SQL &= ",tb1.ALL_OK as tb1_ALL_OK"
        P_SQL &= ",tb1.T221 as tb1_T221"
        P_SQL &= ",tb1.T222 as tb1_T222"
        P_SQL &= ",tb1.T224 as tb1_T224"
        P_SQL &= ",tb1.T223 as tb1_T223"
        P_SQL &= ",tb1.T226 as tb1_T226"
        P_SQL &= ",tb1.T231 as tb1_T231"
        P_SQL &= ",tb1.T232 as tb1_T232"
        P_SQL &= ",tb1.T234 as tb1_T234"
        P_SQL &= ",tb1.T233 as tb1_T233"
        P_SQL &= ",tb1.T236 as tb1_T236"
        P_SQL &= ",tb1.T241 as tb1_T241"
        P_SQL &= ",tb1.T242 as tb1_T242"
        P_SQL &= ",tb1.T244 as tb1_T244"
        P_SQL &= ",tb1.T243 as tb1_T243"
        P_SQL &= ",tb1.T246 as tb1_T246"
        P_SQL &= ",tb1.T251 as tb1_T251"
        P_SQL &= ",tb1.T252 as tb1_T252"
        P_SQL &= ",tb1.T254 as tb1_T254"
        P_SQL &= ",tb1.T253 as tb1_T253"
        P_SQL &= ",tb1.T256 as tb1_T256"
        P_SQL &= ",tb1.T201 as tb1_T201"
        P_SQL &= ",tb1.T202 as tb1_T202"
        P_SQL &= ",tb1.T203 as tb1_T203"
        P_SQL &= ",tb1.T204 as tb1_T204"
        P_SQL &= ",tb1.T205 as tb1_T205"
        P_SQL &= ",tb1.T214 as tb1_T214"
        P_SQL &= ",tb1.T216 as tb1_T216"
        ' The era labels, Wareki offsets and hm1_hcd formatting repeat PrintCheckTableC2's
        ' exactly; any change to one copy has to be made in all three functions so the reports
        ' stay consistent.
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 16, FiscalYear), False) & "年" & _common.Right(" " & DateAdd("m", 16, FiscalYear).ToString("M月"), 3) & "' as 年度01"
        P_SQL &= ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"     '和暦年
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"
        P_SQL &= ", hm1.TNM as hm1_TNM"
        P_SQL &= ", hm1.HNM as hm1_HNM"
        P_SQL &= ", tm1.TNM as tm1_TNM"
        P_SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        P_SQL &= ", gm1.GENGO as gm1_GENGO"
        P_SQL &= ", gm1.SDATE as gm1_SDATE"
        P_SQL &= ", gm2.GENGO as gm2_GENGO"
        P_SQL &= ", gm2.SDATE as gm2_SDATE"
        P_SQL &= ", gm3.GENGO as gm3_GENGO"
        P_SQL &= ", gm3.SDATE as gm3_SDATE"

        '処理月
        Dim 処理月 As Date = IIf((InsurerNumber >= 1 And InsurerNumber <= 299) Or InsurerNumber = 0 Or InsurerNumber = 999,
               DateAdd("m", -3, YearMonth),
               DateAdd("m", -2, YearMonth))    '処理月 　※審査支払システム(48)/(49)解決【H29.12】

        ' 処理月 is derived from InsurerNumber and YearMonth by the same rule as in
        ' PrintCheckTableC2, so a date such as 2024-06-01 maps to 2024-03-01 or 2024-04-01 here as
        ' well.
        P_SQL &= ",'" & 処理月 & "' as stuki"
        ' Reads the same table as C2 and C4; only the selected columns and the report name differ.
        P_SQL &= " from ﾁｪｯｸ表C as tb1"

        P_SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        P_SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each era join matches any GENGO range containing its date, so overlapping ranges
        ' multiply the result rows.
        P_SQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        P_SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        P_SQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & 処理月.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & 処理月.ToString("yyyyMMdd") & "'"

        ' The filter is identical to PrintCheckTableC2's, so both reports cover the same single
        ' fiscal year, prefecture and insurer.
        P_SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                       & "  and   tb1.TCD =  " & PrefectureNumber.ToString _
                       & "   and   tb1.HCD =  " & InsurerNumber.ToString
        P_SQL &= " ORDER BY tb1.hcd "
        P_SQL &= ";"

        Try
            ' Passes report name ﾁｪｯｸ表C3印 and returns True only if PrintExec does.
            If PrintExec("ﾁｪｯｸ表C3印", P_SQL) = True Then
                PrintCheckTableC3 = True
            End If
        Catch ex As Exception
            ' Prefixes the report name to the inner message without a separator and keeps the
            ' original exception as InnerException.
            Throw New Exception("ﾁｪｯｸ表C3印" & ex.Message, ex)
        End Try

    End Function

    '----------------------------------------------------
    'KANRI　 : PrintCheckTableC4
    '処理概要: 各種一覧表,チェック表PDFの印刷処理
    '----------------------------------------------------
    Public Function PrintCheckTableC4() As Boolean

        ' Follows the same pattern as the other two functions: the result is False by default and
        ' changes only when PrintExec reports success.
        PrintCheckTableC4 = False

        Dim P_SQL As String = ""
        P_SQL = "select "
        ' Selects the T3xx and T9xx columns used by this layout, together with the shared key
        ' columns NENDO, TCD, HCD and ALL_OK.
        P_SQL &= " tb1.T301 as tb1_T301"
        P_SQL &= ",tb1.T302 as tb1_T302"
        P_SQL &= ",tb1.T303 as tb1_T303"
        P_SQL &= ",tb1.T304 as tb1_T304"
        P_SQL &= ",tb1.NENDO as tb1_NENDO"
        P_SQL &= ",tb1.TCD as tb1_TCD"
        P_SQL &= ",tb1.HCD as tb1_HCD"
        P_SQL &= ",tb1.ALL_OK as tb1_ALL_OK"
        P_SQL &= ",tb1.T261 as tb1_T261"
        P_SQL &= ",tb1.T262 as tb1_T262"
        P_SQL &= ",tb1.T263 as tb1_T263"
        P_SQL &= ",tb1.T264 as tb1_T264"
        P_SQL &= ",tb1.T271 as tb1_T271"
        P_SQL &= ",tb1.T272 as tb1_T272"
        P_SQL &= ",tb1.T273 as tb1_T273"
        P_SQL &= ",tb1.T274 as tb1_T274"
        P_SQL &= ",tb1.T281 as tb1_T281"
        P_SQL &= ",tb1.T282 as tb1_T282"
        P_SQL &= ",tb1.T283 as tb1_T283"
        P_SQL &= ",tb1.T284 as tb1_T284"
        P_SQL &= ",tb1.T310 as tb1_T310"
        P_SQL &= ",tb1.T324 as tb1_T324"
        P_SQL &= ",tb1.T939 as tb1_T939"
        P_SQL &= ",tb1.T326 as tb1_T326"
        P_SQL &= ",tb1.T291 as tb1_T291"
        P_SQL &= ",tb1.T292 as tb1_T292"
        P_SQL &= ",tb1.T293 as tb1_T293"
        P_SQL &= ",tb1.T294 as tb1_T294"
        P_SQL &= ",tb1.T940 as tb1_T940"
        P_SQL &= ",tb1.T941 as tb1_T941"
        P_SQL &= ",tb1.T942 as tb1_T942"
        P_SQL &= ",tb1.T943 as tb1_T943"
        P_SQL &= ",tb1.T944 as tb1_T944"
        P_SQL &= ",tb1.T945 as tb1_T945"
        P_SQL &= ",tb1.T946 as tb1_T946"
        P_SQL &= ",tb1.T947 as tb1_T947"
        P_SQL &= ",tb1.T391 as tb1_T391"
        P_SQL &= ",tb1.T392 as tb1_T392"
        P_SQL &= ",tb1.T393 as tb1_T393"
        P_SQL &= ",tb1.T371 as tb1_T371"
        P_SQL &= ",tb1.T372 as tb1_T372"
        P_SQL &= ",tb1.T373 as tb1_T373"
        P_SQL &= ",tb1.T376 as tb1_T376"
        P_SQL &= ",tb1.T377 as tb1_T377"
        P_SQL &= ",tb1.T378 as tb1_T378"
        P_SQL &= ",tb1.T381 as tb1_T381"
        P_SQL &= ",tb1.T382 as tb1_T382"
        P_SQL &= ",tb1.T383 as tb1_T383"
        P_SQL &= ",tb1.T386 as tb1_T386"
        P_SQL &= ",tb1.T387 as tb1_T387"
        P_SQL &= ",tb1.T388 as tb1_T388"
        P_SQL &= ",tb1.T396 as tb1_T396"
        P_SQL &= ",tb1.T397 as tb1_T397"
        P_SQL &= ",tb1.T398 as tb1_T398"
        P_SQL &= ",tb1.T401 as tb1_T401"
        P_SQL &= ",tb1.T402 as tb1_T402"
        P_SQL &= ",tb1.T403 as tb1_T403"
        P_SQL &= ",tb1.T406 as tb1_T406"
        P_SQL &= ",tb1.T407 as tb1_T407"
        P_SQL &= ",tb1.T408 as tb1_T408"
        P_SQL &= ",tb1.T948 as tb1_T948"
        P_SQL &= ",tb1.T950 as tb1_T950"
        P_SQL &= ",tb1.T2711 as tb1_T2711"
        P_SQL &= ",tb1.T2721 as tb1_T2721"
        P_SQL &= ",tb1.T2731 as tb1_T2731"
        P_SQL &= ",tb1.T2741 as tb1_T2741"
        ' The shared computed labels are built here again, so the same FiscalYear yields the same
        ' 年度R, 年度01 and Wareki strings as in C2 and C3.
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("m", 16, FiscalYear), False) & "年" & _common.Right(" " & DateAdd("m", 16, FiscalYear).ToString("M月"), 3) & "' as 年度01"
        P_SQL &= ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"     '和暦年
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        P_SQL &= ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"
        P_SQL &= ", hm1.TNM as hm1_TNM"
        P_SQL &= ", hm1.HNM as hm1_HNM"
        P_SQL &= ", tm1.TNM as tm1_TNM"
        ' As in the other functions, a positive oldhcd takes precedence over hcd, and either one
        ' is printed as three zero-padded digits.
        P_SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        P_SQL &= ", gm1.GENGO as gm1_GENGO"
        P_SQL &= ", gm1.SDATE as gm1_SDATE"
        P_SQL &= ", gm2.GENGO as gm2_GENGO"
        P_SQL &= ", gm2.SDATE as gm2_SDATE"
        P_SQL &= ", gm3.GENGO as gm3_GENGO"
        P_SQL &= ", gm3.SDATE as gm3_SDATE"

        '処理月
        Dim 処理月 As Date = IIf((InsurerNumber >= 1 And InsurerNumber <= 299) Or InsurerNumber = 0 Or InsurerNumber = 999,
               DateAdd("m", -3, YearMonth),
               DateAdd("m", -2, YearMonth))    '処理月 　※審査支払システム(48)/(49)解決【H29.12】

        ' stuki receives the processing month picked by the InsurerNumber rule above (minus 3 or
        ' minus 2 months from YearMonth).
        P_SQL &= ",'" & 処理月 & "' as stuki"
        P_SQL &= " from ﾁｪｯｸ表C as tb1"

        P_SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        P_SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' All three era lookups compare 8-digit date strings with SDATE and EDATE and return null
        ' columns when no range matches.
        P_SQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        P_SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        P_SQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & 処理月.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & 処理月.ToString("yyyyMMdd") & "'"

        ' Restricts the rows to the current fiscal year, prefecture and insurer, exactly as in the
        ' other two functions.
        P_SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                       & "  and   tb1.TCD =  " & PrefectureNumber.ToString _
                       & "   and   tb1.HCD =  " & InsurerNumber.ToString
        P_SQL &= " ORDER BY tb1.hcd "
        P_SQL &= ";"

        Try
            ' Passes report name ﾁｪｯｸ表C4印3; a False from PrintExec leaves the function returning
            ' False.
            If PrintExec("ﾁｪｯｸ表C4印3", P_SQL) = True Then
                PrintCheckTableC4 = True
            End If
        Catch ex As Exception
            ' Prefixes the report name to the original message and keeps the caught exception as
            ' InnerException.
            Throw New Exception("ﾁｪｯｸ表C4印3" & ex.Message, ex)
        End Try

    End Function

End Class
