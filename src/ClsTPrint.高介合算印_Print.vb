' Builds one SQL query for the 高介合算印 report and hands it, with the report name, to PrintExec. The
' method reads shared class state (Division, FiscalYear, YearMonth, PrefectureNumber,
' InsurerNumber) and lookup helpers on _common. It concatenates a SELECT over 高介合算 joined to
' insurer, prefecture and GENGO tables, and adds literal columns computed in VB before the query
' runs: era labels, per-program codes and names, and a caution note. It returns True only when
' PrintExec returns True, and any exception is rethrown with the report name prefixed.
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    '*************************************************************************************
    '高介合算印
    Public Function 高介合算印_Print() As Boolean
        ' Starts False and is set only when PrintExec returns True, so a False print result or a
        ' thrown exception never yields True.
        Dim errM As Boolean = False
        Dim s As String = ""
        ' Holds the caution text that becomes the literal column tb1_注意 on every row; it stays
        ' empty unless a Division case assigns text.
        Dim 注意 As String = ""

        ' Only Division 0 gets a message. Divisions 1 to 5 explicitly get an empty string, and any
        ' other value falls through with no case, leaving the initial empty string.
        Select Case Division
            Case 0
                注意 = "注意：【全　体　分】の支払義務額の合計が月報Ｃ表（２）の" _
                & "「３．高額介護合算療養費の状況」における" _
                & "「給付額」の額と一致していることを確認すること！"
            Case 1
                注意 = ""
            Case 2
                注意 = ""
            Case 3
                注意 = ""
            Case 4
                注意 = ""
            Case 5
                注意 = ""
        End Select
        ' Every column is aliased with its source table prefix, so same-named columns from
        ' different tables stay distinct in the result, such as TNM from hm1 and tm1.
        s = "select "
        s += " tb1.NENDO as tb1_NENDO"
        s += ",tb1.TUKI as tb1_TUKI"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        ' Columns ending in 1 to 3 come first for row numbers 1 to 15 (T11 through T153). Then the
        ' columns ending in 4 to 7 follow, grouped by that last digit (T14 through T17, T24
        ' through T154, and so on). Only the position of each column in the result depends on this
        ' order, not its alias.
        s += ",tb1.T11 as tb1_T11"
        s += ",tb1.T12 as tb1_T12"
        s += ",tb1.T13 as tb1_T13"
        s += ",tb1.T21 as tb1_T21"
        s += ",tb1.T22 as tb1_T22"
        s += ",tb1.T23 as tb1_T23"
        s += ",tb1.T31 as tb1_T31"
        s += ",tb1.T32 as tb1_T32"
        s += ",tb1.T33 as tb1_T33"
        s += ",tb1.T41 as tb1_T41"
        s += ",tb1.T42 as tb1_T42"
        s += ",tb1.T43 as tb1_T43"
        s += ",tb1.T51 as tb1_T51"
        s += ",tb1.T52 as tb1_T52"
        s += ",tb1.T53 as tb1_T53"
        s += ",tb1.T61 as tb1_T61"
        s += ",tb1.T62 as tb1_T62"
        s += ",tb1.T63 as tb1_T63"
        s += ",tb1.T71 as tb1_T71"
        s += ",tb1.T72 as tb1_T72"
        s += ",tb1.T73 as tb1_T73"
        s += ",tb1.T81 as tb1_T81"
        s += ",tb1.T82 as tb1_T82"
        s += ",tb1.T83 as tb1_T83"
        s += ",tb1.T91 as tb1_T91"
        s += ",tb1.T92 as tb1_T92"
        s += ",tb1.T93 as tb1_T93"
        s += ",tb1.T101 as tb1_T101"
        s += ",tb1.T102 as tb1_T102"
        s += ",tb1.T103 as tb1_T103"
        s += ",tb1.T111 as tb1_T111"
        s += ",tb1.T112 as tb1_T112"
        s += ",tb1.T113 as tb1_T113"
        s += ",tb1.T121 as tb1_T121"
        s += ",tb1.T122 as tb1_T122"
        s += ",tb1.T123 as tb1_T123"
        s += ",tb1.T131 as tb1_T131"
        s += ",tb1.T132 as tb1_T132"
        s += ",tb1.T133 as tb1_T133"
        s += ",tb1.T141 as tb1_T141"
        s += ",tb1.T142 as tb1_T142"
        s += ",tb1.T143 as tb1_T143"
        s += ",tb1.T151 as tb1_T151"
        s += ",tb1.T152 as tb1_T152"
        s += ",tb1.T153 as tb1_T153"
        s += ",tb1.T14 as tb1_T14"
        s += ",tb1.T15 as tb1_T15"
        s += ",tb1.T16 as tb1_T16"
        s += ",tb1.T17 as tb1_T17"
        s += ",tb1.T24 as tb1_T24"
        s += ",tb1.T34 as tb1_T34"
        s += ",tb1.T44 as tb1_T44"
        s += ",tb1.T54 as tb1_T54"
        s += ",tb1.T64 as tb1_T64"
        s += ",tb1.T74 as tb1_T74"
        s += ",tb1.T84 as tb1_T84"
        s += ",tb1.T94 as tb1_T94"
        s += ",tb1.T104 as tb1_T104"
        s += ",tb1.T114 as tb1_T114"
        s += ",tb1.T124 as tb1_T124"
        s += ",tb1.T134 as tb1_T134"
        s += ",tb1.T144 as tb1_T144"
        s += ",tb1.T154 as tb1_T154"
        s += ",tb1.T25 as tb1_T25"
        s += ",tb1.T35 as tb1_T35"
        s += ",tb1.T45 as tb1_T45"
        s += ",tb1.T55 as tb1_T55"
        s += ",tb1.T65 as tb1_T65"
        s += ",tb1.T75 as tb1_T75"
        s += ",tb1.T85 as tb1_T85"
        s += ",tb1.T95 as tb1_T95"
        s += ",tb1.T105 as tb1_T105"
        s += ",tb1.T115 as tb1_T115"
        s += ",tb1.T125 as tb1_T125"
        s += ",tb1.T135 as tb1_T135"
        s += ",tb1.T145 as tb1_T145"
        s += ",tb1.T155 as tb1_T155"
        s += ",tb1.T26 as tb1_T26"
        s += ",tb1.T36 as tb1_T36"
        s += ",tb1.T46 as tb1_T46"
        s += ",tb1.T56 as tb1_T56"
        s += ",tb1.T66 as tb1_T66"
        s += ",tb1.T76 as tb1_T76"
        s += ",tb1.T86 as tb1_T86"
        s += ",tb1.T96 as tb1_T96"
        s += ",tb1.T106 as tb1_T106"
        s += ",tb1.T116 as tb1_T116"
        s += ",tb1.T126 as tb1_T126"
        s += ",tb1.T136 as tb1_T136"
        s += ",tb1.T146 as tb1_T146"
        s += ",tb1.T156 as tb1_T156"
        s += ",tb1.T27 as tb1_T27"
        s += ",tb1.T37 as tb1_T37"
        s += ",tb1.T47 as tb1_T47"
        s += ",tb1.T57 as tb1_T57"
        s += ",tb1.T67 as tb1_T67"
        s += ",tb1.T77 as tb1_T77"
        s += ",tb1.T87 as tb1_T87"
        s += ",tb1.T97 as tb1_T97"
        s += ",tb1.T107 as tb1_T107"
        s += ",tb1.T117 as tb1_T117"
        s += ",tb1.T127 as tb1_T127"
        s += ",tb1.T137 as tb1_T137"
        s += ",tb1.T147 as tb1_T147"
        s += ",tb1.T157 as tb1_T157"
        ' Thirty check columns, CHK01 through CHK30, are passed through unchanged.
        s += ",tb1.CHK01 as tb1_CHK01"
        s += ",tb1.CHK02 as tb1_CHK02"
        s += ",tb1.CHK03 as tb1_CHK03"
        s += ",tb1.CHK04 as tb1_CHK04"
        s += ",tb1.CHK05 as tb1_CHK05"
        s += ",tb1.CHK06 as tb1_CHK06"
        s += ",tb1.CHK07 as tb1_CHK07"
        s += ",tb1.CHK08 as tb1_CHK08"
        s += ",tb1.CHK09 as tb1_CHK09"
        s += ",tb1.CHK10 as tb1_CHK10"
        s += ",tb1.CHK11 as tb1_CHK11"
        s += ",tb1.CHK12 as tb1_CHK12"
        s += ",tb1.CHK13 as tb1_CHK13"
        s += ",tb1.CHK14 as tb1_CHK14"
        s += ",tb1.CHK15 as tb1_CHK15"
        s += ",tb1.CHK16 as tb1_CHK16"
        s += ",tb1.CHK17 as tb1_CHK17"
        s += ",tb1.CHK18 as tb1_CHK18"
        s += ",tb1.CHK19 as tb1_CHK19"
        s += ",tb1.CHK20 as tb1_CHK20"
        s += ",tb1.CHK21 as tb1_CHK21"
        s += ",tb1.CHK22 as tb1_CHK22"
        s += ",tb1.CHK23 as tb1_CHK23"
        s += ",tb1.CHK24 as tb1_CHK24"
        s += ",tb1.CHK25 as tb1_CHK25"
        s += ",tb1.CHK26 as tb1_CHK26"
        s += ",tb1.CHK27 as tb1_CHK27"
        s += ",tb1.CHK28 as tb1_CHK28"
        s += ",tb1.CHK29 as tb1_CHK29"
        s += ",tb1.CHK30 as tb1_CHK30"
        ' The era label is computed in VB, not SQL, with spaces stripped, and embedded as a string
        ' literal, so every returned row carries the same value.
        s += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        ' DateAdd with "yyyy" shifts the year and keeps month and day, so Wareki1 to Wareki5 cover
        ' FiscalYear plus 1 to 5 years and Wareki01 to Wareki05 cover minus 1 to 5. For example, a
        ' FiscalYear in 2020 gives Wareki3 from a 2023 date.
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"
        s += ", hm1.TNM as hm1_TNM"
        s += ", hm1.HNM as hm1_HNM"
        s += ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is greater than zero, otherwise hcd, and formats it as three digits
        ' with the FM prefix suppressing the sign padding. For example, 7 becomes "007". When the
        ' left join finds no insurer row, both values are null and the result is null.
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"
        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"
        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"
        ' Two months before YearMonth; a YearMonth of 2021-04-01 gives 2021-02-01. The stuki
        ' column uses the default Date-to-string conversion, not the yyyyMMdd format used in the
        ' GENGO joins.
        Dim sdate As Date = DateAdd("m", -2, YearMonth)
        s += ",'" & sdate & "' as stuki"
        s += ", tb1.DIV as tb1_DIV"
        ' Refer2 runs one lookup per program number (NO 1 to 9), all filtered by the same
        ' prefecture, insurer and fiscal year. Its result is inlined without quotes, so it must
        ' already be a valid SQL expression.
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_高齢身障"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_重度身障"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_乳幼児"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_母子家庭"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_父子家庭"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_単独"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他１"
        s += "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他２"
        ' The names from Refer are quoted. Each single quote in them is doubled so a name
        ' containing an apostrophe stays inside the literal. Together with the Refer2 calls above,
        ' this makes 18 lookups per execution.
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        s += ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"

        ' Inserted without quote doubling; the only non-empty text, from Division 0, contains no
        ' single quote.
        s += ",'" & 注意 & "' as tb1_注意"
        s += " from 高介合算 as tb1"
        ' Left joins keep each 高介合算 row even when no insurer or prefecture master row matches; the
        ' name columns are then null.
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins are not tied to tb1. Each picks the era row whose SDATE to EDATE range
        ' contains a date, with yyyyMMdd strings compared so that text order matches date order.
        ' gm1 uses FiscalYear, gm2 uses YearMonth and gm3 uses sdate. If no era covers the date,
        ' the gm columns are null, and if several do, each tb1 row repeats once per match.
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & sdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sdate.ToString("yyyyMMdd") & "'"
        ' Limits the rows to one month, prefecture, insurer and division. TUKI is compared with
        ' YearMonth's default string form, so the stored format must match that conversion.
        s += "  where tb1.TUKI =  '" & YearMonth & "'   and   tb1.TCD =  " & PrefectureNumber.ToString() & "   and   tb1.HCD =  " & InsurerNumber.ToString() & "   and   tb1.DIV =  " & Division
        s += " ORDER BY tb1.hcd "
        s += ";"

        Try
            ' PrintExec receives the report name and the finished SQL text; only its Boolean
            ' result decides the return value.
            If PrintExec("高介合算印", s) Then
                errM = True
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the report
            ' name so the failing report can be identified.
            Throw New Exception("高介合算印 " & ex.Message, ex)
        End Try

        ' Returns False when PrintExec returns False.
        Return errM
    End Function


End Class
