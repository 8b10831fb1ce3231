' Four functions recompute derived columns of the 様式AY, 様式BG, 様式BJ and 様式BK tables for the current
' FiscalYear and PrefectureNumber. Each one selects rows for either the single InsurerNumber
' (gikbn1 = 0) or every insurer flagged SEL = 1 in 保険者マスタ (gikbn1 = 1). It reads them through
' _database.ExecuteSql2, computes new values per row, and issues one UPDATE per row through
' _database.ExecuteSql, keyed on PKSEQ. Every row also has 省令8条 refreshed from the 算定省令 table
' through Refer. Where 入力フラグ is 1, the AY, BJ and BK functions write one total column back
' unchanged instead of recomputing it.
Partial Public Class ClsKousinC

#Region "変AY更新"

    ''' <summary>
    ''' Recomputes A013 (a percentage of A012 over A011), A031 and A033 for each selected 様式AY row.
    ''' The result is True once the loop finishes; any failure comes out as an exception, so the
    ''' False assigned below is never what a caller sees.
    ''' </summary>
    Function 変AY更(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        変AY更 = False
        Dim strBuf As String = "select "
        strBuf = strBuf & " tb1.PKSEQ as tb1_PKSEQ"
        strBuf = strBuf & ",tb1.年度 as tb1_年度"
        strBuf = strBuf & ",tb1.都道府県番号 as tb1_都道府県番号"
        strBuf = strBuf & ",tb1.保険者番号 as tb1_保険者番号"
        strBuf = strBuf & ",tb1.A011 as tb1_A011"
        strBuf = strBuf & ",tb1.A012 as tb1_A012"
        strBuf = strBuf & ",tb1.A013 as tb1_A013"
        strBuf = strBuf & ",tb1.A014 as tb1_A014"
        strBuf = strBuf & ",tb1.A021 as tb1_A021"
        strBuf = strBuf & ",tb1.A022 as tb1_A022"
        strBuf = strBuf & ",tb1.A031 as tb1_A031"
        strBuf = strBuf & ",tb1.A032 as tb1_A032"
        strBuf = strBuf & ",tb1.A033 as tb1_A033"
        strBuf = strBuf & ",tb1.入力フラグ as tb1_入力フラグ"
        strBuf = strBuf & ",tb1.省令8条 as tb1_省令8条"
        strBuf = strBuf & " from 様式AY as tb1"
        ' FiscalYear is quoted as text in the SQL, while the prefecture and insurer numbers are
        ' inserted as bare numbers.
        strBuf = strBuf & " " & " where tb1.年度 = " & " '" & FiscalYear & "'"
        strBuf = strBuf & " " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        ' gikbn1 is placed into the SQL as a literal and compared there. With 0 only
        ' InsurerNumber's rows match. With 1 the correlated subquery keeps rows whose 保険者マスタ entry
        ' has SEL = 1. Any other value makes both branches false and selects no rows.
        strBuf = strBuf & " " & " and " & " (( " & gikbn1.ToString() & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString()
        strBuf = strBuf & ")" & "  or " & " ( " & gikbn1.ToString() & "= 1 " & " and " & "  "
        strBuf = strBuf & "(select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)" & "  = 1))"
        strBuf = strBuf & " "

        Try
            ' All UPDATEs are issued while this reader is still being iterated, one statement per
            ' row read.
            dr = _database.ExecuteSql2(strBuf)

            If dr.HasRows Then
                Do While dr.Read
                    'キー取得項目(where)
                    Dim KEY年度 As Date = dr("tb1_年度")
                    Dim KEY都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim KEY保険者番号 As Decimal = dr("tb1_保険者番号")

                    '更新項目(set)
                    Dim A011 As Decimal = dr("tb1_A011")
                    Dim A012 As Decimal = dr("tb1_A012")
                    ' A014 is rounded to 2 decimals before it is compared against the 15-decimal
                    ' rate below.
                    Dim A014 As Decimal = _commonHelper.Round(CDec(dr("tb1_A014")), 2, enmRoundType.ROUND_OFF)
                    Dim A021 As Decimal = dr("tb1_A021")
                    Dim A022 As Decimal = dr("tb1_A022")
                    Dim A032 As Decimal = dr("tb1_A032")
                    Dim w_A031 As Decimal
                    Dim w_R05 As Decimal
                    Dim cA013 As String

                    ' When A011 is 0 the rate is forced to 0 rather than dividing by zero.
                    If A011 = 0 Then
                        w_R05 = _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)
                    Else
                        ' The rate is the percentage A012 * 100 / A011, kept to 15 decimals; for
                        ' example A011 = 200 and A012 = 30 give 15.
                        w_R05 = _commonHelper.Round(A012 * 100 / A011, 15, enmRoundType.ROUND_OFF)
                    End If
                    ' A013 is stored as text formatted by Cn_DigitFormat, which is why it is
                    ' quoted in the UPDATE.
                    cA013 = w_R05.ToString(Cn_DigitFormat)

                    ' A031 is the excess of the rate over A014 applied back to A011; for example
                    ' rate 15, A014 12.5 and A011 200 give (2.5 * 200 / 100) = 5. Otherwise A031
                    ' is 0.
                    If w_R05 > A014 Then
                        If A011 <> 0 Then
                            w_A031 = _commonHelper.Round((w_R05 - A014) * A011 / 100, 0, enmRoundType.ROUND_OFF)
                        Else
                            w_A031 = 0
                        End If
                    Else
                        w_A031 = 0
                    End If

                    Dim w_8jyo As String = Refer("算定省令", "変更", "NENDO = '" & KEY年度 & "' And TCD = " & KEY都道府県番号 & " And HCD = " & KEY保険者番号, "")
                    Dim strSql As String = "UPDATE 様式AY SET "

                    strSql = strSql & " A013 =  '" & cA013 & "'"
                    ' The A033 written next follows a worked path such as A031 = 5 and A032 =
                    ' 40000, giving 5 * 40000 * 10 / 10 / 2 / 1000 = 100 when the conditions hold.
                    ' Otherwise it is 0. When 入力フラグ is 1, the stored A033 is written back
                    ' unchanged.
                    strSql = strSql & ",A031 =  " & w_A031
                    '2015/8/28 入力フラグを使って更新すべき項目を制御
                    '取り込んだA013がA014よりも大きい、かつA021<A022ならA013とA014との差(15桁目まで)を使って「要介護者に重度加算を加算した加算率」を算定
                    strSql = strSql & ",A033 =  " & If(dr("tb1_入力フラグ") <> 1, If(w_R05 > A014 And A021 < A022, _commonHelper.Round(w_A031 * A032 * 10 / 10 / 2 / 1000, 0, enmRoundType.ROUND_OFF), 0), dr("tb1_A033"))
                    ' The 算定省令 value is quote-doubled so an apostrophe in it cannot end the SQL
                    ' string literal.
                    strSql = strSql & ",省令8条 =  '" & Replace(w_8jyo, "'", "''") & "'"
                    ' Each UPDATE targets exactly one row through the PKSEQ that was read with it.
                    strSql = strSql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)
                Loop
            End If

            Return True
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変AY更 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself failed, so the check avoids disposing a
            ' reader that was never created.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

#End Region

#Region "変BG更新"

    ''' <summary>
    ''' Recomputes A011 and A013 for each selected 様式BG row and rewrites the four text columns A021
    ''' to A051.
    ''' </summary>
    Function 変BG更(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        変BG更 = False
        Dim strBuf As String = "select "
        strBuf = strBuf & " tb1.PKSEQ as tb1_PKSEQ"
        strBuf = strBuf & ",tb1.年度 as tb1_年度"
        strBuf = strBuf & ",tb1.都道府県番号 as tb1_都道府県番号"
        strBuf = strBuf & ",tb1.保険者番号 as tb1_保険者番号"
        strBuf = strBuf & ",tb1.A011 as tb1_A011"
        strBuf = strBuf & ",tb1.A012 as tb1_A012"
        strBuf = strBuf & ",tb1.A013 as tb1_A013"
        strBuf = strBuf & ",tb1.A022 as tb1_A022"
        strBuf = strBuf & ",tb1.A032 as tb1_A032"
        strBuf = strBuf & ",tb1.A042 as tb1_A042"
        strBuf = strBuf & ",tb1.A052 as tb1_A052"
        strBuf = strBuf & ",tb1.省令8条 as tb1_省令8条"
        strBuf = strBuf & ",tb1.A021 as tb1_A021"
        strBuf = strBuf & ",tb1.A031 as tb1_A031"
        strBuf = strBuf & ",tb1.A041 as tb1_A041"
        strBuf = strBuf & ",tb1.A051 as tb1_A051"
        strBuf = strBuf & " from 様式BG as tb1"
        strBuf = strBuf & " " & " where tb1.年度 = " & " '" & FiscalYear & "'"
        strBuf = strBuf & " " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        strBuf = strBuf & " " & " and " & " (( " & gikbn1.ToString() & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString()
        strBuf = strBuf & ")" & "  or " & " ( " & gikbn1.ToString() & "= 1 " & " and " & "  "
        strBuf = strBuf & "(select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)" & "  = 1))"
        strBuf = strBuf & " "

        Try
            dr = _database.ExecuteSql2(strBuf)

            If dr.HasRows Then
                Do While dr.Read
                    'キー取得項目(where)
                    Dim KEY年度 As Date = dr("tb1_年度")
                    Dim KEY都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim KEY保険者番号 As Decimal = dr("tb1_保険者番号")

                    '更新項目(set)
                    Dim A012 As Decimal = dr("tb1_A012")
                    Dim A022 As Decimal = dr("tb1_A022")
                    Dim A032 As Decimal = dr("tb1_A032")
                    Dim A042 As Decimal = dr("tb1_A042")
                    Dim A052 As Decimal = dr("tb1_A052")
                    ' A011 is the plain sum of the four amounts A022, A032, A042 and A052.
                    Dim w_A011 As Decimal = A022 + A032 + A042 + A052
                    ' These four text columns are written back with their own values, so a
                    ' database NULL in any of them is stored as an empty string instead.
                    Dim w_A021 As String = If(IsDBNull(dr("tb1_A021")), "", dr("tb1_A021"))
                    Dim w_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    Dim w_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim w_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))

                    Dim w_8jyo As String = Refer("算定省令", "変更", "NENDO = '" & KEY年度 & "' And TCD = " & KEY都道府県番号 & " And HCD = " & KEY保険者番号, "")
                    Dim strSql As String = "UPDATE 様式BG SET "

                    strSql = strSql & " A011 =  " & w_A011
                    ' A013 is A011 in thousands, rounded down and capped by A012. For example,
                    ' A011 = 12500 gives 12, unless A012 is below 12.5; with A012 = 10 the value
                    ' 10 is written as is.
                    strSql = strSql & ",A013 =  " & If(w_A011 / 1000 > A012, A012, _commonHelper.Round(w_A011 / 1000, 0, enmRoundType.ROUND_DOWN))
                    strSql = strSql & ",省令8条 =  '" & Replace(w_8jyo, "'", "''") & "'"

                    ' Each text value is quote-doubled before it is embedded, as with 省令8条.
                    strSql = strSql & ",A021 = '" & Replace(w_A021, "'", "''") & "'"
                    strSql = strSql & ",A031 = '" & Replace(w_A031, "'", "''") & "'"
                    strSql = strSql & ",A041 = '" & Replace(w_A041, "'", "''") & "'"
                    strSql = strSql & ",A051 = '" & Replace(w_A051, "'", "''") & "'"

                    strSql = strSql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)
                Loop
            End If

            Return True
        Catch ex As Exception
            Throw New Exception("変BG更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

#End Region

#Region "変BJ更新"

    ''' <summary>
    ''' Recomputes A011, A021, A022 and A023 for each selected 様式BJ row, using a code taken from
    ''' 様式X1.X024 for the same year, prefecture and insurer.
    ''' </summary>
    Function 変BJ更(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        変BJ更 = False
        Dim strBuf As String = "select "
        strBuf = strBuf & " tb1.PKSEQ as tb1_PKSEQ"
        strBuf = strBuf & ",tb1.年度 as tb1_年度"
        strBuf = strBuf & ",tb1.都道府県番号 as tb1_都道府県番号"
        strBuf = strBuf & ",tb1.保険者番号 as tb1_保険者番号"
        strBuf = strBuf & ",tb1.A011 as tb1_A011"
        strBuf = strBuf & ",tb1.A021 as tb1_A021"
        strBuf = strBuf & ",tb1.A022 as tb1_A022"
        strBuf = strBuf & ",tb1.A023 as tb1_A023"
        strBuf = strBuf & ",tb1.入力フラグ as tb1_入力フラグ"
        strBuf = strBuf & ",tb1.A032 as tb1_A032"
        strBuf = strBuf & ",tb1.A042 as tb1_A042"
        strBuf = strBuf & ",tb1.A052 as tb1_A052"
        strBuf = strBuf & ",tb1.A062 as tb1_A062"
        strBuf = strBuf & ",tb1.A072 as tb1_A072"
        strBuf = strBuf & ",tb1.A082 as tb1_A082"
        strBuf = strBuf & ",tb1.省令8条 as tb1_省令8条"
        strBuf = strBuf & " from 様式BJ as tb1"
        strBuf = strBuf & " " & " where tb1.年度 = " & " '" & FiscalYear & "'"
        strBuf = strBuf & " " & "  and  " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        strBuf = strBuf & " " & "  and  " & " (( " & gikbn1.ToString() & " = 0 " & "  and  " & " tb1.保険者番号 =  " & InsurerNumber.ToString()
        strBuf = strBuf & ")" & "  or " & " ( " & gikbn1.ToString() & "= 1 " & "  and   " & " "
        strBuf = strBuf & "(select SEL from 保険者マスタ where " & "TCD = tb1.都道府県番号 " & "  and  " & " HCD = tb1.保険者番号)" & "  = 1))"
        strBuf = strBuf & " "

        Try
            dr = _database.ExecuteSql2(strBuf)

            If dr.HasRows Then
                Do While dr.Read
                    'キー取得項目(where)
                    Dim KEY年度 As Date = dr("tb1_年度")
                    Dim KEY都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim KEY保険者番号 As Decimal = dr("tb1_保険者番号")

                    '更新項目(set)
                    Dim A032 As Decimal = dr("tb1_A032")
                    Dim A042 As Decimal = dr("tb1_A042")
                    Dim A052 As Decimal = dr("tb1_A052")
                    Dim A062 As Decimal = dr("tb1_A062")
                    Dim A072 As Decimal = dr("tb1_A072")
                    Dim A082 As Decimal = dr("tb1_A082")

                    '摘要コード取得
                    Dim w_Tekiyou As Decimal = Refer2("様式X1", "X024", "年度 = '" & KEY年度 & "' And 都道府県番号 = " & KEY都道府県番号 & " And 保険者番号 = " & KEY保険者番号, "")

                    'A021を求める
                    Dim w_A021 As Decimal
                    ' w_A0212 becomes the cap taken from 様式BJTBL01.TBL01: the row whose SH..EH
                    ' range contains the X024 code and whose NENDO matches the row's year.
                    Dim w_A0212 As Decimal

                    ' A021 is the sum of the six amounts in thousands, rounded; for example a sum
                    ' of 12400 gives 12.
                    w_A021 = _commonHelper.Round((A032 + A042 + A052 + A062 + A072 + A082) / 1000, 0, enmRoundType.ROUND_OFF)

                    'A022
                    If w_A021 > 0 Then
                        '加算テーブル01から取得
                        w_A0212 = Refer2("様式BJTBL01", "TBL01", w_Tekiyou & " >= SH And " & w_Tekiyou & " <= EH And NENDO = '" & KEY年度 & "'", "")
                    Else
                        ' When A021 is 0 or less, the cap lookup is skipped and the cap is 0.
                        w_A0212 = 0
                    End If

                    Dim w_8jyo As String = Refer("算定省令", "変更", "NENDO = '" & KEY年度 & "' And TCD = " & KEY都道府県番号 & " And HCD = " & KEY保険者番号, "")
                    Dim strSql As String = "UPDATE 様式BJ SET "

                    ' A011 receives the X024 code itself.
                    strSql = strSql & " A011 =  " & w_Tekiyou
                    strSql = strSql & ",A021 =  " & w_A021
                    ' A022 stores the cap. The A023 below is the smaller of A021 and the cap, for
                    ' example A021 = 12 with cap 8 gives 8, unless 入力フラグ is 1, in which case the
                    ' stored A023 is kept.
                    strSql = strSql & ",A022 =  " & w_A0212

                    '2015/8/19 入力フラグを使って更新すべき項目を制御
                    strSql = strSql & ",A023 =  " & If(dr("tb1_入力フラグ") <> 1, If(w_A021 >= w_A0212, w_A0212, w_A021), dr("tb1_A023"))
                    strSql = strSql & ",省令8条 =  '" & Replace(w_8jyo, "'", "''") & "'"
                    strSql = strSql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)
                Loop
            End If

            Return True
        Catch ex As Exception
            Throw New Exception("変BJ更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

#End Region

#Region "変BK更新"

    ''' <summary>
    ''' Recomputes the derived columns A011, A033, A043, A052, A062, A063, A072, A081 and A095 for
    ''' each selected 様式BK row.
    ''' </summary>
    Function 変BK更(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        変BK更 = False
        Dim strBuf As String = "select "
        strBuf = strBuf & " tb1.PKSEQ as tb1_PKSEQ"
        strBuf = strBuf & ",tb1.年度 as tb1_年度"
        strBuf = strBuf & ",tb1.都道府県番号 as tb1_都道府県番号"
        strBuf = strBuf & ",tb1.保険者番号 as tb1_保険者番号"
        strBuf = strBuf & ",tb1.A011 as tb1_A011"
        strBuf = strBuf & ",tb1.A031 as tb1_A031"
        strBuf = strBuf & ",tb1.A032 as tb1_A032"
        strBuf = strBuf & ",tb1.A033 as tb1_A033"
        strBuf = strBuf & ",tb1.A041 as tb1_A041"
        strBuf = strBuf & ",tb1.A042 as tb1_A042"
        strBuf = strBuf & ",tb1.A043 as tb1_A043"
        strBuf = strBuf & ",tb1.A051 as tb1_A051"
        strBuf = strBuf & ",tb1.A052 as tb1_A052"
        strBuf = strBuf & ",tb1.A061 as tb1_A061"
        strBuf = strBuf & ",tb1.A062 as tb1_A062"
        strBuf = strBuf & ",tb1.A063 as tb1_A063"
        strBuf = strBuf & ",tb1.A071 as tb1_A071"
        strBuf = strBuf & ",tb1.A072 as tb1_A072"
        strBuf = strBuf & ",tb1.A081 as tb1_A081"
        strBuf = strBuf & ",tb1.A091 as tb1_A091"
        strBuf = strBuf & ",tb1.A092 as tb1_A092"
        strBuf = strBuf & ",tb1.A093 as tb1_A093"
        strBuf = strBuf & ",tb1.A094 as tb1_A094"
        strBuf = strBuf & ",tb1.A095 as tb1_A095"
        strBuf = strBuf & ",tb1.入力フラグ as tb1_入力フラグ"
        strBuf = strBuf & ",tb1.省令8条 as tb1_省令8条"
        strBuf = strBuf & " from 様式BK as tb1"
        strBuf = strBuf & " " & " where tb1.年度 = " & " '" & FiscalYear & "'"
        strBuf = strBuf & " " & "  and  " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        strBuf = strBuf & " " & "  and  " & " (( " & gikbn1.ToString() & " = 0 " & "  and  " & " tb1.保険者番号 =  " & InsurerNumber.ToString()
        strBuf = strBuf & ")" & "  or " & " ( " & gikbn1.ToString() & "= 1 " & "  and   " & " "
        strBuf = strBuf & "(select SEL from 保険者マスタ where " & "TCD = tb1.都道府県番号 " & "  and  " & " HCD = tb1.保険者番号)" & "  = 1))"
        strBuf = strBuf & " "

        Try
            dr = _database.ExecuteSql2(strBuf)

            If dr.HasRows Then
                Do While dr.Read
                    'キー取得項目(where)
                    Dim KEY年度 As Date = dr("tb1_年度")
                    Dim KEY都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim KEY保険者番号 As Decimal = dr("tb1_保険者番号")

                    '更新項目(set)
                    Dim A031 As Decimal = dr("tb1_A031")
                    Dim A032 As Decimal = dr("tb1_A032")
                    Dim A041 As Decimal = dr("tb1_A041")
                    Dim A042 As Decimal = dr("tb1_A042")
                    Dim A051 As Decimal = dr("tb1_A051")
                    Dim A061 As Decimal = dr("tb1_A061")
                    Dim A071 As Decimal = dr("tb1_A071")
                    Dim A091 As Decimal = dr("tb1_A091")
                    Dim A092 As Decimal = dr("tb1_A092")
                    Dim A093 As Decimal = dr("tb1_A093")
                    ' After these reads, the X024 code from 様式X1 selects the 様式BKTBL01 row whose
                    ' SH..EH range contains it for the year. That TBL01 value is the cap A062, but
                    ' only when A061 is positive; otherwise the cap is 0. A063 then takes the
                    ' smaller of A061 and A062; for example A061 = 40 with cap 30 gives 30.
                    Dim A094 As Decimal = dr("tb1_A094")

                    '摘要コード取得
                    Dim w_Tekiyou As Decimal = Refer2("様式X1", "X024", "年度 = '" & KEY年度 & "' And 都道府県番号 = " & KEY都道府県番号 & " And 保険者番号 = " & KEY保険者番号, "")

                    '【係数A(A033)】
                    Dim A033 As Decimal = A031 - A032
                    ' A033 and A043 are plain differences (A031 - A032 and A041 - A042) with no
                    ' rounding and no floor at zero. A052 and A072 then copy A051 and A071
                    ' directly.
                    Dim A043 As Decimal = A041 - A042
                    '【月額加算単位数 (A052)】
                    Dim A052 As Decimal = A051

                    '【単位数上限額(A062)】
                    Dim A062 As Decimal
                    'A062
                    A062 = If(A061 > 0, Refer2("様式BKTBL01", "TBL01", w_Tekiyou & " >= SH And " & w_Tekiyou & " <= EH And NENDO = '" & KEY年度 & "'", ""), 0)

                    '【月額加算単位数 (A063)】
                    Dim A063 As Decimal
                    'A063
                    A063 = If(A062 >= A061, A061, A062)

                    '【要支援者に対する月額請求上限単位数 (A072)】
                    Dim A072 As Decimal = A071

                    '【加算率 (A095)】
                    Dim A095 As Decimal
                    ' A095 is the sum of A091 to A094 in thousands, rounded down; for example a
                    ' sum of 3999 gives 3.
                    A095 = _commonHelper.Round((A091 + A092 + A093 + A094) / 1000, 0, enmRoundType.ROUND_DOWN)

                    Dim w_8jyo As String = Refer("算定省令", "変更", "NENDO = '" & KEY年度 & "' And TCD = " & KEY都道府県番号 & " And HCD = " & KEY保険者番号, "")
                    Dim strSql As String = "UPDATE 様式BK SET "

                    strSql = strSql & " A011 =  " & w_Tekiyou
                    strSql = strSql & ",A033 =  " & A033
                    strSql = strSql & ",A043 =  " & A043
                    strSql = strSql & ",A052 =  " & A052
                    strSql = strSql & ",A062 =  " & A062
                    strSql = strSql & ",A063 =  " & A063
                    ' The A081 written next is the total A033 + A043 + A052 + A063 + A072 + A095
                    ' computed in this pass; for example 2 + 1 + 50 + 30 + 10 + 3 = 96. When 入力フラグ
                    ' is 1, the stored A081 is written back instead.
                    strSql = strSql & ",A072 =  " & A072

                    '2015/8/28 入力フラグを使って更新すべき項目を制御
                    strSql = strSql & ",A081 =  " & If(dr("tb1_入力フラグ") <> 1, A033 + A043 + A052 + A063 + A072 + A095, dr("tb1_A081"))

                    strSql = strSql & ",A095 =  " & A095
                    strSql = strSql & ",省令8条 =  '" & Replace(w_8jyo, "'", "''") & "'"
                    strSql = strSql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' A failure on any row's UPDATE ends the loop through the Catch, and rows
                    ' before it stay updated.
                    _database.ExecuteSql(strSql)
                Loop
            End If

            Return True
        Catch ex As Exception
            Throw New Exception("変BK更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

#End Region

End Class
