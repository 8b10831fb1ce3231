' Builds one SQL SELECT for the 食事差額印 report and hands it to PrintExec, returning whether printing
' succeeded. The query reads 食事差額 rows for one month, prefecture, insurer and division, left-joins
' the insurer, prefecture and GENGO tables, and adds literal columns computed in .NET. Those
' literals come from FiscalYear, YearMonth and lookups into 地単事業設定 made through _common before the
' query is run. Every literal column holds the same value on each returned row.
Option Explicit On

Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Relies on FiscalYear, YearMonth, PrefectureNumber, InsurerNumber and Division already being
    ''' set on the page instance, because each of them is baked into the SQL text.
    ''' </summary>
    Public Function 食事差額印_Print() As Boolean
        食事差額印_Print = False
        Dim s As String = ""


        ' The query is built by plain string concatenation, so column order and aliases here must
        ' match the field names the report definition expects.
        s = "select "

        s = s & " tb1.NENDO as tb1_NENDO"
        '--(6.04.04) 食事差額算定対象年度追加
        s = s & ",tb1.TUKI as tb1_TUKI"
        s = s & ",tb1.TCD as tb1_TCD"
        s = s & ",tb1.HCD as tb1_HCD"


        s = s & ",tb1.T11 as tb1_T11"
        s = s & ",tb1.T12 as tb1_T12"
        s = s & ",tb1.T14 as tb1_T14"
        s = s & ",tb1.T15 as tb1_T15"
        s = s & ",tb1.T16 as tb1_T16"

        s = s & ",tb1.T121 as tb1_T121"

        s = s & ",tb1.T21 as tb1_T21"
        s = s & ",tb1.T22 as tb1_T22"
        s = s & ",tb1.T24 as tb1_T24"
        s = s & ",tb1.T25 as tb1_T25"
        s = s & ",tb1.T26 as tb1_T26"

        s = s & ",tb1.T31 as tb1_T31"
        s = s & ",tb1.T32 as tb1_T32"
        s = s & ",tb1.T34 as tb1_T34"
        s = s & ",tb1.T35 as tb1_T35"
        s = s & ",tb1.T36 as tb1_T36"

        s = s & ",tb1.T41 as tb1_T41"
        s = s & ",tb1.T42 as tb1_T42"
        s = s & ",tb1.T44 as tb1_T44"
        s = s & ",tb1.T45 as tb1_T45"
        s = s & ",tb1.T46 as tb1_T46"

        s = s & ",tb1.T51 as tb1_T51"
        s = s & ",tb1.T52 as tb1_T52"
        s = s & ",tb1.T54 as tb1_T54"
        s = s & ",tb1.T55 as tb1_T55"
        s = s & ",tb1.T56 as tb1_T56"

        s = s & ",tb1.T61 as tb1_T61"
        s = s & ",tb1.T62 as tb1_T62"
        s = s & ",tb1.T64 as tb1_T64"
        s = s & ",tb1.T65 as tb1_T65"
        s = s & ",tb1.T66 as tb1_T66"

        s = s & ",tb1.T71 as tb1_T71"
        s = s & ",tb1.T72 as tb1_T72"
        s = s & ",tb1.T74 as tb1_T74"
        s = s & ",tb1.T75 as tb1_T75"
        s = s & ",tb1.T76 as tb1_T76"

        s = s & ",tb1.T81 as tb1_T81"
        s = s & ",tb1.T82 as tb1_T82"
        s = s & ",tb1.T84 as tb1_T84"
        s = s & ",tb1.T85 as tb1_T85"
        s = s & ",tb1.T86 as tb1_T86"

        s = s & ",tb1.T91 as tb1_T91"
        s = s & ",tb1.T92 as tb1_T92"
        s = s & ",tb1.T94 as tb1_T94"
        s = s & ",tb1.T95 as tb1_T95"
        s = s & ",tb1.T96 as tb1_T96"

        s = s & ",tb1.T101 as tb1_T101"
        s = s & ",tb1.T102 as tb1_T102"
        s = s & ",tb1.T104 as tb1_T104"
        s = s & ",tb1.T105 as tb1_T105"
        s = s & ",tb1.T106 as tb1_T106"

        s = s & ",tb1.T111 as tb1_T111"
        s = s & ",tb1.T112 as tb1_T112"
        s = s & ",tb1.T114 as tb1_T114"
        s = s & ",tb1.T115 as tb1_T115"
        s = s & ",tb1.T116 as tb1_T116"

        s = s & ",tb1.T131 as tb1_T131"
        s = s & ",tb1.T141 as tb1_T141"

        ' Scalar subquery that shifts TUKI back three months, finds the GENGO row whose
        ' SDATE..EDATE covers that date, and formats it as era name, era year and month. The era
        ' year is the shifted year minus the first four digits of SDATE plus one, and year and
        ' month are each padded to two characters. For example, TUKI 2020-04-01 becomes
        ' 2020-01-01; with an SDATE of 20190501 this gives 2020-2019+1=2, written as " 2年 1月"
        ' after the era name. It yields NULL when no range matches and must match at most one row.
        s = s & ",(SELECT gengo || Right('  ' || to_char((to_number(to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYY'),'9999') - to_number(SUBSTR(SDATE,1,4),'9999') + 1),'FM99'),2) || '年' || Right('  ' || to_number(to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'MM'),'FM99'),2) || '月' FROM GENGO Where SDATE <= to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYYMMDD') AND EDATE >= to_char(tb1.tuki + cast( '-3 months' as INTERVAL ),'YYYYMMDD')) as tb1_TUKI2"

        ' Eleven labels for FiscalYear offset by -5 to +5 years, produced by GetWarekiR with
        ' spaces stripped and quoted as SQL literals.
        s = s & ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"     ''--(5.04.02)

        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"     ''--(5.04.02)
        s = s & ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"     ''--(5.04.02)

        s = s & ", hm1.TNM as hm1_TNM"
        s = s & ", hm1.HNM as hm1_HNM"
        s = s & ", tm1.TNM as tm1_TNM"
        '--(6.10.01)
        s = s & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        s = s & ", gm1.GENGO as gm1_GENGO"
        s = s & ", gm1.SDATE as gm1_SDATE"

        s = s & ", gm2.GENGO as gm2_GENGO"
        s = s & ", gm2.SDATE as gm2_SDATE"

        s = s & ", gm3.GENGO as gm3_GENGO"
        s = s & ", gm3.SDATE as gm3_SDATE"

        '--(6.04.04) 食事差額算定対象年度追加 
        Dim stuki As DateTime
        ' YearMonth minus two months; for example, 2020-04-01 gives 2020-02-01. It feeds both the
        ' stuki column and the gm3 join.
        stuki = DateAdd("m", -2, YearMonth)

        ' The DateTime is turned into text with the default conversion, so the literal's format
        ' follows the current culture.
        s = s & ",'" & stuki & "' as stuki"
        s = s & ", tb1.DIV as tb1_DIV"
        ' The Refer2 result is inserted unquoted, so it must already be valid SQL expression text.
        ' NO 1 to 9 select one 地単事業設定 row each for the same prefecture, insurer and fiscal year.
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_高齢身障"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_重度身障"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_乳幼児"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_母子家庭"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_父子家庭"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_単独"

        'その他追加
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他"
        'その他１、２追加
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他１"
        s = s & "," & _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'") & " as tb1_その他２"

        ' Names from Refer have single quotes doubled so they stay inside the quoted literal.
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_高齢身障名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_重度身障名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_乳幼児名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_母子家庭名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_父子家庭名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_単独名"
        'その他追加
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他名"
        'その他１、２追加
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他１名"
        s = s & ",'" & Replace(_common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & PrefectureNumber & " and HCD=" & InsurerNumber & " and NENDO='" & FiscalYear & "'"), "'", "''") & "' as tb1_その他２名"

        s = s & " from 食事差額 as tb1"

        ' Left joins keep every 食事差額 row even when the master row is missing, leaving its name
        ' columns NULL.
        s = s & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s = s & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '--(6.04.04) 食事差額の集計年度で和暦を求める 

        s = s & " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        '--(6.02.04) 福祉用具月を求める 
        s = s & " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"

        '--(6.04.06) コメント 行数を求めるとき年度からではなく 年月−3月目を計算起点にする 2014/10/29
        s = s & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' YearMonth is compared as default-formatted text, while the prefecture, insurer and
        ' division numbers go in unquoted.
        s = s & "  where tb1.TUKI =  '" & YearMonth & "' " &
        "  and   tb1.TCD =  " & PrefectureNumber.ToString & " " &
        "  and   tb1.HCD =  " & InsurerNumber.ToString & " " &
        "  and   tb1.DIV =  " & Division

        ' Rows come out in insurer-code order.
        s = s & " ORDER BY tb1.hcd "


        s = s & ";"

        ' Only PrintExec is inside the Try; exceptions thrown while building the SQL above, such
        ' as from the Refer lookups, propagate without the report-name prefix.
        Try
            If PrintExec("食事差額印", s) = True Then
                食事差額印_Print = True
            End If
        Catch ex As Exception
            ' Prefixes the report name to the message and keeps the original as the inner
            ' exception.
            Throw New Exception("食事差額印 " & ex.Message, ex)
        End Try
    End Function

#Region "グローバル変数"
#End Region

End Class
