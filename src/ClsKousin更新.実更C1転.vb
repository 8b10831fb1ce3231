' Recalculates derived figures in table JISNC11 for one fiscal year, prefecture number and insurer
' number. It reads each matching row, then totals monthly data from GETUC0, GETUC02, GETUC03,
' GETUC04 and 食事差額 for a window that runs from June of the fiscal year to May of the next year,
' and writes results back to the same row. The work is split into four parallel groups, with
' column prefixes J1 to J4. Each group follows the same formulas but draws on a different monthly
' table and a different DIV value. Group 1 uses GETUC0, group 2 uses GETUC02, group 3 uses GETUC03
' and group 4 uses GETUC04. The columns it writes are never among the columns it uses as inputs,
' so running it again over unchanged sources gives the same values.
Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Returns True once every matching row has been updated, including when no rows match. It
    ''' never actually returns False, because any failure is rethrown from the Catch block.
    ''' </summary>
    Public Function 実更C1転() As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a reader
        ' that needs disposing.
        Dim reader As Odbc.OdbcDataReader = Nothing
        実更C1転 = False

        Dim Sql_Str As String

        ' Every selected column gets a tb1_ alias, and the loop reads values by those aliases.
        ' Renaming an alias here without changing the matching reader(...) call would break the
        ' lookup at run time.
        Sql_Str = "select "
        Sql_Str = Sql_Str & " tb1.PKSEQ as tb1_PKSEQ"
        Sql_Str = Sql_Str & ",tb1.TCD as tb1_TCD"
        Sql_Str = Sql_Str & ",tb1.HCD as tb1_HCD"
        Sql_Str = Sql_Str & ",tb1.J1011 as tb1_J1011"
        Sql_Str = Sql_Str & ",tb1.J1012 as tb1_J1012"
        Sql_Str = Sql_Str & ",tb1.J1016 as tb1_J1016"
        Sql_Str = Sql_Str & ",tb1.J1013 as tb1_J1013"
        Sql_Str = Sql_Str & ",tb1.J1032 as tb1_J1032"
        Sql_Str = Sql_Str & ",tb1.J1033 as tb1_J1033"
        Sql_Str = Sql_Str & ",tb1.J1062 as tb1_J1062"
        Sql_Str = Sql_Str & ",tb1.J1063 as tb1_J1063"
        Sql_Str = Sql_Str & ",tb1.J1082 as tb1_J1082"
        Sql_Str = Sql_Str & ",tb1.J1083 as tb1_J1083"
        Sql_Str = Sql_Str & ",tb1.J1092 as tb1_J1092"
        Sql_Str = Sql_Str & ",tb1.J1093 as tb1_J1093"
        Sql_Str = Sql_Str & ",tb1.J1021 as tb1_J1021"
        Sql_Str = Sql_Str & ",tb1.J1026 as tb1_J1026"
        Sql_Str = Sql_Str & ",tb1.J1022 as tb1_J1022"
        Sql_Str = Sql_Str & ",tb1.J1023 as tb1_J1023"
        Sql_Str = Sql_Str & ",tb1.J2011 as tb1_J2011"
        Sql_Str = Sql_Str & ",tb1.J2012 as tb1_J2012"
        Sql_Str = Sql_Str & ",tb1.J2016 as tb1_J2016"
        Sql_Str = Sql_Str & ",tb1.J2013 as tb1_J2013"
        Sql_Str = Sql_Str & ",tb1.J2032 as tb1_J2032"
        Sql_Str = Sql_Str & ",tb1.J2033 as tb1_J2033"
        Sql_Str = Sql_Str & ",tb1.J2062 as tb1_J2062"
        Sql_Str = Sql_Str & ",tb1.J2063 as tb1_J2063"
        Sql_Str = Sql_Str & ",tb1.J2082 as tb1_J2082"
        Sql_Str = Sql_Str & ",tb1.J2083 as tb1_J2083"
        Sql_Str = Sql_Str & ",tb1.J2092 as tb1_J2092"
        Sql_Str = Sql_Str & ",tb1.J2093 as tb1_J2093"
        Sql_Str = Sql_Str & ",tb1.J2021 as tb1_J2021"
        Sql_Str = Sql_Str & ",tb1.J2026 as tb1_J2026"
        Sql_Str = Sql_Str & ",tb1.J2022 as tb1_J2022"
        Sql_Str = Sql_Str & ",tb1.J2023 as tb1_J2023"
        Sql_Str = Sql_Str & ",tb1.J3011 as tb1_J3011"
        Sql_Str = Sql_Str & ",tb1.J3012 as tb1_J3012"
        Sql_Str = Sql_Str & ",tb1.J3016 as tb1_J3016"
        Sql_Str = Sql_Str & ",tb1.J3013 as tb1_J3013"
        Sql_Str = Sql_Str & ",tb1.J3032 as tb1_J3032"
        Sql_Str = Sql_Str & ",tb1.J3033 as tb1_J3033"
        Sql_Str = Sql_Str & ",tb1.J3062 as tb1_J3062"
        Sql_Str = Sql_Str & ",tb1.J3063 as tb1_J3063"
        Sql_Str = Sql_Str & ",tb1.J3082 as tb1_J3082"
        Sql_Str = Sql_Str & ",tb1.J3083 as tb1_J3083"
        Sql_Str = Sql_Str & ",tb1.J3092 as tb1_J3092"
        Sql_Str = Sql_Str & ",tb1.J3093 as tb1_J3093"
        Sql_Str = Sql_Str & ",tb1.J3021 as tb1_J3021"
        Sql_Str = Sql_Str & ",tb1.J3026 as tb1_J3026"
        Sql_Str = Sql_Str & ",tb1.J3022 as tb1_J3022"
        Sql_Str = Sql_Str & ",tb1.J3023 as tb1_J3023"
        Sql_Str = Sql_Str & ",tb1.J4011 as tb1_J4011"
        Sql_Str = Sql_Str & ",tb1.J4012 as tb1_J4012"
        Sql_Str = Sql_Str & ",tb1.J4016 as tb1_J4016"
        Sql_Str = Sql_Str & ",tb1.J4013 as tb1_J4013"
        Sql_Str = Sql_Str & ",tb1.J4032 as tb1_J4032"
        Sql_Str = Sql_Str & ",tb1.J4033 as tb1_J4033"
        Sql_Str = Sql_Str & ",tb1.J4062 as tb1_J4062"
        Sql_Str = Sql_Str & ",tb1.J4063 as tb1_J4063"
        Sql_Str = Sql_Str & ",tb1.J4082 as tb1_J4082"
        Sql_Str = Sql_Str & ",tb1.J4083 as tb1_J4083"
        Sql_Str = Sql_Str & ",tb1.J4092 as tb1_J4092"
        Sql_Str = Sql_Str & ",tb1.J4093 as tb1_J4093"
        Sql_Str = Sql_Str & ",tb1.J4021 as tb1_J4021"
        Sql_Str = Sql_Str & ",tb1.J4026 as tb1_J4026"
        Sql_Str = Sql_Str & ",tb1.J4022 as tb1_J4022"
        Sql_Str = Sql_Str & ",tb1.J4023 as tb1_J4023"
        Sql_Str = Sql_Str & " from JISNC11 as tb1"
        ' FiscalYear is compared as a quoted string, while the prefecture and insurer numbers are
        ' inserted unquoted as numbers.
        Sql_Str = Sql_Str & " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            reader = _database.ExecuteSql2(Sql_Str, -1)
            ' With no matching rows the loop is skipped and the method still reports success.
            If reader.HasRows Then
                While reader.Read
                    ' ----------------------------------------------------------------
                    Dim Upd_Str As String
                    ' Visual Basic keeps un-initialised locals declared inside a loop from one
                    ' pass to the next. Every one of these is assigned before it is read on each
                    ' pass, so nothing carries over from the previous row.
                    Dim WW_From As Date
                    Dim WW_To As Date
                    Dim Wk_Sum As Decimal
                    Dim Wk_Sum2 As Decimal
                    Dim j1011_適用後 As Decimal
                    Dim j1011_適用前 As Decimal
                    Dim j1012_適用前 As Decimal
                    Dim j1013_適用空調 As Decimal
                    Dim j1013_適用後 As Decimal
                    Dim j1016_t実績 As Decimal
                    Dim j1032_t収入 As Decimal
                    Dim j1033_t支出 As Decimal
                    Dim j1062_t収入 As Decimal
                    Dim j1063_t支出 As Decimal
                    Dim j1082_t収入 As Decimal
                    Dim j1083_t支出 As Decimal
                    Dim j1021_t目的積立 As Decimal
                    Dim j1026_t目的取崩 As Decimal
                    Dim j1022_t目的積立_適用前 As Decimal
                    Dim j2011_適用後 As Decimal
                    Dim j2011_適用前 As Decimal
                    Dim j2012_適用前 As Decimal
                    Dim j2013_適用後 As Decimal
                    Dim j2013_適用前 As Decimal
                    Dim j2016_t実績 As Decimal
                    Dim j2032_t収入 As Decimal
                    Dim j2033_t支出 As Decimal
                    Dim j2062_t収入 As Decimal
                    Dim j2063_t支出 As Decimal
                    Dim j2082_t収入 As Decimal
                    Dim j2083_t支出 As Decimal
                    Dim j2021_t目的積立 As Decimal
                    Dim j2026_t目的取崩 As Decimal
                    Dim j2022_t目的積立_適用前 As Decimal
                    Dim j3011_適用後 As Decimal
                    Dim j3011_適用前 As Decimal
                    Dim j3012_適用前 As Decimal
                    Dim j3013_適用後 As Decimal
                    Dim j3013_適用前 As Decimal
                    Dim j3016_t実績 As Decimal
                    Dim j3032_t収入 As Decimal
                    Dim j3033_t支出 As Decimal
                    Dim j3062_t収入 As Decimal
                    Dim j3063_t支出 As Decimal
                    Dim j3082_t収入 As Decimal
                    Dim j3083_t支出 As Decimal
                    Dim j3021_t目的積立 As Decimal
                    Dim j3026_t目的取崩 As Decimal
                    Dim j3022_t目的積立_適用前 As Decimal
                    Dim j4011_適用後 As Decimal
                    Dim j4011_適用前 As Decimal
                    Dim j4013_適用後 As Decimal
                    Dim j4016_t実績 As Decimal
                    Dim j4032_t収入 As Decimal
                    Dim j4033_t支出 As Decimal
                    Dim j4062_t収入 As Decimal
                    Dim j4063_t支出 As Decimal
                    Dim j4082_t収入 As Decimal
                    Dim j4083_t支出 As Decimal
                    Dim j4021_t目的積立 As Decimal
                    Dim j4026_t目的取崩 As Decimal
                    Dim j4022_t目的積立_適用前 As Decimal

                    ' The window start is built from the first four characters of FiscalYear plus
                    ' June 1. For a year Y that gives June 1 of Y.
                    WW_From = CDate(FiscalYear.ToString.Substring(0, 4) & "/06/01")
                    ' The window end adds one year to FiscalYear and takes May 1 of that year. For
                    ' year Y that gives May 1 of Y+1, and every range filter below uses both
                    ' bounds inclusively.
                    WW_To = CDate(DateAdd("yyyy", 1, FiscalYear).ToString.Substring(0, 4) & "/05/01")

                    ''----------------
                    '' UWRITE 更新書き込みデータ作成
                    ''----------------
                    Wk_Sum = Refer2("GETUC0", "sum(G0C003)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    ' Wk_Sum and Wk_Sum2 are the two GETUC0 totals used only by group 1: G0C003
                    ' feeds J1012, and G0C183 feeds J1022.
                    Wk_Sum2 = Refer2("GETUC0", "sum(G0C183)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    ' A stored value is read as a Decimal. A NULL column arrives as DBNull, and
                    ' converting that to Decimal throws, which ends the whole run through the
                    ' Catch block.
                    j1011_適用前 = reader("tb1_J1011")
                    ' The new J1012 is the GETUC0 G0C003 total minus the 食事差額 T141 total for DIV
                    ' 0. For example, 900 minus 50 gives 850.
                    j1011_適用後 = Wk_Sum - Refer2("食事差額", "sum(T141)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j1016_t実績 = reader("tb1_J1016")
                    j1032_t収入 = reader("tb1_J1032")
                    j1033_t支出 = reader("tb1_J1033")
                    j1062_t収入 = reader("tb1_J1062")
                    j1063_t支出 = reader("tb1_J1063")
                    j1082_t収入 = reader("tb1_J1082")
                    j1083_t支出 = reader("tb1_J1083")
                    j1021_t目的積立 = reader("tb1_J1021")
                    j1026_t目的取崩 = reader("tb1_J1026")
                    ' The new J1022 uses the same pattern with the other pair of columns: the
                    ' GETUC0 G0C183 total minus the 食事差額 T131 total for DIV 0.
                    j1022_t目的積立_適用前 = Wk_Sum2 - Refer2("食事差額", "sum(T131)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    ' The names of these two variables say group 1, but they hold GETUC02 totals.
                    ' Those totals are the starting values for group 2's J2012 and J2022.
                    j1012_適用前 = Refer2("GETUC02", "sum(G0C189)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j1013_適用空調 = Refer2("GETUC02", "sum(G0C195)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    j2011_適用前 = reader("tb1_J2011")
                    ' The group 2 pattern matches group 1: the GETUC02 G0C189 total minus 食事差額
                    ' T141 for DIV 2.
                    j2011_適用後 = j1012_適用前 - Refer2("食事差額", "sum(T141)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 2 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j2016_t実績 = reader("tb1_J2016")
                    j2032_t収入 = reader("tb1_J2032")
                    j2033_t支出 = reader("tb1_J2033")
                    j2062_t収入 = reader("tb1_J2062")
                    j2063_t支出 = reader("tb1_J2063")
                    j2082_t収入 = reader("tb1_J2082")
                    j2083_t支出 = reader("tb1_J2083")
                    j2021_t目的積立 = reader("tb1_J2021")
                    j2026_t目的取崩 = reader("tb1_J2026")
                    ' The new J2022 is the GETUC02 G0C195 total minus 食事差額 T131 for DIV 2.
                    j2022_t目的積立_適用前 = j1013_適用空調 - Refer2("食事差額", "sum(T131)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 2 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    ' The GETUC03 totals taken here are the starting values for group 3. Each
                    ' group takes its sums from the next GETUC table in turn.
                    j2012_適用前 = Refer2("GETUC03", "sum(G0C243)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j2013_適用前 = Refer2("GETUC03", "sum(G0C249)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    j3011_適用前 = reader("tb1_J3011")
                    ' For group 3, the GETUC03 G0C243 total minus 食事差額 T141 for DIV 3 becomes the
                    ' new J3012.
                    j3011_適用後 = j2012_適用前 - Refer2("食事差額", "sum(T141)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 3 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j3016_t実績 = reader("tb1_J3016")
                    j3032_t収入 = reader("tb1_J3032")
                    j3033_t支出 = reader("tb1_J3033")
                    j3062_t収入 = reader("tb1_J3062")
                    j3063_t支出 = reader("tb1_J3063")
                    j3082_t収入 = reader("tb1_J3082")
                    j3083_t支出 = reader("tb1_J3083")
                    j3021_t目的積立 = reader("tb1_J3021")
                    j3026_t目的取崩 = reader("tb1_J3026")
                    ' The new J3022 is the GETUC03 G0C249 total minus 食事差額 T131 for DIV 3.
                    j3022_t目的積立_適用前 = j2013_適用前 - Refer2("食事差額", "sum(T131)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 3 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    ' The GETUC04 totals fetched here feed group 4.
                    j3012_適用前 = Refer2("GETUC04", "sum(G0C297)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j3013_適用前 = Refer2("GETUC04", "sum(G0C303)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    j4011_適用前 = reader("tb1_J4011")
                    ' For group 4, the GETUC04 G0C297 total minus 食事差額 T141 for DIV 4 becomes the
                    ' new J4012.
                    j4011_適用後 = j3012_適用前 - Refer2("食事差額", "sum(T141)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")
                    j4016_t実績 = reader("tb1_J4016")
                    j4032_t収入 = reader("tb1_J4032")
                    j4033_t支出 = reader("tb1_J4033")
                    j4062_t収入 = reader("tb1_J4062")
                    j4063_t支出 = reader("tb1_J4063")
                    j4082_t収入 = reader("tb1_J4082")
                    j4083_t支出 = reader("tb1_J4083")
                    j4021_t目的積立 = reader("tb1_J4021")
                    j4026_t目的取崩 = reader("tb1_J4026")
                    ' The new J4022 is the GETUC04 G0C303 total minus 食事差額 T131 for DIV 4.
                    j4022_t目的積立_適用前 = j3013_適用前 - Refer2("食事差額", "sum(T131)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4 And TUKI >= '" & WW_From & "' And TUKI <= '" & WW_To & "'", "")

                    ' Each group's new J?013 is the stored J?011 minus the freshly computed J?012
                    ' minus the stored J?016. For example, 1000 minus 600 minus 150 gives 250.
                    ' This step must run after the J?012 values above are computed.
                    j1013_適用後 = j1011_適用前 - j1011_適用後 - j1016_t実績
                    j2013_適用後 = j2011_適用前 - j2011_適用後 - j2016_t実績
                    j3013_適用後 = j3011_適用前 - j3011_適用後 - j3016_t実績
                    j4013_適用後 = j4011_適用前 - j4011_適用後 - j4016_t実績
                    ' ----------------------------------------------------------------

                    Upd_Str = "UPDATE JISNC11 SET "

                    ' Decimals are joined into the SQL text by implicit string conversion, so the
                    ' values go in as numeric literals without quotes.
                    Upd_Str = Upd_Str & " J1012 =  " & j1011_適用後
                    Upd_Str = Upd_Str & ",J1013 =  " & j1013_適用後
                    ' J1092 is the new J1012 plus the stored J1032, J1062 and J1082. For example,
                    ' 850 plus 100 plus 20 plus 30 gives 1000.
                    Upd_Str = Upd_Str & ",J1092 =  " & j1011_適用後 + j1032_t収入 + j1062_t収入 + j1082_t収入
                    ' J1093 has the same shape on the other side: the new J1013 plus J1033, J1063
                    ' and J1083.
                    Upd_Str = Upd_Str & ",J1093 =  " & j1013_適用後 + j1033_t支出 + j1063_t支出 + j1083_t支出
                    Upd_Str = Upd_Str & ",J1022 =  " & j1022_t目的積立_適用前
                    ' J1023 is the stored J1021 minus the new J1022 minus the stored J1026. For
                    ' example, 500 minus 120 minus 30 gives 350.
                    Upd_Str = Upd_Str & ",J1023 =  " & j1021_t目的積立 - j1022_t目的積立_適用前 - j1026_t目的取崩

                    ' Group 2 applies the same six formulas as group 1, with J2 columns in place
                    ' of J1 columns.
                    Upd_Str = Upd_Str & ",J2012 =  " & j2011_適用後
                    Upd_Str = Upd_Str & ",J2013 =  " & j2013_適用後
                    Upd_Str = Upd_Str & ",J2092 =  " & j2011_適用後 + j2032_t収入 + j2062_t収入 + j2082_t収入
                    Upd_Str = Upd_Str & ",J2093 =  " & j2013_適用後 + j2033_t支出 + j2063_t支出 + j2083_t支出
                    Upd_Str = Upd_Str & ",J2022 =  " & j2022_t目的積立_適用前
                    Upd_Str = Upd_Str & ",J2023 =  " & j2021_t目的積立 - j2022_t目的積立_適用前 - j2026_t目的取崩

                    ' Group 3 repeats the six formulas on the J3 columns.
                    Upd_Str = Upd_Str & ",J3012 =  " & j3011_適用後
                    Upd_Str = Upd_Str & ",J3013 =  " & j3013_適用後
                    Upd_Str = Upd_Str & ",J3092 =  " & j3011_適用後 + j3032_t収入 + j3062_t収入 + j3082_t収入
                    Upd_Str = Upd_Str & ",J3093 =  " & j3013_適用後 + j3033_t支出 + j3063_t支出 + j3083_t支出
                    Upd_Str = Upd_Str & ",J3022 =  " & j3022_t目的積立_適用前
                    Upd_Str = Upd_Str & ",J3023 =  " & j3021_t目的積立 - j3022_t目的積立_適用前 - j3026_t目的取崩

                    ' Group 4 repeats the six formulas on the J4 columns.
                    Upd_Str = Upd_Str & ",J4012 =  " & j4011_適用後
                    Upd_Str = Upd_Str & ",J4013 =  " & j4013_適用後
                    Upd_Str = Upd_Str & ",J4092 =  " & j4011_適用後 + j4032_t収入 + j4062_t収入 + j4082_t収入
                    Upd_Str = Upd_Str & ",J4093 =  " & j4013_適用後 + j4033_t支出 + j4063_t支出 + j4083_t支出
                    Upd_Str = Upd_Str & ",J4022 =  " & j4022_t目的積立_適用前
                    Upd_Str = Upd_Str & ",J4023 =  " & j4021_t目的積立 - j4022_t目的積立_適用前 - j4026_t目的取崩

                    ' The update is limited to the PKSEQ of the row just read, so each pass
                    ' changes exactly the row it computed from.
                    Upd_Str += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' ----------------------------------------------------------------
                    _database.ExecuteSql(Upd_Str, -1)
                    ' ----------------------------------------------------------------
                End While
            End If
            実更C1転 = True
        Catch ex As Exception
            ' The method name is added to the message and the original exception is kept as the
            ' inner exception. No transaction is opened here, so rows updated before a failure are
            ' not rolled back by this method.
            Throw New Exception("実更C1転 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It is skipped when ExecuteSql2
            ' threw before returning one.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

End Class
