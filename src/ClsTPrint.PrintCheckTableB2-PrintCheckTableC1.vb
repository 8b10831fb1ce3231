' Builds and prints two report listings, each by assembling one SELECT statement as a string and
' passing it with a report name to PrintExec. PrintCheckTableB2 reads ﾁｪｯｸ表B and PrintCheckTableC1
' reads ﾁｪｯｸ表C. Both filter on the instance's FiscalYear, PrefectureNumber and InsurerNumber, left
' join the insurer and prefecture masters, and add three GENGO rows chosen by date range. Computed
' labels, such as era-year text from _common.GetWarekiR, are embedded as quoted literal columns so
' the report receives them with the table fields. Those four properties are read directly, so they
' need to hold the intended values before either method is called.
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when PrintExec reports success for the ﾁｪｯｸ表B2印3 layout. It returns False
    ''' when PrintExec returns False without throwing, and any exception comes back wrapped with the
    ''' report name.
    ''' </summary>
    Public Function PrintCheckTableB2() As Boolean
        Dim ret As Boolean = False

        ' The whole statement is built by appending fragments in order, so each fragment after the
        ' first starts with a comma or a leading space to keep the SQL well formed.
        Dim s As String = ""
        '**************************************************
        '***** SQL（後期高齢） (2017.12.18)
        '**************************************************
        s = "select "
        ' Every table column is aliased with a tb1_ prefix, which keeps it apart from the master
        ' columns (hm1_, tm1_) and the GENGO columns (gm1_ to gm3_) in the result set the report
        ' binds to.
        s += " tb1.T91 as tb1_T91"
        s += ",tb1.T92 as tb1_T92"
        s += ",tb1.T93 as tb1_T93"
        s += ",tb1.T94 as tb1_T94"
        s += ",tb1.T101 as tb1_T101"
        s += ",tb1.T102 as tb1_T102"
        s += ",tb1.T103 as tb1_T103"
        s += ",tb1.T104 as tb1_T104"
        s += ",tb1.T111 as tb1_T111"
        s += ",tb1.T112 as tb1_T112"
        s += ",tb1.T113 as tb1_T113"
        s += ",tb1.T114 as tb1_T114"
        s += ",tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        s += ",tb1.ALL_OK as tb1_ALL_OK"
        s += ",tb1.T121 as tb1_T121"
        s += ",tb1.T122 as tb1_T122"
        s += ",tb1.T123 as tb1_T123"
        s += ",tb1.T124 as tb1_T124"
        s += ",tb1.T131 as tb1_T131"
        s += ",tb1.T132 as tb1_T132"
        s += ",tb1.T133 as tb1_T133"
        s += ",tb1.T134 as tb1_T134"
        s += ",tb1.T144 as tb1_T144"
        s += ",tb1.T141 as tb1_T141"
        s += ",tb1.T142 as tb1_T142"
        s += ",tb1.T143 as tb1_T143"
        s += ",tb1.T150 as tb1_T150"
        s += ",tb1.T151 as tb1_T151"
        s += ",tb1.T152 as tb1_T152"
        s += ",tb1.T153 as tb1_T153"
        s += ",tb1.T154 as tb1_T154"
        s += ",tb1.T155 as tb1_T155"
        s += ",tb1.T156 as tb1_T156"
        s += ",tb1.T161 as tb1_T161"
        s += ",tb1.T162 as tb1_T162"
        s += ",tb1.T163 as tb1_T163"
        s += ",tb1.T164 as tb1_T164"
        s += ",tb1.T171 as tb1_T171"
        s += ",tb1.T158 as tb1_T158"
        s += ",tb1.T174 as tb1_T174"
        s += ",tb1.T181 as tb1_T181"
        s += ",tb1.T182 as tb1_T182"
        s += ",tb1.T183 as tb1_T183"
        s += ",tb1.T184 as tb1_T184"
        s += ",tb1.T191 as tb1_T191"
        s += ",tb1.T192 as tb1_T192"
        s += ",tb1.T193 as tb1_T193"
        s += ",tb1.T194 as tb1_T194"
        s += ",tb1.T190 as tb1_T190"
        s += ",tb1.T120 as tb1_T120"
        s += ",tb1.T195 as tb1_T195"
        s += ",tb1.T196 as tb1_T196"
        s += ",tb1.T198 as tb1_T198"
        s += ",tb1.T172 as tb1_T172"
        s += ",tb1.T173 as tb1_T173"
        s += ",tb1.T136 as tb1_T136"
        s += ",tb1.T138 as tb1_T138"
        s += ",tb1.T135 as tb1_T135"
        s += ",tb1.T125 as tb1_T125"
        s += ",tb1.T943 as tb1_T943"
        s += ",tb1.T944 as tb1_T944"
        s += ",tb1.T945 as tb1_T945"
        s += ",tb1.T946 as tb1_T946"
        s += ",tb1.T947 as tb1_T947"
        s += ",tb1.T948 as tb1_T948"
        s += ",tb1.T949 as tb1_T949"
        s += ",tb1.T950 as tb1_T950"
        s += ",tb1.T951 as tb1_T951"
        s += ",tb1.T952 as tb1_T952"
        s += ",tb1.T953 as tb1_T953"
        s += ",tb1.T939 as tb1_T939"
        s += ",tb1.T940 as tb1_T940"
        s += ",tb1.T941 as tb1_T941"
        s += ",tb1.T942 as tb1_T942"
        ' The label is one string literal computed here rather than in SQL, so every returned row
        ' carries the same value.
        s += ",'" & _common.GetWarekiR(FiscalYear, True) & ".1月～" & _common.GetWarekiR(FiscalYear, True) & ".3月支給決定分' as T159"
        s += ",'" & _common.GetWarekiR(DateAdd("y", -1, FiscalYear), True) & ".12月～" & _common.GetWarekiR(FiscalYear, True) & ".2月診療分' as T139"

        '年度
        s += ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        '和暦
        s += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 step forward one year at a time from FiscalYear, and Wareki01 to
        ' Wareki05 step back. Spaces are stripped from each era string before it is quoted into
        ' the SQL.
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
        ' A positive oldhcd takes priority over hcd, and either is zero-padded to three digits.
        ' For example, an oldhcd of 7 becomes 007, while an oldhcd of 0 falls back to hcd.
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"

        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"

        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' VB's And binds tighter than Or, so the test reads (1 to 299) or 0 or 999. For example,
        ' insurer 150 takes the date three months before YearMonth, while insurer 300 takes two
        ' months before. IIf evaluates both DateAdd calls, but only the chosen one is kept.
        Dim youshiki4_stuki_shiharainengappi As Date = IIf(Me.InsurerNumber >= 1 And Me.InsurerNumber <= 299 Or Me.InsurerNumber = 0 Or Me.InsurerNumber = 999, DateAdd("m", -3, Me.YearMonth), DateAdd("m", -2, Me.YearMonth))
        ' The date is turned into text by the default Date-to-String conversion, so the stuki
        ' column's format follows the current culture rather than the yyyyMMdd form used in the
        ' joins below.
        s += ",'" & youshiki4_stuki_shiharainengappi & "' as stuki"

        s += " from ﾁｪｯｸ表B as tb1"

        ' Left joins keep the tb1 row even when no master row matches; the hm1 and tm1 columns
        ' then come back null.
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '32ビット移植の為追加()
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & Me.FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & Me.FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & Me.YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & Me.YearMonth.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & youshiki4_stuki_shiharainengappi.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & youshiki4_stuki_shiharainengappi.ToString("yyyyMMdd") & "'"

        ' FiscalYear is inserted as a quoted string using the default Date-to-String conversion,
        ' so this filter matches only when NENDO holds text in that same form. TCD and HCD are
        ' compared as bare numbers.
        s += "  where tb1.NENDO =  '" & FiscalYear & "' "
        s += "  and   tb1.TCD =  " & Me.PrefectureNumber.ToString & " "
        s += "  and   tb1.HCD =  " & Me.InsurerNumber.ToString & ""

        ' The filter fixes a single HCD, so all returned rows share it.
        s += " ORDER BY tb1.hcd "
        s += ";"

        Try
            'ﾚﾎﾟｰﾄ出力処理
            If PrintExec("ﾁｪｯｸ表B2印3", s) = True Then
                ret = True
            End If
        Catch ex As Exception
            ' The layout name is prefixed to the message, and the original exception stays as
            ' InnerException.
            Throw New Exception("ﾁｪｯｸ表B2印3" + ex.Message, ex)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Follows the same steps as PrintCheckTableB2 but reads ﾁｪｯｸ表C with its own column set and
    ''' prints the ﾁｪｯｸ表C1印2 layout. The result is likewise True only on PrintExec success.
    ''' </summary>
    Public Function PrintCheckTableC1() As Boolean
        Dim ret As Boolean = False

        Dim s As String = ""
        '**************************************************
        '***** SQL（後期高齢） (2017.12.18)
        '**************************************************
        s = "select "
        ' This column list is specific to ﾁｪｯｸ表C and must match the fields the ﾁｪｯｸ表C1印2 report
        ' expects under these tb1_ aliases.
        s += " tb1.T11 as tb1_T11"
        s += ",tb1.T12 as tb1_T12"
        s += ",tb1.T21 as tb1_T21"
        s += ",tb1.T22 as tb1_T22"
        s += ",tb1.T31 as tb1_T31"
        s += ",tb1.T32 as tb1_T32"
        s += ",tb1.T41 as tb1_T41"
        s += ",tb1.T42 as tb1_T42"
        s += ",tb1.T51 as tb1_T51"
        s += ",tb1.T52 as tb1_T52"
        s += ",tb1.T53 as tb1_T53"
        s += ",tb1.T55 as tb1_T55"
        s += ",tb1.T63 as tb1_T63"
        s += ",tb1.T65 as tb1_T65"
        s += ",tb1.T73 as tb1_T73"
        s += ",tb1.T75 as tb1_T75"
        s += ",tb1.T83 as tb1_T83"
        s += ",tb1.T85 as tb1_T85"
        s += ",tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        s += ",tb1.ALL_OK as tb1_ALL_OK"
        s += ",tb1.T56 as tb1_T56"
        s += ",tb1.T66 as tb1_T66"
        s += ",tb1.T76 as tb1_T76"
        s += ",tb1.T86 as tb1_T86"
        s += ",tb1.T631 as tb1_T631"
        s += ",tb1.T632 as tb1_T632"
        s += ",tb1.T633 as tb1_T633"
        s += ",tb1.T634 as tb1_T634"
        s += ",tb1.T731 as tb1_T731"
        s += ",tb1.T732 as tb1_T732"
        s += ",tb1.T733 as tb1_T733"
        s += ",tb1.T734 as tb1_T734"
        s += ",tb1.T831 as tb1_T831"
        s += ",tb1.T832 as tb1_T832"
        s += ",tb1.T833 as tb1_T833"
        s += ",tb1.T834 as tb1_T834"
        s += ",tb1.T935 as tb1_T935"
        s += ",tb1.T937 as tb1_T937"
        s += ",tb1.T938 as tb1_T938"
        s += ",tb1.T931 as tb1_T931"
        s += ",tb1.T932 as tb1_T932"
        s += ",tb1.T933 as tb1_T933"
        s += ",tb1.T934 as tb1_T934"
        s += ",tb1.T331 as tb1_T331"
        s += ",tb1.T332 as tb1_T332"
        s += ",tb1.T334 as tb1_T334"
        s += ",tb1.T341 as tb1_T341"
        s += ",tb1.T342 as tb1_T342"
        s += ",tb1.T344 as tb1_T344"
        s += ",tb1.T351 as tb1_T351"
        s += ",tb1.T352 as tb1_T352"
        s += ",tb1.T354 as tb1_T354"
        s += ",tb1.T361 as tb1_T361"
        s += ",tb1.T362 as tb1_T362"
        s += ",tb1.T364 as tb1_T364"

        '年度
        s += ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        ' The label uses the date 16 months after FiscalYear: its era year from GetWarekiR, then
        ' its month as text like 5月. A space is added before the month, and the result is cut to
        ' three characters, which keeps one-digit months as " 5月" and two-digit months as "12月".
        s += ",'" & _common.GetWarekiR(DateAdd("m", 16, FiscalYear), True) & "年" & _common.Right(" " & DateAdd("m", 16, FiscalYear).ToString("M月"), 3) & "' as 年度02"
        '和暦
        s += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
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
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"

        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"

        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' This is the same rule as in PrintCheckTableB2: insurers 0, 1 to 299 and 999 go back
        ' three months from YearMonth, and all others go back two.
        Dim youshiki4_stuki_shiharainengappi As Date = IIf(Me.InsurerNumber >= 1 And Me.InsurerNumber <= 299 Or Me.InsurerNumber = 0 Or Me.InsurerNumber = 999, DateAdd("m", -3, Me.YearMonth), DateAdd("m", -2, Me.YearMonth))
        s += ",'" & youshiki4_stuki_shiharainengappi & "' as stuki"

        s += " from ﾁｪｯｸ表C as tb1"

        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '32ビット移植の為追加()
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & Me.FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & Me.FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & Me.YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & Me.YearMonth.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & youshiki4_stuki_shiharainengappi.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & youshiki4_stuki_shiharainengappi.ToString("yyyyMMdd") & "'"

        ' The same filter as in PrintCheckTableB2 applies: one fiscal year, one prefecture and one
        ' insurer.
        s += "  where tb1.NENDO =  '" & FiscalYear & "' "
        s += "  and   tb1.TCD =  " & Me.PrefectureNumber.ToString & " "
        s += "  and   tb1.HCD =  " & Me.InsurerNumber.ToString & ""

        s += " ORDER BY tb1.hcd "
        s += ";"

        Try
            'ﾚﾎﾟｰﾄ出力処理
            If PrintExec("ﾁｪｯｸ表C1印2", s) = True Then
                ret = True
            End If
        Catch ex As Exception
            ' The ﾁｪｯｸ表C1印2 name is prefixed to the message so the failing report can be
            ' identified.
            Throw New Exception("ﾁｪｯｸ表C1印2" + ex.Message, ex)
        End Try

        Return ret

    End Function

End Class
