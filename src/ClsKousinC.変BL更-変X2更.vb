' Recomputes derived columns in the 様式BL, 様式X1 and 様式X3 tables for one fiscal year and prefecture,
' one row at a time. Each of the three functions follows the same path: build a SELECT filtered by
' the class members FiscalYear, PrefectureNumber and InsurerNumber plus the gikbn1 switch, read
' rows through the OdbcDataReader from _database.ExecuteSql2, compute new values from the row and
' from Refer2/Refer lookups in other tables, and send one UPDATE per row keyed by PKSEQ through
' _database.ExecuteSql. 変BL更 takes a divisor from 様式X1.X064X, which 変X1更 rewrites, so calling 変X1更
' first lets 様式BL use the refreshed value. Errors are rethrown with the function name prefixed, so
' each call either returns True or throws.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    '***** 2020/11/26 --

    Public Function 変BL更(gikbn1 As Integer) As Boolean

        '***********************************************************************
        '*　機能　　：様式BLの計算項目を更新
        '*　　　　　：変更後計算式を適用
        '*　引数　　：gikbn1　0:指定保険者、1:選択された保険者
        '*　戻値　　：True:正常終了
        '*　備考　　：
        '***********************************************************************
        Dim rtn As Boolean = False
        Dim wstrsql As String
        Dim wstrsql2 As String
        Dim dr1 As OdbcDataReader = Nothing

        wstrsql = "select "
        wstrsql = wstrsql & " tb1.PKSEQ as tb1_PKSEQ"
        wstrsql = wstrsql & ",tb1.年度 as tb1_年度"
        wstrsql = wstrsql & ",tb1.都道府県番号 as tb1_都道府県番号"
        wstrsql = wstrsql & ",tb1.保険者番号 as tb1_保険者番号"
        wstrsql = wstrsql & ",tb1.A051 as tb1_A051"
        wstrsql = wstrsql & ",tb1.A061 as tb1_A061"
        wstrsql = wstrsql & ",tb1.A062 as tb1_A062"
        wstrsql = wstrsql & ",tb1.A071 as tb1_A071"
        wstrsql = wstrsql & ",tb1.A072 as tb1_A072"
        wstrsql = wstrsql & ",tb1.A081 as tb1_A081"
        wstrsql = wstrsql & ",tb1.A082 as tb1_A082"
        wstrsql = wstrsql & ",tb1.A091 as tb1_A091"
        wstrsql = wstrsql & ",tb1.A092 as tb1_A092"
        wstrsql = wstrsql & ",tb1.A101 as tb1_A101"
        wstrsql = wstrsql & ",tb1.A102 as tb1_A102"
        wstrsql = wstrsql & ",tb1.A103 as tb1_A103"
        wstrsql = wstrsql & ",tb1.A104 as tb1_A104"
        wstrsql = wstrsql & ",tb1.A111 as tb1_A111"
        wstrsql = wstrsql & ",tb1.A112 as tb1_A112"
        wstrsql = wstrsql & ",tb1.A113 as tb1_A113"
        wstrsql = wstrsql & ",tb1.A114 as tb1_A114"
        wstrsql = wstrsql & ",tb1.A121 as tb1_A121"
        wstrsql = wstrsql & ",tb1.A122 as tb1_A122"
        wstrsql = wstrsql & ",tb1.A123 as tb1_A123"
        wstrsql = wstrsql & ",tb1.A124 as tb1_A124"
        wstrsql = wstrsql & ",tb1.入力フラグ as tb1_入力フラグ"
        wstrsql = wstrsql & ",tb1.省令8条 as tb1_省令8条"
        wstrsql = wstrsql & " from 様式BL as tb1"
        ' gikbn1 is pasted into the SQL as a literal, so the database picks the branch: 0 keeps
        ' only the row of InsurerNumber, and 1 keeps every insurer of this prefecture whose
        ' 保険者マスタ.SEL is 1. Any other value matches neither branch, so no rows are read and the
        ' function still returns True.
        wstrsql = wstrsql & "  where tb1.年度 = " & " '" & FiscalYear & "' " & "  and   " & "tb1.都道府県番号 =  " & PrefectureNumber.ToString & "   and   " & "" &
            "(( " & gikbn1.ToString & " = 0   and   tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  " &
            "( " & gikbn1.ToString & "= 1   and   " &
            " (select SEL from 保険者マスタ where TCD = tb1.都道府県番号   and   HCD = tb1.保険者番号)  = 1)) "
        Try
            ' ExecuteSql2 returns an open reader, and each row's UPDATE is sent through ExecuteSql
            ' while that reader is still positioned on the row.
            dr1 = _database.ExecuteSql2(wstrsql)
            ' With no matching rows, nothing is updated and the result is still True.
            If dr1.HasRows = True Then

                Do While dr1.Read = True
                    '基本情報
                    Dim w_年度 As Date = dr1("tb1_年度")
                    ' The row's year, prefecture and insurer form the key for every Refer2 and
                    ' Refer lookup below. Each row's derived values therefore come from the same
                    ' insurer's records in 様式X1, 様式32, 様式3 and 算定省令.
                    Dim w_都道府県番号 As Decimal = dr1("tb1_都道府県番号")
                    Dim w_保険者番号 As Decimal = dr1("tb1_保険者番号")

                    Dim tb1_A062 As Decimal = dr1("tb1_A062")
                    Dim tb1_A071 As Decimal = dr1("tb1_A071")
                    Dim tb1_A081 As Decimal = dr1("tb1_A081")
                    Dim tb1_A091 As Decimal = dr1("tb1_A091")
                    Dim tb1_A101 As Decimal = dr1("tb1_A101")

                    Dim tb1_A111 As Decimal = dr1("tb1_A111")
                    Dim tb1_A112 As Decimal = dr1("tb1_A112")
                    Dim tb1_A121 As Decimal = dr1("tb1_A121")
                    Dim tb1_A122 As Decimal = dr1("tb1_A122")
                    Dim tb1_A123 As Decimal = dr1("tb1_A123")


                    '２．基礎表
                    '計算    
                    '(1)KEY
                    Dim r1_基礎表2KEY As Decimal = Refer2("様式X1", "X064X", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")

                    ' The divisor read from 様式X1.X064X on the line above is also written back to
                    ' A061. Claim counts are the raw values divided by 1000 and truncated: A071 =
                    ' 12,345 gives 12.
                    Dim r1_小規模多機能の請求件数 As Decimal = _commonHelper.Round(tb1_A071 / 1000, 0, enmRoundType.ROUND_DOWN)
                    Dim r1_認知症対応型通所介護の請求件数 As Decimal = _commonHelper.Round(tb1_A081 / 1000, 0, enmRoundType.ROUND_DOWN)
                    Dim r1_看護小規模多機能の請求件数 As Decimal = _commonHelper.Round(tb1_A091 / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' The unit price falls back to 0 when the divisor is 0, which avoids dividing
                    ' by zero. Example: 様式32.A066 = 300, A062 = 50 and divisor 7 give 15,000 / 7 =
                    ' 2,142.86, truncated to 2,142.
                    Dim r1_小規模多機能の単価 As Decimal = If(r1_基礎表2KEY = 0, 0, _commonHelper.Round(Refer2("様式32", "A066", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "") * tb1_A062 / r1_基礎表2KEY, 0, enmRoundType.ROUND_DOWN))

                    ' Average of 様式3.A056, the price just computed and 様式32.A094, truncated. For
                    ' example, 1,000 + 2,142 + 859 = 4,001, halved to 2,000.5, is stored as 2,000
                    ' in A102. It is the divisor for the ratio that follows.
                    Dim r1_看護小規模多機能の単価 As Decimal = _commonHelper.Round((Refer2("様式3", "A056", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "") + r1_小規模多機能の単価 + Refer2("様式32", "A094", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")) * 1 / 2, 0, enmRoundType.ROUND_DOWN)


                    ' 計算
                    Dim r2_訪問介護割合 As Decimal = If(r1_看護小規模多機能の単価 = 0, 0, _commonHelper.Round(_commonHelper.Round(tb1_A101 / 1000, 0, enmRoundType.ROUND_DOWN) / r1_看護小規模多機能の単価 * 100, 0, enmRoundType.ROUND_DOWN))

                    ' The ratio on the line above is floor(A101/1000) as a truncated percentage of
                    ' that price, and 0 when the price is 0. With A101 = 500,000 and price 2,000:
                    ' 500 / 2,000 × 100 = 25.
                    Dim r2_訪問介護の費用額 As Decimal = _commonHelper.Round(tb1_A101 / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' The amount is tiered by the ratio. A ratio of 30 or more keeps the full
                    ' amount, 20 to 29 keeps 95%, 10 to 19 keeps 90%, 3 to 9 keeps 80%, and below
                    ' 3 gives 0; each result is truncated. In the example, ratio 25 and amount 500
                    ' give 500 × 9.5 / 10 = 475.
                    Dim r2_訪問介護３０割合 As Decimal = If(r2_訪問介護割合 >= 30, r2_訪問介護の費用額,
                                                 If(r2_訪問介護割合 >= 20, _commonHelper.Round(r2_訪問介護の費用額 * 9.5 / 10, 0, enmRoundType.ROUND_DOWN),
                                                  If(r2_訪問介護割合 >= 10, _commonHelper.Round(r2_訪問介護の費用額 * 9 / 10, 0, enmRoundType.ROUND_DOWN),
                                                   If(r2_訪問介護割合 >= 3, _commonHelper.Round(r2_訪問介護の費用額 * 8 / 10, 0, enmRoundType.ROUND_DOWN), 0))))

                    ' Each part is truncated separately before summing, so A111 = A112 = 1,999
                    ' gives 1 + 1 = 2, not 3.
                    Dim r3_訪問看護合計 As Decimal = _commonHelper.Round(tb1_A111 / 1000, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(tb1_A112 / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' This is A111's share of that total, and 0 when the total is 0. For example,
                    ' 40 out of a total of 100 gives 40.
                    Dim r3_精神科訪問看護割合 As Decimal = If(r3_訪問看護合計 = 0, 0, _commonHelper.Round(_commonHelper.Round(tb1_A111 / 1000, 0, enmRoundType.ROUND_DOWN) / r3_訪問看護合計 * 100, 0, enmRoundType.ROUND_DOWN))
                    Dim r3_精神科訪問看護の費用額 As Decimal = _commonHelper.Round(tb1_A111 / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' The same tiers as above apply to the A111 amount; at ratio 40 the full 40 is
                    ' kept.
                    Dim r3_精神科訪問看護３０割合 As Decimal = If(r3_精神科訪問看護割合 >= 30, r3_精神科訪問看護の費用額,
                                                 If(r3_精神科訪問看護割合 >= 20, _commonHelper.Round(r3_精神科訪問看護の費用額 * 9.5 / 10, 0, enmRoundType.ROUND_DOWN),
                                                  If(r3_精神科訪問看護割合 >= 10, _commonHelper.Round(r3_精神科訪問看護の費用額 * 9 / 10, 0, enmRoundType.ROUND_DOWN),
                                                   If(r3_精神科訪問看護割合 >= 3, _commonHelper.Round(r3_精神科訪問看護の費用額 * 8 / 10, 0, enmRoundType.ROUND_DOWN), 0))))

                    ' Unlike the total above, the three columns are summed before dividing and
                    ' truncating, so 400 + 400 + 400 gives 1 rather than 0.
                    Dim r3_訪問リハビリの費用額 As Decimal = _commonHelper.Round((tb1_A121 + tb1_A122 + tb1_A123) / 1000, 0, enmRoundType.ROUND_DOWN)


                    '入力フラグが1の場合は入力値のまま
                    Dim w_A051 As Decimal = If(dr1("tb1_入力フラグ") <> 1, r1_小規模多機能の請求件数 + r1_認知症対応型通所介護の請求件数 + r1_看護小規模多機能の請求件数 _
                       + r2_訪問介護３０割合 _
                       + r3_精神科訪問看護３０割合 _
                       + r3_訪問リハビリの費用額, dr1("tb1_A051"))

                    ' Unless 入力フラグ is 1, A051 (computed just above) is the sum of the three claim
                    ' counts, both tiered amounts and the rehabilitation amount. When the flag is
                    ' 1, the stored A051 is written back unchanged. Every other listed column is
                    ' rewritten whatever the flag.
                    wstrsql2 = "UPDATE 様式BL SET "
                    wstrsql2 = wstrsql2 & " A061" & " =  " & r1_基礎表2KEY
                    wstrsql2 = wstrsql2 & ",A072" & " =  " & r1_小規模多機能の請求件数
                    wstrsql2 = wstrsql2 & ",A082" & " =  " & r1_認知症対応型通所介護の請求件数
                    wstrsql2 = wstrsql2 & ",A092" & " =  " & r1_看護小規模多機能の請求件数
                    wstrsql2 = wstrsql2 & ",A102" & " =  " & r1_看護小規模多機能の単価
                    wstrsql2 = wstrsql2 & ",A103" & " =  " & r2_訪問介護割合
                    wstrsql2 = wstrsql2 & ",A104" & " =  " & r2_訪問介護３０割合
                    wstrsql2 = wstrsql2 & ",A113" & " =  " & r3_精神科訪問看護割合
                    wstrsql2 = wstrsql2 & ",A114" & " =  " & r3_精神科訪問看護３０割合
                    wstrsql2 = wstrsql2 & ",A124" & " =  " & r3_訪問リハビリの費用額
                    wstrsql2 = wstrsql2 & ",A051" & " =  " & w_A051

                    ' The 変更 text from 算定省令 for the same year, prefecture and insurer is stored as
                    ' a quoted literal. Doubling each single quote stops a quote in that text from
                    ' ending the literal early.
                    wstrsql2 = wstrsql2 & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'"
                    ' PKSEQ picks out the row the reader is on, so each row read produces exactly
                    ' one UPDATE.
                    wstrsql2 += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wstrsql2)

                Loop
            End If
            rtn = True

        Catch ex As Exception
            ' The original exception is kept as InnerException and its message gets the function
            ' name prefixed. Because the exception is rethrown, rtn is never returned as False.
            Throw New Exception("変BL更 " & ex.Message, ex)
        Finally
            ' Finally closes the reader on both success and failure, including when an UPDATE
            ' throws mid-loop.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        Return rtn
    End Function

    '***** 2020/11/26 --
    Public Function 変X1更(gikbn1 As Integer) As Boolean

        '***********************************************************************
        '*　機能　　：様式X1の計算項目を更新
        '*　　　　　：変更後計算式を適用
        '*　引数　　：gikbn1　0:指定保険者、1:選択された保険者
        '*　戻値　　：True:正常終了
        '*　備考　　：
        '***********************************************************************
        Dim rtn As Boolean = False
        Dim wstrsql As String
        Dim dr1 As OdbcDataReader = Nothing

        wstrsql = "select "
        wstrsql = wstrsql & " tb1.PKSEQ as tb1_PKSEQ"
        wstrsql = wstrsql & ",tb1.年度 as tb1_年度"
        wstrsql = wstrsql & ",tb1.都道府県番号 as tb1_都道府県番号"
        wstrsql = wstrsql & ",tb1.保険者番号 as tb1_保険者番号"
        wstrsql = wstrsql & ",tb1.X013 as tb1_X013"
        wstrsql = wstrsql & ",tb1.X014 as tb1_X014"
        wstrsql = wstrsql & ",tb1.X023 as tb1_X023"
        wstrsql = wstrsql & ",tb1.X024 as tb1_X024"
        wstrsql = wstrsql & ",tb1.X033 as tb1_X033"
        wstrsql = wstrsql & ",tb1.X034 as tb1_X034"
        wstrsql = wstrsql & ",tb1.X043 as tb1_X043"
        wstrsql = wstrsql & ",tb1.X044 as tb1_X044"
        wstrsql = wstrsql & ",tb1.X063X as tb1_X063X"
        wstrsql = wstrsql & ",tb1.X064X as tb1_X064X"
        wstrsql = wstrsql & ",tb1.X073 as tb1_X073"
        wstrsql = wstrsql & ",tb1.X074 as tb1_X074"
        wstrsql = wstrsql & ",tb1.X283 as tb1_X283"
        wstrsql = wstrsql & ",tb1.X284 as tb1_X284"
        wstrsql = wstrsql & ",tb1.X283X as tb1_X283X"
        wstrsql = wstrsql & ",tb1.X284X as tb1_X284X"
        wstrsql = wstrsql & ",tb1.X313 as tb1_X313"
        wstrsql = wstrsql & ",tb1.X314 as tb1_X314"
        wstrsql = wstrsql & ",tb1.省令8条 as tb1_省令8条"
        wstrsql = wstrsql & " from 様式X1 as tb1"
        ' This is the same year, prefecture and gikbn1 filter as in 変BL更, applied to 様式X1.
        wstrsql = wstrsql & "  where tb1.年度 = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " & " and " & " " &
            "(( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " & " or " & " " &
            "( " & gikbn1.ToString & "= 1 " & " and  " &
            " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)  = 1)) "
        Try
            dr1 = _database.ExecuteSql2(wstrsql)
            If dr1.HasRows = True Then

                Do While dr1.Read = True
                    '基本情報
                    Dim w_年度 As Date = dr1("tb1_年度")
                    Dim w_都道府県番号 As Decimal = dr1("tb1_都道府県番号")
                    Dim w_保険者番号 As Decimal = dr1("tb1_保険者番号")

                    ' X023 and X043 are read only to form X033 as their difference. Neither is
                    ' rewritten here, so X033 reflects the values already stored.
                    Dim tb1_X023 As Decimal = dr1("tb1_X023")
                    Dim tb1_X043 As Decimal = dr1("tb1_X043")

                    ' X283 and X284 feed the rounded X283X and X284X below. With X283 = 30,000,
                    ' 30,000 × 4 / 12 / 1000 = 10, and with X284 = 15,000, 15,000 × 8 / 12 / 1000
                    ' = 10, so X314 becomes 20.
                    Dim tb1_X283 As Decimal = dr1("tb1_X283")
                    Dim tb1_X284 As Decimal = dr1("tb1_X284")

                    '１．連動基礎表①
                    '（142）	連動基礎表①介護予防支援要支援
                    Dim r1_連動基礎表１介護予防支援要支援１４２ As Decimal = Refer2("連動基礎表1", "R142", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")

                    '（144）	連動基礎表①介護予防支援要支援した新規
                    'H144C計算
                    Dim r1_連動基礎表１介護予防支援要支援した新規的中率１４４ As Decimal = Refer2("連動基礎表1", "R144C", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")

                    '[283x]=([283]×4/12)÷1000
                    Dim r283x As Decimal = _commonHelper.Round((tb1_X283 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    '[284x]=([284]×8/12)÷1000
                    Dim r284x As Decimal = _commonHelper.Round((tb1_X284 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    ' Every value comes from 連動基礎表1 for the same key, except X033 and the
                    ' X283X/X284X/X314 group; X034 is R142 minus R144C. The X064X written here is
                    ' the divisor that 変BL更 later reads for 様式BL.
                    Dim wstrsql1 As String = "UPDATE 様式X1 SET "
                    wstrsql1 = wstrsql1 & " X014" & " =  " & Refer2("連動基礎表1", "R141", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    wstrsql1 = wstrsql1 & ",X024" & " =  " & r1_連動基礎表１介護予防支援要支援１４２
                    wstrsql1 = wstrsql1 & ",X033" & " =  " & (tb1_X023 - tb1_X043)
                    wstrsql1 = wstrsql1 & ",X034" & " =  " & (r1_連動基礎表１介護予防支援要支援１４２ - r1_連動基礎表１介護予防支援要支援した新規的中率１４４)
                    wstrsql1 = wstrsql1 & ",X044" & " =  " & r1_連動基礎表１介護予防支援要支援した新規的中率１４４
                    wstrsql1 = wstrsql1 & ",X064X" & " =  " & Refer2("連動基礎表1", "R144A", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                    wstrsql1 = wstrsql1 & ",X283X" & " =  " & r283x
                    wstrsql1 = wstrsql1 & ",X284X" & " =  " & r284x
                    wstrsql1 = wstrsql1 & ",X314" & " =  " & (r283x + r284x)

                    wstrsql1 = wstrsql1 & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'"
                    wstrsql1 += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wstrsql1)
                Loop
            End If
            rtn = True

        Catch ex As Exception
            Throw New Exception("変X1更 " & ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' Rewrites derived columns of 様式X3 with the same row filter, error wrapping and one UPDATE per
    ''' PKSEQ as the functions above.
    ''' </summary>
    Public Function 変X2更(gikbn1 As Integer) As Boolean

        '***********************************************************************
        '*　機能　　：様式X3の計算項目を更新
        '*　　　　　：変更後計算式を適用
        '*　引数　　：gikbn1　0:指定保険者、1:選択された保険者
        '*　戻値　　：True:正常終了
        '*　備考　　：
        '***********************************************************************
        Dim rtn As Boolean = False
        Dim wstrsql As String
        Dim dr1 As OdbcDataReader = Nothing

        wstrsql = "select "
        wstrsql = wstrsql & " tb1.PKSEQ as tb1_PKSEQ"
        wstrsql = wstrsql & ",tb1.年度 as tb1_年度"
        wstrsql = wstrsql & ",tb1.都道府県番号 as tb1_都道府県番号"
        wstrsql = wstrsql & ",tb1.保険者番号 as tb1_保険者番号"
        wstrsql = wstrsql & ",tb1.X013 as tb1_X013"
        wstrsql = wstrsql & ",tb1.X014 as tb1_X014"
        wstrsql = wstrsql & ",tb1.X023 as tb1_X023"
        wstrsql = wstrsql & ",tb1.X024 as tb1_X024"
        wstrsql = wstrsql & ",tb1.X073 as tb1_X073"
        wstrsql = wstrsql & ",tb1.X074 as tb1_X074"
        wstrsql = wstrsql & ",tb1.X113 as tb1_X113"
        wstrsql = wstrsql & ",tb1.X114 as tb1_X114"
        wstrsql = wstrsql & ",tb1.X123 as tb1_X123"
        wstrsql = wstrsql & ",tb1.X124 as tb1_X124"
        wstrsql = wstrsql & ",tb1.X173 as tb1_X173"
        wstrsql = wstrsql & ",tb1.X174 as tb1_X174"
        wstrsql = wstrsql & ",tb1.X183 as tb1_X183"
        wstrsql = wstrsql & ",tb1.X184 as tb1_X184"
        wstrsql = wstrsql & ",tb1.X193 as tb1_X193"
        wstrsql = wstrsql & ",tb1.X194 as tb1_X194"
        wstrsql = wstrsql & ",tb1.X263 as tb1_X263"
        wstrsql = wstrsql & ",tb1.X264 as tb1_X264"
        wstrsql = wstrsql & ",tb1.X273 as tb1_X273"
        wstrsql = wstrsql & ",tb1.X274 as tb1_X274"
        wstrsql = wstrsql & ",tb1.X283 as tb1_X283"
        wstrsql = wstrsql & ",tb1.X284 as tb1_X284"
        wstrsql = wstrsql & ",tb1.X293 as tb1_X293"
        wstrsql = wstrsql & ",tb1.X294 as tb1_X294"
        wstrsql = wstrsql & ",tb1.X303 as tb1_X303"
        wstrsql = wstrsql & ",tb1.X304 as tb1_X304"
        wstrsql = wstrsql & ",tb1.X313 as tb1_X313"
        wstrsql = wstrsql & ",tb1.X314 as tb1_X314"
        wstrsql = wstrsql & ",tb1.X673 as tb1_X673"
        wstrsql = wstrsql & ",tb1.X674 as tb1_X674"
        wstrsql = wstrsql & ",tb1.X673B as tb1_X673B"
        wstrsql = wstrsql & ",tb1.X674B as tb1_X674B"
        wstrsql = wstrsql & ",tb1.X673A as tb1_X673A"
        wstrsql = wstrsql & ",tb1.X674A as tb1_X674A"
        wstrsql = wstrsql & ",tb1.省令8条 as tb1_省令8条"
        wstrsql = wstrsql & " from 様式X3 as tb1"
        wstrsql = wstrsql & "  where tb1.年度 = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " & " and " & " " &
            "(( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " & " or " & " " &
            "( " & gikbn1.ToString & "= 1 " & " and  " &
            " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)  = 1)) "
        Try
            dr1 = _database.ExecuteSql2(wstrsql)
            If dr1.HasRows = True Then

                Do While dr1.Read = True

                    '------------------------------------------------------------------
                    '基本情報
                    Dim w_年度 As Date = dr1("tb1_年度")
                    Dim w_都道府県番号 As Decimal = dr1("tb1_都道府県番号")
                    Dim w_保険者番号 As Decimal = dr1("tb1_保険者番号")

                    Dim tb1_X013 As Decimal = dr1("tb1_X013")
                    Dim tb1_X014 As Decimal = dr1("tb1_X014")

                    Dim tb1_X113 As Decimal = dr1("tb1_X113")
                    Dim tb1_X114 As Decimal = dr1("tb1_X114")

                    Dim tb1_X183 As Decimal = dr1("tb1_X183")
                    Dim tb1_X184 As Decimal = dr1("tb1_X184")

                    Dim tb1_X273 As Decimal = dr1("tb1_X273")
                    Dim tb1_X274 As Decimal = dr1("tb1_X274")

                    Dim tb1_X293 As Decimal = dr1("tb1_X293")
                    Dim tb1_X294 As Decimal = dr1("tb1_X294")

                    ' Each source ending in 3 is weighted by 4/12 and each ending in 4 by 8/12,
                    ' then divided by 1000 and rounded with ROUND_OFF. For example, X013 = 6,000
                    ' gives 6,000 × 4 / 12 / 1000 = 2, and X014 = 3,000 gives 3,000 × 8 / 12 /
                    ' 1000 = 2.
                    Dim r1_要支援１の日数 As Decimal = _commonHelper.Round((tb1_X013 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援２の日数 As Decimal = _commonHelper.Round((tb1_X014 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援１の人数 As Decimal = _commonHelper.Round((tb1_X113 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援２の人数 As Decimal = _commonHelper.Round((tb1_X114 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    Dim r1_要支援１の回数 As Decimal = _commonHelper.Round((tb1_X183 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援２の回数 As Decimal = _commonHelper.Round((tb1_X184 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援１の人数x As Decimal = _commonHelper.Round((tb1_X273 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援２の人数x As Decimal = _commonHelper.Round((tb1_X274 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    Dim r1_要支援１の回数x As Decimal = _commonHelper.Round((tb1_X293 * 4 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim r1_要支援２の回数x As Decimal = _commonHelper.Round((tb1_X294 * 8 / 12) / 1000, 0, enmRoundType.ROUND_OFF)

                    ' None of the target columns in this UPDATE is also a source column read
                    ' above. Running the function again on unchanged data therefore writes the
                    ' same values.
                    Dim wstrsql1 As String = "UPDATE 様式X3 SET "
                    wstrsql1 = wstrsql1 & " X023" & " =  " & r1_要支援１の日数
                    wstrsql1 = wstrsql1 & ",X024" & " =  " & r1_要支援２の日数
                    ' Totals add the already rounded halves, so they can differ by one from
                    ' rounding the combined amount. In the example, X074 = 2 + 2 = 4.
                    wstrsql1 = wstrsql1 & ",X074" & " =  " & (r1_要支援１の日数 + r1_要支援２の日数)

                    wstrsql1 = wstrsql1 & ",X123" & " =  " & r1_要支援１の人数
                    wstrsql1 = wstrsql1 & ",X124" & " =  " & r1_要支援２の人数
                    wstrsql1 = wstrsql1 & ",X174" & " =  " & (r1_要支援１の人数 + r1_要支援２の人数)

                    wstrsql1 = wstrsql1 & ",X193" & " =  " & r1_要支援１の回数
                    wstrsql1 = wstrsql1 & ",X194" & " =  " & r1_要支援２の回数
                    wstrsql1 = wstrsql1 & ",X264" & " =  " & (r1_要支援１の回数 + r1_要支援２の回数)

                    wstrsql1 = wstrsql1 & ",X283" & " =  " & r1_要支援１の人数x
                    wstrsql1 = wstrsql1 & ",X284" & " =  " & r1_要支援２の人数x
                    wstrsql1 = wstrsql1 & ",X303" & " =  " & r1_要支援１の回数x
                    wstrsql1 = wstrsql1 & ",X304" & " =  " & r1_要支援２の回数x
                    ' X314 is the difference of the two rounded pairs, (X283 + X284) minus (X303 +
                    ' X304), for example 10 + 10 − 3 − 5 = 12. It can be negative.
                    wstrsql1 = wstrsql1 & ",X314" & " =  " & (r1_要支援１の人数x + r1_要支援２の人数x - r1_要支援１の回数x - r1_要支援２の回数x)

                    ' This uses the same 算定省令 lookup and quote doubling as 変BL更, keyed by this
                    ' row's year, prefecture and insurer.
                    wstrsql1 = wstrsql1 & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'"
                    wstrsql1 += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wstrsql1)

                Loop
            End If

            rtn = True

        Catch ex As Exception
            ' As above, failures are rethrown with the function name, so the method either returns
            ' True or throws.
            Throw New Exception("変X2更 " & ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        Return rtn
    End Function

End Class
