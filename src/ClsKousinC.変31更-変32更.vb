' Recomputes derived columns of the 様式31 and 様式32 rows for the current FiscalYear and
' PrefectureNumber. gikbn1 chooses between the one InsurerNumber and every insurer whose 保険者マスタ
' SEL is 1. Each method reads its table through _database.ExecuteSql2 and pulls further figures
' per row from other 様式 tables with Refer2. It then works the formulas in Decimal with
' _commonHelper.Round and writes them back with one UPDATE per row, keyed on PKSEQ, through
' _database.ExecuteSql. Both methods share the same filter shape, 省令8条 lookup, error wrapping and
' reader disposal.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    '全体で使う変数

    Public Function 変31更(ByVal gikbn1 As Integer) As Boolean
        ' gikbn1 = 0 selects only the InsurerNumber row, and 1 selects every insurer flagged SEL =
        ' 1. Any other value matches no row, so the method updates nothing and still returns True.
        ' It returns only True, because every failure is rethrown.
        Dim r As OdbcDataReader = Nothing
        Dim flg_seted As Boolean = False
        Dim SelectSQL As String = "select "
        SelectSQL += " tb1.PKSEQ as tb1_PKSEQ"
        SelectSQL += ",tb1.年度 as tb1_年度"
        SelectSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        SelectSQL += ",tb1.保険者番号 as tb1_保険者番号"
        SelectSQL += ",tb1.D011 as tb1_D011"
        SelectSQL += ",tb1.D012 as tb1_D012"
        SelectSQL += ",tb1.D013 as tb1_D013"
        SelectSQL += ",tb1.D014 as tb1_D014"
        SelectSQL += ",tb1.D015 as tb1_D015"
        SelectSQL += ",tb1.D021 as tb1_D021"
        SelectSQL += ",tb1.D022 as tb1_D022"
        SelectSQL += ",tb1.D023 as tb1_D023"
        SelectSQL += ",tb1.D024 as tb1_D024"
        SelectSQL += ",tb1.D025 as tb1_D025"
        SelectSQL += ",tb1.D032 as tb1_D032"
        SelectSQL += ",tb1.D034 as tb1_D034"
        SelectSQL += ",tb1.D035 as tb1_D035"
        SelectSQL += ",tb1.D041 as tb1_D041"
        SelectSQL += ",tb1.D042 as tb1_D042"
        SelectSQL += ",tb1.D043 as tb1_D043"
        SelectSQL += ",tb1.D044 as tb1_D044"
        SelectSQL += ",tb1.D045 as tb1_D045"
        SelectSQL += ",tb1.D052 as tb1_D052"
        SelectSQL += ",tb1.D052B as tb1_D052B"
        SelectSQL += ",tb1.D053 as tb1_D053"
        SelectSQL += ",tb1.D058 as tb1_D058"
        SelectSQL += ",tb1.D054 as tb1_D054"
        SelectSQL += ",tb1.D061 as tb1_D061"
        SelectSQL += ",tb1.D062 as tb1_D062"
        SelectSQL += ",tb1.D062B as tb1_D062B"
        SelectSQL += ",tb1.D063 as tb1_D063"
        SelectSQL += ",tb1.D068 as tb1_D068"
        SelectSQL += ",tb1.D064 as tb1_D064"
        SelectSQL += ",tb1.D065 as tb1_D065"
        SelectSQL += ",tb1.D066 as tb1_D066"
        SelectSQL += ",tb1.D067 as tb1_D067"
        SelectSQL += ",tb1.D101 as tb1_D101"
        SelectSQL += ",tb1.D102 as tb1_D102"
        SelectSQL += ",tb1.D103 as tb1_D103"
        SelectSQL += ",tb1.D104 as tb1_D104"
        SelectSQL += ",tb1.省令8条 as tb1_省令8条"
        SelectSQL += " from 様式31 as tb1"
        SelectSQL += "  where tb1.年度 = " & " '" & FiscalYear & "' "
        SelectSQL += " and  tb1.都道府県番号 = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 is placed into the SQL as a literal. For example, 1 gives "(( 1 = 0 and ...) or (
        ' 1= 1 and (select SEL ...) = 1))", so the first branch is always false and the subquery
        ' decides for each row.
        SelectSQL += " and " & " " & " (( " & gikbn1.ToString & " = 0"
        SelectSQL += " and tb1.保険者番号 = " & " " & InsurerNumber.ToString & ")"
        SelectSQL += " or " & " ( " & gikbn1.ToString & "= 1"
        SelectSQL += " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号"
        SelectSQL += " and HCD = tb1.保険者番号) " & " = 1)) "
        Try
            r = _database.ExecuteSql2(SelectSQL)
            ' With no matching rows the loop is skipped and the method reports success without
            ' writing anything.
            If r.HasRows Then
                While r.Read
                    ' Under Option Strict Off these are implicit conversions. A NULL column makes
                    ' the conversion throw, which ends the whole run through the Catch.
                    Dim W_年度 As Date = r("tb1_年度")
                    Dim W_都道府県番号 As Decimal = r("tb1_都道府県番号")
                    Dim W_保険者番号 As Decimal = r("tb1_保険者番号")
                    Dim W_D011 As Decimal = r("tb1_D011")
                    Dim W_D012 As Decimal = r("tb1_D012")
                    Dim W_D014 As Decimal = r("tb1_D014")
                    Dim W_D015 As Decimal = r("tb1_D015")

                    Dim W_D021 As Decimal = r("tb1_D021")
                    Dim W_D022 As Decimal = r("tb1_D022")
                    Dim W_D024 As Decimal = r("tb1_D024")
                    Dim W_D025 As Decimal = r("tb1_D025")

                    Dim W_D032 As Decimal = r("tb1_D032")
                    Dim W_D034 As Decimal = r("tb1_D034")
                    Dim W_D035 As Decimal = r("tb1_D035")
                    Dim W_D065 As Decimal = r("tb1_D065")
                    ' Every Refer2 lookup uses the same row key: year, prefecture and insurer. The
                    ' Date year is turned into text by the default Visual Basic conversion.
                    Dim W_Y055 As Decimal = Refer2("様式Y3", "Y055", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, "")

                    Dim W_Y056 As Decimal = Refer2("様式Y3", "Y056", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, "")
                    Dim W_X674 As Decimal = Refer2("様式X3", "X674", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, "")
                    ' D013 and D023 are remainders. For example, D011 = 1000, D012 = 200, D014 =
                    ' 100 and D015 = 50 give D013 = 650.
                    Dim W_D013 As Decimal = W_D011 - W_D012 - W_D014 - W_D015
                    Dim W_D023 As Decimal = W_D021 - W_D022 - W_D024 - W_D025

                    Dim W_D041 As Decimal = W_D011 + W_D021

                    Dim W_D052 As Decimal = W_Y055 + W_Y056
                    ' The column argument here is the expression X074-X174, not a single column.
                    Dim W_D052B As Decimal = Refer2("様式X3", "X074-X174", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, "")
                    ' Half of the rounded thousands of X674 is taken off before the 0.41 factor.
                    ' For example, Y055 = 100, Y056 = 165, D052B = 50 and X674 = 30000 give (165 +
                    ' 50 − 15) × 0.41 = 82, plus 100 × 0.41 = 41, so D053 = 123. Negative results
                    ' are clamped to 0.
                    Dim W_D053 As Decimal = _commonHelper.Round((W_Y056 + W_D052B - _commonHelper.Round(W_X674 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(W_Y055 * 0.41, 0, enmRoundType.ROUND_OFF)
                    If W_D053 < 0 Then W_D053 = 0
                    ' This is the same rounded thousands that appears inside D053.
                    Dim W_D058 As Decimal = _commonHelper.Round(W_X674 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Continuing the example: D052 = 265 and D058 = 30, so D054 = 265 + 50 − 123 −
                    ' 30 = 162.
                    Dim W_D054 As Decimal = W_D052 + W_D052B - W_D053 - W_D058
                    ' Each part is rounded to thousands separately. The sum can therefore differ
                    ' by one from rounding the total.
                    Dim W_D062 As Decimal = _commonHelper.Round((W_D012 + W_D022) / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(W_D032 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The ratio D053/D052 is rounded to 5 places before it multiplies D062. A zero
                    ' D052 yields 0 instead of dividing.
                    Dim W_D063 As Decimal = _commonHelper.Round((If(W_D052 = 0, 0, _commonHelper.Round(W_D053 / W_D052, 5, enmRoundType.ROUND_OFF) * W_D062)), 0, enmRoundType.ROUND_OFF)
                    ' This rate is truncated to 5 places, and D062B applies it to D052B.
                    Dim W_D066 As Decimal = If(W_D052 = 0, 0, _commonHelper.Round(W_D062 / W_D052, 5, enmRoundType.ROUND_DOWN))
                    Dim W_D062B As Decimal = _commonHelper.Round(W_D052B * W_D066, 0, enmRoundType.ROUND_OFF)
                    ' D067 = D065 / X044 from 様式X1, truncated to 5 places, or 0 when X044 is 0.
                    ' X044 is looked up once for the test and again for the division.
                    Dim W_D067 As Decimal = If(Refer2("様式X1", "X044", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, "") = 0, 0, _commonHelper.Round(W_D065 / Refer2("様式X1", "X044", "年度 = '" & W_年度 & "' And 都道府県番号 = " & W_都道府県番号 & " And 保険者番号 = " & W_保険者番号, ""), 5, enmRoundType.ROUND_DOWN))
                    ' X674/1000 is used here unrounded, unlike in D058 and D053.
                    Dim W_D068 As Decimal = _commonHelper.Round((W_X674 / 1000) * W_D067, 0, enmRoundType.ROUND_OFF)
                    Dim W_D064 As Decimal = W_D062 + W_D062B - W_D063 - W_D068
                    ' D101 and D102 clamp negative values to 0, so the percentage below never
                    ' divides by a negative.
                    Dim W_D101 As Decimal = If(W_D064 < 0, 0, W_D064)
                    Dim W_D102 As Decimal = If(W_D054 < 0, 0, W_D054)
                    ' D103 is a truncated percentage. For example, D101 = 10 and D102 = 162 give
                    ' 6.17, which becomes 6.
                    Dim W_D103 As Decimal = If(W_D102 = 0, 0, _commonHelper.Round(W_D101 / W_D102 * 100, 0, enmRoundType.ROUND_DOWN))
                    ' The string variable is reused for the UPDATE. Each Decimal is concatenated
                    ' as its text form.
                    SelectSQL = "UPDATE 様式31 SET "
                    SelectSQL += " D013 = " & W_D013
                    SelectSQL += ",D023 = " & W_D023
                    SelectSQL += ",D041 = " & W_D041
                    ' + binds tighter than &, so these sums are computed before they are joined to
                    ' the text.
                    SelectSQL += ",D042 = " & W_D012 + W_D022 + W_D032
                    SelectSQL += ",D043 = " & W_D013 + W_D023
                    SelectSQL += ",D044 = " & W_D014 + W_D024 + W_D034
                    SelectSQL += ",D045 = " & W_D015 + W_D025 + W_D035
                    SelectSQL += ",D052 = " & W_D052
                    SelectSQL += ",D052B = " & W_D052B
                    SelectSQL += ",D053 = " & W_D053
                    SelectSQL += ",D058 = " & W_D058
                    SelectSQL += ",D054 = " & W_D054
                    SelectSQL += ",D061 = " & _commonHelper.Round(W_D041 / 1000, 0, enmRoundType.ROUND_OFF)
                    SelectSQL += ",D062 = " & W_D062
                    SelectSQL += ",D062B = " & W_D062B
                    SelectSQL += ",D063 = " & W_D063
                    SelectSQL += ",D068 = " & W_D068
                    SelectSQL += ",D064 = " & W_D064
                    SelectSQL += ",D066 = " & W_D066
                    SelectSQL += ",D067 = " & W_D067
                    SelectSQL += ",D101 = " & W_D101
                    SelectSQL += ",D102 = " & W_D102
                    SelectSQL += ",D103 = " & W_D103
                    ' D104 is 0 below 3 percent and otherwise half of D101, truncated. With the
                    ' example above, D103 = 6 and D101 = 10 give 5.
                    SelectSQL += ",D104 = " & If(W_D103 < 3, 0, _commonHelper.Round(W_D101 * 0.5, 0, enmRoundType.ROUND_DOWN))
                    ' Single quotes in the 算定省令 text are doubled so the value stays inside the SQL
                    ' string literal.
                    SelectSQL += ",省令8条 = " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & W_年度 & "'" & " And TCD = " & W_都道府県番号 & " And HCD = " & W_保険者番号, ""), "'", "''") & "'"
                    ' Each row is written as soon as it is computed. If a later row fails, rows
                    ' already updated stay updated.
                    SelectSQL += " where PKSEQ = " & r("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SelectSQL)

                End While
            End If
            ' Exit Try skips the Catch, and the Finally still disposes the reader.
            flg_seted = True
            Exit Try
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変31更 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return flg_seted
    End Function
    ''' <summary>
    ''' Uses the same year, prefecture and gikbn1 filter as 変31更. It takes only PKSEQ, the key
    ''' columns and A065 from the 様式32 row. All other inputs come from 様式3, 様式X3 and 様式X1.
    ''' </summary>
    Public Function 変32更(ByVal gikbn1 As Integer) As Boolean
        Dim r As OdbcDataReader = Nothing
        Dim flg_seted As Boolean = False
        Dim SelectSQL As String = "select "
        SelectSQL += " tb1.PKSEQ as tb1_PKSEQ"
        SelectSQL += ",tb1.年度 as tb1_年度"
        SelectSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        SelectSQL += ",tb1.保険者番号 as tb1_保険者番号"
        SelectSQL += ",tb1.A075 as tb1_A075"
        SelectSQL += ",tb1.A076 as tb1_A076"
        SelectSQL += ",tb1.A079 as tb1_A079"
        SelectSQL += ",tb1.A085 as tb1_A085"
        SelectSQL += ",tb1.A086 as tb1_A086"
        SelectSQL += ",tb1.A087 as tb1_A087"
        SelectSQL += ",tb1.A088 as tb1_A088"
        SelectSQL += ",tb1.A089 as tb1_A089"
        SelectSQL += ",tb1.A091 as tb1_A091"
        SelectSQL += ",tb1.A092 as tb1_A092"
        SelectSQL += ",tb1.A093 as tb1_A093"
        SelectSQL += ",tb1.A094 as tb1_A094"
        SelectSQL += ",tb1.A095 as tb1_A095"
        SelectSQL += ",tb1.A061D as tb1_A061D"
        SelectSQL += ",tb1.A061E as tb1_A061E"
        SelectSQL += ",tb1.A062 as tb1_A062"
        SelectSQL += ",tb1.A063 as tb1_A063"
        SelectSQL += ",tb1.A064 as tb1_A064"
        SelectSQL += ",tb1.A065 as tb1_A065"
        SelectSQL += ",tb1.A066 as tb1_A066"
        SelectSQL += ",tb1.A067 as tb1_A067"
        SelectSQL += ",tb1.A068 as tb1_A068"
        SelectSQL += ",tb1.省令8条 as tb1_省令8条"
        SelectSQL += " from 様式32 as tb1"
        SelectSQL += "  where tb1.年度 = " & " '" & FiscalYear & "' "
        SelectSQL += " and  tb1.都道府県番号 = " & " " & PrefectureNumber.ToString & " "
        SelectSQL += " and " & " " & " (( " & gikbn1.ToString & " = 0"
        SelectSQL += " and tb1.保険者番号 = " & " " & InsurerNumber.ToString & ")"
        SelectSQL += " or " & " ( " & gikbn1.ToString & "= 1"
        SelectSQL += " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号"
        SelectSQL += " and HCD = tb1.保険者番号) " & " = 1)) "
        Try

            r = _database.ExecuteSql2(SelectSQL)
            If r.HasRows Then
                While r.Read
                    Dim w_年度 As Date = r("tb1_年度")
                    Dim w_都道府県番号 As Decimal = r("tb1_都道府県番号")
                    Dim w_保険者番号 As Decimal = r("tb1_保険者番号")
                    Dim w_A065 As Decimal = r("tb1_A065")
                    ' X674A and X674B feed the two thousand-unit deductions, A064 and A093.
                    Dim w_X674A As Decimal = Refer2("様式X3", "X674A", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X674B As Decimal = Refer2("様式X3", "X674B", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    '計算式　ここから
                    Dim w_A048 As Decimal = Refer2("様式3", "A048", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X193 As Decimal = Refer2("様式X3", "X193", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X194 As Decimal = Refer2("様式X3", "X194", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    ' The local names do not match the columns they fill. w_A075 (X193 + X194) is
                    ' written to A079, w_A085 to A091, and the raw X193 to A075.
                    Dim w_A075 As Decimal = w_X193 + w_X194
                    Dim w_X283 As Decimal = Refer2("様式X3", "X283", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X284 As Decimal = Refer2("様式X3", "X284", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X303 As Decimal = Refer2("様式X3", "X303", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    Dim w_X304 As Decimal = Refer2("様式X3", "X304", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    ' A089 nets the X303/X304 pair off the X283/X284 pair. For example, 500 + 300
                    ' − 100 − 200 = 500.
                    Dim w_A089 As Decimal = w_X283 + w_X284 - w_X303 - w_X304
                    Dim w_A085 As Decimal = w_A075 + w_A089
                    ' X674B is looked up again here instead of reusing w_X674B. For example,
                    ' w_A085 = 1020 and X674B = 40000 give (1020 − 20) × 0.41 = 410.
                    Dim w_A092 As Decimal = _commonHelper.Round((w_A085 - (_commonHelper.Round(Refer2("様式X3", "X674B", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "") / 1000, 0, enmRoundType.ROUND_OFF) / 2)) * 0.41, 0, enmRoundType.ROUND_OFF)
                    Dim w_A093 As Decimal = _commonHelper.Round(w_X674B / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Continuing the example: 1020 − 410 − 40 = 570.
                    Dim w_A094 As Decimal = w_A085 - w_A092 - w_A093
                    Dim w_X283X As Decimal = Refer2("様式X1", "X283X", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")

                    Dim w_X284X As Decimal = Refer2("様式X1", "X284X", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    ' A062 and A063 follow the same pattern as A085 and A092, but use the 様式X1
                    ' columns and X674A.
                    Dim w_A062 As Decimal = w_X283X + w_X284X
                    Dim w_A063 As Decimal = _commonHelper.Round((w_A062 - (_commonHelper.Round(Refer2("様式X3", "X674A", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "") / 1000, 0, enmRoundType.ROUND_OFF) / 2)) * 0.41, 0, enmRoundType.ROUND_OFF)
                    Dim w_A064 As Decimal = _commonHelper.Round(w_X674A / 1000, 0, enmRoundType.ROUND_OFF)
                    ' A065 is taken as stored in the row and is never written by this method.
                    Dim w_A066 As Decimal = w_A062 - w_A063 - w_A064 - w_A065

                    Dim w_A067 As Decimal = Refer2("様式X1", "X064X", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")

                    SelectSQL = "UPDATE 様式32 SET "
                    SelectSQL += " A075 = " & w_X193
                    SelectSQL += ",A076 = " & w_X194
                    SelectSQL += ",A079 = " & w_X193 + w_X194
                    SelectSQL += ",A085 = " & w_X283
                    SelectSQL += ",A086 = " & w_X284
                    SelectSQL += ",A087 = " & w_X303
                    SelectSQL += ",A088 = " & w_X304
                    SelectSQL += ",A089 = " & w_A089
                    SelectSQL += ",A091 = " & w_A085
                    SelectSQL += ",A092 = " & w_A092
                    SelectSQL += ",A093 = " & w_A093
                    SelectSQL += ",A094 = " & w_A094
                    ' A095 is per thousand of A048, or 0 when A048 is 0. For example, A094 = 570
                    ' and A048 = 500 give 1140.
                    SelectSQL += ",A095 = " & _commonHelper.Round(If(w_A048 = 0, 0, w_A094 / w_A048 * 1000), 0, enmRoundType.ROUND_OFF)
                    SelectSQL += ",A061D = " & w_X283X
                    SelectSQL += ",A061E = " & w_X284X
                    SelectSQL += ",A062 = " & w_A062
                    SelectSQL += ",A063 = " & w_A063
                    SelectSQL += ",A064 = " & w_A064
                    SelectSQL += ",A066 = " & w_A066
                    SelectSQL += ",A067 = " & w_A067
                    ' A068 is per thousand of A067, or 0 when A067 is 0. For example, A066 = 300
                    ' and A067 = 600 give 500.
                    SelectSQL += ",A068 = " & _commonHelper.Round(If(w_A067 = 0, 0, w_A066 / w_A067 * 1000), 0, enmRoundType.ROUND_OFF)
                    ' Quotes are doubled here, as in 変31更.
                    SelectSQL += ",省令8条 = " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "'" & " And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'"
                    SelectSQL += " where PKSEQ = " & r("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SelectSQL)

                End While
            End If
            ' Only reached when every row was updated without an exception.
            flg_seted = True
            Exit Try
        Catch ex As Exception
            Throw New Exception("変32更 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return flg_seted
    End Function

End Class
