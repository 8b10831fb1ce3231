' Builds one SQL SELECT over the 退職振替 table for a single fiscal year, prefecture, insurer, class
' code and division, then passes it to PrintExec under the report name 退職振替印. The query joins the
' insurer and prefecture masters and three GENGO rows matched by date, and adds constant columns
' computed in VB: era labels for the fiscal year and the five years on each side, a reference
' month, and nine pairs of local program codes and names. FiscalYear, YearMonth, PrefectureNumber,
' InsurerNumber, ClassCode1 and Division are class state, and must be set before the call because
' they are written straight into the SQL text.
Imports BRINOVAN.SqlGenerator
Imports BRINOVAN.Kyootsuu
Imports BRINOVAN.GetDB
Imports VB = Microsoft.VisualBasic
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient
Imports System.Data.Common

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns False unless PrintExec reports success. Any exception from PrintExec comes back
    ''' rethrown, with the report name added to its message.
    ''' </summary>
    Public Function 退職振替印_Print() As Boolean
        退職振替印_Print = False

        ' The whole statement is built by string concatenation, so every parameter appears in the
        ' SQL as a literal. Each alias carries its source table as a prefix (tb1_, hm1_, tm1_,
        ' gm1_), which keeps equal column names from the joined tables apart, for example hm1.TNM
        ' and tm1.TNM.
        Dim rtn As String = ""

        rtn = "select "
        ' The T columns come in numbered groups. Groups 1 to 4 are read here as their first three
        ' fields only (T11 to T43), while groups 5 to 26 are read with five fields each (T51 to
        ' T265).
        rtn = rtn & " tb1.T11 as tb1_T11"
        rtn = rtn & ",tb1.T12 as tb1_T12"
        rtn = rtn & ",tb1.T13 as tb1_T13"
        rtn = rtn & ",tb1.T21 as tb1_T21"
        rtn = rtn & ",tb1.T22 as tb1_T22"
        rtn = rtn & ",tb1.T23 as tb1_T23"
        rtn = rtn & ",tb1.T31 as tb1_T31"
        rtn = rtn & ",tb1.T32 as tb1_T32"
        rtn = rtn & ",tb1.T33 as tb1_T33"
        rtn = rtn & ",tb1.T41 as tb1_T41"
        rtn = rtn & ",tb1.T42 as tb1_T42"
        rtn = rtn & ",tb1.T43 as tb1_T43"
        rtn = rtn & ",tb1.T51 as tb1_T51"
        rtn = rtn & ",tb1.T52 as tb1_T52"
        rtn = rtn & ",tb1.T53 as tb1_T53"
        rtn = rtn & ",tb1.T54 as tb1_T54"
        rtn = rtn & ",tb1.T55 as tb1_T55"
        rtn = rtn & ",tb1.T61 as tb1_T61"
        rtn = rtn & ",tb1.T62 as tb1_T62"
        rtn = rtn & ",tb1.T63 as tb1_T63"
        rtn = rtn & ",tb1.T64 as tb1_T64"
        rtn = rtn & ",tb1.T65 as tb1_T65"
        rtn = rtn & ",tb1.T71 as tb1_T71"
        rtn = rtn & ",tb1.T72 as tb1_T72"
        rtn = rtn & ",tb1.T73 as tb1_T73"
        rtn = rtn & ",tb1.T74 as tb1_T74"
        rtn = rtn & ",tb1.T75 as tb1_T75"
        rtn = rtn & ",tb1.T81 as tb1_T81"
        rtn = rtn & ",tb1.T82 as tb1_T82"
        rtn = rtn & ",tb1.T83 as tb1_T83"
        rtn = rtn & ",tb1.T84 as tb1_T84"
        rtn = rtn & ",tb1.T85 as tb1_T85"
        rtn = rtn & ",tb1.T91 as tb1_T91"
        rtn = rtn & ",tb1.T92 as tb1_T92"
        rtn = rtn & ",tb1.T93 as tb1_T93"
        rtn = rtn & ",tb1.T94 as tb1_T94"
        rtn = rtn & ",tb1.T95 as tb1_T95"
        rtn = rtn & ",tb1.T101 as tb1_T101"
        rtn = rtn & ",tb1.T102 as tb1_T102"
        rtn = rtn & ",tb1.T103 as tb1_T103"
        rtn = rtn & ",tb1.T104 as tb1_T104"
        rtn = rtn & ",tb1.T105 as tb1_T105"
        rtn = rtn & ",tb1.T111 as tb1_T111"
        rtn = rtn & ",tb1.T112 as tb1_T112"
        rtn = rtn & ",tb1.T113 as tb1_T113"
        rtn = rtn & ",tb1.T114 as tb1_T114"
        rtn = rtn & ",tb1.T115 as tb1_T115"
        rtn = rtn & ",tb1.T121 as tb1_T121"
        rtn = rtn & ",tb1.T122 as tb1_T122"
        rtn = rtn & ",tb1.T123 as tb1_T123"
        rtn = rtn & ",tb1.T124 as tb1_T124"
        rtn = rtn & ",tb1.T125 as tb1_T125"
        rtn = rtn & ",tb1.T131 as tb1_T131"
        rtn = rtn & ",tb1.T132 as tb1_T132"
        rtn = rtn & ",tb1.T133 as tb1_T133"
        rtn = rtn & ",tb1.T134 as tb1_T134"
        rtn = rtn & ",tb1.T135 as tb1_T135"
        rtn = rtn & ",tb1.T141 as tb1_T141"
        rtn = rtn & ",tb1.T142 as tb1_T142"
        rtn = rtn & ",tb1.T143 as tb1_T143"
        rtn = rtn & ",tb1.T144 as tb1_T144"
        rtn = rtn & ",tb1.T145 as tb1_T145"
        rtn = rtn & ",tb1.T151 as tb1_T151"
        rtn = rtn & ",tb1.T152 as tb1_T152"
        rtn = rtn & ",tb1.T153 as tb1_T153"
        rtn = rtn & ",tb1.T154 as tb1_T154"
        rtn = rtn & ",tb1.T155 as tb1_T155"
        rtn = rtn & ",tb1.T161 as tb1_T161"
        rtn = rtn & ",tb1.T162 as tb1_T162"
        rtn = rtn & ",tb1.T163 as tb1_T163"
        rtn = rtn & ",tb1.T164 as tb1_T164"
        rtn = rtn & ",tb1.T165 as tb1_T165"
        rtn = rtn & ",tb1.T171 as tb1_T171"
        rtn = rtn & ",tb1.T172 as tb1_T172"
        rtn = rtn & ",tb1.T173 as tb1_T173"
        rtn = rtn & ",tb1.T174 as tb1_T174"
        rtn = rtn & ",tb1.T175 as tb1_T175"
        rtn = rtn & ",tb1.T181 as tb1_T181"
        rtn = rtn & ",tb1.T182 as tb1_T182"
        rtn = rtn & ",tb1.T183 as tb1_T183"
        rtn = rtn & ",tb1.T184 as tb1_T184"
        rtn = rtn & ",tb1.T185 as tb1_T185"
        rtn = rtn & ",tb1.T191 as tb1_T191"
        rtn = rtn & ",tb1.T192 as tb1_T192"
        rtn = rtn & ",tb1.T193 as tb1_T193"
        rtn = rtn & ",tb1.T194 as tb1_T194"
        rtn = rtn & ",tb1.T195 as tb1_T195"
        rtn = rtn & ",tb1.T201 as tb1_T201"
        rtn = rtn & ",tb1.T202 as tb1_T202"
        rtn = rtn & ",tb1.T203 as tb1_T203"
        rtn = rtn & ",tb1.T204 as tb1_T204"
        rtn = rtn & ",tb1.T205 as tb1_T205"
        rtn = rtn & ",tb1.T211 as tb1_T211"
        rtn = rtn & ",tb1.T212 as tb1_T212"
        rtn = rtn & ",tb1.T213 as tb1_T213"
        rtn = rtn & ",tb1.T214 as tb1_T214"
        rtn = rtn & ",tb1.T215 as tb1_T215"
        rtn = rtn & ",tb1.T221 as tb1_T221"
        rtn = rtn & ",tb1.T222 as tb1_T222"
        rtn = rtn & ",tb1.T223 as tb1_T223"
        rtn = rtn & ",tb1.T224 as tb1_T224"
        rtn = rtn & ",tb1.T225 as tb1_T225"
        rtn = rtn & ",tb1.T231 as tb1_T231"
        rtn = rtn & ",tb1.T232 as tb1_T232"
        rtn = rtn & ",tb1.T233 as tb1_T233"
        rtn = rtn & ",tb1.T234 as tb1_T234"
        rtn = rtn & ",tb1.T235 as tb1_T235"
        rtn = rtn & ",tb1.T241 as tb1_T241"
        rtn = rtn & ",tb1.T242 as tb1_T242"
        rtn = rtn & ",tb1.T243 as tb1_T243"
        rtn = rtn & ",tb1.T244 as tb1_T244"
        rtn = rtn & ",tb1.T245 as tb1_T245"
        rtn = rtn & ",tb1.T251 as tb1_T251"
        rtn = rtn & ",tb1.T252 as tb1_T252"
        rtn = rtn & ",tb1.T253 as tb1_T253"
        rtn = rtn & ",tb1.T254 as tb1_T254"
        rtn = rtn & ",tb1.T255 as tb1_T255"
        rtn = rtn & ",tb1.T261 as tb1_T261"
        rtn = rtn & ",tb1.T262 as tb1_T262"
        rtn = rtn & ",tb1.T263 as tb1_T263"
        rtn = rtn & ",tb1.T264 as tb1_T264"
        rtn = rtn & ",tb1.T265 as tb1_T265"

        rtn = rtn & ",tb1.TCD as tb1_TCD"
        rtn = rtn & ",tb1.HCD as tb1_HCD"
        rtn = rtn & ",tb1.NENDO as tb1_NENDO"

        ' These columns complete groups 1 to 4 to five fields each, matching the later groups.
        rtn = rtn & ",tb1.T14 as tb1_T14"
        rtn = rtn & ",tb1.T15 as tb1_T15"
        rtn = rtn & ",tb1.T24 as tb1_T24"
        rtn = rtn & ",tb1.T25 as tb1_T25"
        rtn = rtn & ",tb1.T34 as tb1_T34"
        rtn = rtn & ",tb1.T35 as tb1_T35"
        rtn = rtn & ",tb1.T44 as tb1_T44"
        rtn = rtn & ",tb1.T45 as tb1_T45"

        ' Builds a label for the year before NENDO. It subtracts one year from NENDO, finds the
        ' GENGO row whose SDATE to EDATE range, compared as yyyyMMdd text, covers that date, and
        ' counts era years as year minus start year plus one. Example: a shifted year of 2021 with
        ' SDATE in 2019 gives 2021 - 2019 + 1 = 3, so the label is the GENGO value followed by
        ' 3年12月. The label is NULL when no row covers the date. PostgreSQL raises an error if more
        ' than one row does.
        rtn = rtn & ",(SELECT gengo || Right(to_char((to_number(to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年12月' " _
                  & "FROM GENGO Where SDATE <= to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.NENDO + cast( '-1 years' as INTERVAL ),'YYYYMMDD')) as tb1_NENDO2"
        ' Era labels for FiscalYear and for one to five years before and after are computed on the
        ' application side. Spaces are stripped from each label, and each is embedded as a quoted
        ' constant, so every result row carries the same values.
        rtn = rtn & ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        rtn = rtn & ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"
        ' The masters are left joined, so a 退職振替 row with no matching insurer or prefecture still
        ' prints, with NULL names.
        rtn = rtn & ", hm1.TNM as hm1_TNM"
        rtn = rtn & ", hm1.HNM as hm1_HNM"
        rtn = rtn & ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive and hcd otherwise, zero-padded to three digits. For
        ' example, oldhcd 7 gives 007. An oldhcd of 0 or NULL fails the test and falls back to
        ' hcd.
        rtn = rtn & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        rtn = rtn & ", gm1.GENGO as gm1_GENGO"
        rtn = rtn & ", gm1.SDATE as gm1_SDATE"
        rtn = rtn & ", gm2.GENGO as gm2_GENGO"
        rtn = rtn & ", gm2.SDATE as gm2_SDATE"
        rtn = rtn & ", gm3.GENGO as gm3_GENGO"
        rtn = rtn & ", gm3.SDATE as gm3_SDATE"
        ' The reference month is three months before YearMonth for insurer numbers 0, 1 to 299 and
        ' 999, and two months before for all others. Example: YearMonth 2024-06-01 with insurer
        ' 150 gives 2024-03-01, and with insurer 300 gives 2024-04-01.
        Dim stuki1 As Date = IIf((InsurerNumber >= 1 And InsurerNumber <= 299) Or InsurerNumber = 0 Or InsurerNumber = 999, DateAdd("m", -3, YearMonth), DateAdd("m", -2, YearMonth))
        ' The date is embedded using Date's default string conversion, which follows the current
        ' culture. The GENGO joins below use the fixed yyyyMMdd form instead.
        rtn = rtn & ",'" & stuki1 & "' as stuki"
        rtn = rtn & ",'" & ClassCode1 & "' as gikbn1"

        rtn = rtn & ", tb1.DIV as tb1_DIV"

        ' The nine local program settings, NO=1 to 9, are looked up for the same prefecture,
        ' insurer and fiscal year. Whatever Refer2 returns is inserted unquoted into the select
        ' list, so it must form a valid SQL expression on its own.
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_高齢身障"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_重度身障"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_乳幼児"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_母子家庭"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_父子家庭"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_単独"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他１"
        rtn = rtn & "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他２"

        ' The program names are embedded as quoted literals. Each single quote in a name is
        ' doubled first, so a name like A'B becomes 'A''B' and cannot end the literal early.
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        rtn = rtn & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"

        rtn = rtn & " from 退職振替 as tb1"
        rtn = rtn & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        rtn = rtn & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The three GENGO joins have no condition on tb1. Each picks the era rows whose date range
        ' contains the fiscal year, YearMonth or the reference month, comparing yyyyMMdd text. No
        ' match leaves the gm columns NULL, and several matches repeat each 退職振替 row once per
        ' match.
        rtn = rtn & " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        rtn = rtn & " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        rtn = rtn & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki1.ToString("yyyyMMdd") & "'"
        ' Rows are filtered on all five keys. FiscalYear is written with its default string form
        ' and the numeric keys are written unquoted, so the NENDO comparison depends on the
        ' database parsing that text as a date, and the other keys must be numbers.
        rtn = rtn & "  where tb1.NENDO =  '" & FiscalYear & "'  " _
                  & " and   tb1.TCD =  " & PrefectureNumber.ToString & "  " _
                  & " and   tb1.HCD =  " & InsurerNumber.ToString & "  " _
                  & " and   tb1.KBN =  " & ClassCode1.ToString & "  " _
                  & " and   tb1.DIV =  " & Division
        ' Results reach the printer sorted by insurer code.
        rtn = rtn & " ORDER BY tb1.hcd "
        rtn = rtn & ";"

        Try
            ' PrintExec receives the report name together with the finished SQL. The function
            ' becomes True only when PrintExec returns True.
            If PrintExec("退職振替印", rtn) Then
                退職振替印_Print = True
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the report name is put in
            ' front of its message so callers can see which report failed.
            Throw New Exception("退職振替印 " & ex.Message, ex)
        End Try
    End Function
End Class
