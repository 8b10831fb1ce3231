' Builds one SQL query that reads a row set from the 徴収金 table for a single month, prefecture,
' insurer and division, then hands that SQL to PrintExec under the report name 徴収金印. Besides the
' raw T columns, the query carries values worked out in VB before it runs: Japanese era labels,
' the previous month, and nine business codes and names from 地単事業設定. These are embedded as
' literals, so they are the same on every row. The method reads the class-level values FiscalYear,
' YearMonth, PrefectureNumber, InsurerNumber and Division, so these must be set before the call.
Option Explicit On

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the whole statement as one string, then prints it with PrintExec. It returns True
    ''' only when PrintExec reports success. The rows are limited to tb1.TUKI = YearMonth, tb1.TCD =
    ''' PrefectureNumber, tb1.HCD = InsurerNumber and tb1.DIV = Division. The values are
    ''' concatenated into the text, not passed as parameters.
    ''' </summary>
    Public Function 徴収金印_Print() As Boolean
        徴収金印_Print = False

        ' Every column is aliased as table prefix, underscore, column name (for example tb1_T11),
        ' so the printed report can refer to the same field name in tb1, hm1 and tm1 without a
        ' clash.
        Dim sqlSTxt As String = ""
        'select
        sqlSTxt = "select "

        ' The first four groups take only their first three columns here. Their fourth to sixth
        ' columns (T14 to T46) are added further down, so the order in the select list does not
        ' follow the column numbers.
        sqlSTxt += " tb1.T11 as tb1_T11"
        sqlSTxt += ",tb1.T12 as tb1_T12"
        sqlSTxt += ",tb1.T13 as tb1_T13"
        sqlSTxt += ",tb1.T21 as tb1_T21"
        sqlSTxt += ",tb1.T22 as tb1_T22"
        sqlSTxt += ",tb1.T23 as tb1_T23"
        sqlSTxt += ",tb1.T31 as tb1_T31"
        sqlSTxt += ",tb1.T32 as tb1_T32"
        sqlSTxt += ",tb1.T33 as tb1_T33"
        sqlSTxt += ",tb1.T41 as tb1_T41"
        sqlSTxt += ",tb1.T42 as tb1_T42"
        sqlSTxt += ",tb1.T43 as tb1_T43"
        sqlSTxt += ",tb1.T51 as tb1_T51"
        sqlSTxt += ",tb1.T52 as tb1_T52"
        sqlSTxt += ",tb1.T53 as tb1_T53"
        sqlSTxt += ",tb1.T54 as tb1_T54"
        sqlSTxt += ",tb1.T55 as tb1_T55"
        sqlSTxt += ",tb1.T56 as tb1_T56"
        sqlSTxt += ",tb1.T61 as tb1_T61"
        sqlSTxt += ",tb1.T62 as tb1_T62"
        sqlSTxt += ",tb1.T63 as tb1_T63"
        sqlSTxt += ",tb1.T64 as tb1_T64"
        sqlSTxt += ",tb1.T65 as tb1_T65"
        sqlSTxt += ",tb1.T66 as tb1_T66"
        sqlSTxt += ",tb1.T71 as tb1_T71"
        sqlSTxt += ",tb1.T72 as tb1_T72"
        sqlSTxt += ",tb1.T73 as tb1_T73"
        sqlSTxt += ",tb1.T74 as tb1_T74"
        sqlSTxt += ",tb1.T75 as tb1_T75"
        sqlSTxt += ",tb1.T76 as tb1_T76"
        sqlSTxt += ",tb1.T81 as tb1_T81"
        sqlSTxt += ",tb1.T82 as tb1_T82"
        sqlSTxt += ",tb1.T83 as tb1_T83"
        sqlSTxt += ",tb1.T84 as tb1_T84"
        sqlSTxt += ",tb1.T85 as tb1_T85"
        sqlSTxt += ",tb1.T86 as tb1_T86"
        sqlSTxt += ",tb1.T91 as tb1_T91"
        sqlSTxt += ",tb1.T92 as tb1_T92"
        sqlSTxt += ",tb1.T93 as tb1_T93"
        sqlSTxt += ",tb1.T94 as tb1_T94"
        sqlSTxt += ",tb1.T95 as tb1_T95"
        sqlSTxt += ",tb1.T96 as tb1_T96"
        sqlSTxt += ",tb1.T101 as tb1_T101"
        sqlSTxt += ",tb1.T102 as tb1_T102"
        sqlSTxt += ",tb1.T103 as tb1_T103"
        sqlSTxt += ",tb1.T104 as tb1_T104"
        sqlSTxt += ",tb1.T105 as tb1_T105"
        sqlSTxt += ",tb1.T106 as tb1_T106"
        sqlSTxt += ",tb1.T111 as tb1_T111"
        sqlSTxt += ",tb1.T112 as tb1_T112"
        sqlSTxt += ",tb1.T113 as tb1_T113"
        sqlSTxt += ",tb1.T114 as tb1_T114"
        sqlSTxt += ",tb1.T115 as tb1_T115"
        sqlSTxt += ",tb1.T116 as tb1_T116"
        sqlSTxt += ",tb1.T121 as tb1_T121"
        sqlSTxt += ",tb1.T122 as tb1_T122"
        sqlSTxt += ",tb1.T123 as tb1_T123"
        sqlSTxt += ",tb1.T124 as tb1_T124"
        sqlSTxt += ",tb1.T125 as tb1_T125"
        sqlSTxt += ",tb1.T126 as tb1_T126"
        sqlSTxt += ",tb1.T131 as tb1_T131"
        sqlSTxt += ",tb1.T132 as tb1_T132"
        sqlSTxt += ",tb1.T133 as tb1_T133"
        sqlSTxt += ",tb1.T134 as tb1_T134"
        sqlSTxt += ",tb1.T135 as tb1_T135"
        sqlSTxt += ",tb1.T136 as tb1_T136"
        sqlSTxt += ",tb1.T141 as tb1_T141"
        sqlSTxt += ",tb1.T142 as tb1_T142"
        sqlSTxt += ",tb1.T143 as tb1_T143"
        sqlSTxt += ",tb1.T144 as tb1_T144"
        sqlSTxt += ",tb1.T145 as tb1_T145"
        sqlSTxt += ",tb1.T146 as tb1_T146"
        sqlSTxt += ",tb1.T151 as tb1_T151"
        sqlSTxt += ",tb1.T152 as tb1_T152"
        sqlSTxt += ",tb1.T153 as tb1_T153"
        sqlSTxt += ",tb1.T154 as tb1_T154"
        sqlSTxt += ",tb1.T155 as tb1_T155"
        sqlSTxt += ",tb1.T156 as tb1_T156"
        sqlSTxt += ",tb1.T161 as tb1_T161"
        sqlSTxt += ",tb1.T162 as tb1_T162"
        sqlSTxt += ",tb1.T163 as tb1_T163"
        sqlSTxt += ",tb1.T164 as tb1_T164"
        sqlSTxt += ",tb1.T165 as tb1_T165"
        sqlSTxt += ",tb1.T166 as tb1_T166"
        sqlSTxt += ",tb1.T171 as tb1_T171"
        sqlSTxt += ",tb1.T172 as tb1_T172"
        sqlSTxt += ",tb1.T173 as tb1_T173"
        sqlSTxt += ",tb1.T174 as tb1_T174"
        sqlSTxt += ",tb1.T175 as tb1_T175"
        sqlSTxt += ",tb1.T176 as tb1_T176"
        sqlSTxt += ",tb1.T181 as tb1_T181"
        sqlSTxt += ",tb1.T182 as tb1_T182"
        sqlSTxt += ",tb1.T183 as tb1_T183"
        sqlSTxt += ",tb1.T184 as tb1_T184"
        sqlSTxt += ",tb1.T185 as tb1_T185"
        sqlSTxt += ",tb1.T186 as tb1_T186"
        sqlSTxt += ",tb1.T191 as tb1_T191"
        sqlSTxt += ",tb1.T192 as tb1_T192"
        sqlSTxt += ",tb1.T193 as tb1_T193"
        sqlSTxt += ",tb1.T194 as tb1_T194"
        sqlSTxt += ",tb1.T195 as tb1_T195"
        sqlSTxt += ",tb1.T196 as tb1_T196"
        sqlSTxt += ",tb1.T201 as tb1_T201"
        sqlSTxt += ",tb1.T202 as tb1_T202"
        sqlSTxt += ",tb1.T203 as tb1_T203"
        sqlSTxt += ",tb1.T204 as tb1_T204"
        sqlSTxt += ",tb1.T205 as tb1_T205"
        sqlSTxt += ",tb1.T206 as tb1_T206"
        sqlSTxt += ",tb1.T211 as tb1_T211"
        sqlSTxt += ",tb1.T212 as tb1_T212"
        sqlSTxt += ",tb1.T213 as tb1_T213"
        sqlSTxt += ",tb1.T214 as tb1_T214"
        sqlSTxt += ",tb1.T215 as tb1_T215"
        sqlSTxt += ",tb1.T216 as tb1_T216"
        sqlSTxt += ",tb1.T221 as tb1_T221"
        sqlSTxt += ",tb1.T222 as tb1_T222"
        sqlSTxt += ",tb1.T223 as tb1_T223"
        sqlSTxt += ",tb1.T224 as tb1_T224"
        sqlSTxt += ",tb1.T225 as tb1_T225"
        sqlSTxt += ",tb1.T226 as tb1_T226"
        sqlSTxt += ",tb1.T231 as tb1_T231"
        sqlSTxt += ",tb1.T232 as tb1_T232"
        sqlSTxt += ",tb1.T233 as tb1_T233"
        sqlSTxt += ",tb1.T234 as tb1_T234"
        sqlSTxt += ",tb1.T235 as tb1_T235"
        sqlSTxt += ",tb1.T236 as tb1_T236"
        sqlSTxt += ",tb1.T241 as tb1_T241"
        sqlSTxt += ",tb1.T242 as tb1_T242"
        sqlSTxt += ",tb1.T243 as tb1_T243"
        sqlSTxt += ",tb1.T244 as tb1_T244"
        sqlSTxt += ",tb1.T245 as tb1_T245"
        sqlSTxt += ",tb1.T246 as tb1_T246"
        sqlSTxt += ",tb1.T251 as tb1_T251"
        sqlSTxt += ",tb1.T252 as tb1_T252"
        sqlSTxt += ",tb1.T253 as tb1_T253"
        sqlSTxt += ",tb1.T254 as tb1_T254"
        sqlSTxt += ",tb1.T255 as tb1_T255"
        sqlSTxt += ",tb1.T256 as tb1_T256"
        sqlSTxt += ",tb1.T261 as tb1_T261"
        sqlSTxt += ",tb1.T262 as tb1_T262"
        sqlSTxt += ",tb1.T263 as tb1_T263"
        sqlSTxt += ",tb1.T264 as tb1_T264"
        sqlSTxt += ",tb1.T265 as tb1_T265"
        sqlSTxt += ",tb1.T266 as tb1_T266"
        sqlSTxt += ",tb1.T271 as tb1_T271"
        sqlSTxt += ",tb1.T272 as tb1_T272"
        sqlSTxt += ",tb1.T273 as tb1_T273"
        sqlSTxt += ",tb1.T274 as tb1_T274"
        sqlSTxt += ",tb1.T275 as tb1_T275"
        sqlSTxt += ",tb1.T276 as tb1_T276"
        sqlSTxt += ",tb1.T281 as tb1_T281"
        sqlSTxt += ",tb1.T282 as tb1_T282"
        sqlSTxt += ",tb1.T283 as tb1_T283"
        sqlSTxt += ",tb1.T284 as tb1_T284"
        sqlSTxt += ",tb1.T285 as tb1_T285"
        sqlSTxt += ",tb1.T286 as tb1_T286"

        ' Key and period columns of the 徴収金 row. They repeat the filter values, so the report can
        ' print them straight from the row.
        sqlSTxt += ",tb1.TCD as tb1_TCD"
        sqlSTxt += ",tb1.HCD as tb1_HCD"
        sqlSTxt += ",tb1.NENDO as tb1_NENDO"
        sqlSTxt += ",tb1.TUKI as tb1_TUKI"

        ' Remaining three columns of each of the first four groups. Only the alias names matter to
        ' the report, so their place in the select list has no effect on the output.
        sqlSTxt += ",tb1.T14 as tb1_T14"
        sqlSTxt += ",tb1.T15 as tb1_T15"
        sqlSTxt += ",tb1.T16 as tb1_T16"

        sqlSTxt += ",tb1.T24 as tb1_T24"
        sqlSTxt += ",tb1.T25 as tb1_T25"
        sqlSTxt += ",tb1.T26 as tb1_T26"

        sqlSTxt += ",tb1.T34 as tb1_T34"
        sqlSTxt += ",tb1.T35 as tb1_T35"
        sqlSTxt += ",tb1.T36 as tb1_T36"

        sqlSTxt += ",tb1.T44 as tb1_T44"
        sqlSTxt += ",tb1.T45 as tb1_T45"
        sqlSTxt += ",tb1.T46 as tb1_T46"

        ' Later six-column groups, each read column by column in the same tbN_Txxx alias style.
        sqlSTxt += ",tb1.T291 as tb1_T291"
        sqlSTxt += ",tb1.T292 as tb1_T292"
        sqlSTxt += ",tb1.T293 as tb1_T293"
        sqlSTxt += ",tb1.T294 as tb1_T294"
        sqlSTxt += ",tb1.T295 as tb1_T295"
        sqlSTxt += ",tb1.T296 as tb1_T296"

        sqlSTxt += ",tb1.T301 as tb1_T301"
        sqlSTxt += ",tb1.T302 as tb1_T302"
        sqlSTxt += ",tb1.T303 as tb1_T303"
        sqlSTxt += ",tb1.T304 as tb1_T304"
        sqlSTxt += ",tb1.T305 as tb1_T305"
        sqlSTxt += ",tb1.T306 as tb1_T306"

        sqlSTxt += ",tb1.T311 as tb1_T311"
        sqlSTxt += ",tb1.T312 as tb1_T312"
        sqlSTxt += ",tb1.T313 as tb1_T313"
        sqlSTxt += ",tb1.T314 as tb1_T314"
        sqlSTxt += ",tb1.T315 as tb1_T315"
        sqlSTxt += ",tb1.T316 as tb1_T316"

        sqlSTxt += ",tb1.T331 as tb1_T331"
        sqlSTxt += ",tb1.T332 as tb1_T332"
        sqlSTxt += ",tb1.T333 as tb1_T333"
        sqlSTxt += ",tb1.T334 as tb1_T334"
        sqlSTxt += ",tb1.T335 as tb1_T335"
        sqlSTxt += ",tb1.T336 as tb1_T336"

        sqlSTxt += ",tb1.T341 as tb1_T341"
        sqlSTxt += ",tb1.T342 as tb1_T342"
        sqlSTxt += ",tb1.T343 as tb1_T343"
        sqlSTxt += ",tb1.T344 as tb1_T344"
        sqlSTxt += ",tb1.T345 as tb1_T345"
        sqlSTxt += ",tb1.T346 as tb1_T346"

        '年度を和暦変換
        '和暦取得
        sqlSTxt += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"

        ' Era labels for FiscalYear plus one to five years. DateAdd with "yyyy" shifts the year
        ' only. A fiscal year in year N gives Wareki3 for year N+3. Spaces are removed from each
        ' label before it is quoted into the SQL.
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"

        ' The same labels for one to five years before FiscalYear. The suffix 0n means n years
        ' back, so Wareki02 is for year N-2. All eleven labels are worked out once in VB, not per
        ' row.
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        sqlSTxt += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"

        ' Names from the insurer and prefecture masters. Both are left joins, so a 徴収金 row with no
        ' matching master row is still printed, with these fields null.
        sqlSTxt += ", hm1.TNM as hm1_TNM"
        sqlSTxt += ", hm1.HNM as hm1_HNM"
        sqlSTxt += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when one is set (greater than zero), otherwise the current
        ' code. to_char with 'FM000' pads the number to three digits with no leading blank, so 7
        ' prints as 007 and 123 stays 123.
        sqlSTxt += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' Era name and start date for three points in time: FiscalYear (gm1), YearMonth (gm2) and
        ' the month before YearMonth (gm3). The join conditions are described at the joins below.
        sqlSTxt += ", gm1.GENGO as gm1_GENGO"
        sqlSTxt += ", gm1.SDATE as gm1_SDATE"

        sqlSTxt += ", gm2.GENGO as gm2_GENGO"
        sqlSTxt += ", gm2.SDATE as gm2_SDATE"

        sqlSTxt += ", gm3.GENGO as gm3_GENGO"
        sqlSTxt += ", gm3.SDATE as gm3_SDATE"

        '先月の日付を求める
        Dim sdate As Date
        ' DateAdd with "m" steps back one calendar month and wraps the year. January gives
        ' December of the year before. If the day does not exist in the earlier month, it is set
        ' to that month's last day.
        sdate = DateAdd("m", -1, YearMonth)

        ' The previous month is quoted into the select list using VB's default Date-to-string
        ' conversion. Its text form therefore follows the running culture, not the yyyyMMdd format
        ' used in the joins.
        sqlSTxt += ",'" & sdate & "' as stuki"

        ' DIV is selected as well as filtered on, so the report can show which division it
        ' printed.
        sqlSTxt += ", tb1.DIV as tb1_DIV"

        ' Nine lookups into 地単事業設定 for the same prefecture, insurer and fiscal year, one for each
        ' NO from 1 to 9. Each fetches the CD column. Refer2's result is concatenated without
        ' quotes, so whatever text it returns becomes part of the select list.
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_高齢身障"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_重度身障"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_乳幼児"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_母子家庭"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_父子家庭"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_単独"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他１"
        sqlSTxt += "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他２"


        ' Names for the same nine NO values. The Refer result has each single quote doubled and is
        ' then wrapped in quotes, so a name like O'Brien becomes the literal 'O''Brien' and cannot
        ' end the string early. These eighteen lookups all run before the main query is sent.
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        sqlSTxt += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"


        'from
        sqlSTxt += " from 徴収金 as tb1"
        ' The insurer master is matched on both prefecture and insurer code, because an insurer
        ' code alone is only read together with TCD here.
        sqlSTxt += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlSTxt += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era whose SDATE to EDATE range holds the given date. Dates are
        ' compared as yyyyMMdd text, and fixed-width year-month-day strings sort in the same order
        ' as the dates. None of these joins refers to tb1, so every result row carries the same
        ' era columns.
        sqlSTxt += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        sqlSTxt += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        ' gm3 uses sdate, the month before YearMonth, so an era change between the two months
        ' gives gm2 and gm3 different era names.
        sqlSTxt += " left join GENGO as gm3 on gm3.SDATE <= '" & sdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sdate.ToString("yyyyMMdd") & "'"  '先月分を取ることになる

        'where
        sqlSTxt += "  where " &
            "tb1.TUKI =  '" & YearMonth & "'  " &
            " and  " &
            " tb1.TCD =  " & PrefectureNumber.ToString & "  " &
            " and  " &
            " tb1.HCD =  " & InsurerNumber.ToString & "  " &
            " and  " &
            " tb1.DIV =  " & Division

        'Order by
        sqlSTxt += " ORDER BY tb1.hcd "

        'End
        sqlSTxt += ";"

        ' PrintExec receives the report name and the finished SQL. If it returns False, the
        ' function keeps its initial False. If it throws, the exception is caught below.
        Try
            If PrintExec("徴収金印", sqlSTxt) Then
                徴収金印_Print = True

            End If
        Catch ex As Exception
            ' The error is rethrown with the report name in front of the message and the original
            ' exception kept as InnerException. A caller running several reports can then tell
            ' which one failed without losing the stack trace.
            Throw New Exception("徴収金印 " & ex.Message, ex)
        End Try

        ' Returns the value held in the function-name variable: True only after a successful
        ' PrintExec, otherwise the False set at the start.
        Return 徴収金印_Print

    End Function

End Class
