' Recomputes the derived columns of 様式AI and 様式AJ rows for the current FiscalYear and
' PrefectureNumber, one row at a time. Each method first selects its rows, reads them with an ODBC
' data reader and issues one UPDATE per row through _database.ExecuteSql while that reader is
' still open. For each row it looks up 計算区分 in 様式X1 and sums groups of numeric columns, dividing
' each sum by 1000 and rounding. It then takes a banded value from a TBL table by 計算区分 and year,
' caps it, and writes the results back keyed by PKSEQ. It also refreshes 省令8条 from 算定省令 and
' rewrites the text columns with NULL turned into empty text. Both methods return True or throw;
' the reader is disposed in Finally on every path.
Partial Public Class ClsKousinC

    '新A1DⅠでは交付金人数を更新 
    Public Function 変AI更(ByVal gikbn1 As Integer) As Boolean '2_更新テーブル'==変更==

        ' Starting at Nothing lets the Finally block tell whether ExecuteSql2 ever produced a
        ' reader.
        Dim dr As Data.Odbc.OdbcDataReader = Nothing

        変AI更 = False
        Dim sSql As String = ""

        sSql = "select "
        sSql = sSql + " tb1.PKSEQ as tb1_PKSEQ"
        sSql = sSql + ",tb1.年度 as tb1_年度"
        sSql = sSql + ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql = sSql + ",tb1.保険者番号 as tb1_保険者番号"
        sSql = sSql + ",tb1.A011 as tb1_A011"
        sSql = sSql + ",tb1.A021 as tb1_A021"
        sSql = sSql + ",tb1.A022 as tb1_A022"
        sSql = sSql + ",tb1.A023 as tb1_A023"
        sSql = sSql + ",tb1.A024 as tb1_A024"
        sSql = sSql + ",tb1.A025 as tb1_A025"
        sSql = sSql + ",tb1.A026 as tb1_A026"
        sSql = sSql + ",tb1.A031 as tb1_A031"
        sSql = sSql + ",tb1.A032 as tb1_A032"
        sSql = sSql + ",tb1.A033 as tb1_A033"
        sSql = sSql + ",tb1.A034 as tb1_A034"
        sSql = sSql + ",tb1.A035 as tb1_A035"
        sSql = sSql + ",tb1.A036 as tb1_A036"
        sSql = sSql + ",tb1.A037 as tb1_A037"
        sSql = sSql + ",tb1.A042 as tb1_A042"
        sSql = sSql + ",tb1.A052 as tb1_A052"
        sSql = sSql + ",tb1.A062 as tb1_A062"
        sSql = sSql + ",tb1.A072 as tb1_A072"
        sSql = sSql + ",tb1.A082 as tb1_A082"
        sSql = sSql + ",tb1.A092 as tb1_A092"
        sSql = sSql + ",tb1.A102 as tb1_A102"
        sSql = sSql + ",tb1.A112 as tb1_A112"
        sSql = sSql + ",tb1.A122 as tb1_A122"
        sSql = sSql + ",tb1.A132 as tb1_A132"
        sSql = sSql + ",tb1.A142 as tb1_A142"
        sSql = sSql + ",tb1.A152 as tb1_A152"
        sSql = sSql + ",tb1.A162 as tb1_A162"
        sSql = sSql + ",tb1.A172 as tb1_A172"
        sSql = sSql + ",tb1.A182 as tb1_A182"
        sSql = sSql + ",tb1.A192 as tb1_A192"
        sSql = sSql + ",tb1.省令8条 as tb1_省令8条"
        sSql = sSql + ",tb1.A041 as tb1_A041"
        sSql = sSql + ",tb1.A051 as tb1_A051"
        sSql = sSql + ",tb1.A061 as tb1_A061"
        sSql = sSql + ",tb1.A071 as tb1_A071"
        sSql = sSql + ",tb1.A081 as tb1_A081"
        sSql = sSql + ",tb1.A091 as tb1_A091"
        sSql = sSql + ",tb1.A101 as tb1_A101"
        sSql = sSql + ",tb1.A111 as tb1_A111"
        sSql = sSql + ",tb1.A121 as tb1_A121"
        sSql = sSql + ",tb1.A131 as tb1_A131"
        sSql = sSql + ",tb1.A141 as tb1_A141"
        sSql = sSql + ",tb1.A151 as tb1_A151"
        sSql = sSql + ",tb1.A161 as tb1_A161"
        sSql = sSql + ",tb1.A171 as tb1_A171"
        sSql = sSql + ",tb1.A181 as tb1_A181"
        sSql = sSql + ",tb1.A191 as tb1_A191"
        sSql = sSql + " from 様式AI as tb1"
        ' gikbn1 is embedded as a literal, so the database evaluates "0 = 0" or "1 = 1" itself.
        ' With gikbn1 = 0, only the InsurerNumber row matches. With gikbn1 = 1, every insurer in
        ' the prefecture whose 保険者マスタ.SEL is 1 matches. Any other value makes both branches false
        ' and selects nothing.
        sSql = sSql + "  where tb1.年度 =  '" & FiscalYear & "' " _
                + " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                + "  and  (( " & gikbn1.ToString & " = 0 " _
                + " and  tb1.保険者番号 =  " & InsurerNumber.ToString _
                + ")  or  ( " & gikbn1.ToString & "= 1 " _
                + " and   (select SEL from 保険者マスタ where " _
                + " TCD = tb1.都道府県番号 " _
                + " and  HCD = tb1.保険者番号) " _
                + " = 1)) "
        Try
            dr = _database.ExecuteSql2(sSql)
            ' An empty selection skips the loop and still returns True.
            If dr.HasRows Then
                While dr.Read()
                    ' These are assigned directly without an IsDBNull check, so a NULL in any of
                    ' them fails the conversion and surfaces as the wrapped exception below. 年度 is
                    ' later concatenated into the lookup filters as text, so those filters depend
                    ' on how this Date converts to a string.
                    Dim 年度 As Date = dr.Item("tb1_年度")
                    Dim 都道府県番号 As Decimal = dr.Item("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = dr.Item("tb1_保険者番号")
                    Dim 様式AI042 As Decimal = dr.Item("tb1_A042")
                    Dim 様式AI052 As Decimal = dr.Item("tb1_A052")
                    Dim 様式AI062 As Decimal = dr.Item("tb1_A062")
                    Dim 様式AI072 As Decimal = dr.Item("tb1_A072")
                    Dim 様式AI082 As Decimal = dr.Item("tb1_A082")
                    Dim 様式AI092 As Decimal = dr.Item("tb1_A092")
                    Dim 様式AI102 As Decimal = dr.Item("tb1_A102")
                    Dim 様式AI112 As Decimal = dr.Item("tb1_A112")
                    Dim 様式AI122 As Decimal = dr.Item("tb1_A122")
                    Dim 様式AI132 As Decimal = dr.Item("tb1_A132")
                    Dim 様式AI142 As Decimal = dr.Item("tb1_A142")
                    Dim 様式AI152 As Decimal = dr.Item("tb1_A152")
                    Dim 様式AI162 As Decimal = dr.Item("tb1_A162")
                    Dim 様式AI172 As Decimal = dr.Item("tb1_A172")
                    Dim 様式AI182 As Decimal = dr.Item("tb1_A182")
                    Dim 様式AI192 As Decimal = dr.Item("tb1_A192")
                    Dim 計算区分 As Decimal
                    Dim 老人給付費 As Decimal
                    ' The four groups below share one pattern. Four columns are summed, divided by
                    ' 1000 and rounded to 0 places with ROUND_OFF. The banded value from 様式AITBL01
                    ' is looked up only when that amount is positive, otherwise it is 0. The band
                    ' row is the one where 計算区分 lies between SH and EH for the year. Example:
                    ' 1,200,000 + 300,000 + 0 + 0 gives 1500.
                    Dim 老人給付費_算定対象額_単価 As Decimal


                    計算区分 = Refer2("様式X1", "X024", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    老人給付費 = _commonHelper.Round((様式AI042 + 様式AI052 + 様式AI062 + 様式AI072) / 1000, 0, enmRoundType.ROUND_OFF)
                    老人給付費_算定対象額_単価 = If(老人給付費 > 0, Refer2("様式AITBL01", "TBL01", 計算区分 & " >= SH And " & 計算区分 & " <= EH And NENDO = '" & 年度 & "'", ""), 0)
                    ' This takes the smaller of amount and banded value. Amount 1500 with value
                    ' 800 gives 800, and amount 500 with value 800 gives 500. When the amount is
                    ' 0, the value is also 0, so the result is 0.
                    Dim 老人給付費_算定対象額_単価_min As Decimal = If(老人給付費 >= 老人給付費_算定対象額_単価, 老人給付費_算定対象額_単価, 老人給付費)

                    ' This group uses A082 through A112 and band column TBL02, with the same 計算区分
                    ' and year as above.
                    Dim 退給付費 As Decimal
                    Dim 退給付費_算定対象額_単価 As Decimal


                    退給付費 = _commonHelper.Round((様式AI082 + 様式AI092 + 様式AI102 + 様式AI112) / 1000, 0, enmRoundType.ROUND_OFF)
                    退給付費_算定対象額_単価 = If(退給付費 > 0, Refer2("様式AITBL01", "TBL02", 計算区分 & " >= SH And " & 計算区分 & " <= EH And NENDO = '" & 年度 & "'", ""), 0)
                    ' The same cap rule applies as for 老人給付費.
                    Dim 退給付費_算定対象額_単価_min As Decimal = If(退給付費 >= 退給付費_算定対象額_単価, 退給付費_算定対象額_単価, 退給付費)

                    ' This group uses A122 through A152 and band column TBL31.
                    Dim 国保連合会負担金 As Decimal
                    Dim 国保連合会負担金_算定対象額_単価 As Decimal
                    国保連合会負担金 = _commonHelper.Round((様式AI122 + 様式AI132 + 様式AI142 + 様式AI152) / 1000, 0, enmRoundType.ROUND_OFF)
                    国保連合会負担金_算定対象額_単価 = If(国保連合会負担金 > 0, Refer2("様式AITBL01", "TBL31", 計算区分 & " >= SH And " & 計算区分 & " <= EH And NENDO = '" & 年度 & "'", ""), 0)
                    Dim 国保連合会負担金_算定対象額_単価_min As Decimal = If(国保連合会負担金 >= 国保連合会負担金_算定対象額_単価, 国保連合会負担金_算定対象額_単価, 国保連合会負担金)

                    ' This group uses A162 through A192 and band column TBL32.
                    Dim 介護給付費 As Decimal
                    Dim 介護給付費_算定対象額_単価 As Decimal
                    介護給付費 = _commonHelper.Round((様式AI162 + 様式AI172 + 様式AI182 + 様式AI192) / 1000, 0, enmRoundType.ROUND_OFF)
                    介護給付費_算定対象額_単価 = If(介護給付費 > 0, Refer2("様式AITBL01", "TBL32", 計算区分 & " >= SH And " & 計算区分 & " <= EH And NENDO = '" & 年度 & "'", ""), 0)
                    Dim 介護給付費_算定対象額_単価_min As Decimal = If(介護給付費 >= 介護給付費_算定対象額_単価, 介護給付費_算定対象額_単価, 介護給付費)

                    ' DBNull becomes "" so that Replace and concatenation below work. These text
                    ' columns are written back with their own values, so a NULL in the table
                    ' becomes an empty string after the update.
                    Dim 様式AI041 As String = If(IsDBNull(dr.Item("tb1_A041")), "", dr.Item("tb1_A041"))
                    Dim 様式AI051 As String = If(IsDBNull(dr.Item("tb1_A051")), "", dr.Item("tb1_A051"))
                    Dim 様式AI061 As String = If(IsDBNull(dr.Item("tb1_A061")), "", dr.Item("tb1_A061"))
                    Dim 様式AI071 As String = If(IsDBNull(dr.Item("tb1_A071")), "", dr.Item("tb1_A071"))
                    Dim 様式AI081 As String = If(IsDBNull(dr.Item("tb1_A081")), "", dr.Item("tb1_A081"))
                    Dim 様式AI091 As String = If(IsDBNull(dr.Item("tb1_A091")), "", dr.Item("tb1_A091"))
                    Dim 様式AI101 As String = If(IsDBNull(dr.Item("tb1_A101")), "", dr.Item("tb1_A101"))
                    Dim 様式AI111 As String = If(IsDBNull(dr.Item("tb1_A111")), "", dr.Item("tb1_A111"))
                    Dim 様式AI121 As String = If(IsDBNull(dr.Item("tb1_A121")), "", dr.Item("tb1_A121"))
                    Dim 様式AI131 As String = If(IsDBNull(dr.Item("tb1_A131")), "", dr.Item("tb1_A131"))
                    Dim 様式AI141 As String = If(IsDBNull(dr.Item("tb1_A141")), "", dr.Item("tb1_A141"))
                    Dim 様式AI151 As String = If(IsDBNull(dr.Item("tb1_A151")), "", dr.Item("tb1_A151"))
                    Dim 様式AI161 As String = If(IsDBNull(dr.Item("tb1_A161")), "", dr.Item("tb1_A161"))
                    Dim 様式AI171 As String = If(IsDBNull(dr.Item("tb1_A171")), "", dr.Item("tb1_A171"))
                    Dim 様式AI181 As String = If(IsDBNull(dr.Item("tb1_A181")), "", dr.Item("tb1_A181"))
                    Dim 様式AI191 As String = If(IsDBNull(dr.Item("tb1_A191")), "", dr.Item("tb1_A191"))


                    ' A011 through A036 receive the values computed above, in the order 計算区分, then
                    ' amount, banded value and capped value for each of the four groups.
                    sSql = "UPDATE 様式AI Set "
                    sSql = sSql & " A011 =  " & 計算区分
                    sSql = sSql & ", A021 = " & 老人給付費
                    sSql = sSql & ", A022 = " & 老人給付費_算定対象額_単価
                    sSql = sSql & ", A023 = " & 老人給付費_算定対象額_単価_min
                    sSql = sSql & ", A024 = " & 退給付費
                    sSql = sSql & ", A025 = " & 退給付費_算定対象額_単価
                    sSql = sSql & ", A026 = " & 退給付費_算定対象額_単価_min
                    sSql = sSql & ", A031 = " & 国保連合会負担金
                    sSql = sSql & ", A032 = " & 国保連合会負担金_算定対象額_単価
                    sSql = sSql & ", A033 = " & 国保連合会負担金_算定対象額_単価_min
                    sSql = sSql & ", A034 = " & 介護給付費
                    sSql = sSql & ", A035 = " & 介護給付費_算定対象額_単価
                    sSql = sSql & ", A036 = " & 介護給付費_算定対象額_単価_min
                    ' In VB, + binds tighter than &, so the four capped values are added before
                    ' being appended. For example, 800 + 300 + 0 + 50 writes 1150, not the digits
                    ' joined.
                    sSql = sSql & ", A037 = " & 老人給付費_算定対象額_単価_min + 退給付費_算定対象額_単価_min + 国保連合会負担金_算定対象額_単価_min + 介護給付費_算定対象額_単価_min
                    ' 省令8条 is taken fresh from 算定省令 for the row's year, prefecture and insurer.
                    ' Any single quote is doubled so the value stays inside its SQL literal.
                    sSql = sSql & ", 省令8条 = '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県番号 & " And HCD = " & 保険者番号, ""), "'", "''") & "'"
                    ' Doubling single quotes keeps text containing an apostrophe from ending the
                    ' literal early.
                    sSql = sSql & ",A041 = '" & Replace(様式AI041, "'", "''") & "'"
                    sSql = sSql & ",A051 = '" & Replace(様式AI051, "'", "''") & "'"
                    sSql = sSql & ",A061 = '" & Replace(様式AI061, "'", "''") & "'"
                    sSql = sSql & ",A071 = '" & Replace(様式AI071, "'", "''") & "'"
                    sSql = sSql & ",A081 = '" & Replace(様式AI081, "'", "''") & "'"
                    sSql = sSql & ",A091 = '" & Replace(様式AI091, "'", "''") & "'"
                    sSql = sSql & ",A101 = '" & Replace(様式AI101, "'", "''") & "'"
                    sSql = sSql & ",A111 = '" & Replace(様式AI111, "'", "''") & "'"
                    sSql = sSql & ",A121 = '" & Replace(様式AI121, "'", "''") & "'"
                    sSql = sSql & ",A131 = '" & Replace(様式AI131, "'", "''") & "'"
                    sSql = sSql & ",A141 = '" & Replace(様式AI141, "'", "''") & "'"
                    sSql = sSql & ",A151 = '" & Replace(様式AI151, "'", "''") & "'"
                    sSql = sSql & ",A161 = '" & Replace(様式AI161, "'", "''") & "'"
                    sSql = sSql & ",A171 = '" & Replace(様式AI171, "'", "''") & "'"
                    sSql = sSql & ",A181 = '" & Replace(様式AI181, "'", "''") & "'"
                    sSql = sSql & ",A191 = '" & Replace(様式AI191, "'", "''") & "'"

                    ' PKSEQ limits each UPDATE to the row just read.
                    sSql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' This runs once per row read, while dr is still positioned on that row.
                    _database.ExecuteSql(sSql)

                End While
            End If

            変AI更 = True
            ' Finally still runs after Exit Function, so the reader is disposed before returning
            ' True.
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message and the original is kept as
            ' InnerException. Because every failure throws, the initial False is never what a
            ' caller receives.
            Throw New Exception("変AI更 " & ex.Message, ex)

        Finally
            ' This runs on success and on failure, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

    End Function

    '新A1DⅠでは交付金人数を更新
    Public Function 変AJ更(ByVal gikbn1 As Integer) As Boolean '2_更新テーブル'==変更==

        ' The flow is the same as 変AI更, but with one six-column group and 様式AJ tables.
        Dim dr As Data.Odbc.OdbcDataReader = Nothing

        変AJ更 = False
        Dim sSql As String = ""

        sSql = "select "
        sSql = sSql + " tb1.PKSEQ as tb1_PKSEQ"
        sSql = sSql + ",tb1.年度 as tb1_年度"
        sSql = sSql + ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql = sSql + ",tb1.保険者番号 as tb1_保険者番号"
        sSql = sSql + ",tb1.A011 as tb1_A011"
        sSql = sSql + ",tb1.A021 as tb1_A021"
        sSql = sSql + ",tb1.A022 as tb1_A022"
        sSql = sSql + ",tb1.A023 as tb1_A023"
        sSql = sSql + ",tb1.A032 as tb1_A032"
        sSql = sSql + ",tb1.A042 as tb1_A042"
        sSql = sSql + ",tb1.A052 as tb1_A052"
        sSql = sSql + ",tb1.A062 as tb1_A062"
        sSql = sSql + ",tb1.A072 as tb1_A072"
        sSql = sSql + ",tb1.A082 as tb1_A082"
        sSql = sSql + ",tb1.省令8条 as tb1_省令8条"
        sSql = sSql + ",tb1.A031 as tb1_A031"
        sSql = sSql + ",tb1.A041 as tb1_A041"
        sSql = sSql + ",tb1.A051 as tb1_A051"
        sSql = sSql + ",tb1.A061 as tb1_A061"
        sSql = sSql + ",tb1.A071 as tb1_A071"
        sSql = sSql + ",tb1.A081 as tb1_A081"
        sSql = sSql + " from 様式AJ as tb1"
        ' The row filter is identical to 変AI更: one insurer for gikbn1 = 0, SEL = 1 insurers for
        ' gikbn1 = 1, otherwise no rows.
        sSql = sSql + "  where tb1.年度 =  '" & FiscalYear & "' " _
                + " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                + "  and  (( " & gikbn1.ToString & " = 0 " _
                + " and  tb1.保険者番号 =  " & InsurerNumber.ToString _
                + ")  or  ( " & gikbn1.ToString & "= 1 " _
                + " and   (select SEL from 保険者マスタ where " _
                + " TCD = tb1.都道府県番号 " _
                + " and  HCD = tb1.保険者番号) " _
                + " = 1)) "
        Try

            dr = _database.ExecuteSql2(sSql)

            ' No matching rows means no updates, and the method still returns True.
            If dr.HasRows Then
                While dr.Read()
                    Dim 年度 As Date = dr.Item("tb1_年度")
                    Dim 都道府県番号 As Decimal = dr.Item("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = dr.Item("tb1_保険者番号")
                    ' As in 変AI更, these numeric reads have no DBNull guard, so a NULL fails the
                    ' row and the whole call.
                    Dim 様式AJ032 As Decimal = dr.Item("tb1_A032")
                    Dim 様式AJ042 As Decimal = dr.Item("tb1_A042")
                    Dim 様式AJ052 As Decimal = dr.Item("tb1_A052")
                    Dim 様式AJ062 As Decimal = dr.Item("tb1_A062")
                    Dim 様式AJ072 As Decimal = dr.Item("tb1_A072")
                    Dim 様式AJ082 As Decimal = dr.Item("tb1_A082")
                    Dim 計算区分 As Decimal
                    Dim 保内金算定人数 As Decimal
                    ' 保内金算定人数 is six columns (A032 through A082) summed, divided by 1000 and
                    ' rounded. For example, 2,000,000 + 500,000 + 0 + 0 + 0 + 0 gives 2500. The
                    ' banded value comes from 様式AJTBL01.TBL01 only when that count is positive,
                    ' otherwise it is 0.
                    Dim 保内金_算定対象額_単価 As Decimal

                    計算区分 = Refer2("様式X1", "X024", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    保内金算定人数 = _commonHelper.Round((様式AJ032 + 様式AJ042 + 様式AJ052 + 様式AJ062 + 様式AJ072 + 様式AJ082) / 1000, 0, enmRoundType.ROUND_OFF)
                    保内金_算定対象額_単価 = If(保内金算定人数 > 0, Refer2("様式AJTBL01", "TBL01", 計算区分 & " >= SH And " & 計算区分 & " <= EH And NENDO = '" & 年度 & "'", ""), 0)

                    ' NULL text becomes "", which is what the UPDATE writes back.
                    Dim 様式AJ031 As String = If(IsDBNull(dr.Item("tb1_A031")), "", dr.Item("tb1_A031"))
                    Dim 様式AJ041 As String = If(IsDBNull(dr.Item("tb1_A041")), "", dr.Item("tb1_A041"))
                    Dim 様式AJ051 As String = If(IsDBNull(dr.Item("tb1_A051")), "", dr.Item("tb1_A051"))
                    Dim 様式AJ061 As String = If(IsDBNull(dr.Item("tb1_A061")), "", dr.Item("tb1_A061"))
                    Dim 様式AJ071 As String = If(IsDBNull(dr.Item("tb1_A071")), "", dr.Item("tb1_A071"))
                    Dim 様式AJ081 As String = If(IsDBNull(dr.Item("tb1_A081")), "", dr.Item("tb1_A081"))


                    ' A023 is the capped value computed inline. Count 2500 with value 900 gives
                    ' 900, and count 300 with value 900 gives 300.
                    sSql = "UPDATE 様式AJ SET "
                    sSql = sSql & " A011 =  " & 計算区分
                    sSql = sSql & ",A021 =  " & 保内金算定人数
                    sSql = sSql & ",A022 =  " & 保内金_算定対象額_単価
                    sSql = sSql & ",A023 =  " & If(保内金算定人数 >= 保内金_算定対象額_単価, 保内金_算定対象額_単価, 保内金算定人数)
                    ' This has the same 算定省令 lookup and quote doubling as 変AI更.
                    sSql = sSql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県番号 & " And HCD = " & 保険者番号, ""), "'", "''") & "'"
                    sSql = sSql & ",A031 = '" & Replace(様式AJ031, "'", "''") & "'"
                    sSql = sSql & ",A041 = '" & Replace(様式AJ041, "'", "''") & "'"
                    sSql = sSql & ",A051 = '" & Replace(様式AJ051, "'", "''") & "'"
                    sSql = sSql & ",A061 = '" & Replace(様式AJ061, "'", "''") & "'"
                    sSql = sSql & ",A071 = '" & Replace(様式AJ071, "'", "''") & "'"
                    sSql = sSql & ",A081 = '" & Replace(様式AJ081, "'", "''") & "'"
                    ' Each UPDATE touches only the current row's PKSEQ.
                    sSql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' Each row is updated as it is read, while the reader stays open.
                    _database.ExecuteSql(sSql)

                End While
            End If

            変AJ更 = True
            ' Success returns True after Finally disposes the reader.
            Exit Function

        Catch ex As Exception
            ' The message is prefixed with 変AJ更 and the cause is kept as InnerException, so
            ' callers see an exception rather than False.
            Throw New Exception("変AJ更 " & ex.Message, ex)

        Finally
            ' The reader is released on every exit path, including when ExecuteSql2 itself fails
            ' and dr stays Nothing.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

    End Function

End Class
