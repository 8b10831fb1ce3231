' Builds one SQL SELECT for the TGFD印 report and passes it to PrintExec, returning True only when
' PrintExec reports success. The query reads the T-numbered columns and key columns of TFPDDATA
' rows that match the class members YearMonth, PrefectureNumber, InsurerNumber and Division. It
' left-joins insurer, prefecture and three GENGO lookups, and adds constant columns computed in VB
' before the query runs. Those constants are era-style year labels from _common.GetWarekiR for
' FiscalYear and the five years on either side, plus nine entries from 地単事業設定 read through
' _common.Refer2 and _common.Refer. Every input is read from class members, so they must be set
' before this function is called.
Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    'TGFD印
    Function TGFD印_Print() As Boolean

        ' The result stays False unless PrintExec returns True; any exception propagates instead
        ' of producing a False result.
        TGFD印_Print = False

        Dim sql As String = ""

        ' Every selected column gets an alias prefixed with its table alias (tb1_, hm1_, tm1_,
        ' gm1_ and so on), so result columns are read by those prefixed names rather than by bare
        ' column names.
        sql = "select "
        ' Groups T1x to T4x select three columns each (1 to 3). Groups T5x to T15x and T28x select
        ' eight each, listed as 1,2,3,4,7,5,6,8. Groups T16x to T27x select six each (1 to 6). For
        ' example, the T6x group yields T61, T62, T63, T64, T67, T65, T66, T68.
        sql &= " tb1.T11 as tb1_T11"
        sql &= ",tb1.T12 as tb1_T12"
        sql &= ",tb1.T13 as tb1_T13"
        sql &= ",tb1.T21 as tb1_T21"
        sql &= ",tb1.T22 as tb1_T22"
        sql &= ",tb1.T23 as tb1_T23"
        sql &= ",tb1.T31 as tb1_T31"
        sql &= ",tb1.T32 as tb1_T32"
        sql &= ",tb1.T33 as tb1_T33"
        sql &= ",tb1.T41 as tb1_T41"
        sql &= ",tb1.T42 as tb1_T42"
        sql &= ",tb1.T43 as tb1_T43"
        sql &= ",tb1.T51 as tb1_T51"
        sql &= ",tb1.T52 as tb1_T52"
        sql &= ",tb1.T53 as tb1_T53"
        sql &= ",tb1.T54 as tb1_T54"
        sql &= ",tb1.T55 as tb1_T55"
        sql &= ",tb1.T57 as tb1_T57"
        sql &= ",tb1.T56 as tb1_T56"
        sql &= ",tb1.T58 as tb1_T58"
        sql &= ",tb1.T61 as tb1_T61"
        sql &= ",tb1.T62 as tb1_T62"
        sql &= ",tb1.T63 as tb1_T63"
        sql &= ",tb1.T64 as tb1_T64"
        sql &= ",tb1.T67 as tb1_T67"
        sql &= ",tb1.T65 as tb1_T65"
        sql &= ",tb1.T66 as tb1_T66"
        sql &= ",tb1.T68 as tb1_T68"
        sql &= ",tb1.T71 as tb1_T71"
        sql &= ",tb1.T72 as tb1_T72"
        sql &= ",tb1.T73 as tb1_T73"
        sql &= ",tb1.T74 as tb1_T74"
        sql &= ",tb1.T77 as tb1_T77"
        sql &= ",tb1.T75 as tb1_T75"
        sql &= ",tb1.T76 as tb1_T76"
        sql &= ",tb1.T78 as tb1_T78"
        sql &= ",tb1.T81 as tb1_T81"
        sql &= ",tb1.T82 as tb1_T82"
        sql &= ",tb1.T83 as tb1_T83"
        sql &= ",tb1.T84 as tb1_T84"
        sql &= ",tb1.T87 as tb1_T87"
        sql &= ",tb1.T85 as tb1_T85"
        sql &= ",tb1.T86 as tb1_T86"
        sql &= ",tb1.T88 as tb1_T88"
        sql &= ",tb1.T91 as tb1_T91"
        sql &= ",tb1.T92 as tb1_T92"
        sql &= ",tb1.T93 as tb1_T93"
        sql &= ",tb1.T94 as tb1_T94"
        sql &= ",tb1.T97 as tb1_T97"
        sql &= ",tb1.T95 as tb1_T95"
        sql &= ",tb1.T96 as tb1_T96"
        sql &= ",tb1.T98 as tb1_T98"
        sql &= ",tb1.T101 as tb1_T101"
        sql &= ",tb1.T102 as tb1_T102"
        sql &= ",tb1.T103 as tb1_T103"
        sql &= ",tb1.T104 as tb1_T104"
        sql &= ",tb1.T107 as tb1_T107"
        sql &= ",tb1.T105 as tb1_T105"
        sql &= ",tb1.T106 as tb1_T106"
        sql &= ",tb1.T108 as tb1_T108"
        sql &= ",tb1.T111 as tb1_T111"
        sql &= ",tb1.T112 as tb1_T112"
        sql &= ",tb1.T113 as tb1_T113"
        sql &= ",tb1.T114 as tb1_T114"
        sql &= ",tb1.T117 as tb1_T117"
        sql &= ",tb1.T115 as tb1_T115"
        sql &= ",tb1.T116 as tb1_T116"
        sql &= ",tb1.T118 as tb1_T118"
        sql &= ",tb1.T121 as tb1_T121"
        sql &= ",tb1.T122 as tb1_T122"
        sql &= ",tb1.T123 as tb1_T123"
        sql &= ",tb1.T124 as tb1_T124"
        sql &= ",tb1.T127 as tb1_T127"
        sql &= ",tb1.T125 as tb1_T125"
        sql &= ",tb1.T126 as tb1_T126"
        sql &= ",tb1.T128 as tb1_T128"
        sql &= ",tb1.T131 as tb1_T131"
        sql &= ",tb1.T132 as tb1_T132"
        sql &= ",tb1.T133 as tb1_T133"
        sql &= ",tb1.T134 as tb1_T134"
        sql &= ",tb1.T137 as tb1_T137"
        sql &= ",tb1.T135 as tb1_T135"
        sql &= ",tb1.T136 as tb1_T136"
        sql &= ",tb1.T138 as tb1_T138"
        sql &= ",tb1.T141 as tb1_T141"
        sql &= ",tb1.T142 as tb1_T142"
        sql &= ",tb1.T143 as tb1_T143"
        sql &= ",tb1.T144 as tb1_T144"
        sql &= ",tb1.T147 as tb1_T147"
        sql &= ",tb1.T145 as tb1_T145"
        sql &= ",tb1.T146 as tb1_T146"
        sql &= ",tb1.T148 as tb1_T148"
        sql &= ",tb1.T151 as tb1_T151"
        sql &= ",tb1.T152 as tb1_T152"
        sql &= ",tb1.T153 as tb1_T153"
        sql &= ",tb1.T154 as tb1_T154"
        sql &= ",tb1.T157 as tb1_T157"
        sql &= ",tb1.T155 as tb1_T155"
        sql &= ",tb1.T156 as tb1_T156"
        sql &= ",tb1.T158 as tb1_T158"
        sql &= ",tb1.T161 as tb1_T161"
        sql &= ",tb1.T162 as tb1_T162"
        sql &= ",tb1.T163 as tb1_T163"
        sql &= ",tb1.T164 as tb1_T164"
        sql &= ",tb1.T165 as tb1_T165"
        sql &= ",tb1.T166 as tb1_T166"
        sql &= ",tb1.T171 as tb1_T171"
        sql &= ",tb1.T172 as tb1_T172"
        sql &= ",tb1.T173 as tb1_T173"
        sql &= ",tb1.T174 as tb1_T174"
        sql &= ",tb1.T175 as tb1_T175"
        sql &= ",tb1.T176 as tb1_T176"
        sql &= ",tb1.T181 as tb1_T181"
        sql &= ",tb1.T182 as tb1_T182"
        sql &= ",tb1.T183 as tb1_T183"
        sql &= ",tb1.T184 as tb1_T184"
        sql &= ",tb1.T185 as tb1_T185"
        sql &= ",tb1.T186 as tb1_T186"
        sql &= ",tb1.T191 as tb1_T191"
        sql &= ",tb1.T192 as tb1_T192"
        sql &= ",tb1.T193 as tb1_T193"
        sql &= ",tb1.T194 as tb1_T194"
        sql &= ",tb1.T195 as tb1_T195"
        sql &= ",tb1.T196 as tb1_T196"
        sql &= ",tb1.T201 as tb1_T201"
        sql &= ",tb1.T202 as tb1_T202"
        sql &= ",tb1.T203 as tb1_T203"
        sql &= ",tb1.T204 as tb1_T204"
        sql &= ",tb1.T205 as tb1_T205"
        sql &= ",tb1.T206 as tb1_T206"
        sql &= ",tb1.T211 as tb1_T211"
        sql &= ",tb1.T212 as tb1_T212"
        sql &= ",tb1.T213 as tb1_T213"
        sql &= ",tb1.T214 as tb1_T214"
        sql &= ",tb1.T215 as tb1_T215"
        sql &= ",tb1.T216 as tb1_T216"
        sql &= ",tb1.T221 as tb1_T221"
        sql &= ",tb1.T222 as tb1_T222"
        sql &= ",tb1.T223 as tb1_T223"
        sql &= ",tb1.T224 as tb1_T224"
        sql &= ",tb1.T225 as tb1_T225"
        sql &= ",tb1.T226 as tb1_T226"
        sql &= ",tb1.T231 as tb1_T231"
        sql &= ",tb1.T232 as tb1_T232"
        sql &= ",tb1.T233 as tb1_T233"
        sql &= ",tb1.T234 as tb1_T234"
        sql &= ",tb1.T235 as tb1_T235"
        sql &= ",tb1.T236 as tb1_T236"
        sql &= ",tb1.T241 as tb1_T241"
        sql &= ",tb1.T242 as tb1_T242"
        sql &= ",tb1.T243 as tb1_T243"
        sql &= ",tb1.T244 as tb1_T244"
        sql &= ",tb1.T245 as tb1_T245"
        sql &= ",tb1.T246 as tb1_T246"
        sql &= ",tb1.T251 as tb1_T251"
        sql &= ",tb1.T252 as tb1_T252"
        sql &= ",tb1.T253 as tb1_T253"
        sql &= ",tb1.T254 as tb1_T254"
        sql &= ",tb1.T255 as tb1_T255"
        sql &= ",tb1.T256 as tb1_T256"
        sql &= ",tb1.T261 as tb1_T261"
        sql &= ",tb1.T262 as tb1_T262"
        sql &= ",tb1.T263 as tb1_T263"
        sql &= ",tb1.T264 as tb1_T264"
        sql &= ",tb1.T265 as tb1_T265"
        sql &= ",tb1.T266 as tb1_T266"
        sql &= ",tb1.T271 as tb1_T271"
        sql &= ",tb1.T272 as tb1_T272"
        sql &= ",tb1.T273 as tb1_T273"
        sql &= ",tb1.T274 as tb1_T274"
        sql &= ",tb1.T275 as tb1_T275"
        sql &= ",tb1.T276 as tb1_T276"
        sql &= ",tb1.T281 as tb1_T281"
        sql &= ",tb1.T282 as tb1_T282"
        sql &= ",tb1.T283 as tb1_T283"
        sql &= ",tb1.T284 as tb1_T284"
        sql &= ",tb1.T287 as tb1_T287"
        sql &= ",tb1.T285 as tb1_T285"
        sql &= ",tb1.T286 as tb1_T286"
        sql &= ",tb1.T288 as tb1_T288"
        ' NENDO, TCD, HCD and TUKI are the same keys the WHERE clause filters on, so each returned
        ' row carries them back for the report.
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI as tb1_TUKI"

        ' Each Wareki column is a quoted literal, not a table column, so it holds the same value
        ' on every row. The label comes from GetWarekiR on FiscalYear as a string, with all spaces
        ' removed before embedding.
        sql &= ",'" & _common.GetWarekiR(CStr(FiscalYear), False).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 apply DateAdd "yyyy" with +1 to +5 to FiscalYear, so Wareki3 labels
        ' the year three years after FiscalYear.
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", 1, FiscalYear)), False).Replace(" ", "") & "' as Wareki1"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", 2, FiscalYear)), False).Replace(" ", "") & "' as Wareki2"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", 3, FiscalYear)), False).Replace(" ", "") & "' as Wareki3"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", 4, FiscalYear)), False).Replace(" ", "") & "' as Wareki4"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", 5, FiscalYear)), False).Replace(" ", "") & "' as Wareki5"

        ' Wareki01 to Wareki05 mirror the block above with -1 to -5 years, giving labels for the
        ' five years before FiscalYear.
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", -1, FiscalYear)), False).Replace(" ", "") & "' as Wareki01"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", -2, FiscalYear)), False).Replace(" ", "") & "' as Wareki02"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", -3, FiscalYear)), False).Replace(" ", "") & "' as Wareki03"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", -4, FiscalYear)), False).Replace(" ", "") & "' as Wareki04"
        sql &= ",'" & _common.GetWarekiR(CStr(DateAdd("yyyy", -5, FiscalYear)), False).Replace(" ", "") & "' as Wareki05"
        ' The hm1 and tm1 name columns come from left joins, so they are null for rows that have
        ' no matching master record.
        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes precedence over hcd. to_char with 'FM000' zero-pads to three
        ' digits without a leading space, so an hcd of 7 becomes '007'. A null or zero oldhcd
        ' fails the > 0 test and falls through to hcd.
        sql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 give the era row whose SDATE..EDATE range contains FiscalYear,
        ' YearMonth and stuki respectively.
        sql &= ", gm1.GENGO as gm1_GENGO"
        sql &= ", gm1.SDATE as gm1_SDATE"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"
        sql &= ", gm3.GENGO as gm3_GENGO"
        sql &= ", gm3.SDATE as gm3_SDATE"
        ' stuki is YearMonth moved back three months. A YearMonth in month 4 gives month 1 of the
        ' same year, and month 2 gives month 11 of the previous year.
        Dim stuki As Date = DateAdd("m", -3, YearMonth)
        ' stuki is embedded through VB's default Date-to-String conversion, so its text follows
        ' the current culture's date format, unlike the yyyyMMdd form used in the GENGO joins.
        sql &= ",'" & stuki & "' as stuki"
        sql &= ", tb1.DIV as tb1_DIV"

        ' Refer2's return value is spliced in unquoted and aliased, so it must already be a valid
        ' SQL expression. The nine calls differ only in NO, from 1 to 9, all filtered by the same
        ' TCD, HCD and NENDO.
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_高齢身障"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_重度身障"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_乳幼児"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_母子家庭"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_父子家庭"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_単独"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_その他"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_その他１"
        sql &= "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'")
        sql &= " as tb1_その他２"

        ' Refer's return value is placed inside single quotes after every embedded quote is
        ' doubled, so a name such as O'X becomes 'O''X' and stays a single literal.
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        sql &= ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"

        ' TFPDDATA is the only driving table; every other source is a left join or a constant, so
        ' the row count is set by the WHERE filter plus any duplicate join matches.
        sql &= " from TFPDDATA as tb1"

        ' The insurer master is matched on both TCD and HCD, while the prefecture master below
        ' needs only TCD.
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The GENGO joins do not reference tb1. They compare SDATE and EDATE against yyyyMMdd
        ' strings, so each tb1 row gains one copy per GENGO row whose range covers the date. No
        ' covering row leaves the gm columns null, and overlapping ranges multiply the rows.
        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' TUKI is compared with YearMonth's default string form inside quotes, while TCD, HCD and
        ' DIV are compared as unquoted numbers.
        sql &= "  where tb1.TUKI =  '" & YearMonth & "'" & _
               "   and   tb1.TCD =  " & PrefectureNumber.ToString() & _
               "   and   tb1.HCD =  " & InsurerNumber.ToString() & _
               "   and   tb1.DIV =  " & Division

        sql &= " ORDER BY tb1.hcd "
        sql &= ";"

        ' PrintExec receives the report key "TGFD印" together with the finished SQL. Only a True
        ' result changes the return value.
        Try
            If PrintExec("TGFD印", sql) = True Then
                TGFD印_Print = True
            End If

        Catch ex As Exception
            ' The rethrown exception adds the report name to the message and keeps the original
            ' exception as InnerException, so the original stack trace stays available to callers.
            Throw New Exception("TGFD印 " & ex.Message, ex)
        End Try

    End Function

End Class
