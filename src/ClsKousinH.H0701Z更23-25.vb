' Recalculates and then prunes rows of HENY08011A for the current FiscalYear and PrefectureNumber.
' H0701Z更23 and H0701Z更24 use the same row filter: one insurer when gikbn1 is 0, or every insurer
' whose 保険者マスタ SEL is 1 when gikbn1 is 1, with HCD always limited to 300..887. H0701Z更23
' recomputes ratio, scaled-amount, product and total columns for each row. H0701Z更24 sets each
' row's SEL from a count in HENY08WK. H0701Z更25 then deletes the rows flagged with SEL = 1. Each
' UPDATE runs through _database.ExecuteSql while the ODBC reader from ExecuteSql2 is still open on
' the same table.
Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Partial Public Class ClsKousinH

    ' '' <summary>
    '' ''更新主処理２３
    '' ''</summary>
    '' <returns></returns>
    Public Function H0701Z更23(ByVal gikbn1 As Integer) As Boolean
        ' The reader is declared outside Try so that Finally can dispose it even when the query
        ' itself throws.
        Dim dr As OdbcDataReader = Nothing
        ' Ret becomes True only after every row is processed, and any failure is rethrown, so
        ' callers see True or an exception, never False.
        Dim Ret As Boolean = False
        ' The select reads key columns, the nine-column groups H20410x, H20420x, H20430x, H20460x
        ' and H20470x, and the totals H2171, H2173 and H2177, all aliased with a tb1_ prefix for
        ' lookup by name.
        Dim SQL As String = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H204101 as tb1_H204101"
        SQL = SQL & ",tb1.H204102 as tb1_H204102"
        SQL = SQL & ",tb1.H204103 as tb1_H204103"
        SQL = SQL & ",tb1.H204104 as tb1_H204104"
        SQL = SQL & ",tb1.H204105 as tb1_H204105"
        SQL = SQL & ",tb1.H204106 as tb1_H204106"
        SQL = SQL & ",tb1.H204107 as tb1_H204107"
        SQL = SQL & ",tb1.H204108 as tb1_H204108"
        SQL = SQL & ",tb1.H204109 as tb1_H204109"
        SQL = SQL & ",tb1.H204201 as tb1_H204201"
        SQL = SQL & ",tb1.H204202 as tb1_H204202"
        SQL = SQL & ",tb1.H204203 as tb1_H204203"
        SQL = SQL & ",tb1.H204204 as tb1_H204204"
        SQL = SQL & ",tb1.H204205 as tb1_H204205"
        SQL = SQL & ",tb1.H204206 as tb1_H204206"
        SQL = SQL & ",tb1.H204207 as tb1_H204207"
        SQL = SQL & ",tb1.H204208 as tb1_H204208"
        SQL = SQL & ",tb1.H204209 as tb1_H204209"
        SQL = SQL & ",tb1.H204301 as tb1_H204301"
        SQL = SQL & ",tb1.H204302 as tb1_H204302"
        SQL = SQL & ",tb1.H204303 as tb1_H204303"
        SQL = SQL & ",tb1.H204304 as tb1_H204304"
        SQL = SQL & ",tb1.H204305 as tb1_H204305"
        SQL = SQL & ",tb1.H204306 as tb1_H204306"
        SQL = SQL & ",tb1.H204307 as tb1_H204307"
        SQL = SQL & ",tb1.H204308 as tb1_H204308"
        SQL = SQL & ",tb1.H204309 as tb1_H204309"
        SQL = SQL & ",tb1.H204601 as tb1_H204601"
        SQL = SQL & ",tb1.H204602 as tb1_H204602"
        SQL = SQL & ",tb1.H204603 as tb1_H204603"
        SQL = SQL & ",tb1.H204604 as tb1_H204604"
        SQL = SQL & ",tb1.H204605 as tb1_H204605"
        SQL = SQL & ",tb1.H204606 as tb1_H204606"
        SQL = SQL & ",tb1.H204607 as tb1_H204607"
        SQL = SQL & ",tb1.H204608 as tb1_H204608"
        SQL = SQL & ",tb1.H204609 as tb1_H204609"
        SQL = SQL & ",tb1.H204701 as tb1_H204701"
        SQL = SQL & ",tb1.H204702 as tb1_H204702"
        SQL = SQL & ",tb1.H204703 as tb1_H204703"
        SQL = SQL & ",tb1.H204704 as tb1_H204704"
        SQL = SQL & ",tb1.H204705 as tb1_H204705"
        SQL = SQL & ",tb1.H204706 as tb1_H204706"
        SQL = SQL & ",tb1.H204707 as tb1_H204707"
        SQL = SQL & ",tb1.H204708 as tb1_H204708"
        SQL = SQL & ",tb1.H204709 as tb1_H204709"
        SQL = SQL & ",tb1.H2171 as tb1_H2171"
        SQL = SQL & ",tb1.H2173 as tb1_H2173"
        SQL = SQL & ",tb1.H2177 as tb1_H2177"
        SQL = SQL & " from HENY08011A as tb1"
        ' gikbn1 goes into the SQL as a literal, so only one bracket can be true: 0 matches HCD =
        ' InsurerNumber, and 1 matches rows whose master SEL is 1. Any other value matches no
        ' rows. The master subquery is compared as a scalar, so it must find at most one row per
        ' TCD/HCD.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" & " or ( " & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))  and " & " tb1.HCD between 300 and 887 "

        Try
            dr = _database.ExecuteSql2(SQL)
            ' With no matching rows, nothing is updated and the method still returns True.
            If dr.HasRows Then
                While (dr.Read())
                    ' The H2042xx and H2043xx locals are computed below, not read from the row.
                    ' Their names do not match the columns they are written to in the UPDATE.
                    Dim H204101 As Decimal
                    Dim H204102 As Decimal
                    Dim H204103 As Decimal
                    Dim H204104 As Decimal
                    Dim H204105 As Decimal
                    Dim H204106 As Decimal
                    Dim H204107 As Decimal
                    Dim H204108 As Decimal
                    Dim H204109 As Decimal
                    Dim H204201 As Decimal
                    Dim H204202 As Decimal
                    Dim H204203 As Decimal
                    Dim H204204 As Decimal
                    Dim H204205 As Decimal
                    Dim H204206 As Decimal
                    Dim H204207 As Decimal
                    Dim H204208 As Decimal
                    Dim H204209 As Decimal
                    Dim H204301 As Decimal
                    Dim H204302 As Decimal
                    Dim H204303 As Decimal
                    Dim H204304 As Decimal
                    Dim H204305 As Decimal
                    Dim H204306 As Decimal
                    Dim H204307 As Decimal
                    Dim H204308 As Decimal
                    Dim H204309 As Decimal
                    Dim H204601 As Decimal
                    Dim H204602 As Decimal
                    Dim H204603 As Decimal
                    Dim H204604 As Decimal
                    Dim H204605 As Decimal
                    Dim H204606 As Decimal
                    Dim H204607 As Decimal
                    Dim H204608 As Decimal
                    Dim H204609 As Decimal
                    Dim H2171 As Decimal
                    ' CDec turns each database value into Decimal. A NULL in any of these columns
                    ' makes the conversion throw, and the Catch block rewraps that exception.
                    H204101 = CDec(dr("tb1_H204101"))
                    H204102 = CDec(dr("tb1_H204102"))
                    H204103 = CDec(dr("tb1_H204103"))
                    H204104 = CDec(dr("tb1_H204104"))
                    H204105 = CDec(dr("tb1_H204105"))
                    H204106 = CDec(dr("tb1_H204106"))
                    H204107 = CDec(dr("tb1_H204107"))
                    H204108 = CDec(dr("tb1_H204108"))
                    H204109 = CDec(dr("tb1_H204109"))
                    H204601 = CDec(dr("tb1_H204601"))
                    H204602 = CDec(dr("tb1_H204602"))
                    H204603 = CDec(dr("tb1_H204603"))
                    H204604 = CDec(dr("tb1_H204604"))
                    H204605 = CDec(dr("tb1_H204605"))
                    H204606 = CDec(dr("tb1_H204606"))
                    H204607 = CDec(dr("tb1_H204607"))
                    H204608 = CDec(dr("tb1_H204608"))
                    H204609 = CDec(dr("tb1_H204609"))
                    ' H2171 is the sum of the nine H20410x amounts. For example, 300 + 700 with
                    ' the other seven at 0 gives 1000.
                    H2171 = H204101 + H204102 + H204103 + H204104 + H204105 + H204106 + H204107 + H204108 + H204109
                    ' kihon_ is the base for the ratios: H2021+H2031+H2171 read from HENY08011 for
                    ' the same NENDO, TCD and HCD, plus the local H2171. If Refer2 returns 4000
                    ' and H2171 is 1000, kihon_ is 5000.
                    Dim kihon_ As Decimal = Refer2("HENY08011", "H2021+H2031+H2171", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + H2171
                    ' wk_ is the target total (H2183 from the same HENY08011 row) that each share
                    ' is spread over.
                    Dim wk_ As Decimal = Refer2("HENY08011", "H2183", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Each ratio is that amount divided by kihon_, truncated to 4 decimals. A zero
                    ' base gives 0 instead of dividing. With 300 / 5000 the ratio is 0.06, and 1 /
                    ' 3 would give 0.3333.
                    Dim Zritu As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204101 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim Ritu As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204102 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim gensetu1 As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204103 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim gensetu2 As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204104 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim gensetu As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204105 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim ksien As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204106 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim keihi As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204107 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim kisien As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204108 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    Dim kouki As Decimal = _commonHelper.Round(If(kihon_ = 0, 0, H204109 / kihon_), 4, enmRoundType.ROUND_DOWN)
                    ' A nonzero ratio times wk_ is truncated to a whole number. With wk_ 2000 and
                    ' ratio 0.06 this gives 120. A zero ratio keeps the original amount unscaled.
                    ' That happens when kihon_ is 0, when the amount is 0, or when the share is
                    ' below 0.0001 and truncates away.
                    H204201 = _commonHelper.Round(If(Zritu = 0, H204101, wk_ * Zritu), 0, enmRoundType.ROUND_DOWN)
                    H204202 = _commonHelper.Round(If(Ritu = 0, H204102, wk_ * Ritu), 0, enmRoundType.ROUND_DOWN)
                    H204203 = _commonHelper.Round(If(gensetu1 = 0, H204103, wk_ * gensetu1), 0, enmRoundType.ROUND_DOWN)
                    H204204 = _commonHelper.Round(If(gensetu2 = 0, H204104, wk_ * gensetu2), 0, enmRoundType.ROUND_DOWN)
                    H204205 = _commonHelper.Round(If(gensetu = 0, H204105, wk_ * gensetu), 0, enmRoundType.ROUND_DOWN)
                    H204206 = _commonHelper.Round(If(ksien = 0, H204106, wk_ * ksien), 0, enmRoundType.ROUND_DOWN)
                    H204207 = _commonHelper.Round(If(keihi = 0, H204107, wk_ * keihi), 0, enmRoundType.ROUND_DOWN)
                    H204208 = _commonHelper.Round(If(kisien = 0, H204108, wk_ * kisien), 0, enmRoundType.ROUND_DOWN)
                    H204209 = _commonHelper.Round(If(kouki = 0, H204109, wk_ * kouki), 0, enmRoundType.ROUND_DOWN)
                    ' Each scaled amount is multiplied by its H20460x factor and truncated. For
                    ' example, 120 × 1.5 gives 180, and 121 × 1.5 = 181.5 gives 181.
                    H204301 = _commonHelper.Round(H204201 * H204601, 0, enmRoundType.ROUND_DOWN)
                    H204302 = _commonHelper.Round(H204202 * H204602, 0, enmRoundType.ROUND_DOWN)
                    H204303 = _commonHelper.Round(H204203 * H204603, 0, enmRoundType.ROUND_DOWN)
                    H204304 = _commonHelper.Round(H204204 * H204604, 0, enmRoundType.ROUND_DOWN)
                    H204305 = _commonHelper.Round(H204205 * H204605, 0, enmRoundType.ROUND_DOWN)
                    H204306 = _commonHelper.Round(H204206 * H204606, 0, enmRoundType.ROUND_DOWN)
                    H204307 = _commonHelper.Round(H204207 * H204607, 0, enmRoundType.ROUND_DOWN)
                    H204308 = _commonHelper.Round(H204208 * H204608, 0, enmRoundType.ROUND_DOWN)
                    H204309 = _commonHelper.Round(H204209 * H204609, 0, enmRoundType.ROUND_DOWN)
                    ' The UPDATE is rebuilt as a fresh string for every row, reusing the SQL
                    ' variable that held the select. The reader has already been created, so the
                    ' open query is not affected.
                    SQL = "UPDATE HENY08011A SET "
                    ' NENDO, TCD, HCD and DIV are written back with the values just read, so these
                    ' columns end up unchanged.
                    SQL += " NENDO =  '" & dr("tb1_NENDO") & "'"

                    SQL += ",TCD =  " & dr("tb1_TCD")

                    SQL += ",HCD =  " & dr("tb1_HCD")

                    SQL += ",DIV =  " & dr("tb1_DIV")

                    ' Single quotes in CHKKEY are doubled so that the value stays inside its SQL
                    ' string literal.
                    SQL += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    SQL += ",H204101 =  " & H204101
                    SQL += ",H204102 =  " & H204102
                    SQL += ",H204103 =  " & H204103
                    SQL += ",H204104 =  " & H204104
                    SQL += ",H204105 =  " & H204105
                    SQL += ",H204106 =  " & H204106
                    SQL += ",H204107 =  " & H204107
                    SQL += ",H204108 =  " & H204108
                    SQL += ",H204109 =  " & H204109
                    ' The nine ratios go into the H20420x columns.
                    SQL += ",H204201 =  " & Zritu
                    SQL += ",H204202 =  " & Ritu
                    SQL += ",H204203 =  " & gensetu1
                    SQL += ",H204204 =  " & gensetu2
                    SQL += ",H204205 =  " & gensetu
                    SQL += ",H204206 =  " & ksien
                    SQL += ",H204207 =  " & keihi
                    SQL += ",H204208 =  " & kisien
                    SQL += ",H204209 =  " & kouki
                    ' The scaled amounts, held in the locals named H2042xx, go into the H20430x
                    ' columns.
                    SQL += ",H204301 =  " & H204201
                    SQL += ",H204302 =  " & H204202
                    SQL += ",H204303 =  " & H204203
                    SQL += ",H204304 =  " & H204204
                    SQL += ",H204305 =  " & H204205
                    SQL += ",H204306 =  " & H204206
                    SQL += ",H204307 =  " & H204207
                    SQL += ",H204308 =  " & H204208
                    SQL += ",H204309 =  " & H204209
                    ' The H20460x factors are written back unchanged.
                    SQL += ",H204601 =  " & H204601
                    SQL += ",H204602 =  " & H204602
                    SQL += ",H204603 =  " & H204603
                    SQL += ",H204604 =  " & H204604
                    SQL += ",H204605 =  " & H204605
                    SQL += ",H204606 =  " & H204606
                    SQL += ",H204607 =  " & H204607
                    SQL += ",H204608 =  " & H204608
                    SQL += ",H204609 =  " & H204609
                    ' The truncated products, held in the locals named H2043xx, go into the
                    ' H20470x columns.
                    SQL += ",H204701 =  " & H204301
                    SQL += ",H204702 =  " & H204302
                    SQL += ",H204703 =  " & H204303
                    SQL += ",H204704 =  " & H204304
                    SQL += ",H204705 =  " & H204305
                    SQL += ",H204706 =  " & H204306
                    SQL += ",H204707 =  " & H204307
                    SQL += ",H204708 =  " & H204308
                    SQL += ",H204709 =  " & H204309
                    SQL += ",H2171 =  " & H2171
                    ' H2173 is the sum of the nine scaled amounts, and H2177 on the next line is
                    ' the sum of the nine products. Both are summed from the truncated values, so
                    ' they can differ from a total computed before truncation.
                    SQL += ",H2173 =  " & (H204201 + H204202 + H204203 + H204204 + H204205 + H204206 + H204207 + H204208 + H204209)
                    SQL += ",H2177 =  " & (H204301 + H204302 + H204303 + H204304 + H204305 + H204306 + H204307 + H204308 + H204309)


                    ' PKSEQ identifies the row being updated, so each UPDATE changes only the row
                    ' just read.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)

                End While
            End If

            ' This line is reached only after every row has been read and updated without an
            ' exception.
            Ret = True
        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("H0701Z更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, which releases the ODBC result
            ' set.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return (Ret)
    End Function
    ' '' <summary>
    ' '' 更新主処理２４
    '' ''</summary>
    '' <returns></returns>
    Public Function H0701Z更24(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        ' Only the key columns and SEL are selected. SEL is selected here, but the value written
        ' depends only on the HENY08WK count.
        Dim SQL As String = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.SEL as tb1_SEL"
        SQL = SQL & " from HENY08011A as tb1"
        ' This filter is identical to the one in H0701Z更23, so both methods visit the same rows.
        ' It tests the master table's SEL, whereas this method writes the SEL column of
        ' HENY08011A.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" & " or ( " & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))  and " & " tb1.HCD between 300 and 887 "

        Try
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows Then
                While (dr.Read())
                    ' kensu is the number of HENY08WK rows with the same NENDO, TCD and HCD,
                    ' returned through Refer2 with a count expression.
                    Dim kensu As Decimal = Refer2("HENY08WK", "count(NENDO) as cnt", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    SQL = "UPDATE HENY08011A SET "
                    ' Fewer than 10 work rows flags the row with SEL = 1 and anything else clears
                    ' it to 0. A count of 7 gives 1, and 10 gives 0.
                    SQL += " SEL =  " & If(kensu < 10, 1, 0)
                    ' Each UPDATE changes only the row with that PKSEQ.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)

                End While
            End If

            ' As in H0701Z更23, the method returns True only after every row has been processed,
            ' and any error is rethrown.
            Ret = True
        Catch ex As Exception
            Throw New Exception("H0701Z更24 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return (Ret)
    End Function
    ''' <summary>
    ''' Rows of the year and prefecture flagged with SEL = 1 by H0701Z更24 are deleted. The filter
    ''' ignores InsurerNumber and the HCD range, so flagged rows outside the last run's selection
    ''' are deleted too.
    ''' </summary>
    Public Function H0701Z更25() As Boolean
        Dim Ret As Boolean = False
        Dim SQL As String = "  Delete From HENY08011A as tb1 "
        ' FiscalYear is quoted as a string literal, and PrefectureNumber is concatenated as an
        ' unquoted number.
        SQL += " where tb1.NENDO ='" & FiscalYear & "'" & " and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"

        Try
            ' A failure rethrows with the method name prefixed. There is no reader here, so
            ' nothing needs disposing.
            _database.ExecuteSql(SQL)
            Ret = True
        Catch ex As Exception
            Throw New Exception("H0701Z更25 " & ex.Message, ex)
        End Try
        Return (Ret)
    End Function
End Class
