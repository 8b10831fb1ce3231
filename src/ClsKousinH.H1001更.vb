' Recalculates derived columns of HENY111 rows for one fiscal year and prefecture, one row at a
' time. Each selected row supplies its own stored inputs. Extra amounts and rates come from other
' tables through Refer2, filtered to the same NENDO, TCD and HCD. The results go back into that
' row with one UPDATE keyed on PKSEQ. Four parallel blocks each produce a difference, a sum and a
' rate-weighted whole amount, and a fifth block totals those inputs and amounts into an overall
' ratio. FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper must already be
' set before the call.
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    ''' <summary>
    ''' Category picks which rows are processed: 0 takes only the row whose HCD equals
    ''' InsurerNumber, and 1 takes every insurer whose 保険者マスタ.SEL is 1. Any other value matches no
    ''' row, so nothing is updated and True is still returned. Failures surface as exceptions, not
    ''' as False.
    ''' </summary>
    Public Function H1001更(ByVal Category As Integer) As Boolean
        Dim MyReader As OdbcDataReader = Nothing
        ' False is never actually returned, because the Catch below always rethrows; the result
        ' becomes True only after the loop finishes.
        H1001更 = False

        ' Every column is aliased with a tb1_ prefix so the reader below can be indexed by those
        ' names. The loop reads only PKSEQ, NENDO, TCD, HCD and the stored input columns; the
        ' remaining selected columns are overwritten, not read.
        Dim strSQL As String = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H0051 as tb1_H0051"
        strSQL &= ",tb1.H0052 as tb1_H0052"
        strSQL &= ",tb1.H0053 as tb1_H0053"
        strSQL &= ",tb1.H0061 as tb1_H0061"
        strSQL &= ",tb1.H0062 as tb1_H0062"
        strSQL &= ",tb1.H0063 as tb1_H0063"
        strSQL &= ",tb1.H0071 as tb1_H0071"
        strSQL &= ",tb1.H0072 as tb1_H0072"
        strSQL &= ",tb1.H0073 as tb1_H0073"
        strSQL &= ",tb1.H0111 as tb1_H0111"
        strSQL &= ",tb1.H0112 as tb1_H0112"
        strSQL &= ",tb1.H0113 as tb1_H0113"
        strSQL &= ",tb1.H0121 as tb1_H0121"
        strSQL &= ",tb1.H0122 as tb1_H0122"
        strSQL &= ",tb1.H0123 as tb1_H0123"
        strSQL &= ",tb1.H0131 as tb1_H0131"
        strSQL &= ",tb1.H0132 as tb1_H0132"
        strSQL &= ",tb1.H0133 as tb1_H0133"
        strSQL &= ",tb1.H0134 as tb1_H0134"
        strSQL &= ",tb1.H0135 as tb1_H0135"
        strSQL &= ",tb1.H0211 as tb1_H0211"
        strSQL &= ",tb1.H0212 as tb1_H0212"
        strSQL &= ",tb1.H0213 as tb1_H0213"
        strSQL &= ",tb1.H0221 as tb1_H0221"
        strSQL &= ",tb1.H0222 as tb1_H0222"
        strSQL &= ",tb1.H0223 as tb1_H0223"
        strSQL &= ",tb1.H0231 as tb1_H0231"
        strSQL &= ",tb1.H0232 as tb1_H0232"
        strSQL &= ",tb1.H0233 as tb1_H0233"
        strSQL &= ",tb1.H0234 as tb1_H0234"
        strSQL &= ",tb1.H0235 as tb1_H0235"
        strSQL &= ",tb1.H0311 as tb1_H0311"
        strSQL &= ",tb1.H0312 as tb1_H0312"
        strSQL &= ",tb1.H0313 as tb1_H0313"
        strSQL &= ",tb1.H0321 as tb1_H0321"
        strSQL &= ",tb1.H0322 as tb1_H0322"
        strSQL &= ",tb1.H0323 as tb1_H0323"
        strSQL &= ",tb1.H0331 as tb1_H0331"
        strSQL &= ",tb1.H0332 as tb1_H0332"
        strSQL &= ",tb1.H0333 as tb1_H0333"
        strSQL &= ",tb1.H0334 as tb1_H0334"
        strSQL &= ",tb1.H0335 as tb1_H0335"
        strSQL &= ",tb1.H0411 as tb1_H0411"
        strSQL &= ",tb1.H0412 as tb1_H0412"
        strSQL &= ",tb1.H0413 as tb1_H0413"
        strSQL &= ",tb1.H0421 as tb1_H0421"
        strSQL &= ",tb1.H0422 as tb1_H0422"
        strSQL &= ",tb1.H0423 as tb1_H0423"
        strSQL &= ",tb1.H0431 as tb1_H0431"
        strSQL &= ",tb1.H0432 as tb1_H0432"
        strSQL &= ",tb1.H0433 as tb1_H0433"
        strSQL &= ",tb1.H0434 as tb1_H0434"
        strSQL &= ",tb1.H0435 as tb1_H0435"
        strSQL &= ",tb1.H0511 as tb1_H0511"
        strSQL &= ",tb1.H0512 as tb1_H0512"
        strSQL &= ",tb1.H0513 as tb1_H0513"
        strSQL &= ",tb1.H0521 as tb1_H0521"
        strSQL &= ",tb1.H0522 as tb1_H0522"
        strSQL &= ",tb1.H0523 as tb1_H0523"
        strSQL &= ",tb1.H0531 as tb1_H0531"
        strSQL &= ",tb1.H0532 as tb1_H0532"
        strSQL &= ",tb1.H0533 as tb1_H0533"
        strSQL &= ",tb1.H0534 as tb1_H0534"
        strSQL &= ",tb1.H0535 as tb1_H0535"
        strSQL &= " from HENY111 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers,
        ' with the values concatenated straight into the text.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL &= " and  tb1.TCD =  " & PrefectureNumber.ToString & ""
        ' The literal Category value switches between the two OR branches. With Category = 0 the
        ' text becomes "(HCD = n and 0 = 0) or (subquery = 1 and 0 = 1)", so only the
        ' insurer-number branch can hold. The SEL subquery must yield at most one row per TCD/HCD
        ' pair.
        strSQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        strSQL &= " and   " & Category.ToString & " = 0)"
        strSQL &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
        strSQL &= " and   " & Category.ToString & "= 1)) "
        ' This range applies in both modes, so an InsurerNumber outside 300–887 gives no rows even
        ' with Category 0.
        strSQL &= " and  tb1.HCD between 300 and 887 "

        Try
            ' The reader returned here serves the whole loop and is released in the Finally block.
            MyReader = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the method still returns True.
            If (MyReader.HasRows) Then
                While (MyReader.Read())

                    '①前年度－２年度●Ａ算⑥－Ｂ算⑥＝⑪
                    Dim a51 As Decimal = CDec(MyReader("tb1_H0051"))
                    ' H0051/H0052 and H0061/H0062 come straight from the row. CDec throws on a
                    ' DBNull column, which ends the run through the Catch, and UPDATEs for earlier
                    ' rows have already been issued by then.
                    Dim b51 As Decimal = CDec(MyReader("tb1_H0052"))
                    '②前年度－２年度●Ａ算⑨－Ｂ算⑨＝⑪
                    Dim a61 As Decimal = CDec(MyReader("tb1_H0061"))
                    Dim b61 As Decimal = CDec(MyReader("tb1_H0062"))

                    '前年度－２年度公健勘定繰入金計
                    Dim c11 As Decimal = Refer2("HENY08011", "H1187",
                    "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                    & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '前年度－４年度公健勘定繰入金計
                    Dim d11 As Decimal = CDec(MyReader("tb1_H0112"))
                    ' Each Refer2 call takes a table, a column and a WHERE fragment built from the
                    ' current row's NENDO, TCD and HCD. The looked-up value therefore belongs to
                    ' the same year and insurer as the row being updated.
                    Dim e11 As Decimal = Refer2("HENY08012", "H1191",
                    "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                    & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '前年度－４年度Ａ経年繰入率
                    Dim f12 As Decimal = CDec(MyReader("tb1_H0122"))

                    '前年度－４年度前期加重平均で求めた繰入率
                    Dim g12 As Decimal = _commonHelper.Round(Refer2("HENY091", "H0193",
                    "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                    & " And " & "HCD" & " = " & MyReader("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)

                    '繰入対象額（当年度）① 2年度
                    Dim c11_2 As Decimal = Refer2("HENY08011", "H2187",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '繰入対象額（当年度）① 4年度
                    Dim d11_2 As Decimal = CDec(MyReader("tb1_H0212"))
                    Dim e11_2 As Decimal = Refer2("HENY08012", "H2191",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '基準財政収入額における加重平均で求めた繰入率
                    Dim f12_2 As Decimal = CDec(MyReader("tb1_H0222"))
                    ' Each block's rate (g12, g12_2, g12_3, g12_4) is rounded to 5 decimals with
                    ' ROUND_OFF before it enters any product. Three of the four rates come from
                    ' different tables but always from column H0193.
                    Dim g12_2 As Decimal = _commonHelper.Round(Refer2("HENY0912", "H0193",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)


                    '繰入対象額（当年度）② 2年度
                    Dim c11_3 As Decimal = Refer2("HENY08012", "H3187",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '繰入対象額（当年度）② 4年度
                    Dim d11_3 As Decimal = CDec(MyReader("tb1_H0312"))
                    Dim e11_3 As Decimal = Refer2("HENY08012", "H3191",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '１ヶ年度前の実績による交付税の額の算出における　特別交付税交付額
                    Dim f12_3 As Decimal = CDec(MyReader("tb1_H0322"))
                    Dim g12_3 As Decimal = _commonHelper.Round(Refer2("HENY0913", "H0193",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)


                    '繰入対象額（当年度）③ 2年度
                    Dim c11_4 As Decimal = Refer2("HENY08012", "H4187",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    Dim d11_4 As Decimal = CDec(MyReader("tb1_H0412"))
                    Dim e11_4 As Decimal = Refer2("HENY08012", "H4191",
                    "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                    & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '精算による特別交付税の額の算出における　特別交付税交付額
                    Dim f12_4 As Decimal = CDec(MyReader("tb1_H0422"))
                    Dim g12_4 As Decimal = _commonHelper.Round(Refer2("HENY0914", "H0193",
                    "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                    & " And " & "HCD" & " = " & MyReader("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)


                    '繰入対象額（前前年）⑤ 2年度 ここだけ
                    Dim c11_5 As Decimal = Refer2("HENY08012", "H4207",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    '繰入対象額（前前年）⑥ 4年度 ここだけ
                    Dim e11_5 As Decimal = Refer2("HENY08012", "H5191",
                     "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                     & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                     & " And " & "HCD" & " = " & MyReader("tb1_HCD"), "")

                    ' Each of the four blocks follows one pattern: c = looked-up value minus
                    ' stored d, d = looked-up e minus stored f, and e = c + d. For example, c11 =
                    ' 500, d11 = 200, e11 = 800 and f12 = 100 give c5 = 300, d5 = 700 and e5 =
                    ' 1000.
                    Dim a5 As Decimal = a51 - b51
                    Dim b5 As Decimal = a61 - b61
                    Dim c5 As Decimal = c11 - d11
                    Dim d5 As Decimal = e11 - f12
                    Dim e5 As Decimal = c5 + d5
                    ' The block amount is the block sum times the block rate, rounded to 0
                    ' decimals with ROUND_DOWN. Continuing the example, e5 = 1000 and g12 = 0.25
                    ' give f5 = 250.
                    Dim f5 As Decimal = _commonHelper.Round(e5 * g12, 0, enmRoundType.ROUND_DOWN)
                    Dim c52 As Decimal = c11_2 - d11_2
                    Dim d52 As Decimal = e11_2 - f12_2
                    Dim e52 As Decimal = c52 + d52
                    Dim f52 As Decimal = _commonHelper.Round(e52 * g12_2, 0, enmRoundType.ROUND_DOWN)
                    Dim c53 As Decimal = c11_3 - d11_3
                    Dim d53 As Decimal = e11_3 - f12_3
                    Dim e53 As Decimal = c53 + d53
                    Dim f53 As Decimal = _commonHelper.Round(e53 * g12_3, 0, enmRoundType.ROUND_DOWN)
                    Dim c54 As Decimal = c11_4 - d11_4
                    Dim d54 As Decimal = e11_4 - f12_4
                    Dim e54 As Decimal = c54 + d54
                    Dim f54 As Decimal = _commonHelper.Round(e54 * g12_4, 0, enmRoundType.ROUND_DOWN)
                    ' The fifth block totals the four stored d inputs into e6 and the four stored
                    ' f inputs into e7. It then subtracts each total from its own looked-up value.
                    ' For example, d values of 100, 200, 300 and 400 give e6 = 1000, and c11_5 =
                    ' 1500 gives f6 = 500.
                    Dim e6 As Decimal = d11 + d11_2 + d11_3 + d11_4
                    Dim f6 As Decimal = c11_5 - e6
                    Dim e7 As Decimal = f12 + f12_2 + f12_3 + f12_4
                    Dim f7 As Decimal = e11_5 - e7
                    ' e8 is the denominator of the H0534 ratio, and g8 is the sum of the four
                    ' rounded block amounts that forms its numerator.
                    Dim e8 As Decimal = f6 + f7
                    Dim g8 As Decimal = f5 + f52 + f53 + f54

                    ' Only looked-up and derived columns are written. The stored inputs (H0051,
                    ' H0052, H0061, H0062 and the H0x12/H0x22 columns) are left untouched, so a
                    ' rerun recomputes the same results as long as the lookup tables are
                    ' unchanged.
                    strSQL = "UPDATE HENY111 SET "
                    strSQL &= " H0053 =  " & a5 & ""
                    strSQL &= ",H0063 =  " & b5 & ""
                    ' H0071 and H0072 total the two input pairs, and H0073 = a5 + b5, which always
                    ' equals H0071 − H0072.
                    strSQL &= ",H0071 =  " & a51 + a61 & ""
                    strSQL &= ",H0072 =  " & b51 + b61 & ""
                    strSQL &= ",H0073 =  " & a5 + b5 & ""
                    strSQL &= ",H0111 =  " & c11 & ""
                    strSQL &= ",H0113 =  " & c5 & ""
                    strSQL &= ",H0121 =  " & e11 & ""
                    strSQL &= ",H0123 =  " & d5 & ""
                    ' In every block, column 1 holds the looked-up sum, column 2 the stored-input
                    ' sum and column 3 their difference. For example, H0133 = e5 = (c11 + e11) −
                    ' (d11 + f12) = H0131 − H0132.
                    strSQL &= ",H0131 =  " & c11 + e11 & ""
                    strSQL &= ",H0132 =  " & d11 + f12 & ""
                    strSQL &= ",H0133 =  " & e5 & ""
                    strSQL &= ",H0134 =  " & _commonHelper.Round(g12, 5, enmRoundType.ROUND_OFF) & ""
                    strSQL &= ",H0135 =  " & _commonHelper.Round(f5, 0, enmRoundType.ROUND_DOWN) & ""
                    strSQL &= ",H0211 =  " & c11_2 & ""
                    strSQL &= ",H0213 =  " & c52 & ""
                    strSQL &= ",H0221 =  " & e11_2 & ""
                    strSQL &= ",H0223 =  " & d52 & ""
                    strSQL &= ",H0231 =  " & c11_2 + e11_2 & ""
                    strSQL &= ",H0232 =  " & d11_2 + f12_2 & ""
                    strSQL &= ",H0233 =  " & e52 & ""
                    strSQL &= ",H0234 =  " & _commonHelper.Round(g12_2, 5, enmRoundType.ROUND_OFF) & ""
                    strSQL &= ",H0235 =  " & _commonHelper.Round(f52, 0, enmRoundType.ROUND_DOWN) & ""
                    strSQL &= ",H0311 =  " & c11_3 & ""
                    strSQL &= ",H0313 =  " & c53 & ""
                    strSQL &= ",H0321 =  " & e11_3 & ""
                    strSQL &= ",H0323 =  " & d53 & ""
                    strSQL &= ",H0331 =  " & c11_3 + e11_3 & ""
                    strSQL &= ",H0332 =  " & d11_3 + f12_3 & ""
                    strSQL &= ",H0333 =  " & e53 & ""
                    strSQL &= ",H0334 =  " & _commonHelper.Round(g12_3, 5, enmRoundType.ROUND_OFF) & ""
                    strSQL &= ",H0335 =  " & _commonHelper.Round(f53, 0, enmRoundType.ROUND_DOWN) & ""
                    strSQL &= ",H0411 =  " & c11_4 & ""
                    strSQL &= ",H0413 =  " & c54 & ""
                    strSQL &= ",H0421 =  " & e11_4 & ""
                    strSQL &= ",H0423 =  " & d54 & ""
                    strSQL &= ",H0431 =  " & c11_4 + e11_4 & ""
                    strSQL &= ",H0432 =  " & d11_4 + f12_4 & ""
                    strSQL &= ",H0433 =  " & e54 & ""
                    strSQL &= ",H0434 =  " & _commonHelper.Round(g12_4, 5, enmRoundType.ROUND_OFF) & ""
                    strSQL &= ",H0435 =  " & _commonHelper.Round(f54, 0, enmRoundType.ROUND_DOWN) & ""
                    ' Block 5 follows the same layout: H0511/H0521 hold the looked-up values,
                    ' H0512/H0522 the four-block input totals, and H0513/H0523 their differences.
                    strSQL &= ",H0511 =  " & c11_5 & ""
                    strSQL &= ",H0512 =  " & e6 & ""
                    strSQL &= ",H0513 =  " & f6 & ""
                    strSQL &= ",H0521 =  " & e11_5 & ""
                    strSQL &= ",H0522 =  " & e7 & ""
                    strSQL &= ",H0523 =  " & f7 & ""
                    strSQL &= ",H0531 =  " & c11_5 + e11_5 & ""
                    strSQL &= ",H0532 =  " & e6 + e7 & ""
                    strSQL &= ",H0533 =  " & e8 & ""
                    ' The If operator evaluates only the chosen branch, so when e8 = 0 the value 0
                    ' is stored and no division occurs. Otherwise g8 / e8 is kept to 4 decimals
                    ' with ROUND_DOWN; for example, g8 = 1500 and e8 = 4000 give 0.375.
                    strSQL &= ",H0534 =  " & _commonHelper.Round(If(e8 = 0, 0, g8 / e8), 4, enmRoundType.ROUND_DOWN) & ""
                    strSQL &= ",H0535 =  " & g8 & ""

                    ' PKSEQ from the current reader row targets the UPDATE at exactly the row its
                    ' inputs came from.
                    strSQL += " where PKSEQ = " & MyReader("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs at once, one statement per row, while the reader is still
                    ' open on the same table.
                    _database.ExecuteSql(strSQL)

                End While
            End If

            ' Reached only after every selected row has had its UPDATE issued.
            H1001更 = True

        Catch ex As Exception
            ' The exception is rethrown with the method name prefixed to its message, and the
            ' original is kept as InnerException.
            Throw New Exception("H1001更 " & ex.Message, ex)
        Finally
            ' The null check covers a failure that happens before ExecuteSql2 returns a reader;
            ' otherwise the reader is disposed whether the run succeeds or fails.
            If MyReader IsNot Nothing Then
                MyReader.Dispose()
            End If
        End Try

    End Function

End Class
