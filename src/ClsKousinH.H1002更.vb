' Recalculates the derived columns of the HENY112 work-table rows selected by fiscal year,
' prefecture and insurer filter, and writes each row back. For each row it fetches planned counts
' and ratios from other tables through Refer2 and combines them with the actual counts already
' stored in the row. It computes differences, totals and rounded products for four blocks (01 to
' 04), then a fifth summary block (05) built from their sums. Rows are read through one
' OdbcDataReader, and an UPDATE keyed by PKSEQ is issued for each row before the next row is read.
' Any failure is rethrown with the method name prefixed, and the reader is disposed in every case.
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the row set. With 0, only rows whose HCD equals InsurerNumber are used. With 1,
    ''' every row whose insurer has SEL = 1 in 保険者マスタ is used. Any other value satisfies neither
    ''' branch of the WHERE clause, so no rows are read and the method returns True without updating
    ''' anything.
    ''' </summary>
    Public Function H1002更(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        ' False is only the starting value. Every normal exit passes the assignment of True, and
        ' every failure leaves through the rethrow in Catch.
        H1002更 = False
        Dim SQL As String
        Dim SQL2 As String

        ' Each local koumoku0XYZ holds the value for HENY112 column H0XYZ of the same digits.
        ' Columns such as H0131 and H0132 have no local because they are written as inline sums in
        ' the UPDATE. Decimal keeps the ratio products exact before rounding.
        Dim koumoku0111 As Decimal
        Dim koumoku0112 As Decimal
        Dim koumoku0113 As Decimal
        Dim koumoku0121 As Decimal
        Dim koumoku0122 As Decimal
        Dim koumoku0123 As Decimal
        Dim koumoku0133 As Decimal
        Dim koumoku0134 As Decimal
        Dim koumoku0135 As Decimal
        Dim koumoku0211 As Decimal
        Dim koumoku0212 As Decimal
        Dim koumoku0213 As Decimal
        Dim koumoku0221 As Decimal
        Dim koumoku0222 As Decimal
        Dim koumoku0223 As Decimal
        Dim koumoku0233 As Decimal
        Dim koumoku0234 As Decimal
        Dim koumoku0235 As Decimal
        Dim koumoku0311 As Decimal
        Dim koumoku0312 As Decimal
        Dim koumoku0313 As Decimal
        Dim koumoku0321 As Decimal
        Dim koumoku0322 As Decimal
        Dim koumoku0323 As Decimal
        Dim koumoku0333 As Decimal
        Dim koumoku0334 As Decimal
        Dim koumoku0335 As Decimal
        Dim koumoku0411 As Decimal
        Dim koumoku0412 As Decimal
        Dim koumoku0413 As Decimal
        Dim koumoku0421 As Decimal
        Dim koumoku0422 As Decimal
        Dim koumoku0423 As Decimal
        Dim koumoku0433 As Decimal
        Dim koumoku0434 As Decimal
        Dim koumoku0435 As Decimal
        Dim koumoku0511 As Decimal
        Dim koumoku0512 As Decimal
        Dim koumoku0513 As Decimal
        Dim koumoku0521 As Decimal
        Dim koumoku0522 As Decimal
        Dim koumoku0523 As Decimal
        Dim koumoku0533 As Decimal
        Dim koumoku0535 As Decimal


        '作業テーブル内容読込
        SQL = "select "
        ' Every column gets a tb1_ alias, and the loop reads values by these alias strings.
        ' Renaming an alias therefore requires changing the matching rs.Item key.
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H0111 as tb1_H0111"
        SQL = SQL & ",tb1.H0112 as tb1_H0112"
        SQL = SQL & ",tb1.H0113 as tb1_H0113"
        SQL = SQL & ",tb1.H0121 as tb1_H0121"
        SQL = SQL & ",tb1.H0122 as tb1_H0122"
        SQL = SQL & ",tb1.H0123 as tb1_H0123"
        SQL = SQL & ",tb1.H0131 as tb1_H0131"
        SQL = SQL & ",tb1.H0132 as tb1_H0132"
        SQL = SQL & ",tb1.H0133 as tb1_H0133"
        SQL = SQL & ",tb1.H0134 as tb1_H0134"
        SQL = SQL & ",tb1.H0135 as tb1_H0135"
        SQL = SQL & ",tb1.H0211 as tb1_H0211"
        SQL = SQL & ",tb1.H0212 as tb1_H0212"
        SQL = SQL & ",tb1.H0213 as tb1_H0213"
        SQL = SQL & ",tb1.H0221 as tb1_H0221"
        SQL = SQL & ",tb1.H0222 as tb1_H0222"
        SQL = SQL & ",tb1.H0223 as tb1_H0223"
        SQL = SQL & ",tb1.H0231 as tb1_H0231"
        SQL = SQL & ",tb1.H0232 as tb1_H0232"
        SQL = SQL & ",tb1.H0233 as tb1_H0233"
        SQL = SQL & ",tb1.H0234 as tb1_H0234"
        SQL = SQL & ",tb1.H0235 as tb1_H0235"
        SQL = SQL & ",tb1.H0311 as tb1_H0311"
        SQL = SQL & ",tb1.H0312 as tb1_H0312"
        SQL = SQL & ",tb1.H0313 as tb1_H0313"
        SQL = SQL & ",tb1.H0321 as tb1_H0321"
        SQL = SQL & ",tb1.H0322 as tb1_H0322"
        SQL = SQL & ",tb1.H0323 as tb1_H0323"
        SQL = SQL & ",tb1.H0331 as tb1_H0331"
        SQL = SQL & ",tb1.H0332 as tb1_H0332"
        SQL = SQL & ",tb1.H0333 as tb1_H0333"
        SQL = SQL & ",tb1.H0334 as tb1_H0334"
        SQL = SQL & ",tb1.H0335 as tb1_H0335"
        SQL = SQL & ",tb1.H0411 as tb1_H0411"
        SQL = SQL & ",tb1.H0412 as tb1_H0412"
        SQL = SQL & ",tb1.H0413 as tb1_H0413"
        SQL = SQL & ",tb1.H0421 as tb1_H0421"
        SQL = SQL & ",tb1.H0422 as tb1_H0422"
        SQL = SQL & ",tb1.H0423 as tb1_H0423"
        SQL = SQL & ",tb1.H0431 as tb1_H0431"
        SQL = SQL & ",tb1.H0432 as tb1_H0432"
        SQL = SQL & ",tb1.H0433 as tb1_H0433"
        SQL = SQL & ",tb1.H0434 as tb1_H0434"
        SQL = SQL & ",tb1.H0435 as tb1_H0435"
        SQL = SQL & ",tb1.H0511 as tb1_H0511"
        SQL = SQL & ",tb1.H0512 as tb1_H0512"
        SQL = SQL & ",tb1.H0513 as tb1_H0513"
        SQL = SQL & ",tb1.H0521 as tb1_H0521"
        SQL = SQL & ",tb1.H0522 as tb1_H0522"
        SQL = SQL & ",tb1.H0523 as tb1_H0523"
        SQL = SQL & ",tb1.H0531 as tb1_H0531"
        SQL = SQL & ",tb1.H0532 as tb1_H0532"
        SQL = SQL & ",tb1.H0533 as tb1_H0533"
        SQL = SQL & ",tb1.H0534 as tb1_H0534"
        SQL = SQL & ",tb1.H0535 as tb1_H0535"
        'テーブル
        SQL = SQL & " from HENY112 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        ' The HCD range 300 to 887 applies in both modes. In mode 1, a row with no matching 保険者マスタ
        ' entry gets a null subquery result and is excluded.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString &
                    "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " &
                    gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887 "

        Try
            ' The reader stays open for the whole loop while ExecuteSql runs an UPDATE for each
            ' row, so each row is read and then updated in turn.
            rs = _database.ExecuteSql2(SQL)
            ' With no matching rows, the loop is skipped and the method still reports True.
            If rs.HasRows() Then
                Do While rs.Read()

                    '計算処理 
                    koumoku0111 = Refer2("HENY08021", "H1187", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '（Ａ.一般・第１期　男性の計画対象者数×加算係数）」の対象保険者の値を引用する。v6.0.2(g)
                    ' The x12, x22 values are the entered actual counts, read unchanged from the
                    ' row itself. A DBNull here cannot convert to Decimal, so the error ends up in
                    ' the Catch and aborts the rest of the loop.
                    koumoku0112 = rs.Item("tb1_H0112")                                                                          '実績値による入力 

                    koumoku0121 = Refer2("HENY08022", "H1191", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表(Ａ.特定保健指導における比較的軽度の者に対する対応人数)」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータの「H1191」を引用する。
                    koumoku0122 = rs.Item("tb1_H0122")                                                                          '実績値による入力

                    ' The ratio for each block comes from H0193 of its own table: HENY10111 to
                    ' HENY10114 for blocks 01 to 04. It is rounded to 5 decimal places with
                    ' ROUND_OFF before being used in the products below.
                    koumoku0134 = _commonHelper.Round(Refer2("HENY10111", "H0193", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)                  '「様式Ⅱ.第1期」の対象保険者であれば、「H2101:[AND]」の比率を乗じて算定する。
                    koumoku0211 = Refer2("HENY08021", "H2187", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.一般・第２期　男性の計画対象者数×加算係数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータの「H2187」を引用する。
                    koumoku0212 = rs.Item("tb1_H0212")                                                                          '実績値による入力 

                    koumoku0221 = Refer2("HENY08022", "H2191", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.特定保健指導における比較的軽度の者に対する対応人数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータ の「H2191」を引用する。
                    koumoku0222 = rs.Item("tb1_H0222")                                                                          '実績値による入力 

                    koumoku0234 = _commonHelper.Round(Refer2("HENY10112", "H0193", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)                  '⇒「様式Ⅱ．第2期」の対象保険者であれば、「H2101:[AND]」の比率を乗じて算定する。
                    koumoku0311 = Refer2("HENY08022", "H3187", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.一般・第１期 女性の計画対象者数×加算係数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータの「H3187」を引用する。
                    koumoku0312 = rs.Item("tb1_H0312")                                                                          '実績値による入力 

                    koumoku0321 = Refer2("HENY08022", "H3191", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.特定保健指導における比較的軽度の者に対する対応人数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータ の「H3191」を引用する。
                    koumoku0322 = rs.Item("tb1_H0322")                                                                          '実績値による入力 

                    koumoku0334 = _commonHelper.Round(Refer2("HENY10113", "H0193", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)                  '⇒「様式Ⅱ．第1期」の対象保険者であれば、「H2101:[AND]」の比率を乗じて算定する。

                    koumoku0411 = Refer2("HENY08022", "H4187", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.一般・第２期 女性の計画対象者数×加算係数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータの「H4187」を引用する。
                    koumoku0412 = rs.Item("tb1_H0412")                                                                          '実績値による入力 

                    koumoku0421 = Refer2("HENY08022", "H4191", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.特定保健指導における比較的軽度の者に対する対応人数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータ の「H4191」を引用する。
                    koumoku0422 = rs.Item("tb1_H0422")                                                                          '実績値による入力 

                    koumoku0434 = _commonHelper.Round(Refer2("HENY10114", "H0193", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)                  '⇒「様式Ⅱ．第1期」の対象保険者であれば、「H2101:[AND]」の比率を乗じて算定する。
                    ' Block 05 only looks up planned values: H4207 and H5191. It has no ratio
                    ' lookup, and its actual counts are not read from the row but summed from
                    ' blocks 01 to 04 further down.
                    koumoku0511 = Refer2("HENY08022", "H4207", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.一般・第１期・計画対象者数×加算係数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータの「H4207」を引用する。

                    koumoku0521 = Refer2("HENY08022", "H5191", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD"), "")               '「様式3-3」の別表（Ａ.特定保健指導における比較的軽度の者に対する対応人数）」の対象保険者のデータを満年度(2020年度）、H2数値(H2PK7)で突合したデータ の「H5191」を引用する。



                    ' The same pattern repeats for blocks 01 to 04. Each part gives planned minus
                    ' actual, the two parts are summed, and the sum times the ratio is rounded
                    ' down to an integer. Example: 120−100=20 and 30−10=20 give 40, and
                    ' 40×0.12345=4.938 becomes 4. An actual count above the planned count makes
                    ' the difference negative.
                    koumoku0113 = koumoku0111 - koumoku0112
                    koumoku0123 = koumoku0121 - koumoku0122
                    koumoku0133 = koumoku0113 + koumoku0123
                    koumoku0135 = _commonHelper.Round((koumoku0133 * koumoku0134), 0, enmRoundType.ROUND_DOWN)

                    koumoku0213 = koumoku0211 - koumoku0212
                    koumoku0223 = koumoku0221 - koumoku0222
                    koumoku0233 = koumoku0213 + koumoku0223
                    koumoku0235 = _commonHelper.Round((koumoku0233 * koumoku0234), 0, enmRoundType.ROUND_DOWN)

                    koumoku0313 = koumoku0311 - koumoku0312
                    koumoku0323 = koumoku0321 - koumoku0322
                    koumoku0333 = koumoku0313 + koumoku0323
                    koumoku0335 = _commonHelper.Round((koumoku0333 * koumoku0334), 0, enmRoundType.ROUND_DOWN)

                    koumoku0413 = koumoku0411 - koumoku0412
                    koumoku0423 = koumoku0421 - koumoku0422
                    koumoku0433 = koumoku0413 + koumoku0423
                    koumoku0435 = _commonHelper.Round((koumoku0433 * koumoku0434), 0, enmRoundType.ROUND_DOWN)

                    ' The block 05 actual count is the sum of the four block actuals, which is
                    ' then subtracted from the block 05 planned value. Example: actuals of 10, 20,
                    ' 30 and 40 give 100, and a planned value of 130 leaves 30.
                    koumoku0512 = (koumoku0112 + koumoku0212 + koumoku0312 + koumoku0412)
                    koumoku0513 = (koumoku0511 - koumoku0512)

                    koumoku0522 = (koumoku0122 + koumoku0222 + koumoku0322 + koumoku0422)
                    koumoku0523 = (koumoku0521 - koumoku0522)

                    ' Like each block's x33, this adds the two difference lines of block 05.
                    koumoku0533 = koumoku0513 + koumoku0523

                    ' H0535 sums the four already rounded-down block products rather than
                    ' multiplying the block 05 total by a ratio. The rounding loss of each block
                    ' therefore carries into the total.
                    koumoku0535 = koumoku0135 + koumoku0235 + koumoku0335 + koumoku0435

                    ' The UPDATE rewrites every derived column of the current row but leaves the
                    ' entered actual columns (x12, x22 for blocks 01 to 04) untouched. The numbers
                    ' are concatenated directly into the SQL text.
                    SQL2 = "UPDATE HENY112 SET "

                    SQL2 = SQL2 & " H0111 =  " & koumoku0111
                    SQL2 = SQL2 & ",H0113 =  " & koumoku0113
                    SQL2 = SQL2 & ",H0121 =  " & koumoku0121
                    SQL2 = SQL2 & ",H0123 =  " & koumoku0123
                    ' The x31 and x32 columns are the planned and actual totals of the two parts.
                    ' They are computed inline from the locals and not stored anywhere else.
                    SQL2 = SQL2 & ",H0131 =  " & (koumoku0111 + koumoku0121)
                    SQL2 = SQL2 & ",H0132 =  " & (koumoku0112 + koumoku0122)
                    SQL2 = SQL2 & ",H0133 =  " & koumoku0133
                    ' The ratio is stored at the same 5-place precision that was used for the
                    ' product, so the stored ratio and the stored product stay consistent.
                    SQL2 = SQL2 & ",H0134 =  " & _commonHelper.Round(koumoku0134, 5, enmRoundType.ROUND_OFF)
                    SQL2 = SQL2 & ",H0135 =  " & _commonHelper.Round(koumoku0135, 0, enmRoundType.ROUND_DOWN)

                    ' Block 02 follows exactly the column layout of block 01.
                    SQL2 = SQL2 & ",H0211 =  " & koumoku0211
                    SQL2 = SQL2 & ",H0213 =  " & koumoku0213
                    SQL2 = SQL2 & ",H0221 =  " & koumoku0221
                    SQL2 = SQL2 & ",H0223 =  " & koumoku0223
                    SQL2 = SQL2 & ",H0231 =  " & (koumoku0211 + koumoku0221)
                    SQL2 = SQL2 & ",H0232 =  " & (koumoku0212 + koumoku0222)
                    SQL2 = SQL2 & ",H0233 =  " & (koumoku0233)
                    SQL2 = SQL2 & ",H0234 =  " & _commonHelper.Round(koumoku0234, 5, enmRoundType.ROUND_OFF)
                    SQL2 = SQL2 & ",H0235 =  " & _commonHelper.Round(koumoku0235, 0, enmRoundType.ROUND_DOWN)

                    ' Block 03 follows the same layout, using the ratio looked up from HENY10113.
                    SQL2 = SQL2 & ",H0311 =  " & koumoku0311
                    SQL2 = SQL2 & ",H0313 =  " & koumoku0313
                    SQL2 = SQL2 & ",H0321 =  " & koumoku0321
                    SQL2 = SQL2 & ",H0323 =  " & koumoku0323
                    SQL2 = SQL2 & ",H0331 =  " & (koumoku0311 + koumoku0321)
                    SQL2 = SQL2 & ",H0332 =  " & (koumoku0312 + koumoku0322)
                    SQL2 = SQL2 & ",H0333 =  " & (koumoku0333)
                    SQL2 = SQL2 & ",H0334 =  " & _commonHelper.Round(koumoku0334, 5, enmRoundType.ROUND_OFF)
                    SQL2 = SQL2 & ",H0335 =  " & _commonHelper.Round(koumoku0335, 0, enmRoundType.ROUND_DOWN)

                    ' Block 04 follows the same layout, using the ratio looked up from HENY10114.
                    SQL2 = SQL2 & ",H0411 =  " & koumoku0411
                    SQL2 = SQL2 & ",H0413 =  " & koumoku0413
                    SQL2 = SQL2 & ",H0421 =  " & koumoku0421
                    SQL2 = SQL2 & ",H0423 =  " & koumoku0423
                    SQL2 = SQL2 & ",H0431 =  " & (koumoku0411 + koumoku0421)
                    SQL2 = SQL2 & ",H0432 =  " & (koumoku0412 + koumoku0422)
                    SQL2 = SQL2 & ",H0433 =  " & (koumoku0433)
                    SQL2 = SQL2 & ",H0434 =  " & _commonHelper.Round(koumoku0434, 5, enmRoundType.ROUND_OFF)
                    SQL2 = SQL2 & ",H0435 =  " & _commonHelper.Round(koumoku0435, 0, enmRoundType.ROUND_DOWN)

                    ' Unlike blocks 01 to 04, block 05 also writes its x12 and x22 columns,
                    ' because these are sums computed here rather than entered values.
                    SQL2 = SQL2 & ",H0511 =  " & koumoku0511
                    SQL2 = SQL2 & ",H0512 =  " & koumoku0512
                    SQL2 = SQL2 & ",H0513 =  " & koumoku0513
                    SQL2 = SQL2 & ",H0521 =  " & koumoku0521
                    SQL2 = SQL2 & ",H0522 =  " & koumoku0522
                    SQL2 = SQL2 & ",H0523 =  " & koumoku0523
                    SQL2 = SQL2 & ",H0531 =  " & (koumoku0511 + koumoku0521)
                    SQL2 = SQL2 & ",H0532 =  " & (koumoku0512 + koumoku0522)
                    SQL2 = SQL2 & ",H0533 =  " & (koumoku0533)
                    ' H0534 is the effective combined ratio: the summed products divided by the
                    ' summed differences, truncated to 4 decimal places. When H0533 is 0, it is
                    ' written as 0 so the division is never attempted. Example: 9 / 70 = 0.128571…
                    ' is stored as 0.1285.
                    SQL2 = SQL2 & ",H0534 =  " & _commonHelper.Round(If(koumoku0533 = 0, 0, koumoku0535 / koumoku0533), 4, enmRoundType.ROUND_DOWN)
                    SQL2 = SQL2 & ",H0535 =  " & (koumoku0535)


                    ' Keying on PKSEQ limits each UPDATE to the single row just read, even when
                    ' several rows share the same NENDO, TCD and HCD.
                    SQL2 += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"

                    ' Updates run one row at a time. If a later row fails, the rows already
                    ' written stay changed as far as this method is concerned, since it does
                    ' nothing to undo them.
                    _database.ExecuteSql(SQL2)

                Loop
            End If
            ' This is reached only after every selected row has been updated, or immediately when
            ' no row matched.
            H1002更 = True

        Catch ex As Exception
            ' The new exception's message is prefixed with the method name, and the original
            ' exception is kept as the inner exception so its stack trace survives.
            Throw New Exception("H1002更 " & ex.Message, ex)
        Finally
            ' rs is still Nothing if ExecuteSql2 itself threw, so the check avoids a second
            ' exception inside Finally.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' The return value can only be True at this point, because every failure leaves through
        ' the rethrow.
        Return H1002更
    End Function
End Class
