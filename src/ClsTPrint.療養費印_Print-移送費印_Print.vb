' Builds and runs two report queries for one month, prefecture, insurer and division: one over the
' 秋田療養費 table and one over 秋田移送費. Each function assembles a PostgreSQL-style SELECT as a string.
' The query pulls the month's detail columns, insurer and prefecture names from left-joined master
' tables, era rows from GENGO and a set of label strings computed in .NET, then passes the SQL and
' a report name to PrintExec. Both functions read the class fields YearMonth, FiscalYear,
' PrefectureNumber, InsurerNumber and Division, so these must be set before either is called.
' Division 0 picks the report name ending in 1, and any other value picks the one ending in 0.
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Returns True only when PrintExec reports success. A False from PrintExec leaves the result
    ''' False without raising, while any exception is rethrown with a prefix.
    ''' </summary>
    Function 療養費印_Print() As Boolean
        療養費印_Print = False
        Dim SQL As String = ""

        SQL = "select "
        ' Each detail column is exposed under a tb1_ alias, so the result set carries the alias
        ' names rather than the raw column names.
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.RK11 as tb1_RK11"
        SQL += ",tb1.RK12 as tb1_RK12"
        SQL += ",tb1.RK13 as tb1_RK13"
        SQL += ",tb1.RK14 as tb1_RK14"
        SQL += ",tb1.RK15 as tb1_RK15"
        SQL += ",tb1.RK21 as tb1_RK21"
        SQL += ",tb1.RK22 as tb1_RK22"
        SQL += ",tb1.RK23 as tb1_RK23"
        SQL += ",tb1.RK24 as tb1_RK24"
        SQL += ",tb1.RK25 as tb1_RK25"
        SQL += ",tb1.RK31 as tb1_RK31"
        SQL += ",tb1.RK32 as tb1_RK32"
        SQL += ",tb1.RK33 as tb1_RK33"
        SQL += ",tb1.RK34 as tb1_RK34"
        SQL += ",tb1.RK35 as tb1_RK35"
        SQL += ",tb1.RK41 as tb1_RK41"
        SQL += ",tb1.RK42 as tb1_RK42"
        SQL += ",tb1.RK43 as tb1_RK43"
        SQL += ",tb1.RK44 as tb1_RK44"
        SQL += ",tb1.RK45 as tb1_RK45"
        SQL += ",tb1.RK51 as tb1_RK51"
        SQL += ",tb1.RK52 as tb1_RK52"
        SQL += ",tb1.RK53 as tb1_RK53"
        SQL += ",tb1.RK54 as tb1_RK54"
        SQL += ",tb1.RK55 as tb1_RK55"
        SQL += ",tb1.RK61 as tb1_RK61"
        SQL += ",tb1.RK62 as tb1_RK62"
        SQL += ",tb1.RK63 as tb1_RK63"
        SQL += ",tb1.RK64 as tb1_RK64"
        SQL += ",tb1.RK65 as tb1_RK65"
        SQL += ",tb1.RK71 as tb1_RK71"
        SQL += ",tb1.RK72 as tb1_RK72"
        SQL += ",tb1.RK73 as tb1_RK73"
        SQL += ",tb1.RK74 as tb1_RK74"
        SQL += ",tb1.RK75 as tb1_RK75"
        SQL += ",tb1.RK301 as tb1_RK301"

        SQL += ",tb1.RK211 as tb1_RK211"
        SQL += ",tb1.RK212 as tb1_RK212"
        SQL += ",tb1.RK213 as tb1_RK213"
        SQL += ",tb1.RK214 as tb1_RK214"
        SQL += ",tb1.RK215 as tb1_RK215"
        SQL += ",tb1.RK221 as tb1_RK221"
        SQL += ",tb1.RK222 as tb1_RK222"
        SQL += ",tb1.RK223 as tb1_RK223"
        SQL += ",tb1.RK224 as tb1_RK224"
        SQL += ",tb1.RK225 as tb1_RK225"
        SQL += ",tb1.RK231 as tb1_RK231"
        SQL += ",tb1.RK232 as tb1_RK232"
        SQL += ",tb1.RK233 as tb1_RK233"
        SQL += ",tb1.RK234 as tb1_RK234"
        SQL += ",tb1.RK235 as tb1_RK235"
        SQL += ",tb1.RK241 as tb1_RK241"
        SQL += ",tb1.RK242 as tb1_RK242"
        SQL += ",tb1.RK243 as tb1_RK243"
        SQL += ",tb1.RK244 as tb1_RK244"
        SQL += ",tb1.RK245 as tb1_RK245"
        SQL += ",tb1.RK251 as tb1_RK251"
        SQL += ",tb1.RK252 as tb1_RK252"
        SQL += ",tb1.RK253 as tb1_RK253"
        SQL += ",tb1.RK254 as tb1_RK254"
        SQL += ",tb1.RK255 as tb1_RK255"
        SQL += ",tb1.RK261 as tb1_RK261"
        SQL += ",tb1.RK262 as tb1_RK262"
        SQL += ",tb1.RK263 as tb1_RK263"
        SQL += ",tb1.RK264 as tb1_RK264"
        SQL += ",tb1.RK265 as tb1_RK265"
        SQL += ",tb1.RK271 as tb1_RK271"
        SQL += ",tb1.RK272 as tb1_RK272"
        SQL += ",tb1.RK273 as tb1_RK273"
        SQL += ",tb1.RK274 as tb1_RK274"
        SQL += ",tb1.RK275 as tb1_RK275"
        SQL += ",tb1.RK111 as tb1_RK111"
        SQL += ",tb1.RK112 as tb1_RK112"
        SQL += ",tb1.RK113 as tb1_RK113"
        SQL += ",tb1.RK114 as tb1_RK114"
        SQL += ",tb1.RK115 as tb1_RK115"
        SQL += ",tb1.RK121 as tb1_RK121"
        SQL += ",tb1.RK122 as tb1_RK122"
        SQL += ",tb1.RK123 as tb1_RK123"
        SQL += ",tb1.RK124 as tb1_RK124"
        SQL += ",tb1.RK125 as tb1_RK125"
        SQL += ",tb1.RK131 as tb1_RK131"
        SQL += ",tb1.RK132 as tb1_RK132"
        SQL += ",tb1.RK133 as tb1_RK133"
        SQL += ",tb1.RK134 as tb1_RK134"
        SQL += ",tb1.RK135 as tb1_RK135"
        SQL += ",tb1.RK141 as tb1_RK141"
        SQL += ",tb1.RK142 as tb1_RK142"
        SQL += ",tb1.RK143 as tb1_RK143"
        SQL += ",tb1.RK144 as tb1_RK144"
        SQL += ",tb1.RK145 as tb1_RK145"
        SQL += ",tb1.RK151 as tb1_RK151"
        SQL += ",tb1.RK152 as tb1_RK152"
        SQL += ",tb1.RK153 as tb1_RK153"
        SQL += ",tb1.RK154 as tb1_RK154"
        SQL += ",tb1.RK155 as tb1_RK155"
        SQL += ",tb1.RK161 as tb1_RK161"
        SQL += ",tb1.RK162 as tb1_RK162"
        SQL += ",tb1.RK163 as tb1_RK163"
        SQL += ",tb1.RK164 as tb1_RK164"
        SQL += ",tb1.RK165 as tb1_RK165"
        SQL += ",tb1.RK171 as tb1_RK171"
        SQL += ",tb1.RK172 as tb1_RK172"
        SQL += ",tb1.RK173 as tb1_RK173"
        SQL += ",tb1.RK174 as tb1_RK174"
        SQL += ",tb1.RK175 as tb1_RK175"
        ' Finds the GENGO row whose SDATE..EDATE range contains TUKI minus two months. It computes
        ' the era year as the shifted year minus the SDATE year plus one, then right-aligns the
        ' year and the month to two characters with leading spaces. For example, a shifted year
        ' four years after the SDATE year in month 3 gives GENGO followed by " 5年 3月". No matching
        ' row yields NULL, and more than one matching row makes this scalar subquery fail.
        SQL += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"
        ' These label columns are string literals built in .NET from _common.GetWarekiR with
        ' spaces removed, so every returned row carries the same values. Wareki1 to Wareki5 use
        ' FiscalYear plus one to five years.
        SQL += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        ' The 0-prefixed aliases run backwards: Wareki01 to Wareki05 use FiscalYear minus one to
        ' five years.
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"

        SQL += ", hm1.TNM as hm1_TNM"
        SQL += ", hm1.HNM as hm1_HNM"
        SQL += ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive and otherwise uses HCD, zero-padded to
        ' three digits. For example, oldhcd 7 gives "007". An oldhcd of 0 or NULL fails the test
        ' and falls back to hcd.
        SQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows covering FiscalYear, YearMonth and the
        ' two-months-earlier date dt3.
        SQL += ", gm1.GENGO as gm1_GENGO"
        SQL += ", gm1.SDATE as gm1_SDATE"
        SQL += ", gm2.GENGO as gm2_GENGO"
        SQL += ", gm2.SDATE as gm2_SDATE"
        SQL += ", gm3.GENGO as gm3_GENGO"
        SQL += ", gm3.SDATE as gm3_SDATE"

        ' dt3 applies the same two-month step back as the tb1_TUKI2 subquery, so stuki and gm3
        ' describe the same month as that column. For example, a YearMonth in month 5 gives month
        ' 3.
        Dim dt3 As Date = DateAdd("m", -2, YearMonth)
        ' The date is embedded through VB's default Date-to-string conversion, so the text of
        ' stuki follows the current culture rather than a fixed format.
        SQL += ",'" & dt3 & "' as stuki"

        SQL += ", tb1.DIV as tb1_DIV"
        SQL += " from 秋田療養費 as tb1"
        ' Left joins keep every 秋田療養費 row even when no matching insurer or prefecture master row
        ' exists; the name columns are then NULL.
        SQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Dates are compared as yyyyMMdd strings, which sort chronologically when SDATE and EDATE
        ' use the same fixed-width form. These join conditions do not reference tb1, so each
        ' matching GENGO row is paired with every tb1 row.
        SQL += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm3 on gm3.SDATE <= '" & dt3.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt3.ToString("yyyyMMdd") & "'"

        ' The month is compared as a quoted string from VB's default Date conversion, while the
        ' prefecture, insurer and division numbers are concatenated unquoted.
        SQL += "  where tb1.TUKI =  '" & YearMonth & "'" _
            & "   and   tb1.TCD =  " & PrefectureNumber.ToString _
            & "   and   tb1.HCD =  " & InsurerNumber.ToString _
            & "   and   tb1.DIV =  " & Division

        SQL += " ORDER BY tb1.hcd "

        SQL += ";"

        Try
            ' Division 0 maps to the report name ending in 1, and every other Division value maps
            ' to the one ending in 0.
            If Division = 0 Then
                If PrintExec("療養費印1", SQL) = True Then
                    療養費印_Print = True
                End If
            Else
                If PrintExec("療養費印0", SQL) = True Then
                    療養費印_Print = True
                End If
            End If
        Catch ex As Exception
            ' Rewraps any failure with the report name as a prefix, keeping the original exception
            ' as InnerException for the caller.
            Throw New Exception("療養費印 " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same query shape, joins, label columns and Division-to-report mapping as
    ''' 療養費印_Print, but reads the IK columns from 秋田移送費 and prints the 移送費印 reports.
    ''' </summary>
    Function 移送費印_Print() As Boolean
        移送費印_Print = False
        Dim SQL As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' The IK groups are listed as 1x, then the single IK41, then 3x and 2x. Only the alias
        ' names identify the columns, so this order affects column position alone.
        SQL += ",tb1.IK11 as tb1_IK11"
        SQL += ",tb1.IK12 as tb1_IK12"
        SQL += ",tb1.IK13 as tb1_IK13"
        SQL += ",tb1.IK14 as tb1_IK14"
        SQL += ",tb1.IK15 as tb1_IK15"

        SQL += ",tb1.IK41 as tb1_IK41"

        SQL += ",tb1.IK31 as tb1_IK31"
        SQL += ",tb1.IK32 as tb1_IK32"
        SQL += ",tb1.IK33 as tb1_IK33"
        SQL += ",tb1.IK34 as tb1_IK34"
        SQL += ",tb1.IK35 as tb1_IK35"
        SQL += ",tb1.IK21 as tb1_IK21"
        SQL += ",tb1.IK22 as tb1_IK22"
        SQL += ",tb1.IK23 as tb1_IK23"
        SQL += ",tb1.IK24 as tb1_IK24"
        SQL += ",tb1.IK25 as tb1_IK25"

        ' This is the same era-month computation as in 療養費印_Print: GENGO text plus the
        ' space-padded era year and month of TUKI minus two months, or NULL when no GENGO range
        ' covers that date.
        SQL += ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-2 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"
        SQL += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        SQL += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"

        SQL += ", hm1.TNM as hm1_TNM"
        SQL += ", hm1.HNM as hm1_HNM"
        SQL += ", tm1.TNM as tm1_TNM"
        SQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQL += ", gm1.GENGO as gm1_GENGO"
        SQL += ", gm1.SDATE as gm1_SDATE"
        SQL += ", gm2.GENGO as gm2_GENGO"
        SQL += ", gm2.SDATE as gm2_SDATE"
        SQL += ", gm3.GENGO as gm3_GENGO"
        SQL += ", gm3.SDATE as gm3_SDATE"

        ' As in 療養費印_Print, dt3 is YearMonth minus two months and feeds both the culture-formatted
        ' stuki literal and the gm3 join.
        Dim dt3 As Date = DateAdd("m", -2, YearMonth)
        SQL += ",'" & dt3 & "' as stuki"

        SQL += ", tb1.DIV as tb1_DIV"
        SQL += " from 秋田移送費 as tb1"
        SQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The three GENGO joins are again unrelated to tb1, so several overlapping GENGO ranges
        ' would multiply the 秋田移送費 rows.
        SQL += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        SQL += " left join GENGO as gm3 on gm3.SDATE <= '" & dt3.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt3.ToString("yyyyMMdd") & "'"

        SQL += "  where tb1.TUKI =  '" & YearMonth & "'" _
            & "   and   tb1.TCD =  " & PrefectureNumber.ToString _
            & "   and   tb1.HCD =  " & InsurerNumber.ToString _
            & "   and   tb1.DIV =  " & Division

        SQL += " ORDER BY tb1.hcd "

        SQL += ";"

        Try
            ' Division 0 prints 移送費印1 and any other value prints 移送費印0, mirroring the 療養費印
            ' mapping.
            If Division = 0 Then
                If PrintExec("移送費印1", SQL) = True Then
                    移送費印_Print = True
                End If
            Else
                If PrintExec("移送費印0", SQL) = True Then
                    移送費印_Print = True
                End If
            End If
        Catch ex As Exception
            ' The 移送費印 prefix tells callers which of the two reports failed, and the original
            ' exception is kept as InnerException.
            Throw New Exception("移送費印 " & ex.Message, ex)
        End Try

    End Function

End Class
