' Recalculates derived columns of 様式BB, 様式BE and 様式BF for the current FiscalYear and
' PrefectureNumber. Each function selects matching rows through _database.ExecuteSql2. It walks
' the reader and, per row, computes totals and capped values in memory. It then sends one UPDATE
' keyed on PKSEQ through _database.ExecuteSql, refreshing 省令8条 via Refer and rewriting text
' columns with single quotes doubled. The three functions share only FiscalYear, PrefectureNumber,
' InsurerNumber and the helper objects, so they can be called in any order.
Partial Public Class ClsKousinC


    ''' <summary>
    ''' Recomputes A011, A012, A021, A023 and 省令8条 on 様式BB. Returns True once every selected row has
    ''' been updated; any failure is rethrown rather than returned as False.
    ''' </summary>
    Public Function 変BB更(ByVal gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String

        変BB更 = False

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.A011 as tb1_A011"
        sql = sql & ",tb1.A012 as tb1_A012"
        sql = sql & ",tb1.A021 as tb1_A021"
        sql = sql & ",tb1.A022 as tb1_A022"
        sql = sql & ",tb1.A023 as tb1_A023"
        sql = sql & ",tb1.A032 as tb1_A032"
        sql = sql & ",tb1.A042 as tb1_A042"
        sql = sql & ",tb1.A052 as tb1_A052"
        sql = sql & ",tb1.A062 as tb1_A062"
        sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        sql = sql & ",tb1.A031 as tb1_A031"
        sql = sql & ",tb1.A041 as tb1_A041"
        sql = sql & ",tb1.A051 as tb1_A051"
        sql = sql & ",tb1.A061 as tb1_A061"
        sql = sql & " from 様式BB as tb1"
        ' The gikbn1 value is written into the SQL as a literal, so the WHERE clause picks its own
        ' branch. With gikbn1 = 0 it becomes "0 = 0 and 保険者番号 = InsurerNumber", matching one
        ' insurer. With 1 it matches every insurer whose 保険者マスタ.SEL is 1. Any other value matches
        ' no rows, and the function still returns True.
        sql = sql & "  where tb1.年度 =  " & "'" & FiscalYear & "'"
        sql = sql & "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        sql = sql & "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        sql = sql & "  or  ( " & gikbn1.ToString & "= 1"
        sql = sql & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号"
        sql = sql & "  and  HCD = tb1.保険者番号)"
        sql = sql & "  = 1)) "

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then


                Do While dr.Read

                    ' Numeric columns are converted straight to Date and Decimal, so a DBNull in
                    ' any of them throws, and the exception is rewrapped below.
                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_A022 As Decimal = dr("tb1_A022")
                    Dim tb1_A032 As Decimal = dr("tb1_A032")
                    Dim tb1_A042 As Decimal = dr("tb1_A042")
                    Dim tb1_A052 As Decimal = dr("tb1_A052")
                    Dim tb1_A062 As Decimal = dr("tb1_A062")
                    Dim tb1_入力フラグ As Decimal = dr("tb1_入力フラグ")
                    ' A011s is the sum of A032, A042, A052 and A062 divided by 1000, passed to
                    ' _commonHelper.Round at 0 places with ROUND_DOWN. A022 is not part of this
                    ' sum here, unlike in 変BE更.
                    Dim tb1_A011s As Decimal = _commonHelper.Round((tb1_A032 + tb1_A042 + tb1_A052 + tb1_A062) / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' Takes the smaller of A011s and A022. For example, A011s = 1234 with A022 =
                    ' 1000 gives 1000, while A011s = 800 gives 800.
                    Dim tb1_A021s As Decimal = If(tb1_A011s >= tb1_A022, tb1_A022, tb1_A011s)
                    ' DBNull text columns become empty strings, so the UPDATE writes '' back
                    ' instead of NULL.
                    Dim tb1_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    Dim tb1_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim tb1_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim tb1_A061 As String = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))

                    sql = "UPDATE 様式BB SET "
                    ' A011 is taken from X024 of 様式X1 for the same 年度, 都道府県番号 and 保険者番号 via
                    ' Refer2, and the result is concatenated without quotes.
                    sql = sql & " A011 =  " & Refer2("様式X1", "X024", "年度 = " & "'" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "")
                    ' When 入力フラグ is anything other than 1, A012 is replaced by the capped value.
                    ' When it is 1, the value already stored in A012 is written back unchanged.
                    sql = sql & ",A012 =  " & If(tb1_入力フラグ <> 1, tb1_A021s, dr("tb1_A012"))
                    ' A021 receives the uncapped total and A023 the capped one, so A023 never
                    ' exceeds A022.
                    sql = sql & ",A021 =  " & tb1_A011s
                    sql = sql & ",A023 =  " & tb1_A021s
                    ' 省令8条 is overwritten with 変更 from 算定省令 for this row's NENDO/TCD/HCD, with
                    ' quotes doubled before being wrapped in quotes.
                    sql = sql & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = " & "'" & tb1_年度 & "'" & " And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    sql = sql & ",A031 = " & "'" & Replace(tb1_A031, "'", "''") & "'"
                    sql = sql & ",A041 = " & "'" & Replace(tb1_A041, "'", "''") & "'"
                    sql = sql & ",A051 = " & "'" & Replace(tb1_A051, "'", "''") & "'"
                    sql = sql & ",A061 = " & "'" & Replace(tb1_A061, "'", "''") & "'"
                    ' Each UPDATE targets only the row just read, identified by PKSEQ, and runs
                    ' while the reader is still open.
                    sql = sql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                Loop

            End If

            変BB更 = True
            ' Exit Function leaves with True; the Finally block still disposes the reader.
            Exit Function

        Catch ex As Exception
            ' Prefixes the function name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("変BB更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same row selection and update pattern as 変BB更, applied to 様式BE. Here the sum includes A022,
    ''' rounding uses ROUND_OFF, A011 is computed locally rather than looked up, and there is no
    ''' 入力フラグ check.
    ''' </summary>
    Public Function 変BE更(ByVal gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String

        変BE更 = False

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.A011 as tb1_A011"
        sql = sql & ",tb1.A012 as tb1_A012"
        sql = sql & ",tb1.A013 as tb1_A013"
        sql = sql & ",tb1.A022 as tb1_A022"
        sql = sql & ",tb1.A032 as tb1_A032"
        sql = sql & ",tb1.A042 as tb1_A042"
        sql = sql & ",tb1.A052 as tb1_A052"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        sql = sql & ",tb1.A021 as tb1_A021"
        sql = sql & ",tb1.A031 as tb1_A031"
        sql = sql & ",tb1.A041 as tb1_A041"
        sql = sql & ",tb1.A051 as tb1_A051"
        sql = sql & " from 様式BE as tb1"
        sql = sql & "  where tb1.年度 =  " & "'" & FiscalYear & "'"
        sql = sql & "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        sql = sql & "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        sql = sql & "  or  ( " & gikbn1.ToString & "= 1"
        sql = sql & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号"
        sql = sql & "  and  HCD = tb1.保険者番号)"
        sql = sql & "  = 1)) "

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then


                Do While dr.Read

                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_A012 As Decimal = dr("tb1_A012")
                    Dim tb1_A022 As Decimal = dr("tb1_A022")
                    Dim tb1_A032 As Decimal = dr("tb1_A032")
                    Dim tb1_A042 As Decimal = dr("tb1_A042")
                    Dim tb1_A052 As Decimal = dr("tb1_A052")
                    ' A011as is (A022 + A032 + A042 + A052) / 1000, rounded at 0 places with
                    ' ROUND_OFF, and is stored directly into A011.
                    Dim tb1_A011as As Decimal = _commonHelper.Round((tb1_A022 + tb1_A032 + tb1_A042 + tb1_A052) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' In this table A021 is handled as a text column and is only normalised and
                    ' written back.
                    Dim tb1_A021 As String = If(IsDBNull(dr("tb1_A021")), "", dr("tb1_A021"))
                    Dim tb1_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    Dim tb1_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim tb1_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))

                    sql = "UPDATE 様式BE SET "
                    sql = sql & " A011 =  " & tb1_A011as
                    ' A013 is the smaller of the rounded A011as and A012. For example, A011as =
                    ' 500 with A012 = 450 gives 450, and with A012 = 600 gives 500.
                    sql = sql & ",A013 =  " & If(tb1_A011as >= tb1_A012, tb1_A012, tb1_A011as)
                    sql = sql & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = " & "'" & tb1_年度 & "'" & " And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    sql = sql & ",A021 = " & "'" & Replace(tb1_A021, "'", "''") & "'"
                    sql = sql & ",A031 = " & "'" & Replace(tb1_A031, "'", "''") & "'"
                    sql = sql & ",A041 = " & "'" & Replace(tb1_A041, "'", "''") & "'"
                    sql = sql & ",A051 = " & "'" & Replace(tb1_A051, "'", "''") & "'"
                    sql = sql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                Loop

            End If

            変BE更 = True
            Exit Function

        Catch ex As Exception
            Throw New Exception("変BE更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same selection and loop as the other two functions, on 様式BF, computing two parallel capped
    ''' halves and storing their sum in A111.
    ''' </summary>
    Public Function 変BF更(ByVal gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String

        変BF更 = False

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.A011 as tb1_A011"
        sql = sql & ",tb1.A012 as tb1_A012"
        sql = sql & ",tb1.A013 as tb1_A013"
        sql = sql & ",tb1.A022 as tb1_A022"
        sql = sql & ",tb1.A032 as tb1_A032"
        sql = sql & ",tb1.A042 as tb1_A042"
        sql = sql & ",tb1.A052 as tb1_A052"
        sql = sql & ",tb1.A061 as tb1_A061"
        sql = sql & ",tb1.A062 as tb1_A062"
        sql = sql & ",tb1.A063 as tb1_A063"
        sql = sql & ",tb1.A072 as tb1_A072"
        sql = sql & ",tb1.A082 as tb1_A082"
        sql = sql & ",tb1.A092 as tb1_A092"
        sql = sql & ",tb1.A102 as tb1_A102"
        sql = sql & ",tb1.A111 as tb1_A111"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        sql = sql & ",tb1.A021 as tb1_A021"
        sql = sql & ",tb1.A031 as tb1_A031"
        sql = sql & ",tb1.A041 as tb1_A041"
        sql = sql & ",tb1.A051 as tb1_A051"
        sql = sql & ",tb1.A071 as tb1_A071"
        sql = sql & ",tb1.A081 as tb1_A081"
        sql = sql & ",tb1.A091 as tb1_A091"
        sql = sql & ",tb1.A101 as tb1_A101"
        sql = sql & " from 様式BF as tb1"
        sql = sql & "  where tb1.年度 =  " & "'" & FiscalYear & "'"
        sql = sql & "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        sql = sql & "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        sql = sql & "  or  ( " & gikbn1.ToString & "= 1"
        sql = sql & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号"
        sql = sql & "  and  HCD = tb1.保険者番号)"
        sql = sql & "  = 1)) "

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then


                Do While dr.Read

                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_A012 As Decimal = dr("tb1_A012")
                    Dim tb1_A022 As Decimal = dr("tb1_A022")
                    Dim tb1_A032 As Decimal = dr("tb1_A032")
                    Dim tb1_A042 As Decimal = dr("tb1_A042")
                    Dim tb1_A052 As Decimal = dr("tb1_A052")
                    Dim tb1_A062 As Decimal = dr("tb1_A062")
                    Dim tb1_A072 As Decimal = dr("tb1_A072")
                    Dim tb1_A082 As Decimal = dr("tb1_A082")
                    Dim tb1_A092 As Decimal = dr("tb1_A092")
                    Dim tb1_A102 As Decimal = dr("tb1_A102")
                    ' A011s is the raw sum of A022 to A052 and is stored in A011 without the
                    ' division by 1000.
                    Dim tb1_A011s As Decimal = tb1_A022 + tb1_A032 + tb1_A042 + tb1_A052
                    ' The capped half compares the unrounded value (A011s / 1000) / 2 against
                    ' A012, and only rounds, with ROUND_DOWN, when A012 is not exceeded. For
                    ' example, A011s = 3,001,000 gives 1500.5; with A012 = 1500 the result is
                    ' 1500, and with A012 = 2000 it is 1500.5 rounded down.
                    Dim tb1_A021s As Decimal = If((tb1_A011s / 1000) / 2 > tb1_A012, tb1_A012, _commonHelper.Round((tb1_A011s / 1000) / 2, 0, enmRoundType.ROUND_DOWN))
                    ' The second group repeats the same rule: A072 to A102 are summed into A061,
                    ' and the capped half is limited by A062.
                    Dim tb1_A061s As Decimal = tb1_A072 + tb1_A082 + tb1_A092 + tb1_A102
                    Dim tb1_A063s As Decimal = If((tb1_A061s / 1000) / 2 > tb1_A062, tb1_A062, _commonHelper.Round((tb1_A061s / 1000) / 2, 0, enmRoundType.ROUND_DOWN))
                    Dim tb1_A021 As String = If(IsDBNull(dr("tb1_A021")), "", dr("tb1_A021"))
                    Dim tb1_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    Dim tb1_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim tb1_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim tb1_A071 As String = If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071"))
                    Dim tb1_A081 As String = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))
                    Dim tb1_A091 As String = If(IsDBNull(dr("tb1_A091")), "", dr("tb1_A091"))
                    Dim tb1_A101 As String = If(IsDBNull(dr("tb1_A101")), "", dr("tb1_A101"))

                    sql = "UPDATE 様式BF SET "
                    sql = sql & " A011 =  " & tb1_A011s
                    sql = sql & ",A013 =  " & tb1_A021s
                    sql = sql & ",A061 =  " & tb1_A061s
                    sql = sql & ",A063 =  " & tb1_A063s
                    ' A111 is the sum of the two capped halves. For example, 1200 + 800 stores
                    ' 2000.
                    sql = sql & ",A111 =  " & tb1_A021s + tb1_A063s
                    sql = sql & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = " & "'" & tb1_年度 & "'" & " And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    ' Text columns are only carried through with empty-string normalisation and
                    ' quote doubling; their contents are not recalculated.
                    sql = sql & ",A021 = " & "'" & Replace(tb1_A021, "'", "''") & "'"
                    sql = sql & ",A031 = " & "'" & Replace(tb1_A031, "'", "''") & "'"
                    sql = sql & ",A041 = " & "'" & Replace(tb1_A041, "'", "''") & "'"
                    sql = sql & ",A051 = " & "'" & Replace(tb1_A051, "'", "''") & "'"
                    sql = sql & ",A071 = " & "'" & Replace(tb1_A071, "'", "''") & "'"
                    sql = sql & ",A081 = " & "'" & Replace(tb1_A081, "'", "''") & "'"
                    sql = sql & ",A091 = " & "'" & Replace(tb1_A091, "'", "''") & "'"
                    sql = sql & ",A101 = " & "'" & Replace(tb1_A101, "'", "''") & "'"
                    ' The WHERE clause targets the current row's PKSEQ, so each loop pass touches
                    ' exactly one row.
                    sql = sql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                Loop

            End If

            変BF更 = True
            Exit Function

        Catch ex As Exception
            ' As in the other functions, the failure surfaces as an exception carrying the
            ' function name, never as a False return.
            Throw New Exception("変BF更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
