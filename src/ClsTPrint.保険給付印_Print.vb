' Builds one SQL SELECT for the insurance benefit (保険給付) print and passes it to PrintExec under
' the report key "保険給付印", returning whether that call reported success. The query reads the 保険給付
' rows that match the page's YearMonth, PrefectureNumber, InsurerNumber and Division. It joins the
' insurer and prefecture masters and three GENGO era lookups. It also adds literal columns
' computed before the query runs: era-year labels for FiscalYear and for the five years on each
' side, a start month three months before YearMonth, and nine local-program code and name pairs
' fetched through _common.Refer2 and _common.Refer. Any exception from printing is rethrown with
' the report name prefixed.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports System.Data.SqlClient
Imports System.Drawing.Printing

Partial Public Class ClsTPrint

    Inherits System.Web.UI.Page


    '保険給付
    Public Function 保険給付印_Print() As Boolean

        ' Result flag; it becomes True only when PrintExec returns True, so any other outcome
        ' without an exception yields False.
        Dim PrintFlag = False
        Dim strsql As String = ""
        strsql = "select "

        ' This must stay the first select item because it is the only one without a leading comma.
        ' Every later item starts with a comma. The T columns come in groups: T11–T13 through
        ' T41–T43 hold three each, and T51–T56 through T281–T286 hold six each. Each is aliased
        ' with a tb1_ prefix, so renaming an alias changes the column name in the result that
        ' PrintExec receives.
        strsql += " tb1.T11 as tb1_T11"
        strsql += ",tb1.T12 as tb1_T12"
        strsql += ",tb1.T13 as tb1_T13"
        strsql += ",tb1.T21 as tb1_T21"
        strsql += ",tb1.T22 as tb1_T22"
        strsql += ",tb1.T23 as tb1_T23"
        strsql += ",tb1.T31 as tb1_T31"
        strsql += ",tb1.T32 as tb1_T32"
        strsql += ",tb1.T33 as tb1_T33"
        strsql += ",tb1.T41 as tb1_T41"
        strsql += ",tb1.T42 as tb1_T42"
        strsql += ",tb1.T43 as tb1_T43"
        strsql += ",tb1.T51 as tb1_T51"
        strsql += ",tb1.T52 as tb1_T52"
        strsql += ",tb1.T53 as tb1_T53"
        strsql += ",tb1.T54 as tb1_T54"
        strsql += ",tb1.T55 as tb1_T55"
        strsql += ",tb1.T56 as tb1_T56"
        strsql += ",tb1.T61 as tb1_T61"
        strsql += ",tb1.T62 as tb1_T62"
        strsql += ",tb1.T63 as tb1_T63"
        strsql += ",tb1.T64 as tb1_T64"
        strsql += ",tb1.T65 as tb1_T65"
        strsql += ",tb1.T66 as tb1_T66"
        strsql += ",tb1.T71 as tb1_T71"
        strsql += ",tb1.T72 as tb1_T72"
        strsql += ",tb1.T73 as tb1_T73"
        strsql += ",tb1.T74 as tb1_T74"
        strsql += ",tb1.T75 as tb1_T75"
        strsql += ",tb1.T76 as tb1_T76"
        strsql += ",tb1.T81 as tb1_T81"
        strsql += ",tb1.T82 as tb1_T82"
        strsql += ",tb1.T83 as tb1_T83"
        strsql += ",tb1.T84 as tb1_T84"
        strsql += ",tb1.T85 as tb1_T85"
        strsql += ",tb1.T86 as tb1_T86"
        strsql += ",tb1.T91 as tb1_T91"
        strsql += ",tb1.T92 as tb1_T92"
        strsql += ",tb1.T93 as tb1_T93"
        strsql += ",tb1.T94 as tb1_T94"
        strsql += ",tb1.T95 as tb1_T95"
        strsql += ",tb1.T96 as tb1_T96"
        strsql += ",tb1.T101 as tb1_T101"
        strsql += ",tb1.T102 as tb1_T102"
        strsql += ",tb1.T103 as tb1_T103"
        strsql += ",tb1.T104 as tb1_T104"
        strsql += ",tb1.T105 as tb1_T105"
        strsql += ",tb1.T106 as tb1_T106"
        strsql += ",tb1.T111 as tb1_T111"
        strsql += ",tb1.T112 as tb1_T112"
        strsql += ",tb1.T113 as tb1_T113"
        strsql += ",tb1.T114 as tb1_T114"
        strsql += ",tb1.T115 as tb1_T115"
        strsql += ",tb1.T116 as tb1_T116"
        strsql += ",tb1.T121 as tb1_T121"
        strsql += ",tb1.T122 as tb1_T122"
        strsql += ",tb1.T123 as tb1_T123"
        strsql += ",tb1.T124 as tb1_T124"
        strsql += ",tb1.T125 as tb1_T125"
        strsql += ",tb1.T126 as tb1_T126"
        strsql += ",tb1.T131 as tb1_T131"
        strsql += ",tb1.T132 as tb1_T132"
        strsql += ",tb1.T133 as tb1_T133"
        strsql += ",tb1.T134 as tb1_T134"
        strsql += ",tb1.T135 as tb1_T135"
        strsql += ",tb1.T136 as tb1_T136"
        strsql += ",tb1.T141 as tb1_T141"
        strsql += ",tb1.T142 as tb1_T142"
        strsql += ",tb1.T143 as tb1_T143"
        strsql += ",tb1.T144 as tb1_T144"
        strsql += ",tb1.T145 as tb1_T145"
        strsql += ",tb1.T146 as tb1_T146"
        strsql += ",tb1.T151 as tb1_T151"
        strsql += ",tb1.T152 as tb1_T152"
        strsql += ",tb1.T153 as tb1_T153"
        strsql += ",tb1.T154 as tb1_T154"
        strsql += ",tb1.T155 as tb1_T155"
        strsql += ",tb1.T156 as tb1_T156"
        strsql += ",tb1.T161 as tb1_T161"
        strsql += ",tb1.T162 as tb1_T162"
        strsql += ",tb1.T163 as tb1_T163"
        strsql += ",tb1.T164 as tb1_T164"
        strsql += ",tb1.T165 as tb1_T165"
        strsql += ",tb1.T166 as tb1_T166"
        strsql += ",tb1.T171 as tb1_T171"
        strsql += ",tb1.T172 as tb1_T172"
        strsql += ",tb1.T173 as tb1_T173"
        strsql += ",tb1.T174 as tb1_T174"
        strsql += ",tb1.T175 as tb1_T175"
        strsql += ",tb1.T176 as tb1_T176"
        strsql += ",tb1.T181 as tb1_T181"
        strsql += ",tb1.T182 as tb1_T182"
        strsql += ",tb1.T183 as tb1_T183"
        strsql += ",tb1.T184 as tb1_T184"
        strsql += ",tb1.T185 as tb1_T185"
        strsql += ",tb1.T186 as tb1_T186"
        strsql += ",tb1.T191 as tb1_T191"
        strsql += ",tb1.T192 as tb1_T192"
        strsql += ",tb1.T193 as tb1_T193"
        strsql += ",tb1.T194 as tb1_T194"
        strsql += ",tb1.T195 as tb1_T195"
        strsql += ",tb1.T196 as tb1_T196"
        strsql += ",tb1.T201 as tb1_T201"
        strsql += ",tb1.T202 as tb1_T202"
        strsql += ",tb1.T203 as tb1_T203"
        strsql += ",tb1.T204 as tb1_T204"
        strsql += ",tb1.T205 as tb1_T205"
        strsql += ",tb1.T206 as tb1_T206"
        strsql += ",tb1.T211 as tb1_T211"
        strsql += ",tb1.T212 as tb1_T212"
        strsql += ",tb1.T213 as tb1_T213"
        strsql += ",tb1.T214 as tb1_T214"
        strsql += ",tb1.T215 as tb1_T215"
        strsql += ",tb1.T216 as tb1_T216"
        strsql += ",tb1.T221 as tb1_T221"
        strsql += ",tb1.T222 as tb1_T222"
        strsql += ",tb1.T223 as tb1_T223"
        strsql += ",tb1.T224 as tb1_T224"
        strsql += ",tb1.T225 as tb1_T225"
        strsql += ",tb1.T226 as tb1_T226"
        strsql += ",tb1.T231 as tb1_T231"
        strsql += ",tb1.T232 as tb1_T232"
        strsql += ",tb1.T233 as tb1_T233"
        strsql += ",tb1.T234 as tb1_T234"
        strsql += ",tb1.T235 as tb1_T235"
        strsql += ",tb1.T236 as tb1_T236"
        strsql += ",tb1.T241 as tb1_T241"
        strsql += ",tb1.T242 as tb1_T242"
        strsql += ",tb1.T243 as tb1_T243"
        strsql += ",tb1.T244 as tb1_T244"
        strsql += ",tb1.T245 as tb1_T245"
        strsql += ",tb1.T246 as tb1_T246"
        strsql += ",tb1.T251 as tb1_T251"
        strsql += ",tb1.T252 as tb1_T252"
        strsql += ",tb1.T253 as tb1_T253"
        strsql += ",tb1.T254 as tb1_T254"
        strsql += ",tb1.T255 as tb1_T255"
        strsql += ",tb1.T256 as tb1_T256"
        strsql += ",tb1.T261 as tb1_T261"
        strsql += ",tb1.T262 as tb1_T262"
        strsql += ",tb1.T263 as tb1_T263"
        strsql += ",tb1.T264 as tb1_T264"
        strsql += ",tb1.T265 as tb1_T265"
        strsql += ",tb1.T266 as tb1_T266"
        strsql += ",tb1.T271 as tb1_T271"
        strsql += ",tb1.T272 as tb1_T272"
        strsql += ",tb1.T273 as tb1_T273"
        strsql += ",tb1.T274 as tb1_T274"
        strsql += ",tb1.T275 as tb1_T275"
        strsql += ",tb1.T276 as tb1_T276"
        strsql += ",tb1.T281 as tb1_T281"
        strsql += ",tb1.T282 as tb1_T282"
        strsql += ",tb1.T283 as tb1_T283"
        strsql += ",tb1.T284 as tb1_T284"
        strsql += ",tb1.T285 as tb1_T285"
        strsql += ",tb1.T286 as tb1_T286"


        ' Echoes the row's key columns (prefecture, insurer, year, month) alongside the values.
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"

        ' Each era label is computed in code and embedded as a quoted string literal with its
        ' spaces removed, so every row carries the same value. Wareki is FiscalYear itself, and
        ' Wareki1 to Wareki5 add 1 to 5 calendar years to the same month and day via
        ' DateAdd("yyyy", n, ...).
        strsql += ",'" + _common.GetWarekiR(Me.FiscalYear, False).Replace(" ", "") + "' as Wareki"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", 1, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki1"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", 2, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki2"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", 3, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki3"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", 4, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki4"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", 5, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki5"


        '【追加】過年度和暦対応（2016/04/04）
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", -1, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki01"
        ' The backward labels use a leading zero (Wareki01 to Wareki05) so they do not clash with
        ' the forward ones. Wareki01 is FiscalYear minus one year, Wareki02 minus two, and so on.
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", -2, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki02"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", -3, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki03"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", -4, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki04"
        strsql += ",'" + _common.GetWarekiR(DateAdd("yyyy", -5, Me.FiscalYear), False).Replace(" ", "") + "' as Wareki05"


        strsql += ", hm1.TNM as hm1_TNM"
        strsql += ", hm1.HNM as hm1_HNM"
        strsql += ", tm1.TNM as tm1_TNM"
        ' Shows the older insurer code when oldhcd is positive, and otherwise the current hcd,
        ' zero-padded to three digits by 'FM000'. For example, hcd 7 with oldhcd 0 gives "007". A
        ' NULL oldhcd fails the > 0 test, so hcd is used. If no insurer master row matches, both
        ' codes are NULL and so is the result.
        strsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1 is the era in force on FiscalYear, gm2 the era on YearMonth, and gm3 the era on
        ' stuki; their join conditions are built further below.
        strsql += ", gm1.GENGO as gm1_GENGO"
        strsql += ", gm1.SDATE as gm1_SDATE"
        strsql += ", gm2.GENGO as gm2_GENGO"
        strsql += ", gm2.SDATE as gm2_SDATE"
        strsql += ", gm3.GENGO as gm3_GENGO"
        strsql += ", gm3.SDATE as gm3_SDATE"

        ' The start month is three months before YearMonth, and it can cross a year boundary. If
        ' YearMonth is the first of February, stuki is the first of November of the previous year.
        Dim stuki As Date = DateAdd("m", -3, Me.YearMonth)

        ' stuki is concatenated through Date's default string conversion, so this literal follows
        ' the current culture's format, unlike the yyyyMMdd form used for the era joins.
        strsql += ",'" & stuki & "' as stuki"

        ' The division column is selected as well as filtered on below.
        strsql += ", tb1.DIV as tb1_DIV"

        'ADD 2013/01/01 ----------S
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_高齢身障"
        ' Each of slots NO=1 to NO=9 costs a separate lookup against 地単事業設定 before the main query
        ' runs, always for the same TCD, HCD and NENDO. The CD value from Refer2 is spliced in
        ' without quotes, unlike the names that follow, so whatever text it returns becomes part
        ' of the SQL expression.
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_重度身障"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_乳幼児"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_母子家庭"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_父子家庭"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_単独"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_その他"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_その他１"
        strsql += "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'") & " as tb1_その他２"

        ' The 事業名 text from Refer is wrapped in quotes, and every embedded single quote is
        ' doubled, so a name containing an apostrophe still forms one valid string literal. The
        ' nine aliases mirror the CD aliases above, with a 名 suffix.
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        strsql += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & Me.PrefectureNumber & " and HCD=" & Me.InsurerNumber & " and NENDO='" & Me.FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"
        'ADD 2013/01/01 ----------E

        strsql += " from 保険給付 as tb1"
        ' Left joins keep each benefit row even when the insurer or prefecture master row is
        ' missing; the master columns then come back NULL.
        strsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Eras are matched by an inclusive date range, comparing yyyyMMdd strings, which sort in
        ' the same order as the dates they encode. If no era covers the date, the gm columns are
        ' NULL. If two ranges both cover it, each benefit row appears once per match.
        strsql += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        ' TUKI is compared with YearMonth's default string form inside quotes. TCD, HCD and DIV
        ' are compared as unquoted numbers.
        strsql += "  where tb1.TUKI =  '" & Me.YearMonth & "' "
        strsql += "  and   tb1.TCD =  " & Me.PrefectureNumber.ToString() & " "
        strsql += "  and   tb1.HCD =  " & Me.InsurerNumber.ToString() & " "
        strsql += "  and   tb1.DIV =  " & Me.Division

        strsql += " ORDER BY tb1.hcd "

        ' The trailing semicolon closes the single statement passed to PrintExec.
        strsql += ";"

        Try

            '印刷処理実行
            If PrintExec("保険給付印", strsql) Then
                ' Only a True return from PrintExec sets the flag. A False return leaves the
                ' result False without raising anything.
                PrintFlag = True
            End If

        Catch ex As Exception
            ' Rewraps any failure from building or printing with the report name prefixed to the
            ' message. The original exception is kept as InnerException, so its stack trace
            ' survives. Callers therefore receive an exception rather than False.
            Throw New Exception("保険給付印 " & ex.Message, ex)
        End Try

        ' True means PrintExec reported success for this report; False means it ran but did not.
        Return PrintFlag
    End Function

End Class
