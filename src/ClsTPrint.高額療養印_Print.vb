' Builds one SQL SELECT over the 高額療養 table and passes it, with the report name "高額療養印", to
' PrintExec, returning True only when PrintExec reports success. The query reads its filters from
' class state (YearMonth, PrefectureNumber, InsurerNumber, Division) and its literal columns from
' FiscalYear and _common, so all of these must be set before the call. To the stored columns it
' adds labels from _common.GetWarekiR for FiscalYear and the five years on each side, eighteen
' lookups into 地単事業設定, and a note chosen by Division. Any exception is rethrown with the report
' name prepended.
Option Strict Off

Partial Public Class ClsTPrint
        Inherits System.Web.UI.Page

    Public Function 高額療養印_Print() As Boolean
        ' Stays False unless PrintExec returns True; a thrown exception leaves the method without
        ' returning it.
        Dim ret As Boolean = False
        Dim sqlstr As String = ""
        Dim 注意 As String = ""
        ' Cases 2 to 5 each name a different category and the 月報Ｃ表 column its total must match.
        ' Case 1 and any Division outside 0 to 5 leave 注意 empty, so tb1_注意 comes back as an empty
        ' string.
        Select Case Division
            Case 0
                注意 = "注意：【全　体　分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 1
                注意 = ""
            Case 2
                注意 = "注意：【７０歳以上一般分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上一般分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 3
                注意 = "注意：【７０歳以上現役並み所得者分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上現役並み所得者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 4
                注意 = "注意：【未就学児分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　未就学児分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
            Case 5
                注意 = "注意：【前期高齢者分】の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　前期高齢者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
        End Select
        ' Every column is aliased with its table prefix so that same-named columns from different
        ' tables stay apart in the result set; for example, hm1.TNM and tm1.TNM arrive as hm1_TNM
        ' and tm1_TNM.
        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        ' The T columns are listed in a fixed order: T11 to T153 in groups of three, then T14 to
        ' T154, then the 5, 6 and 7 series. The aliases repeat the source names, so adding a
        ' column means adding one line here.
        sqlstr += ",tb1.T11 as tb1_T11"
        sqlstr += ",tb1.T12 as tb1_T12"
        sqlstr += ",tb1.T13 as tb1_T13"
        sqlstr += ",tb1.T21 as tb1_T21"
        sqlstr += ",tb1.T22 as tb1_T22"
        sqlstr += ",tb1.T23 as tb1_T23"
        sqlstr += ",tb1.T31 as tb1_T31"
        sqlstr += ",tb1.T32 as tb1_T32"
        sqlstr += ",tb1.T33 as tb1_T33"
        sqlstr += ",tb1.T41 as tb1_T41"
        sqlstr += ",tb1.T42 as tb1_T42"
        sqlstr += ",tb1.T43 as tb1_T43"
        sqlstr += ",tb1.T51 as tb1_T51"
        sqlstr += ",tb1.T52 as tb1_T52"
        sqlstr += ",tb1.T53 as tb1_T53"
        sqlstr += ",tb1.T61 as tb1_T61"
        sqlstr += ",tb1.T62 as tb1_T62"
        sqlstr += ",tb1.T63 as tb1_T63"
        sqlstr += ",tb1.T71 as tb1_T71"
        sqlstr += ",tb1.T72 as tb1_T72"
        sqlstr += ",tb1.T73 as tb1_T73"
        sqlstr += ",tb1.T81 as tb1_T81"
        sqlstr += ",tb1.T82 as tb1_T82"
        sqlstr += ",tb1.T83 as tb1_T83"
        sqlstr += ",tb1.T91 as tb1_T91"
        sqlstr += ",tb1.T92 as tb1_T92"
        sqlstr += ",tb1.T93 as tb1_T93"
        sqlstr += ",tb1.T101 as tb1_T101"
        sqlstr += ",tb1.T102 as tb1_T102"
        sqlstr += ",tb1.T103 as tb1_T103"
        sqlstr += ",tb1.T111 as tb1_T111"
        sqlstr += ",tb1.T112 as tb1_T112"
        sqlstr += ",tb1.T113 as tb1_T113"
        sqlstr += ",tb1.T121 as tb1_T121"
        sqlstr += ",tb1.T122 as tb1_T122"
        sqlstr += ",tb1.T123 as tb1_T123"
        sqlstr += ",tb1.T131 as tb1_T131"
        sqlstr += ",tb1.T132 as tb1_T132"
        sqlstr += ",tb1.T133 as tb1_T133"
        sqlstr += ",tb1.T141 as tb1_T141"
        sqlstr += ",tb1.T142 as tb1_T142"
        sqlstr += ",tb1.T143 as tb1_T143"
        sqlstr += ",tb1.T151 as tb1_T151"
        sqlstr += ",tb1.T152 as tb1_T152"
        sqlstr += ",tb1.T153 as tb1_T153"
        sqlstr += ",tb1.T14 as tb1_T14"
        sqlstr += ",tb1.T15 as tb1_T15"
        sqlstr += ",tb1.T16 as tb1_T16"
        sqlstr += ",tb1.T17 as tb1_T17"
        sqlstr += ",tb1.T24 as tb1_T24"
        sqlstr += ",tb1.T34 as tb1_T34"
        sqlstr += ",tb1.T44 as tb1_T44"
        sqlstr += ",tb1.T54 as tb1_T54"
        sqlstr += ",tb1.T64 as tb1_T64"
        sqlstr += ",tb1.T74 as tb1_T74"
        sqlstr += ",tb1.T84 as tb1_T84"
        sqlstr += ",tb1.T94 as tb1_T94"
        sqlstr += ",tb1.T104 as tb1_T104"
        sqlstr += ",tb1.T114 as tb1_T114"
        sqlstr += ",tb1.T124 as tb1_T124"
        sqlstr += ",tb1.T134 as tb1_T134"
        sqlstr += ",tb1.T144 as tb1_T144"
        sqlstr += ",tb1.T154 as tb1_T154"
        sqlstr += ",tb1.T25 as tb1_T25"
        sqlstr += ",tb1.T35 as tb1_T35"
        sqlstr += ",tb1.T45 as tb1_T45"
        sqlstr += ",tb1.T55 as tb1_T55"
        sqlstr += ",tb1.T65 as tb1_T65"
        sqlstr += ",tb1.T75 as tb1_T75"
        sqlstr += ",tb1.T85 as tb1_T85"
        sqlstr += ",tb1.T95 as tb1_T95"
        sqlstr += ",tb1.T105 as tb1_T105"
        sqlstr += ",tb1.T115 as tb1_T115"
        sqlstr += ",tb1.T125 as tb1_T125"
        sqlstr += ",tb1.T135 as tb1_T135"
        sqlstr += ",tb1.T145 as tb1_T145"
        sqlstr += ",tb1.T155 as tb1_T155"
        sqlstr += ",tb1.T26 as tb1_T26"
        sqlstr += ",tb1.T36 as tb1_T36"
        sqlstr += ",tb1.T46 as tb1_T46"
        sqlstr += ",tb1.T56 as tb1_T56"
        sqlstr += ",tb1.T66 as tb1_T66"
        sqlstr += ",tb1.T76 as tb1_T76"
        sqlstr += ",tb1.T86 as tb1_T86"
        sqlstr += ",tb1.T96 as tb1_T96"
        sqlstr += ",tb1.T106 as tb1_T106"
        sqlstr += ",tb1.T116 as tb1_T116"
        sqlstr += ",tb1.T126 as tb1_T126"
        sqlstr += ",tb1.T136 as tb1_T136"
        sqlstr += ",tb1.T146 as tb1_T146"
        sqlstr += ",tb1.T156 as tb1_T156"
        sqlstr += ",tb1.T27 as tb1_T27"
        sqlstr += ",tb1.T37 as tb1_T37"
        sqlstr += ",tb1.T47 as tb1_T47"
        sqlstr += ",tb1.T57 as tb1_T57"
        sqlstr += ",tb1.T67 as tb1_T67"
        sqlstr += ",tb1.T77 as tb1_T77"
        sqlstr += ",tb1.T87 as tb1_T87"
        sqlstr += ",tb1.T97 as tb1_T97"
        sqlstr += ",tb1.T107 as tb1_T107"
        sqlstr += ",tb1.T117 as tb1_T117"
        sqlstr += ",tb1.T127 as tb1_T127"
        sqlstr += ",tb1.T137 as tb1_T137"
        sqlstr += ",tb1.T147 as tb1_T147"
        sqlstr += ",tb1.T157 as tb1_T157"
        ' CHK01 to CHK30 are passed through unchanged after the T grid.
        sqlstr += ",tb1.CHK01 as tb1_CHK01"
        sqlstr += ",tb1.CHK02 as tb1_CHK02"
        sqlstr += ",tb1.CHK03 as tb1_CHK03"
        sqlstr += ",tb1.CHK04 as tb1_CHK04"
        sqlstr += ",tb1.CHK05 as tb1_CHK05"
        sqlstr += ",tb1.CHK06 as tb1_CHK06"
        sqlstr += ",tb1.CHK07 as tb1_CHK07"
        sqlstr += ",tb1.CHK08 as tb1_CHK08"
        sqlstr += ",tb1.CHK09 as tb1_CHK09"
        sqlstr += ",tb1.CHK10 as tb1_CHK10"
        sqlstr += ",tb1.CHK11 as tb1_CHK11"
        sqlstr += ",tb1.CHK12 as tb1_CHK12"
        sqlstr += ",tb1.CHK13 as tb1_CHK13"
        sqlstr += ",tb1.CHK14 as tb1_CHK14"
        sqlstr += ",tb1.CHK15 as tb1_CHK15"
        sqlstr += ",tb1.CHK16 as tb1_CHK16"
        sqlstr += ",tb1.CHK17 as tb1_CHK17"
        sqlstr += ",tb1.CHK18 as tb1_CHK18"
        sqlstr += ",tb1.CHK19 as tb1_CHK19"
        sqlstr += ",tb1.CHK20 as tb1_CHK20"
        sqlstr += ",tb1.CHK21 as tb1_CHK21"
        sqlstr += ",tb1.CHK22 as tb1_CHK22"
        sqlstr += ",tb1.CHK23 as tb1_CHK23"
        sqlstr += ",tb1.CHK24 as tb1_CHK24"
        sqlstr += ",tb1.CHK25 as tb1_CHK25"
        sqlstr += ",tb1.CHK26 as tb1_CHK26"
        sqlstr += ",tb1.CHK27 as tb1_CHK27"
        sqlstr += ",tb1.CHK28 as tb1_CHK28"
        sqlstr += ",tb1.CHK29 as tb1_CHK29"
        sqlstr += ",tb1.CHK30 as tb1_CHK30"

        ' Each GetWarekiR result has its spaces removed and is embedded as a quoted literal, so
        ' every row carries the same label. Wareki1 to Wareki5 step forward from FiscalYear and
        ' Wareki01 to Wareki05 step back; DateAdd("yyyy", -2, ...) keeps the month and day and
        ' moves back two years.
        sqlstr += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        sqlstr += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"

        sqlstr += ", hm1.TNM as hm1_TNM"
        sqlstr += ", hm1.HNM as hm1_HNM"
        sqlstr += ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes priority over hcd. FM000 pads to three digits without the sign
        ' blank, so an oldhcd of 12 prints as 012, and an oldhcd of 0 with an hcd of 7 prints as
        ' 007.
        sqlstr += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sqlstr += ", gm1.GENGO as gm1_GENGO"
        sqlstr += ", gm1.SDATE as gm1_SDATE"
        sqlstr += ", gm2.GENGO as gm2_GENGO"
        sqlstr += ", gm2.SDATE as gm2_SDATE"
        sqlstr += ", gm3.GENGO as gm3_GENGO"
        sqlstr += ", gm3.SDATE as gm3_SDATE"
        ' dt is two months before YearMonth. DateAdd carries across the year boundary, so a
        ' February YearMonth gives December of the previous year. The same value feeds stuki and
        ' the gm3 join.
        Dim dt As Date = DateAdd("m", -2, YearMonth)
        ' Here dt becomes text through the default Date-to-String conversion. The gm joins below
        ' instead use the explicit yyyyMMdd format.
        sqlstr += ",'" & dt & "' as stuki"

        sqlstr += ", tb1.DIV as tb1_DIV"

        ' Each Refer2 result is inserted unquoted, so the SQL receives it as raw expression text.
        ' The nine calls differ only in NO=1 to 9, and each one is evaluated now, before the main
        ' query runs.
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_高齢身障"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_重度身障"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_乳幼児"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_母子家庭"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_父子家庭"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_単独"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他１"
        sqlstr += "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他２"
        ' The Refer results are wrapped in quotes, and any single quote inside them is doubled
        ' first. This keeps a business name that contains an apostrophe a valid SQL string
        ' literal.
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        sqlstr += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"
        ' 注意 is embedded without escaping, so any note text added to the Select Case must not
        ' contain an ASCII single quote.
        sqlstr += ",'" & 注意 & "' as tb1_注意"

        ' The left joins keep every 高額療養 row even when no master row matches; in that case the
        ' hm1, tm1 and gm columns come back null.
        sqlstr += " from 高額療養 as tb1"
        sqlstr += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era rows are matched by testing whether the date lies between SDATE and EDATE,
        ' comparing yyyyMMdd strings. Fixed-width digit strings sort the same way as the dates
        ' they represent. If no GENGO range covers the date, the gm columns are null; if two
        ' ranges overlap, each data row is returned once per match.
        sqlstr += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        sqlstr += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        sqlstr += " left join GENGO as gm3 on gm3.SDATE <= '" & dt.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt.ToString("yyyyMMdd") & "'"

        ' PrefectureNumber, InsurerNumber and Division are compared as unquoted numbers, and
        ' YearMonth as a quoted string. The result therefore holds only the rows of one month, one
        ' prefecture, one insurer and one division.
        sqlstr += "  where tb1.TUKI =  '" & YearMonth & "'" & _
        "   and   tb1.TCD =  " & PrefectureNumber.ToString & _
        "   and   tb1.HCD =  " & InsurerNumber.ToString & _
        "   and   tb1.DIV =  " & Division & _
        "" & ""
        sqlstr += " ORDER BY tb1.hcd "
        sqlstr += ";"

        Try
            ' PrintExec receives the report name with the finished SQL, and its Boolean result
            ' alone decides the return value.
            If PrintExec("高額療養印", sqlstr) Then
                ret = True
            End If
        Catch ex As Exception
            ' The message gains the report-name prefix so a caller can tell which report failed,
            ' and the original exception is kept as InnerException.
            Throw New Exception("高額療養印 " & ex.Message, ex)
        End Try

        Return ret
    End Function

End Class
