Imports System.Drawing.Printing
Imports System.Web.UI.Page


Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page


    'ﾁｪｯｸ表A1印2用
    Public Function PrintCheckTableA1() As Boolean
        ' Stays False unless PrintExec reports success.
        PrintCheckTableA1 = False

        ' s holds the whole SQL statement while it is built. Each fragment is appended in order,
        ' so the leading comma or space on a fragment is what separates it from the text before
        ' it.
        Dim s As String = ""

        ' The first column after "select " has no leading comma and each later one starts with
        ' one, so a column added at the top of the list must take the comma off the current first
        ' entry.
        s = "select "
        ' Columns carry the tb1_ prefix so they stay distinct from the hm1_, tm1_ and gm*_ columns
        ' in the same row.
        s += " tb1.T11 as tb1_T11"
        ' Each source column is read once under its own alias. The list is not in numeric order:
        ' T56 comes after ALL_OK, and T935 comes before T931.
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
        ' NENDO, TCD and HCD are the columns the WHERE clause filters on, so in each returned row
        ' tb1_TCD equals PrefectureNumber and tb1_HCD equals InsurerNumber.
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
        s += ",tb1.T237 as tb1_T237"
        s += ",tb1.T246 as tb1_T246"
        s += ",tb1.T238 as tb1_T238"
        s += ",tb1.T239 as tb1_T239"
        s += ",tb1.T240 as tb1_T240"
        s += ",tb1.T248 as tb1_T248"
        s += ",tb1.T250 as tb1_T250"
        s += ",tb1.T252 as tb1_T252"

        ' Built from FiscalYear plus five months, so 2023-04-01 gives 2023-09-01. Unlike the
        ' Wareki columns, this label keeps its spaces.
        s += ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
        ' The labels run from five years before to five years after FiscalYear, and a 0 before the
        ' digit marks years back. Spaces are removed from each label.
        s += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        ' DateAdd with "yyyy" keeps the month and day and moves only the year, so 2023-04-01 gives
        ' 2024-04-01. A 29 February start moves to 28 February in a year that has no 29th.
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 1, FiscalYear), False).Replace(" ", "") & "' as Wareki1"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 2, FiscalYear), False).Replace(" ", "") & "' as Wareki2"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 3, FiscalYear), False).Replace(" ", "") & "' as Wareki3"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 4, FiscalYear), False).Replace(" ", "") & "' as Wareki4"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", 5, FiscalYear), False).Replace(" ", "") & "' as Wareki5"
        ' Negative counts step back the same way. With FiscalYear 2023-04-01, Wareki01 is built
        ' from 2022-04-01 and Wareki05 from 2018-04-01.
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -1, FiscalYear), False).Replace(" ", "") & "' as Wareki01"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -2, FiscalYear), False).Replace(" ", "") & "' as Wareki02"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -3, FiscalYear), False).Replace(" ", "") & "' as Wareki03"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -4, FiscalYear), False).Replace(" ", "") & "' as Wareki04"
        s += ",'" & _common.GetWarekiR(DateAdd("yyyy", -5, FiscalYear), False).Replace(" ", "") & "' as Wareki05"

        ' hm1 and tm1 both have a TNM column, so the table prefix in each alias keeps the insurer
        ' table's TNM apart from the prefecture table's.
        s += ", hm1.TNM as hm1_TNM"
        s += ", hm1.HNM as hm1_HNM"
        s += ", tm1.TNM as tm1_TNM"
        ' Prints the old insurer code when one is set and the current code otherwise, zero-padded
        ' to three digits with no leading blank (7 gives "007"). With no master row both codes are
        ' null, and so is the result.
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' Each era pair comes from its own GENGO join below: gm1 is matched on FiscalYear, gm2 on
        ' YearMonth and gm3 on stuki.
        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"
        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"
        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' Insurer numbers 0, 999 and 1 to 299 step back three months from YearMonth, and every
        ' other number steps back two. And binds tighter than Or, so the range test groups on its
        ' own. Example: YearMonth 2024-06-01 gives 2024-03-01 for insurer 150 and 2024-04-01 for
        ' insurer 300.
        Dim stuki As DateTime = IIf(InsurerNumber >= 1 And InsurerNumber <= 299 Or InsurerNumber = 0 Or InsurerNumber = 999, DateAdd("m", -3, YearMonth), DateAdd("m", -2, YearMonth))
        ' stuki is inserted through the default Date-to-String conversion, so its text follows the
        ' current culture, and so does FiscalYear in the WHERE clause. The era joins below use
        ' yyyyMMdd text instead.
        s += ",'" & stuki & "' as stuki"

        ' Only tb1 decides which rows are returned. Every other table is joined to it and only
        ' adds columns.
        s += " from ﾁｪｯｸ表A as tb1"
        ' Left joins keep the check row when a master row is missing, and the name columns then
        ' come back null.
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' The prefecture master is matched on TCD alone, so a TCD that appears more than once
        ' there would repeat the check row once for each match.
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' SDATE and EDATE are compared as text against yyyyMMdd, which orders correctly only if
        ' those columns hold the same eight-digit form. If no era covers the date, the gm columns
        ' are null. If eras overlap, the row is repeated.
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        ' gm3 looks up the era that covers stuki, so it can differ from gm2 when the step back
        ' crosses the start of an era.
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        'WHERE
        s += "  where tb1.NENDO =  '" & FiscalYear & "'   and   tb1.TCD =  " & PrefectureNumber.ToString() & "   and   tb1.HCD =  " & InsurerNumber.ToString()

        ' The WHERE clause fixes HCD to InsurerNumber, so every returned row has the same hcd
        ' value, and this sort leaves the order of those rows to the database.
        s += " ORDER BY tb1.hcd "
        ' The finished statement, semicolon included, is handed to PrintExec as a single string.
        s += ";"

        ' If PrintExec returns False, the function returns False. Only a thrown error goes through
        ' the Catch.
        Try
            ' The first argument is the report name. The same text is repeated in the Catch
            ' message, so renaming the report means changing both.
            If PrintExec("ﾁｪｯｸ表A1印2", s) = True Then
                ' Only this branch sets the result to True. A False from PrintExec leaves the
                ' value that was set at the top.
                PrintCheckTableA1 = True
            End If

        Catch ex As Exception
            ' The report name is placed directly in front of the message with no separator, and
            ' the original exception is kept as InnerException.
            Throw New Exception("ﾁｪｯｸ表A1印2" & ex.Message, ex)
        End Try
    End Function

    'ﾁｪｯｸ表A2印4用
    Public Function PrintCheckTableA2() As Boolean
        ' Follows the same build-then-print pattern as PrintCheckTableA1 and starts from a False
        ' result in the same way.
        PrintCheckTableA2 = False

        Dim s As String = ""

        ' This query reads a different set of check columns, T91 through T1941. Of the tb1
        ' columns, it shares only NENDO, TCD, HCD and ALL_OK with the A1 list.
        s = "select "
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
        s += ",tb1.T211 as tb1_T211"
        s += ",tb1.T212 as tb1_T212"
        s += ",tb1.T213 as tb1_T213"
        s += ",tb1.T214 as tb1_T214"
        s += ",tb1.T221 as tb1_T221"
        s += ",tb1.T222 as tb1_T222"
        s += ",tb1.T223 as tb1_T223"
        s += ",tb1.T224 as tb1_T224"
        ' As in A1, these key columns sit in the middle of the list and match the WHERE filter, so
        ' they repeat the requested year, prefecture and insurer.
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
        s += ",tb1.T156 as tb1_T156"
        s += ",tb1.T161 as tb1_T161"
        s += ",tb1.T162 as tb1_T162"
        s += ",tb1.T163 as tb1_T163"
        s += ",tb1.T164 as tb1_T164"
        s += ",tb1.T170 as tb1_T170"
        s += ",tb1.T174 as tb1_T174"
        s += ",tb1.T176 as tb1_T176"
        s += ",tb1.T181 as tb1_T181"
        s += ",tb1.T182 as tb1_T182"
        s += ",tb1.T183 as tb1_T183"
        s += ",tb1.T184 as tb1_T184"
        s += ",tb1.T191 as tb1_T191"
        s += ",tb1.T192 as tb1_T192"
        s += ",tb1.T193 as tb1_T193"
        s += ",tb1.T194 as tb1_T194"
        s += ",tb1.T201 as tb1_T201"
        s += ",tb1.T202 as tb1_T202"
        s += ",tb1.T203 as tb1_T203"
        s += ",tb1.T204 as tb1_T204"
        s += ",tb1.T230 as tb1_T230"
        s += ",tb1.T234 as tb1_T234"
        s += ",tb1.T939 as tb1_T939"
        s += ",tb1.T236 as tb1_T236"
        s += ",tb1.T940 as tb1_T940"
        s += ",tb1.T941 as tb1_T941"
        s += ",tb1.T942 as tb1_T942"
        s += ",tb1.T943 as tb1_T943"
        s += ",tb1.T944 as tb1_T944"
        s += ",tb1.T945 as tb1_T945"
        s += ",tb1.T946 as tb1_T946"
        s += ",tb1.T947 as tb1_T947"
        ' Four-digit names such as T9441 and T1011 are separate columns from the three-digit T944
        ' and T101, and each is selected under its own alias.
        s += ",tb1.T9441 as tb1_T9441"
        s += ",tb1.T9451 as tb1_T9451"
        s += ",tb1.T9461 as tb1_T9461"
        s += ",tb1.T9471 as tb1_T9471"
        s += ",tb1.T1011 as tb1_T1011"
        s += ",tb1.T1021 as tb1_T1021"
        s += ",tb1.T1031 as tb1_T1031"
        s += ",tb1.T1041 as tb1_T1041"
        s += ",tb1.T1211 as tb1_T1211"
        s += ",tb1.T1221 as tb1_T1221"
        s += ",tb1.T1231 as tb1_T1231"
        s += ",tb1.T1241 as tb1_T1241"
        s += ",tb1.T1911 as tb1_T1911"
        s += ",tb1.T1921 as tb1_T1921"
        s += ",tb1.T1931 as tb1_T1931"
        s += ",tb1.T1941 as tb1_T1941"

        ' This query has no 年度R column, unlike A1 and B1.
        s += ",'" & _common.GetWarekiR(FiscalYear, False).Replace(" ", "") & "' as Wareki"
        ' The year labels are built exactly as in PrintCheckTableA1, running from Wareki05, five
        ' years back, to Wareki5, five years ahead.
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

        ' The master, insurer-code and era columns from here down to gm3_SDATE repeat the A1 list
        ' unchanged.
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

        ' Same month rule as in PrintCheckTableA1.
        Dim stuki As DateTime = IIf(InsurerNumber >= 1 And InsurerNumber <= 299 Or InsurerNumber = 0 Or InsurerNumber = 999, DateAdd("m", -3, YearMonth), DateAdd("m", -2, YearMonth))
        ' Example: with InsurerNumber 0 and YearMonth 2024-01-01, stuki is 2023-10-01, so the step
        ' back can cross into the previous calendar year.
        s += ",'" & stuki & "' as stuki"

        ' This is the same source table as in PrintCheckTableA1, so A1 and A2 print different
        ' column sets from the same check row.
        s += " from ﾁｪｯｸ表A as tb1"
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each era join matches the GENGO row whose SDATE-to-EDATE range contains its date, with
        ' both ends inclusive, so a date equal to SDATE or EDATE still matches.
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        'WHERE
        s += "  where tb1.NENDO =  '" & FiscalYear & "'   and   tb1.TCD =  " & PrefectureNumber.ToString & "   and   tb1.HCD =  " & InsurerNumber.ToString

        ' As in A1, the sort key equals InsurerNumber in every row.
        s += " ORDER BY tb1.hcd "
        s += ";"

        ' Any exception thrown while printing is rethrown below with the A2 report name in front
        ' of its message.
        Try
            ' The report name passed here differs from the method name. It is repeated in the
            ' Catch message, so both must change together.
            If PrintExec("ﾁｪｯｸ表A2印4", s) = True Then
                PrintCheckTableA2 = True
            End If

        Catch ex As Exception
            ' Wraps the error in a base Exception, so callers get the same exception type whatever
            ' the original error was.
            Throw New Exception("ﾁｪｯｸ表A2印4" & ex.Message, ex)
        End Try

    End Function

    'ﾁｪｯｸ表B1印2用
    Public Function PrintCheckTableB1() As Boolean
        ' Starts as False, so a run where PrintExec returns False without throwing reports False.
        PrintCheckTableB1 = False

        Dim s As String = ""

        ' The select list from here down to T252 matches PrintCheckTableA1 column for column.
        s = "select "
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
        s += ",tb1.T237 as tb1_T237"
        s += ",tb1.T246 as tb1_T246"
        s += ",tb1.T238 as tb1_T238"
        s += ",tb1.T239 as tb1_T239"
        s += ",tb1.T240 as tb1_T240"
        s += ",tb1.T248 as tb1_T248"
        s += ",tb1.T250 as tb1_T250"
        s += ",tb1.T252 as tb1_T252"

        ' 年度R uses FiscalYear moved forward five months, as in A1, keeps its spaces and has 年度
        ' appended.
        s += ",'" & _common.GetWarekiR(DateAdd("m", 5, FiscalYear), False) & "年度' as 年度R"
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

        ' The insurer name and code come from 保険者マスタ matched on both TCD and HCD, so the same
        ' insurer number under another prefecture finds a different master row.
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

        ' Example: with InsurerNumber 999 and YearMonth 2024-05-31, stuki is 2024-02-29, because
        ' DateAdd moves to the last day of a shorter month.
        Dim stuki As DateTime = IIf(InsurerNumber >= 1 And InsurerNumber <= 299 Or InsurerNumber = 0 Or InsurerNumber = 999, DateAdd("m", -3, YearMonth), DateAdd("m", -2, YearMonth))
        ' stuki goes into the statement as a quoted literal, so the result row carries it as text,
        ' not as a date value.
        s += ",'" & stuki & "' as stuki"

        ' Same columns as PrintCheckTableA1 but read from ﾁｪｯｸ表B. A change to one column list is
        ' not carried over to the other.
        s += " from ﾁｪｯｸ表B as tb1"
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These three era joins are identical to those in A1 and A2. A date covered by no era
        ' leaves that join's pair of columns null.
        s += " left join GENGO as gm1 on gm1.SDATE <= '" & FiscalYear.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & FiscalYear.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" & YearMonth.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & YearMonth.ToString("yyyyMMdd") & "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        'WHERE
        s += "  where tb1.NENDO =  '" & FiscalYear & "'   and   tb1.TCD =  " & PrefectureNumber.ToString() & "   and   tb1.HCD =  " & InsurerNumber.ToString()

        ' This is the same sort as in the other two queries.
        s += " ORDER BY tb1.hcd "
        s += ";"

        ' Any exception thrown while printing is rewrapped below with the B1 report name.
        Try
            ' B1 passes ﾁｪｯｸ表B1印2 and reads ﾁｪｯｸ表B, while A1 passes ﾁｪｯｸ表A1印2 and reads ﾁｪｯｸ表A.
            ' These two strings are what tell the two otherwise matching methods apart.
            If PrintExec("ﾁｪｯｸ表B1印2", s) = True Then
                ' As in the other two methods, only a True from PrintExec sets the result to True.
                PrintCheckTableB1 = True
            End If

        Catch ex As Exception
            ' Wraps the error in a base Exception with the B1 prefix, so the original exception
            ' type is kept only in InnerException.
            Throw New Exception("ﾁｪｯｸ表B1印2" & ex.Message, ex)
        End Try
    End Function

End Class
