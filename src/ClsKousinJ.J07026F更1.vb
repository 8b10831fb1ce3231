' Recomputes derived amounts for selected rows of JISY08F21B in the current FiscalYear and
' PrefectureNumber, and writes them back one row at a time. A select picks the rows using the
' gikbn1 flag. Each row's figures are then combined with a per-row rate from JISY08F21C and a
' yearly rate from 基礎率. An UPDATE keyed on PKSEQ stores the results. The reader stays open while
' each update runs through _database, and any failure is rethrown with the function name in front.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Function J07026F更1(gikbn1 As Integer) As Boolean
        Dim dr1 As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0010 as tb1_J0010"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= " from JISY08F21B as tb1"
        sql &= "  where "
        sql &= "tb1.NENDO =  '" & FiscalYear & "' "
        sql &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal. With 0, only the row for InsurerNumber
        ' matches. With 1, rows whose 保険者マスタ SEL is 1 match. Any other value matches no rows.
        sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        sql &= "  and   " & gikbn1.ToString & " = 0)"
        sql &= " or "
        sql &= "( (select SEL from 保険者マスタ where " &
                " TCD = tb1.TCD " &
                " and " &
                " HCD = tb1.HCD)  = 1 " &
                " and   " & gikbn1.ToString & "= 1))"
        ' This limit applies to both branches, so only HCD values from 1 to 299 are updated.
        sql &= "  and  tb1.HCD between 001 and 299 "

        Try

            dr1 = CType(_database.ExecuteSql2(sql), OdbcDataReader)
            If dr1.HasRows Then
                While dr1.Read
                    ' The converted date is reused as text in the 基礎率 filter below.
                    Dim 年度 As DateTime = CDate(dr1("tb1_NENDO"))
                    Dim 国保及び後期高齢 As Decimal = CDec(dr1("tb1_J0011"))
                    Dim 合計療養給付費 As Decimal = CDec(dr1("tb1_J0012"))
                    Dim 後期高齢者拠出金等 As Decimal = CDec(dr1("tb1_J0014"))
                    Dim 他会計繰入額 As Decimal = CDec(dr1("tb1_J0015"))
                    Dim 前期高齢者交付金 As Decimal = CDec(dr1("tb1_J0016"))
                    ' The rate is looked up by the row's own NENDO, TCD, HCD and DIV in
                    ' JISY08F21C.
                    Dim J0017 = Refer2("JISY08F21C", "J0017", "NENDO = '" & dr1("tb1_NENDO") & "'" &
                                        " And " & "TCD" & " = " & dr1("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr1("tb1_HCD") &
                                        " And " & "DIV" & " = " & dr1("tb1_DIV"), "")
                    Dim J0018 As Decimal = Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 09", "")

                    ' Each amount is rounded down to a whole number by _common.Round, formatted
                    ' with grouping and parsed back by CDec. For example, (1,000,000 − 200,000) ×
                    ' 0.5 gives 400,000, and the income below is 360,000.
                    Dim ﾋｮｳｼﾞｭﾝ保険料の費用額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((国保及び後期高齢 - 後期高齢者拠出金等) * J0017, 0, enmRoundType.ROUND_DOWN)))
                    Dim ﾋｮｳｼﾞｭﾝ保険料の收入額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(ﾋｮｳｼﾞｭﾝ保険料の費用額 * 9 / 10, 0, enmRoundType.ROUND_DOWN)))

                    Dim 前期分７割 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(ﾋｮｳｼﾞｭﾝ保険料の費用額 * J0018, 0, enmRoundType.ROUND_DOWN)))
                    Dim 賦課限度額超過額 As Decimal = ﾋｮｳｼﾞｭﾝ保険料の收入額 + 前期分７割

                    Dim 国定額分 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((国保及び後期高齢 - 後期高齢者拠出金等) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + 前期高齢者交付金))


                    ' The ratio is rounded off to 8 decimals. When the divisor is zero the ratio
                    ' is set to 0, which keeps the division from failing.
                    Dim J0009 As Decimal = CDec(If((国保及び後期高齢 - 後期高齢者拠出金等) = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(国定額分 / (国保及び後期高齢 - 後期高齢者拠出金等), 8, enmRoundType.ROUND_OFF))))

                    Dim J0013 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0009 * ﾋｮｳｼﾞｭﾝ保険料の費用額, 0, enmRoundType.ROUND_DOWN)))

                    Dim J0008 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(合計療養給付費 * J0017, 0, enmRoundType.ROUND_DOWN)))

                    ' DIV 1 to 9 takes 賦課限度額超過額, DIV 10 to 18 takes J0013, and any other DIV takes
                    ' J0008.
                    Dim 保険模の算定 As Decimal = If(dr1("tb1_DIV") >= 1 And dr1("tb1_DIV") <= 9, 賦課限度額超過額, If(dr1("tb1_DIV") >= 10 And dr1("tb1_DIV") <= 18, J0013, J0008))
                    sql = "UPDATE JISY08F21B SET "
                    ' J0001 to J0004 and J0010 are copied from JISY08F21C as quoted text, with
                    ' single quotes doubled.
                    sql &= " J0001 =  '" & (Refer("JISY08F21C", "J0001", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0002 =  '" & (Refer("JISY08F21C", "J0002", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0003 =  '" & (Refer("JISY08F21C", "J0003", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0004 =  '" & (Refer("JISY08F21C", "J0004", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0010 =  '" & (Refer("JISY08F21C", "J0010", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' The J0013 column gets this difference, not the J0013 variable above. The
                    ' J0018 column gets ﾋｮｳｼﾞｭﾝ保険料の費用額.
                    sql &= ",J0013 =  " & (国保及び後期高齢 - 合計療養給付費 - 後期高齢者拠出金等 - 他会計繰入額)
                    sql &= ",J0017 =  " & J0017
                    sql &= ",J0018 =  " & ﾋｮｳｼﾞｭﾝ保険料の費用額
                    sql &= ",J0019 =  " & 保険模の算定

                    sql += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)
                End While
            End If

            ' Success is also reported when no rows matched.
            rtn = True

        Catch ex As Exception
            ' The inner exception is kept, and the message is prefixed so the failing function can
            ' be identified.
            Throw New Exception("J07026F更1 " & ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try
        Return rtn
    End Function

End Class
