' Recomputes derived shares and amounts for every HENY08012 row of the current FiscalYear and
' PrefectureNumber, restricted to one insurer or to flagged insurers depending on gikbn1, and
' writes them back to the same row. A single reader streams the selected rows. For each row,
' Refer2 pulls two net totals from HENY0913 and a base amount from HENY071. Round-down arithmetic
' then turns seven stored columns into shares, amounts and weighted products. One UPDATE per row,
' keyed by PKSEQ, is issued while the reader is still open.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinH


    ''' <summary>
    ''' H0701更33
    ''' </summary>
    Public Function H0701更33(ByVal gikbn1 As Integer) As Boolean
        Dim SQL As String
        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever
        ' returned one before disposing it.
        Dim myDr As OdbcDataReader = Nothing

        H0701更33 = False
        ' The select list names every column written by the UPDATE, but the loop only reads the
        ' key columns, DIV, CHKKEY, H30410x and H30460x; the H302x, H303x, H30420x, H30430x,
        ' H30470x and H31xx values read here are overwritten without being used.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H3021 as tb1_H3021"
        SQL = SQL & ",tb1.H3022 as tb1_H3022"
        SQL = SQL & ",tb1.H3023 as tb1_H3023"
        SQL = SQL & ",tb1.H3031 as tb1_H3031"
        SQL = SQL & ",tb1.H3032 as tb1_H3032"
        SQL = SQL & ",tb1.H3033 as tb1_H3033"
        SQL = SQL & ",tb1.H304101 as tb1_H304101"
        SQL = SQL & ",tb1.H304102 as tb1_H304102"
        SQL = SQL & ",tb1.H304103 as tb1_H304103"
        SQL = SQL & ",tb1.H304104 as tb1_H304104"
        SQL = SQL & ",tb1.H304105 as tb1_H304105"
        SQL = SQL & ",tb1.H304106 as tb1_H304106"
        SQL = SQL & ",tb1.H304107 as tb1_H304107"
        SQL = SQL & ",tb1.H304201 as tb1_H304201"
        SQL = SQL & ",tb1.H304202 as tb1_H304202"
        SQL = SQL & ",tb1.H304203 as tb1_H304203"
        SQL = SQL & ",tb1.H304204 as tb1_H304204"
        SQL = SQL & ",tb1.H304205 as tb1_H304205"
        SQL = SQL & ",tb1.H304206 as tb1_H304206"
        SQL = SQL & ",tb1.H304207 as tb1_H304207"
        SQL = SQL & ",tb1.H304301 as tb1_H304301"
        SQL = SQL & ",tb1.H304302 as tb1_H304302"
        SQL = SQL & ",tb1.H304303 as tb1_H304303"
        SQL = SQL & ",tb1.H304304 as tb1_H304304"
        SQL = SQL & ",tb1.H304305 as tb1_H304305"
        SQL = SQL & ",tb1.H304306 as tb1_H304306"
        SQL = SQL & ",tb1.H304307 as tb1_H304307"
        SQL = SQL & ",tb1.H304601 as tb1_H304601"
        SQL = SQL & ",tb1.H304602 as tb1_H304602"
        SQL = SQL & ",tb1.H304603 as tb1_H304603"
        SQL = SQL & ",tb1.H304604 as tb1_H304604"
        SQL = SQL & ",tb1.H304605 as tb1_H304605"
        SQL = SQL & ",tb1.H304606 as tb1_H304606"
        SQL = SQL & ",tb1.H304607 as tb1_H304607"
        SQL = SQL & ",tb1.H304701 as tb1_H304701"
        SQL = SQL & ",tb1.H304702 as tb1_H304702"
        SQL = SQL & ",tb1.H304703 as tb1_H304703"
        SQL = SQL & ",tb1.H304704 as tb1_H304704"
        SQL = SQL & ",tb1.H304705 as tb1_H304705"
        SQL = SQL & ",tb1.H304706 as tb1_H304706"
        SQL = SQL & ",tb1.H304707 as tb1_H304707"
        SQL = SQL & ",tb1.H3171 as tb1_H3171"
        SQL = SQL & ",tb1.H3173 as tb1_H3173"
        SQL = SQL & ",tb1.H3177 as tb1_H3177"
        SQL = SQL & ",tb1.H3181 as tb1_H3181"
        SQL = SQL & ",tb1.H3183 as tb1_H3183"
        SQL = SQL & ",tb1.H3187 as tb1_H3187"
        SQL = SQL & " from HENY08012 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        SQL = SQL & "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        SQL = SQL & "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 picks the branch. With 0, only the row whose HCD equals InsurerNumber matches.
        ' With 1, the first branch becomes "1 = 0" and fails, so the rows whose 保険者マスタ SEL flag is
        ' 1 are taken instead. Any other value satisfies neither branch and selects nothing.
        SQL = SQL & "  and  " & "("
        SQL = SQL & "(tb1.HCD =  " & InsurerNumber.ToString
        SQL = SQL & "  and   " & gikbn1.ToString & " = " & 0 & ")"
        ' The correlated subquery looks up the master flag by the row's own TCD and HCD, so each
        ' insurer is tested individually.
        SQL = SQL & " or ( (select SEL from 保険者マスタ where " _
                                                            & " TCD = tb1.TCD " _
                                                            & " and  HCD = tb1.HCD)" _
                                                            & "  = 1 " _
                                                            & " and   " _
                                                            & gikbn1.ToString & "= 1))"
        ' The 300–887 HCD range applies to both branches, so an InsurerNumber outside it selects
        ' no rows even when gikbn1 is 0.
        SQL = SQL & "  and  tb1.HCD between 300 and 887 "

        Try
            ' The reader stays open for the whole loop, so the per-row UPDATEs and Refer2 lookups
            ' run against the same _database while it is still being read.
            myDr = _database.ExecuteSql2(SQL)
            If myDr.HasRows Then

                While myDr.Read

                    ' hkei and hkei2 are net sums of paired HENY0913 columns (three pairs and five
                    ' pairs respectively) for the same year, prefecture and insurer as the current
                    ' row; their being zero or not drives every branch below.
                    Dim hkei As Decimal = Refer2("HENY0913", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & myDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myDr.Item("tb1_TCD") & " And " & "HCD" & " = " & myDr.Item("tb1_HCD"), "")
                    Dim hkei2 As Decimal = Refer2("HENY0913", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & myDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myDr.Item("tb1_TCD") & " And " & "HCD" & " = " & myDr.Item("tb1_HCD"), "")
                    ' Implicit conversion under Option Strict Off; a DBNull in any of these
                    ' columns throws here and aborts the whole run through the Catch.
                    Dim col1 As Decimal = myDr.Item("tb1_H304101")
                    Dim col2 As Decimal = myDr.Item("tb1_H304102")
                    Dim col3 As Decimal = myDr.Item("tb1_H304103")
                    Dim col4 As Decimal = myDr.Item("tb1_H304104")
                    Dim col5 As Decimal = myDr.Item("tb1_H304105")
                    Dim col6 As Decimal = myDr.Item("tb1_H304106")
                    Dim col7 As Decimal = myDr.Item("tb1_H304107")
                    ' The seven H30460x values are multipliers, paired by position with the seven
                    ' amounts computed later.
                    Dim 被者 As Decimal = myDr.Item("tb1_H304601")
                    Dim 被保険者 As Decimal = myDr.Item("tb1_H304602")
                    Dim 高被 As Decimal = myDr.Item("tb1_H304603")
                    Dim 退職 As Decimal = myDr.Item("tb1_H304604")
                    Dim 退職被者 As Decimal = myDr.Item("tb1_H304605")
                    Dim 退職被 As Decimal = myDr.Item("tb1_H304606")
                    Dim 高退職 As Decimal = myDr.Item("tb1_H304607")

                    'H3181 集計
                    Dim H3181集計 As Decimal = col1 + col2 + col3 + col4 + col5 + col6 + col7
                    ' The share denominator combines both HENY0913 totals with the seven-column
                    ' sum, so the seven shares sum to less than 1 whenever hkei or hkei2 is
                    ' nonzero.
                    Dim H3271集計 As Decimal = hkei + hkei2 + H3181集計
                    ' rt2 is the base amount that the seven slots and the two extra portions
                    ' divide up.
                    Dim rt2 As Decimal = Refer2("HENY071", "H0284", "NENDO = '" & myDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myDr.Item("tb1_TCD") & " And " & "HCD" & " = " & myDr.Item("tb1_HCD"), "")

                    ' Each share is col / denominator truncated to four decimals, and a zero
                    ' denominator yields 0 instead of a division error. For example, 1 of 3 gives
                    ' 0.33333…, which truncates to 0.3333.
                    Dim f1 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col1 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f2 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col2 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f3 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col3 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f4 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col4 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f5 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col5 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f6 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col6 / H3271集計), 4, enmRoundType.ROUND_DOWN)
                    Dim f7 As Decimal = _commonHelper.Round(If(H3271集計 = 0, 0, col7 / H3271集計), 4, enmRoundType.ROUND_DOWN)

                    ' This remainder lets slot 1 absorb what truncation lost from slots 2–7. With
                    ' columns 1, 1, 1 and zero totals, f2 = f3 = 0.3333 and slot 1 becomes 1 −
                    ' 0.6666 = 0.3334.
                    Dim L7H3202minus As Decimal = 1 - (f2 + f3 + f4 + f5 + f6 + f7)

                    Dim F2H3202 As Decimal = f2
                    Dim F3H3202 As Decimal = f3
                    Dim F4H3202 As Decimal = f4
                    Dim F5H3202 As Decimal = f5
                    Dim F6H3202 As Decimal = f6
                    Dim F7H3202 As Decimal = f7

                    ' Slot 1 uses the remainder form only when both totals are zero, so the seven
                    ' shares then sum to exactly 1. Slots 2–7 get the same value on either branch
                    ' because F2H3202 through F7H3202 equal f2 through f7.
                    Dim H201 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f1, L7H3202minus))
                    Dim H202 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f2, F2H3202))
                    Dim H203 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f3, F3H3202))
                    Dim H204 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f4, F4H3202))
                    Dim H205 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f5, F5H3202))
                    Dim H206 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f6, F6H3202))
                    Dim H207 As Decimal = If(H3271集計 = 0, 0, If(hkei <> 0 Or hkei2 <> 0, f7, F7H3202))

                    'H201-H207の小数点処理
                    Dim H3303 As Decimal = _commonHelper.Round(If(H201 = 0, col1, rt2 * H201), 0, enmRoundType.ROUND_DOWN)
                    ' Each slot amount above is rt2 × share, truncated to an integer. A zero share
                    ' falls back to the raw column value instead. With rt2 = 1000 and share
                    ' 0.3333, the amount is 333.
                    Dim H3304 As Decimal = _commonHelper.Round(If(H202 = 0, col2, rt2 * H202), 0, enmRoundType.ROUND_DOWN)
                    Dim H3305 As Decimal = _commonHelper.Round(If(H203 = 0, col3, rt2 * H203), 0, enmRoundType.ROUND_DOWN)
                    Dim H3306 As Decimal = _commonHelper.Round(If(H204 = 0, col4, rt2 * H204), 0, enmRoundType.ROUND_DOWN)
                    Dim H3307 As Decimal = _commonHelper.Round(If(H205 = 0, col5, rt2 * H205), 0, enmRoundType.ROUND_DOWN)
                    Dim H3308 As Decimal = _commonHelper.Round(If(H206 = 0, col6, rt2 * H206), 0, enmRoundType.ROUND_DOWN)
                    Dim H3309 As Decimal = _commonHelper.Round(If(H207 = 0, col7, rt2 * H207), 0, enmRoundType.ROUND_DOWN)
                    ' The amount remainder follows the same idea as the share remainder. With rt2
                    ' = 1000 and slots 2 and 3 at 333 each, slot 1 gets 334.
                    Dim H3202minusAfter As Decimal = rt2 - (H3304 + H3305 + H3306 + H3307 + H3308 + H3309)

                    Dim F2H3202After As Decimal = H3304
                    Dim F3H3202After As Decimal = H3305
                    Dim F4H3202After As Decimal = H3306
                    Dim F5H3202After As Decimal = H3307
                    Dim F6H3202After As Decimal = H3308
                    Dim F7H3202After As Decimal = H3309


                    ' When both totals are zero, slot 1 takes the remainder, so the seven amounts
                    ' add up to rt2 unless some slot fell back to its column value.
                    Dim H5_1 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3303, H3202minusAfter)
                    Dim H5_2 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3304, F2H3202After)
                    Dim H5_3 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3305, F3H3202After)
                    Dim H5_4 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3306, F4H3202After)
                    Dim H5_5 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3307, F5H3202After)
                    Dim H5_6 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3308, F6H3202After)
                    Dim H5_7 As Decimal = If(hkei <> 0 Or hkei2 <> 0, H3309, F7H3202After)


                    'H5_1-H5_7の小数点処理
                    Dim H3401 As Decimal = _commonHelper.Round(H5_1 * 被者, 0, enmRoundType.ROUND_DOWN)
                    ' Each slot amount is multiplied by its matching H30460x value and truncated
                    ' to an integer; the results are stored in H30470x.
                    Dim H3402 As Decimal = _commonHelper.Round(H5_2 * 被保険者, 0, enmRoundType.ROUND_DOWN)
                    Dim H3403 As Decimal = _commonHelper.Round(H5_3 * 高被, 0, enmRoundType.ROUND_DOWN)
                    Dim H3404 As Decimal = _commonHelper.Round(H5_4 * 退職, 0, enmRoundType.ROUND_DOWN)
                    Dim H3405 As Decimal = _commonHelper.Round(H5_5 * 退職被者, 0, enmRoundType.ROUND_DOWN)
                    Dim H3406 As Decimal = _commonHelper.Round(H5_6 * 退職被, 0, enmRoundType.ROUND_DOWN)
                    Dim H3407 As Decimal = _commonHelper.Round(H5_7 * 高退職, 0, enmRoundType.ROUND_DOWN)

                    'H3401–H3406-H3407小数点処理後、加算
                    Dim H人数計の加算7 As Decimal = H5_1 + H5_2 + H5_3 + H5_4 + H5_5 + H5_6 + H5_7
                    ' H人数計の加算7 adds the untruncated slot amounts, while this sum adds the
                    ' truncated weighted products.
                    Dim H3401ToH3406AddH3407 As Decimal = H3401 + H3402 + H3403 + H3404 + H3405 + H3406 + H3407
                    ' The hkei2 share is hkei2 / denominator when hkei is nonzero. Otherwise it is
                    ' 1 minus the seven shares when hkei2 is nonzero, and 0 when both are zero. In
                    ' every case it is truncated to four decimals.
                    Dim H3407参照 As Decimal = _commonHelper.Round(If(hkei <> 0, If(H3271集計 <> 0, hkei2 / H3271集計, 0), If(hkei2 = 0, 0, 1 - (H201 + H202 + H203 + H204 + H205 + H206 + H207))), 4, enmRoundType.ROUND_DOWN)
                    ' The hkei2 amount is rt2 × that share when hkei is nonzero, falling back to
                    ' raw hkei2 if the share is 0. Otherwise it is rt2 minus the seven amounts
                    ' when hkei2 is nonzero. The result is truncated to an integer.
                    Dim H3402参照 As Decimal = _commonHelper.Round(If(hkei <> 0, If(H3407参照 = 0, hkei2, rt2 * H3407参照), If(hkei2 = 0, 0, rt2 - H人数計の加算7)), 0, enmRoundType.ROUND_DOWN)
                    ' Whatever rt2 leaves after the hkei2 amount and the seven slot amounts goes
                    ' to the hkei portion, which is 0 when hkei is zero.
                    Dim H3404Minus3402加算7參照 As Decimal = If(hkei = 0, 0, rt2 - H3402参照 - H人数計の加算7)

                    ' The key columns are rewritten with the values just read, so only the
                    ' computed columns change. CHKKEY is the only text value, and its quotes are
                    ' doubled.
                    Dim u As String = "UPDATE HENY08012 SET "
                    u += " NENDO =  '" & myDr.Item("tb1_NENDO") & "'"
                    u += ",TCD =  " & myDr.Item("tb1_TCD")
                    u += ",HCD =  " & myDr.Item("tb1_HCD")
                    u += ",DIV =  " & myDr.Item("tb1_DIV")
                    u += ",CHKKEY =  '" & myDr.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    u += ",H3021 =  " & hkei
                    ' The hkei share is 1 minus the hkei2 share minus the seven slot shares, and
                    ' is 0 when hkei is zero.
                    u += ",H3022 =  " & If(hkei = 0, 0, 1 - H3407参照 - (H201 + H202 + H203 + H204 + H205 + H206 + H207))
                    u += ",H3023 =  " & H3404Minus3402加算7參照
                    u += ",H3031 =  " & hkei2
                    u += ",H3032 =  " & H3407参照
                    u += ",H3033 =  " & H3402参照
                    u += ",H304101 =  " & col1
                    u += ",H304102 =  " & col2
                    u += ",H304103 =  " & col3
                    u += ",H304104 =  " & col4
                    u += ",H304105 =  " & col5
                    u += ",H304106 =  " & col6
                    u += ",H304107 =  " & col7
                    u += ",H304201 =  " & H201
                    u += ",H304202 =  " & H202
                    u += ",H304203 =  " & H203
                    u += ",H304204 =  " & H204
                    u += ",H304205 =  " & H205
                    u += ",H304206 =  " & H206
                    u += ",H304207 =  " & H207
                    u += ",H304301 =  " & H5_1
                    u += ",H304302 =  " & H5_2
                    u += ",H304303 =  " & H5_3
                    u += ",H304304 =  " & H5_4
                    u += ",H304305 =  " & H5_5
                    u += ",H304306 =  " & H5_6
                    u += ",H304307 =  " & H5_7
                    u += ",H304601 =  " & 被者
                    u += ",H304602 =  " & 被保険者
                    u += ",H304603 =  " & 高被
                    u += ",H304604 =  " & 退職
                    u += ",H304605 =  " & 退職被者
                    u += ",H304606 =  " & 退職被
                    u += ",H304607 =  " & 高退職
                    u += ",H304701 =  " & H3401
                    u += ",H304702 =  " & H3402
                    u += ",H304703 =  " & H3403
                    u += ",H304704 =  " & H3404
                    u += ",H304705 =  " & H3405
                    u += ",H304706 =  " & H3406
                    u += ",H304707 =  " & H3407
                    ' H3171 receives the seven-column sum and H3181 the full denominator, despite
                    ' the variable names.
                    u += ",H3171 =  " & H3181集計
                    u += ",H3173 =  " & H人数計の加算7
                    u += ",H3177 =  " & H3401ToH3406AddH3407
                    u += ",H3181 =  " & H3271集計
                    u += ",H3183 =  " & rt2
                    ' The grand total is the hkei amount plus the hkei2 amount plus the seven
                    ' weighted products.
                    u += ",H3187 =  " & H3404Minus3402加算7參照 + H3402参照 + H3401ToH3406AddH3407

                    ' Only the row read in this iteration is targeted, through its PKSEQ.
                    u += " where PKSEQ = " & myDr.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs on its own and no transaction is opened here, so a failure
                    ' partway leaves the rows already updated as they are.
                    _database.ExecuteSql(u)

                End While
            End If
            ' Reached whether or not any row matched, so an empty selection still returns True.
            H0701更33 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0701更33 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and failure paths.
            If myDr IsNot Nothing Then
                myDr.Dispose()
            End If
        End Try
    End Function
End Class
