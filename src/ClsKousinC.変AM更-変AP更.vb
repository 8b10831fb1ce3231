' Recomputes derived columns in three form tables (様式AM, 様式AP2, 様式AP) for the rows chosen by
' FiscalYear, PrefectureNumber and either InsurerNumber or every insurer whose 保険者マスタ SEL is 1.
' Each method opens a reader through _database.ExecuteSql2, computes new values from each row's
' own input columns, and sends one UPDATE per row keyed by PKSEQ through _database.ExecuteSql
' while the reader is still open. A total column is recomputed only when 入力フラグ is not 1; otherwise
' the stored total is written back, and 省令8条 is refreshed from Refer. The class-level selection
' values and helpers are shared by all three methods, and any failure is rethrown with the method
' name prefixed.
Partial Public Class ClsKousinC

    '****************************************
    ' グローバル変数
    '****************************************

    Public Function 変AM更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside Try so Finally can dispose it; it stays Nothing if ExecuteSql2 throws,
        ' hence the IsNot Nothing check there.
        Dim tb1_OdbcDataReader As System.Data.Odbc.OdbcDataReader = Nothing
        ' Only ever returned as True, because every failure leaves through the Throw in Catch.
        Dim ret As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the reader is indexed by these aliases
        ' below, so a renamed alias must be renamed at both places.
        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.年度 as tb1_年度"
        sSql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql &= ",tb1.保険者番号 as tb1_保険者番号"
        sSql &= ",tb1.A101 as tb1_A101"
        sSql &= ",tb1.A102 as tb1_A102"
        sSql &= ",tb1.A201 as tb1_A201"
        sSql &= ",tb1.A202 as tb1_A202"
        sSql &= ",tb1.A203 as tb1_A203"
        sSql &= ",tb1.A204 as tb1_A204"
        sSql &= ",tb1.A205 as tb1_A205"
        sSql &= ",tb1.A206 as tb1_A206"
        sSql &= ",tb1.A207 as tb1_A207"
        sSql &= ",tb1.A208 as tb1_A208"
        sSql &= ",tb1.A209 as tb1_A209"
        sSql &= ",tb1.A210 as tb1_A210"
        sSql &= ",tb1.A211 as tb1_A211"
        sSql &= ",tb1.A212 as tb1_A212"
        sSql &= ",tb1.A301 as tb1_A301"
        sSql &= ",tb1.A302 as tb1_A302"
        sSql &= ",tb1.A303 as tb1_A303"
        sSql &= ",tb1.A304 as tb1_A304"
        sSql &= ",tb1.A305 as tb1_A305"
        sSql &= ",tb1.A306 as tb1_A306"
        sSql &= ",tb1.A307 as tb1_A307"
        sSql &= ",tb1.A308 as tb1_A308"
        sSql &= ",tb1.A309 as tb1_A309"
        sSql &= ",tb1.A310 as tb1_A310"
        sSql &= ",tb1.A311 as tb1_A311"
        sSql &= ",tb1.A312 as tb1_A312"
        sSql &= ",tb1.A404 as tb1_A404"
        sSql &= ",tb1.A405 as tb1_A405"
        sSql &= ",tb1.A406 as tb1_A406"
        sSql &= ",tb1.A407 as tb1_A407"
        sSql &= ",tb1.A414 as tb1_A414"
        sSql &= ",tb1.A415 as tb1_A415"
        sSql &= ",tb1.A416 as tb1_A416"
        sSql &= ",tb1.A417 as tb1_A417"
        sSql &= ",tb1.A424 as tb1_A424"
        sSql &= ",tb1.A425 as tb1_A425"
        sSql &= ",tb1.A426 as tb1_A426"
        sSql &= ",tb1.A427 as tb1_A427"
        sSql &= ",tb1.A434 as tb1_A434"
        sSql &= ",tb1.A435 as tb1_A435"
        sSql &= ",tb1.A436 as tb1_A436"
        sSql &= ",tb1.A437 as tb1_A437"
        sSql &= ",tb1.A444 as tb1_A444"
        sSql &= ",tb1.A445 as tb1_A445"
        sSql &= ",tb1.A446 as tb1_A446"
        sSql &= ",tb1.A447 as tb1_A447"
        sSql &= ",tb1.A454 as tb1_A454"
        sSql &= ",tb1.A455 as tb1_A455"
        sSql &= ",tb1.A456 as tb1_A456"
        sSql &= ",tb1.A457 as tb1_A457"
        sSql &= ",tb1.A464 as tb1_A464"
        sSql &= ",tb1.A466 as tb1_A466"
        sSql &= ",tb1.A601 as tb1_A601"
        sSql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sSql &= ",tb1.省令8条 as tb1_省令8条"
        sSql &= " from 様式AM as tb1"
        ' gikbn1 is pasted in as a literal, so the database evaluates "0 = 0" or "1 = 1". 0
        ' selects only InsurerNumber's row, and 1 selects every insurer in the prefecture whose
        ' 保険者マスタ row has SEL = 1. Any other value matches nothing, and the method returns True
        ' without updating. FiscalYear is compared as a quoted string; the numbers go in unquoted.
        sSql &= "  where tb1.年度 =  " & "'" & FiscalYear & "'" & " " _
        & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
        & " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " _
        & " or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where " _
        & " TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            tb1_OdbcDataReader = _database.ExecuteSql2(sSql)
            ' With no matching rows nothing is updated, and the method still reports success.
            If tb1_OdbcDataReader.HasRows Then
                ' Each row is updated as soon as it is read, on the same table the reader is still
                ' iterating.
                Do While tb1_OdbcDataReader.Read
                    'AM 
                    Dim tb1_年度 As Date = tb1_OdbcDataReader("tb1_年度")
                    ' These are implicit conversions from Object; a DBNull in any of these columns
                    ' raises InvalidCastException, which ends the whole run through Catch.
                    Dim tb1_都道府県番号 As Decimal = tb1_OdbcDataReader("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = tb1_OdbcDataReader("tb1_保険者番号")
                    Dim tb1_A101 As Decimal = tb1_OdbcDataReader("tb1_A101")
                    Dim tb1_A102 As Decimal = tb1_OdbcDataReader("tb1_A102")
                    Dim tb1_A201 As Decimal = tb1_OdbcDataReader("tb1_A201")
                    Dim tb1_A202 As Decimal = tb1_OdbcDataReader("tb1_A202")
                    Dim tb1_A203 As Decimal = tb1_OdbcDataReader("tb1_A203")
                    Dim tb1_A204 As Decimal = tb1_OdbcDataReader("tb1_A204")
                    Dim tb1_A205 As Decimal = tb1_OdbcDataReader("tb1_A205")
                    Dim tb1_A206 As Decimal = tb1_OdbcDataReader("tb1_A206")
                    Dim tb1_A207 As Decimal = tb1_OdbcDataReader("tb1_A207")
                    Dim tb1_A208 As Decimal = tb1_OdbcDataReader("tb1_A208")
                    Dim tb1_A209 As Decimal = tb1_OdbcDataReader("tb1_A209")
                    Dim tb1_A210 As Decimal = tb1_OdbcDataReader("tb1_A210")
                    Dim tb1_A211 As Decimal = tb1_OdbcDataReader("tb1_A211")
                    Dim tb1_A212 As Decimal = tb1_OdbcDataReader("tb1_A212")
                    Dim tb1_A404 As Decimal = tb1_OdbcDataReader("tb1_A404")
                    Dim tb1_A405 As Decimal = tb1_OdbcDataReader("tb1_A405")
                    Dim tb1_A406 As Decimal = tb1_OdbcDataReader("tb1_A406")
                    Dim tb1_A407 As Decimal = tb1_OdbcDataReader("tb1_A407")
                    Dim tb1_A414 As Decimal = tb1_OdbcDataReader("tb1_A414")
                    Dim tb1_A415 As Decimal = tb1_OdbcDataReader("tb1_A415")
                    Dim tb1_A416 As Decimal = tb1_OdbcDataReader("tb1_A416")
                    Dim tb1_A417 As Decimal = tb1_OdbcDataReader("tb1_A417")
                    Dim tb1_A435 As Decimal = tb1_OdbcDataReader("tb1_A435")
                    Dim tb1_A437 As Decimal = tb1_OdbcDataReader("tb1_A437")
                    Dim tb1_A444 As Decimal = tb1_OdbcDataReader("tb1_A444")
                    Dim tb1_A445 As Decimal = tb1_OdbcDataReader("tb1_A445")
                    Dim tb1_A446 As Decimal = tb1_OdbcDataReader("tb1_A446")
                    Dim tb1_A447 As Decimal = tb1_OdbcDataReader("tb1_A447")

                    ' v301–v303 are offsets from A101 and v304–v312 are offsets from A102, and
                    ' negative results are kept. For example, A201 = 120 and A101 = 100 give v301
                    ' = 20.
                    Dim v301 As Decimal = tb1_A201 - tb1_A101
                    Dim v302 As Decimal = tb1_A202 - tb1_A101
                    Dim v303 As Decimal = tb1_A203 - tb1_A101
                    Dim v304 As Decimal = tb1_A204 - tb1_A102
                    Dim v305 As Decimal = tb1_A205 - tb1_A102
                    Dim v306 As Decimal = tb1_A206 - tb1_A102
                    Dim v307 As Decimal = tb1_A207 - tb1_A102
                    Dim v308 As Decimal = tb1_A208 - tb1_A102
                    Dim v309 As Decimal = tb1_A209 - tb1_A102
                    Dim v310 As Decimal = tb1_A210 - tb1_A102
                    Dim v311 As Decimal = tb1_A211 - tb1_A102
                    Dim v312 As Decimal = tb1_A212 - tb1_A102

                    ' Per-unit ratios rounded to whole numbers with ROUND_OFF. A zero denominator
                    ' yields 0 instead of a DivideByZeroException. For example, A414 = 1250 and
                    ' A404 = 100 give 12.5 before rounding.
                    Dim v424 As Decimal = If(tb1_A404 = 0, 0, _commonHelper.Round(tb1_A414 / tb1_A404, 0, enmRoundType.ROUND_OFF))
                    Dim v425 As Decimal = If(tb1_A405 = 0, 0, _commonHelper.Round(tb1_A415 / tb1_A405, 0, enmRoundType.ROUND_OFF))
                    Dim v426 As Decimal = If(tb1_A406 = 0, 0, _commonHelper.Round(tb1_A416 / tb1_A406, 0, enmRoundType.ROUND_OFF))
                    Dim v427 As Decimal = If(tb1_A407 = 0, 0, _commonHelper.Round(tb1_A417 / tb1_A407, 0, enmRoundType.ROUND_OFF))

                    ' v434 and v436 copy A101 and A102, so they are stored back as A434/A436 and
                    ' also serve as the zero-guarded denominators of v454 and v456.
                    Dim v434 As Decimal = tb1_A101
                    Dim v436 As Decimal = tb1_A102
                    Dim v454 As Decimal = If(v434 = 0, 0, _commonHelper.Round(tb1_A444 / v434, 0, enmRoundType.ROUND_OFF))
                    Dim v455 As Decimal = If(tb1_A435 = 0, 0, _commonHelper.Round(tb1_A445 / tb1_A435, 0, enmRoundType.ROUND_OFF))
                    Dim v456 As Decimal = If(v436 = 0, 0, _commonHelper.Round(tb1_A446 / v436, 0, enmRoundType.ROUND_OFF))
                    Dim v457 As Decimal = If(tb1_A437 = 0, 0, _commonHelper.Round(tb1_A447 / tb1_A437, 0, enmRoundType.ROUND_OFF))

                    ' mm totals the three A101-based offsets, and mk is the gap between the two
                    ' per-unit figures for that group.
                    Dim mm As Decimal = v301 + v302 + v303
                    Dim mk As Decimal = v424 - v454

                    ' The result is mm × mk spread over 12 and scaled by 1/1000; the "* 1" does
                    ' not change the value. For example, mm = 60 and mk = 400 give 24000 / 12 =
                    ' 2000, then 2 after dividing by 1000.
                    Dim v529 As Decimal = _commonHelper.Round((((mm * mk) * 1) / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    ' fm scales mm by A405/A404, and it is 0 when A404 is 0. For example, mm = 60,
                    ' A405 = 50 and A404 = 100 give fm = 30.
                    Dim fm As Decimal = If(tb1_A404 = 0, 0, (mm * tb1_A405) / tb1_A404)
                    Dim fk As Decimal = v425 - v455

                    ' Same shape as v529 using fm and fk. The A404 guard gives 0, matching what fm
                    ' = 0 would already produce.
                    Dim v530 As Decimal = If(tb1_A404 = 0, 0, _commonHelper.Round((((fm * fk) * 1) / 12) / 1000, 0, enmRoundType.ROUND_OFF))

                    ' The sign test is on mm itself, not on v529 + v530. For example, offsets
                    ' totalling −5 force v569 to 0 whatever the two parts are.
                    Dim v569 As Decimal = If(v301 + v302 + v303 >= 0, v529 + v530, 0)

                    ' Second group: fm2 totals the nine A102-based offsets, and fk2 is its
                    ' per-unit gap, mirroring mm and mk.
                    Dim fm2 = (v304 + v305 + v306 + v307 + v308 + v309 + v310 + v311 + v312)
                    Dim fk2 = v426 - v456

                    Dim v579 As Decimal = _commonHelper.Round((((fm2 * fk2) * 1) / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    ' Mirrors fm/v530 for the second group: fm2 is scaled by A407/A406, multiplied
                    ' by v427 − v457, divided by 12 and 1000, and rounded. It is 0 when A406 is 0.
                    Dim v549 As Decimal = If(tb1_A406 = 0, 0, _commonHelper.Round((((fm2 * tb1_A407) / tb1_A406) * (v427 - v457) * 1) / 12 / 1000, 0, enmRoundType.ROUND_OFF))

                    ' As with v569, the total is zeroed when the fm2 offsets sum below zero,
                    ' regardless of v579 + v549.
                    Dim v589 As Decimal = If(v304 + v305 + v306 + v307 + v308 + v309 + v310 + v311 + v312 >= 0, v579 + v549, 0)

                    ' Decimals are concatenated into the statement text through VB's
                    ' culture-dependent number-to-string conversion, so the decimal separator
                    ' produced must be one the SQL accepts.
                    Dim SQL As String = "UPDATE 様式AM SET "
                    SQL &= " A301 =  " & v301
                    SQL &= ",A302 =  " & v302
                    SQL &= ",A303 =  " & v303
                    SQL &= ",A304 =  " & v304
                    SQL &= ",A305 =  " & v305
                    SQL &= ",A306 =  " & v306
                    SQL &= ",A307 =  " & v307
                    SQL &= ",A308 =  " & v308
                    SQL &= ",A309 =  " & v309
                    SQL &= ",A310 =  " & v310
                    SQL &= ",A311 =  " & v311
                    SQL &= ",A312 =  " & v312

                    SQL &= ",A424 =  " & v424
                    SQL &= ",A425 =  " & v425
                    SQL &= ",A426 =  " & v426
                    SQL &= ",A427 =  " & v427
                    SQL &= ",A434 =  " & v434
                    SQL &= ",A436 =  " & v436
                    SQL &= ",A454 =  " & v454
                    SQL &= ",A455 =  " & v455
                    SQL &= ",A456 =  " & v456
                    SQL &= ",A457 =  " & v457

                    ' The two gated group totals are stored in A464 and A466.
                    SQL &= ",A464 =  " & v569
                    SQL &= ",A466 =  " & v589

                    ' When 入力フラグ is 1, the row's existing A601 is written back unchanged.
                    ' Otherwise A601 becomes v569 + v589 floored at 0. For example, 3 + (−1) gives
                    ' 2, and −4 gives 0.
                    SQL += ",A601 =  " & If(tb1_OdbcDataReader("tb1_入力フラグ") <> 1, If(v569 + v589 >= 0, v569 + v589, 0), tb1_OdbcDataReader("tb1_A601"))
                    ' 省令8条 is taken from Refer for this row's year, prefecture and insurer. Single
                    ' quotes are doubled so the text can sit inside a SQL string literal.
                    SQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"

                    ' PKSEQ restricts the update to exactly the row just read.
                    SQL += " where PKSEQ = " & tb1_OdbcDataReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ' Reached once every row has been processed, including the zero-row case.
            ret = True
        Catch ex As Exception
            ' The original exception is kept as InnerException. Updates already sent for earlier
            ' rows were issued separately by ExecuteSql before the failure.
            Throw New Exception("変AM更 " & ex.Message, ex)
        Finally
            ' Runs on both the success and failure paths, so the reader is released even when an
            ' UPDATE throws.
            If tb1_OdbcDataReader IsNot Nothing Then
                tb1_OdbcDataReader.Dispose()
            End If
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Recomputes A014, A024 and A054 from A011, A021 and A051 for the same row selection as 変AM更,
    ''' and sets their total in A081 unless 入力フラグ is 1.
    ''' </summary>
    Public Function 変AP2更(ByVal gikbn1 As Integer) As Boolean

        Dim tb1_OdbcDataReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.年度 as tb1_年度"
        sSql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql &= ",tb1.保険者番号 as tb1_保険者番号"
        sSql &= ",tb1.A011 as tb1_A011"
        sSql &= ",tb1.A014 as tb1_A014"
        sSql &= ",tb1.A021 as tb1_A021"
        sSql &= ",tb1.A024 as tb1_A024"
        sSql &= ",tb1.A051 as tb1_A051"
        sSql &= ",tb1.A054 as tb1_A054"
        sSql &= ",tb1.A081 as tb1_A081"
        sSql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sSql &= ",tb1.省令8条 as tb1_省令8条"
        sSql &= " from 様式AP2 as tb1"
        sSql &= "  where tb1.年度 =  " & "'" & FiscalYear & "'" & " " _
        & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
        & " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " _
        & " or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where " _
        & " TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            tb1_OdbcDataReader = _database.ExecuteSql2(sSql)
            If tb1_OdbcDataReader.HasRows Then
                Do While tb1_OdbcDataReader.Read
                    'AP２ 
                    Dim tb1_年度 As Date = tb1_OdbcDataReader("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = tb1_OdbcDataReader("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = tb1_OdbcDataReader("tb1_保険者番号")
                    Dim tb1_A011 As Decimal = tb1_OdbcDataReader("tb1_A011")
                    Dim tb1_A021 As Decimal = tb1_OdbcDataReader("tb1_A021")
                    Dim tb1_A051 As Decimal = tb1_OdbcDataReader("tb1_A051")

                    ' Each value is the input in thousandths times 8/10, rounded with ROUND_DOWN
                    ' at 0 digits. For example, A011 = 123456 gives 123.456 × 8 = 987.648, then
                    ' 98.7648 before rounding.
                    Dim v014 As Decimal = _commonHelper.Round((tb1_A011 / 1000 * 8) / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim v024 As Decimal = _commonHelper.Round((tb1_A021 / 1000 * 8) / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim v054 As Decimal = _commonHelper.Round((tb1_A051 / 1000 * 8) / 10, 0, enmRoundType.ROUND_DOWN)

                    Dim SQL As String = "UPDATE 様式AP2 SET "
                    SQL &= " A014 =  " & v014
                    SQL &= ",A024 =  " & v024
                    SQL &= ",A054 =  " & v054
                    ' A081 becomes the sum of the three derived values, or keeps its stored value
                    ' when 入力フラグ is 1; unlike A601, there is no floor at 0.
                    SQL += ",A081 =  " & If(tb1_OdbcDataReader("tb1_入力フラグ") <> 1, v014 + v024 + v054, tb1_OdbcDataReader("tb1_A081"))
                    ' Same 省令8条 refresh as in 変AM更, with quotes doubled for the SQL literal.
                    SQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"

                    SQL += " where PKSEQ = " & tb1_OdbcDataReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ' True after all rows, or none, have been processed.
            ret = True
        Catch ex As Exception
            Throw New Exception("変AP2更 " & ex.Message, ex)
        Finally
            If tb1_OdbcDataReader IsNot Nothing Then
                tb1_OdbcDataReader.Dispose()
            End If
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Recomputes A013/A023/A033/A043 as differences of paired input columns for the same row
    ''' selection as 変AM更, and sets their total in A051 unless 入力フラグ is 1.
    ''' </summary>
    Public Function 変AP更(ByVal gikbn1 As Integer) As Boolean

        Dim tb1_OdbcDataReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.年度 as tb1_年度"
        sSql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql &= ",tb1.保険者番号 as tb1_保険者番号"
        sSql &= ",tb1.A011 as tb1_A011"
        sSql &= ",tb1.A012 as tb1_A012"
        sSql &= ",tb1.A013 as tb1_A013"
        sSql &= ",tb1.A021 as tb1_A021"
        sSql &= ",tb1.A022 as tb1_A022"
        sSql &= ",tb1.A023 as tb1_A023"
        sSql &= ",tb1.A031 as tb1_A031"
        sSql &= ",tb1.A032 as tb1_A032"
        sSql &= ",tb1.A033 as tb1_A033"
        sSql &= ",tb1.A041 as tb1_A041"
        sSql &= ",tb1.A042 as tb1_A042"
        sSql &= ",tb1.A043 as tb1_A043"
        sSql &= ",tb1.A051 as tb1_A051"
        sSql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sSql &= ",tb1.省令8条 as tb1_省令8条"
        sSql &= " from 様式AP as tb1"
        sSql &= "  where tb1.年度 =  " & "'" & FiscalYear & "'" & " " _
        & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
        & " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " _
        & " or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where " _
        & " TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            tb1_OdbcDataReader = _database.ExecuteSql2(sSql)
            If tb1_OdbcDataReader.HasRows Then
                Do While tb1_OdbcDataReader.Read
                    'AP 
                    Dim tb1_年度 As Date = tb1_OdbcDataReader("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = tb1_OdbcDataReader("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = tb1_OdbcDataReader("tb1_保険者番号")
                    Dim tb1_A011 As Decimal = tb1_OdbcDataReader("tb1_A011")
                    Dim tb1_A012 As Decimal = tb1_OdbcDataReader("tb1_A012")
                    Dim tb1_A021 As Decimal = tb1_OdbcDataReader("tb1_A021")
                    Dim tb1_A022 As Decimal = tb1_OdbcDataReader("tb1_A022")
                    Dim tb1_A031 As Decimal = tb1_OdbcDataReader("tb1_A031")
                    Dim tb1_A032 As Decimal = tb1_OdbcDataReader("tb1_A032")
                    Dim tb1_A041 As Decimal = tb1_OdbcDataReader("tb1_A041")
                    Dim tb1_A042 As Decimal = tb1_OdbcDataReader("tb1_A042")

                    ' Each value is the first column minus the second, and negatives are kept. For
                    ' example, A011 = 500 and A012 = 120 give v013 = 380.
                    Dim v013 As Decimal = tb1_A011 - tb1_A012
                    Dim v023 As Decimal = tb1_A021 - tb1_A022
                    Dim v033 As Decimal = tb1_A031 - tb1_A032
                    Dim v043 As Decimal = tb1_A041 - tb1_A042

                    Dim SQL As String = "UPDATE 様式AP SET "
                    SQL &= " A013 =  " & v013
                    SQL &= ",A023 =  " & v023
                    SQL &= ",A033 =  " & v033
                    SQL &= ",A043 =  " & v043
                    ' A051 is the plain sum of the four differences, so it can be negative; when
                    ' 入力フラグ is 1, the stored A051 is written back.
                    SQL += ",A051 =  " & If(tb1_OdbcDataReader("tb1_入力フラグ") <> 1, v013 + v023 + v033 + v043, tb1_OdbcDataReader("tb1_A051"))
                    SQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"

                    SQL += " where PKSEQ = " & tb1_OdbcDataReader("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs immediately, while the reader over 様式AP is still
                    ' open.
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ret = True
        Catch ex As Exception
            ' Prefixes the method name so the caller can tell which of the three recalculations
            ' failed.
            Throw New Exception("変AP更 " & ex.Message, ex)
        Finally
            If tb1_OdbcDataReader IsNot Nothing Then
                tb1_OdbcDataReader.Dispose()
            End If
        End Try
        Return ret

    End Function

End Class
