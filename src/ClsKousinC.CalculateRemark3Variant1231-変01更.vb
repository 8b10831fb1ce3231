' This partial class holds rate formulas and a routine that recalculates stored amounts. The
' CalculateRemark3 variants pick a formula by the code in gY0304, scale gY0316 by 8/10 or 7/10,
' and truncate the result to a whole number through _commonHelper.Round. The CalculateRemark1
' variants remap code gY0302 only while gY0102 is at most 1. 変01更 reads matching rows of 様式1 for
' FiscalYear and PrefectureNumber. For each row it pulls figures from 様式Z and 様式X4 through Refer2,
' derives the A-columns in a fixed order, and writes them back with one UPDATE keyed by PKSEQ.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Because Select Case works on a Decimal, only the exact values 1 to 4 pick a formula, and
    ''' anything else, such as 1.5 or 0, returns 0. Cases 2 and 4 use the same formula. Every branch
    ''' truncates to an integer with ROUND_DOWN. For example, case 1 with gY0316 = 1234 gives 987.2
    ''' + 139.442 = 1126.642, which becomes 1126.
    ''' </summary>
    Public Function CalculateRemark3Variant1231(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal,
                            ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                ' Case 1 ignores gY0307, gY0310 and gY0312 and adds a fixed 113/1000 share of
                ' gY0316 to its 8/10 share; gY0316 = 1000 gives 800 + 113 = 913.
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                ' The guard stops a division by zero when gY0307 equals gY0310, and that case
                ' returns 0 instead of a rate.
                If gY0307 - gY0310 = 0 Then
                    Return 0
                Else
                    ' The ratio is rounded to 11 decimal places before it is applied to gY0316,
                    ' and only the final product is truncated. With gY0307 = 500, gY0310 = 100,
                    ' gY0312 = 40 and gY0316 = 1000, the ratio is (400 × 0.8 + 40) / 400 = 0.9, so
                    ' the result is 900.
                    Return _commonHelper.Round(gY0316 * _commonHelper.Round(((gY0307 - gY0310) * 8 / 10 + gY0312) / (gY0307 - gY0310), 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Values of gY0102 at or below 1, including 0 and negatives, remap codes 1 and 2 to 2 and
    ''' codes 3 and 4 to 4. Any other code, and any code when gY0102 is above 1, comes back
    ''' unchanged. For example, (1, 3) gives 4, while (2, 3) gives 3.
    ''' </summary>
    Public Function CalculateRemark1Variant1232(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 4
                Case 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        Else
            Return gY0302
        End If
    End Function

    ''' <summary>
    ''' Uses the same four formulas, the same 8/10 factor and the same zero-difference guard as
    ''' CalculateRemark3Variant1231, so the worked numbers there hold here too.
    ''' </summary>
    Public Function CalculateRemark3Variant1232(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal,
                        ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                If gY0307 - gY0310 = 0 Then
                    Return 0
                Else
                    ' With gY0307 = gY0310 already excluded, the divisor is nonzero. A negative
                    ' difference is still accepted and yields a ratio from the same formula.
                    Return _commonHelper.Round(gY0316 * _commonHelper.Round(((gY0307 - gY0310) * 8 / 10 + gY0312) / (gY0307 - gY0310), 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Uses the same mapping as CalculateRemark1Variant1232: codes 1 and 2 become 2, and codes 3
    ''' and 4 become 4, but only when gY0102 is at most 1.
    ''' </summary>
    Public Function CalculateRemark1Variant131(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 4
                Case 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        Else
            Return gY0302
        End If
    End Function

    ''' <summary>
    ''' Uses the same branch layout as the 123x variants but scales by 7/10 instead of 8/10. Case 1
    ''' with gY0316 = 1000 gives 700 + 113 = 813.
    ''' </summary>
    Public Function CalculateRemark3Variant131(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal,
                            ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                If gY0307 - gY0310 = 0 Then
                    Return 0
                Else
                    ' With the earlier numbers (gY0307 = 500, gY0310 = 100, gY0312 = 40, gY0316 =
                    ' 1000), the ratio is (400 × 0.7 + 40) / 400 = 0.8, so the result is 800.
                    Return _commonHelper.Round(gY0316 * _commonHelper.Round(((gY0307 - gY0310) * 7 / 10 + gY0312) / (gY0307 - gY0310), 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Gives the same result as the other CalculateRemark1 variants for every input pair.
    ''' </summary>
    Public Function CalculateRemark1Variant132(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 4
                Case 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        Else
            Return gY0302
        End If
    End Function

    ''' <summary>
    ''' Has formulas identical to CalculateRemark3Variant131, so both return the same value for the
    ''' same inputs.
    ''' </summary>
    Public Function CalculateRemark3Variant132(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal,
                    ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                If gY0307 - gY0310 = 0 Then
                    Return 0
                Else
                    Return _commonHelper.Round(gY0316 * _commonHelper.Round(((gY0307 - gY0310) * 7 / 10 + gY0312) / (gY0307 - gY0310), 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                Return _commonHelper.Round(gY0316 * 7 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Uses the same remapping of codes 1 to 4, limited to gY0102 at or below 1.
    ''' </summary>
    Public Function CalculateRemark1Variant141(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 4
                Case 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        Else
            Return gY0302
        End If
    End Function

    ''' <summary>
    ''' Keeps the 8/10 factor, but case 1 adds a 104/1000 share instead of 113/1000. gY0316 = 1000
    ''' gives 800 + 104 = 904, and cases 2 to 4 match the 123x variants.
    ''' </summary>
    Public Function CalculateRemark3Variant141(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal,
                    ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0316 * 104 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                If gY0307 - gY0310 = 0 Then
                    Return 0
                Else
                    Return _commonHelper.Round(gY0316 * _commonHelper.Round(((gY0307 - gY0310) * 8 / 10 + gY0312) / (gY0307 - gY0310), 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                Return _commonHelper.Round(gY0316 * 8 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns True once every selected row has been updated, and also when no row matches. Any
    ''' failure surfaces as an exception rather than a False result. gikbn1 = 0 limits the work to
    ''' InsurerNumber, gikbn1 = 1 covers insurers flagged in 保険者マスタ, and any other value matches no
    ''' rows.
    ''' </summary>
    Public Function 変01更(gikbn1 As Integer) As Boolean
        Dim OdrR As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim strSQL As String = ""
        Dim strSQL2 As String

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.年度 as tb1_年度"
        strSQL = strSQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL = strSQL & ",tb1.保険者番号 as tb1_保険者番号"
        strSQL = strSQL & ",tb1.A011 as tb1_A011"
        strSQL = strSQL & ",tb1.A012A as tb1_A012A"
        strSQL = strSQL & ",tb1.A013 as tb1_A013"
        strSQL = strSQL & ",tb1.A016 as tb1_A016"
        strSQL = strSQL & ",tb1.A017 as tb1_A017"
        strSQL = strSQL & ",tb1.A018 as tb1_A018"
        strSQL = strSQL & ",tb1.A019 as tb1_A019"
        strSQL = strSQL & ",tb1.A020 as tb1_A020"
        strSQL = strSQL & ",tb1.A021 as tb1_A021"
        strSQL = strSQL & ",tb1.A031 as tb1_A031"
        strSQL = strSQL & ",tb1.A032 as tb1_A032"
        strSQL = strSQL & ",tb1.A033 as tb1_A033"
        strSQL = strSQL & ",tb1.A033A as tb1_A033A"
        strSQL = strSQL & ",tb1.A033B as tb1_A033B"
        strSQL = strSQL & ",tb1.A034 as tb1_A034"
        strSQL = strSQL & ",tb1.A035 as tb1_A035"
        strSQL = strSQL & ",tb1.A036 as tb1_A036"
        strSQL = strSQL & ",tb1.A037 as tb1_A037"
        strSQL = strSQL & ",tb1.A037A as tb1_A037A"
        strSQL = strSQL & ",tb1.A037B as tb1_A037B"
        strSQL = strSQL & ",tb1.A038 as tb1_A038"
        strSQL = strSQL & ",tb1.A039 as tb1_A039"
        strSQL = strSQL & ",tb1.A040 as tb1_A040"
        strSQL = strSQL & ",tb1.A041 as tb1_A041"
        strSQL = strSQL & ",tb1.A041A as tb1_A041A"
        strSQL = strSQL & ",tb1.A041B as tb1_A041B"
        strSQL = strSQL & ",tb1.A042 as tb1_A042"
        strSQL = strSQL & ",tb1.A043 as tb1_A043"
        strSQL = strSQL & ",tb1.A044 as tb1_A044"
        strSQL = strSQL & ",tb1.A045 as tb1_A045"
        strSQL = strSQL & ",tb1.A045A as tb1_A045A"
        strSQL = strSQL & ",tb1.A045B as tb1_A045B"
        strSQL = strSQL & ",tb1.A046 as tb1_A046"
        strSQL = strSQL & ",tb1.A047 as tb1_A047"
        strSQL = strSQL & ",tb1.A048 as tb1_A048"
        strSQL = strSQL & ",tb1.A058 as tb1_A058"
        strSQL = strSQL & ",tb1.A059 as tb1_A059"
        strSQL = strSQL & ",tb1.A049 as tb1_A049"
        strSQL = strSQL & ",tb1.A050 as tb1_A050"
        strSQL = strSQL & ",tb1.A051 as tb1_A051"
        strSQL = strSQL & ",tb1.A052 as tb1_A052"
        strSQL = strSQL & ",tb1.A053 as tb1_A053"
        strSQL = strSQL & ",tb1.A053A as tb1_A053A"
        strSQL = strSQL & ",tb1.A054 as tb1_A054"
        strSQL = strSQL & ",tb1.A055 as tb1_A055"
        strSQL = strSQL & ",tb1.A056 as tb1_A056"
        strSQL = strSQL & ",tb1.A057 as tb1_A057"
        strSQL = strSQL & ",tb1.省令8条 as tb1_省令8条"
        strSQL = strSQL & " from 様式1 as tb1"
        ' gikbn1 is written into the SQL as a literal, so the database itself decides which branch
        ' of the OR can be true. With 0, only rows for InsurerNumber match. With 1, a row matches
        ' when the 保険者マスタ entry with the same TCD and HCD has SEL = 1. FiscalYear is compared as
        ' quoted text.
        strSQL = strSQL & "  where tb1.年度 =  '" & FiscalYear & "' " _
                & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString() _
                & "  and " & " (( " & gikbn1.ToString() & " = 0 " _
                    & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
                & "  or " & " ( " & gikbn1.ToString() & "= 1 " _
                    & " and   (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.都道府県番号 " _
                    & " and  HCD = tb1.保険者番号)" _
                    & "  = 1))" _
                & " "

        Try
            ' The reader stays open while the loop below issues one UPDATE per row through
            ' _database.ExecuteSql.
            OdrR = _database.ExecuteSql2(strSQL)

            ' An empty result skips the loop and falls through to the True return.
            If OdrR.HasRows Then
                While (OdrR.Read)
                    ' nendo is a Date, so each Refer2 and Refer condition below gets it as text by
                    ' VB's default Date-to-String conversion inside quotes.
                    Dim nendo As Date = OdrR("tb1_年度")
                    Dim tdfknum As Decimal = OdrR("tb1_都道府県番号")
                    Dim hkensyanum As Decimal = OdrR("tb1_保険者番号")

                    ' Every amount starts at 0, so a column not derived in this pass is written
                    ' back as 0 rather than keeping its stored value.
                    Dim A031 As Decimal = 0
                    Dim A032 As Decimal = 0
                    Dim A033 As Decimal = 0
                    Dim A033A As Decimal = 0
                    Dim A033B As Decimal = 0
                    Dim A034 As Decimal = 0
                    Dim A035 As Decimal = 0
                    Dim A036 As Decimal = 0
                    Dim A037 As Decimal = 0
                    Dim A037A As Decimal = 0
                    Dim A037B As Decimal = 0
                    Dim A038 As Decimal = 0
                    Dim A039 As Decimal = 0
                    Dim A040 As Decimal = 0
                    Dim A041 As Decimal = 0
                    Dim A041A As Decimal = 0
                    Dim A041B As Decimal = 0
                    Dim A042 As Decimal = 0
                    Dim A043 As Decimal = 0
                    Dim A044 As Decimal = 0
                    Dim A045 As Decimal = 0
                    Dim A045A As Decimal = 0
                    Dim A045B As Decimal = 0
                    Dim A046 As Decimal = 0
                    Dim A047 As Decimal = 0
                    Dim A048 As Decimal = 0
                    Dim A058 As Decimal = 0
                    Dim A059 As Decimal = 0
                    Dim A049 As Decimal = 0
                    Dim A050 As Decimal = 0
                    Dim A051 As Decimal = 0
                    Dim A052 As Decimal = 0
                    Dim A053 As Decimal = 0
                    Dim A053A As Decimal = 0
                    Dim A054 As Decimal = 0
                    Dim A055 As Decimal = 0
                    Dim A056 As Decimal = 0
                    Dim A057 As Decimal = 0

                    'Z044 船員組合の種別費用額
                    A031 = Refer2("様式Z", "Z044", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "") * 1000

                    'Z042C*Z049B 退職者給付拠出金（資格喪失分を除く）
                    A033A = Refer2("様式Z", "Z042C*Z049B", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "") * 1000

                    ' A033B is the part of Z042C × 1000 left after A033A, so A033A must be
                    ' computed first. With Z042C = 5 and Z042C*Z049B = 3, A033A is 3000 and A033B
                    ' is 2000, and the two always add up to Z042C × 1000.
                    A033B = Refer2("様式Z", "Z042C", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "") * 1000 - A033A

                    'Z042B 任意継続組合員等拠出金
                    A034 = Refer2("様式Z", "Z042B", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "") * 1000

                    ' A035 is not multiplied by 1000, unlike the 様式Z figures above, because A039
                    ' compares it with A031 after A031 has been divided back by 1000. Next, Z049
                    ' is read rounded to 11 places, and A032 = round((A031 − A034 − A033A − A033B)
                    ' / 1000 × Z049) × 1000. A033 takes whatever is left, so A032 + A033 + A034 +
                    ' A033A + A033B always equals A031. With A031 = 10000, A034 = 1000, A033A =
                    ' 3000, A033B = 2000 and Z049 = 0.25, A032 is 1000 and A033 is 3000.
                    A035 = Refer2("様式X4", "X222+X224+X222A", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    'Z049 分母（被保険者数）
                    Dim Z049 As Decimal = _commonHelper.Round(Refer2("様式Z", "Z049", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, ""), 11, enmRoundType.ROUND_OFF)
                    '退職者給付拠出金
                    A032 = _commonHelper.Round(((A031 - A034 - A033A - A033B) / 1000) * Z049, 0, enmRoundType.ROUND_OFF) * 1000

                    '後期高齢者支援金等 = 後期高齢者支援金等の額 - A032 - A034 - A033A - A033B
                    A033 = A031 - A032 - A034 - A033A - A033B

                    ' A036 is subtracted from the rounded A032 / 1000 to form A040.
                    A036 = Refer2("様式X4", "X222", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")

                    ' A037 and A037B stay fixed at 0, so A041 and A041B below reduce to the
                    ' rounded A033 / 1000 and A033B / 1000.
                    A037 = 0 '入力
                    ' A037A is subtracted from the rounded A033A / 1000 to form A041A.
                    A037A = Refer2("様式X4", "X222A", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A037B = 0 '入力

                    ' A038 is subtracted from the rounded A034 / 1000 to form A042. Together with
                    ' A036 and A037A, it adds up to the same three X4 columns summed into A035.
                    A038 = Refer2("様式X4", "X224", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")

                    '30振り替え
                    A039 = _commonHelper.Round(A031 / 1000, 0, enmRoundType.ROUND_OFF) - A035

                    '31振り替え
                    A040 = _commonHelper.Round(A032 / 1000, 0, enmRoundType.ROUND_OFF) - A036

                    '32振り替え
                    A041 = _commonHelper.Round(A033 / 1000, 0, enmRoundType.ROUND_OFF) - A037

                    '33A振り替え
                    A041A = _commonHelper.Round(A033A / 1000, 0, enmRoundType.ROUND_OFF) - A037A

                    '33B振り替え
                    A041B = _commonHelper.Round(A033B / 1000, 0, enmRoundType.ROUND_OFF) - A037B

                    '34振り替え
                    A042 = _commonHelper.Round(A034 / 1000, 0, enmRoundType.ROUND_OFF) - A038

                    ' A043 re-reads Z044 without the × 1000 scaling that A031 received, so it
                    ' holds the same source figure in the original unit.
                    A043 = Refer2("様式Z", "Z044", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    ' These aligned values divide by 1000 without rounding, so they keep any
                    ' fraction that the rounded differences A040 to A042 drop. For example, A032 =
                    ' 1500 gives A044 = 1.5.
                    A044 = A032 / 1000                                          '31揃え
                    A045 = A033 / 1000                                          '32揃え
                    A045A = A033A / 1000                                        '33A揃え
                    A045B = A033B / 1000                                        '33B揃え
                    A046 = A034 / 1000                                          '34揃え

                    ' The remaining 様式Z figures from here down to A057 are copied without scaling
                    ' or rounding, each read with the same year, prefecture and insurer condition.
                    A047 = Refer2("様式Z", "Z042", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A048 = Refer2("様式Z", "Z011", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A058 = Refer2("様式Z", "Z011A", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A059 = Refer2("様式Z", "Z011B", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A049 = Refer2("様式Z", "Z012", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    ' A050 and A052 are always written as 0. No source is read for them.
                    A050 = 0
                    A051 = Refer2("様式Z", "Z013", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A052 = 0
                    A053 = Refer2("様式Z", "Z014", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A053A = Refer2("様式Z", "Z014A", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A054 = Refer2("様式Z", "Z015", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A055 = Refer2("様式Z", "Z016", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    A056 = Refer2("様式Z", "Z017", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")
                    ' The column argument is an expression, so Refer2 is handed Z019-Z032 as a
                    ' difference of two columns rather than a single column name.
                    A057 = Refer2("様式Z", "Z019-Z032", "年度 = '" & nendo & "' And 都道府県番号 = " & tdfknum _
                            & " And 保険者番号 = " & hkensyanum, "")

                    ' Each Decimal is concatenated into the SET list as unquoted text, in the same
                    ' order the values were derived.
                    strSQL2 = "UPDATE 様式1 SET "
                    strSQL2 = strSQL2 & " A031 =  " & A031
                    strSQL2 = strSQL2 & ",A032 =  " & A032
                    strSQL2 = strSQL2 & ",A033 =  " & A033
                    strSQL2 = strSQL2 & ",A033A =  " & A033A
                    strSQL2 = strSQL2 & ",A033B =  " & A033B
                    strSQL2 = strSQL2 & ",A034 =  " & A034
                    strSQL2 = strSQL2 & ",A035 =  " & A035
                    strSQL2 = strSQL2 & ",A036 =  " & A036
                    strSQL2 = strSQL2 & ",A037 =  " & A037
                    strSQL2 = strSQL2 & ",A037A =  " & A037A
                    strSQL2 = strSQL2 & ",A037B =  " & A037B
                    strSQL2 = strSQL2 & ",A038 =  " & A038
                    strSQL2 = strSQL2 & ",A039 =  " & A039
                    strSQL2 = strSQL2 & ",A040 =  " & A040
                    strSQL2 = strSQL2 & ",A041 =  " & A041
                    strSQL2 = strSQL2 & ",A041A =  " & A041A
                    strSQL2 = strSQL2 & ",A041B =  " & A041B
                    strSQL2 = strSQL2 & ",A042 =  " & A042
                    strSQL2 = strSQL2 & ",A043 =  " & A043
                    strSQL2 = strSQL2 & ",A044 =  " & A044
                    strSQL2 = strSQL2 & ",A045 =  " & A045
                    strSQL2 = strSQL2 & ",A045A =  " & A045A
                    strSQL2 = strSQL2 & ",A045B =  " & A045B
                    strSQL2 = strSQL2 & ",A046 =  " & A046
                    strSQL2 = strSQL2 & ",A047 =  " & A047
                    strSQL2 = strSQL2 & ",A048 =  " & A048
                    strSQL2 = strSQL2 & ",A058 =  " & A058
                    strSQL2 = strSQL2 & ",A059 =  " & A059
                    strSQL2 = strSQL2 & ",A049 =  " & A049
                    strSQL2 = strSQL2 & ",A050 =  " & A050
                    strSQL2 = strSQL2 & ",A051 =  " & A051
                    strSQL2 = strSQL2 & ",A052 =  " & A052
                    strSQL2 = strSQL2 & ",A053 =  " & A053
                    strSQL2 = strSQL2 & ",A053A =  " & A053A
                    strSQL2 = strSQL2 & ",A054 =  " & A054
                    strSQL2 = strSQL2 & ",A055 =  " & A055
                    strSQL2 = strSQL2 & ",A056 =  " & A056
                    strSQL2 = strSQL2 & ",A057 =  " & A057
                    ' The 変更 text from 算定省令 has every single quote doubled, so a value containing
                    ' ' stays inside the quoted SQL literal.
                    strSQL2 = strSQL2 & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & nendo & "' And TCD = " & tdfknum _
                            & " And HCD = " & hkensyanum, ""), "'", "''") & "'"

                    ' Keying on the current reader row's PKSEQ means each UPDATE touches only the
                    ' 様式1 row being processed.
                    strSQL2 += " where PKSEQ = " & OdrR("tb1_PKSEQ") & ";"

                    ' Each statement runs as soon as it is built, so rows updated before a failure
                    ' stay updated when a later row throws.
                    _database.ExecuteSql(strSQL2)
                End While

            End If
            ' This point is reached both after the last row and when the query returned nothing.
            rtn = True
            Return (rtn)
        Catch ex As Exception
            ' Wraps the error with the method name as a prefix and keeps the original as
            ' InnerException for callers that log it.
            Throw New Exception("変01更 " & ex.Message, ex)
        Finally
            ' The Finally block runs after the Return inside Try as well as after a throw, so the
            ' reader is disposed on every path that opened it.
            If OdrR IsNot Nothing Then
                OdrR.Dispose()
            End If
        End Try
    End Function

End Class
