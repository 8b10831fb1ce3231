' Recalculates derived columns of JISY08F31 rows for the current FiscalYear and PrefectureNumber.
' It first reads the rows that match with one SELECT. For each row it looks up a unit price and an
' adjustment rate through Refer2. It then works out rounded amounts and writes them back with one
' UPDATE per row, keyed on PKSEQ. Those updates run through _database while the reader is still
' open. Any failure is rethrown with the method name as a prefix, so the method either returns
' True or throws.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    Public Function J07031F更1(ByVal gikbn1 As Integer) As Boolean

        Dim dR As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim SQL As String

        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J0001 as tb1_J0001"
        SQL += ",tb1.J0002 as tb1_J0002"
        SQL += ",tb1.J0003 as tb1_J0003"
        SQL += ",tb1.J0004 as tb1_J0004"
        SQL += ",tb1.J0010 as tb1_J0010"
        SQL += ",tb1.J0011 as tb1_J0011"
        SQL += ",tb1.J0012 as tb1_J0012"
        SQL += ",tb1.J0013 as tb1_J0013"
        SQL += ",tb1.J0014 as tb1_J0014"
        SQL += ",tb1.J0015 as tb1_J0015"
        SQL += ",tb1.J0016 as tb1_J0016"
        SQL += ",tb1.J0017 as tb1_J0017"
        SQL += ",tb1.J0018 as tb1_J0018"
        SQL += ",tb1.J0019 as tb1_J0019"
        SQL += " from JISY08F31 as tb1"
        ' With gikbn1 = 0, only rows for InsurerNumber match. With gikbn1 = 1, only insurers whose
        ' 保険者マスタ SEL is 1 match. Any other value selects nothing. In every case HCD is limited to
        ' 1 through 887.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
             & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
             & " and " _
             & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and " _
             & "  " & gikbn1.ToString & " = 0) or " _
             & "( " _
             & "(select SEL from 保険者マスタ where " _
             & " TCD = tb1.TCD " _
             & " and  HCD = tb1.HCD)" _
             & "  = 1 " _
             & " and   " & gikbn1.ToString & "= 1))" _
             & "  and  tb1.HCD between 001 and 887 "    '振替は除く


        Try
            dR = Me._database.ExecuteSql2(SQL)
            If dR.HasRows() Then
                Do Until dR.Read() = False
                    Dim W年度 As Date = dR.Item("tb1_NENDO")
                    Dim W保険者コード As Decimal = dR.Item("tb1_HCD")
                    Dim W事業CD As String
                    If IsDBNull(dR.Item("tb1_J0001")) Then
                        W事業CD = ""
                    Else
                        W事業CD = dR.Item("tb1_J0001")
                    End If
                    Dim W単位数計 As Decimal = dR.Item("tb1_J0011")
                    Dim W請求額負担額参 As Decimal = dR.Item("tb1_J0012")
                    Dim W補助額 As Decimal = dR.Item("tb1_J0014")
                    Dim W弾力的算定額 As Decimal = dR.Item("tb1_J0015")
                    Dim W返還金 As Decimal = dR.Item("tb1_J0016")
                    Dim W単価 As Decimal
                    ' The unit price depends on the insurer code range. Codes 1–299 use 基礎率 class
                    ' 09, and codes 300–887 use class 13. Anything else gets 0.
                    If W保険者コード >= 1 And W保険者コード <= 299 Then
                        W単価 = Me.Refer2("基礎率", "率",
                                                "年度 = '" & W年度 & "' And 区分コード = 09", "")
                    ElseIf W保険者コード >= 300 And W保険者コード <= 887 Then
                        W単価 = Me.Refer2("基礎率", "率",
                                                "年度 = '" & W年度 & "' And 区分コード = 13", "")
                    Else
                        W単価 = 0
                    End If
                    Dim W調整率 As Decimal = Me.Refer2("附表事業名", "調整率", "NENDO = '" & W年度 & "' And 区分 = 2 And CD = '" & W事業CD & "'", "")
                    ' Each amount is rounded down by _common.Round, formatted with group
                    ' separators, and parsed back with CDec. For example, J0011 = 1000, J0014 =
                    ' 100 and a rate of 0.95 give 855 units.
                    Dim W単位数 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((W単位数計 - W補助額) * W調整率, 0, enmRoundType.ROUND_DOWN)))
                    ' This takes seven tenths of the units, rounded down. For 855 units that is
                    ' 598.5, which becomes 598.
                    Dim W特例対象額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(W単位数 * 7 / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim W給付対象額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(W単位数 * W単価, 0, enmRoundType.ROUND_DOWN)))
                    Dim W回収基準額 As Decimal = W特例対象額 + W給付対象額
                    ' This is the same 70% calculation, but applied to the unadjusted (J0011 −
                    ' J0014). The refund J0016 is then added after rounding.
                    Dim W特例対象額_精算 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((W単位数計 - W補助額) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + W返還金))
                    ' When J0011 − J0014 is zero, the rate becomes 0 and no division happens.
                    ' Otherwise the ratio is rounded to 8 decimals with ROUND_OFF.
                    Dim W単位数単価 As Decimal = CDec(If((W単位数計 - W補助額) = 0, CObj(0), String.Format("{0:###,###,###,##0.00000000}", _common.Round(W特例対象額_精算 / (W単位数計 - W補助額), 8, enmRoundType.ROUND_OFF))))
                    Dim W特例対象額_控除後単価 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(W単位数単価 * W単位数, 0, enmRoundType.ROUND_DOWN)))
                    Dim W給付対象額_控除後単価 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(W請求額負担額参 * W調整率, 0, enmRoundType.ROUND_DOWN)))
                    Dim W回収基準額_控除後単価 As Decimal
                    ' DIV decides what is stored in J0019. Values 1–9 store the sum of special and
                    ' benefit amounts. Values 10–18 store the special amount at the per-unit rate.
                    ' All other values store the adjusted J0012.
                    If dR.Item("tb1_DIV") >= 1 And dR.Item("tb1_DIV") <= 9 Then
                        W回収基準額_控除後単価 = W回収基準額
                    ElseIf dR.Item("tb1_DIV") >= 10 And dR.Item("tb1_DIV") <= 18 Then
                        W回収基準額_控除後単価 = W特例対象額_控除後単価
                    Else
                        W回収基準額_控除後単価 = W給付対象額_控除後単価
                    End If
                    SQL = "UPDATE JISY08F31 SET "
                    SQL += " J0001 =  '" & W事業CD.Replace("'", "''") & "'"
                    ' When J0001 is empty or NULL, the three code parts are cleared.
                    If (W事業CD = "") Then
                        SQL += ",J0002 =  ''"
                        SQL += ",J0003 =  ''"
                        SQL += ",J0004 =  ''"
                    Else
                        ' A non-empty code is split into three 2-character parts. A code shorter
                        ' than 6 characters makes Substring throw, and that exception ends the
                        ' whole run.
                        SQL += ",J0002 =  '" & W事業CD.Substring(0, 2).Replace("'", "''") & "'"
                        SQL += ",J0003 =  '" & W事業CD.Substring(2, 2).Replace("'", "''") & "'"
                        SQL += ",J0004 =  '" & W事業CD.Substring(4, 2).Replace("'", "''") & "'"
                    End If
                    ' The middle name comes from 附表事業名 using the same year, class 2 and code that
                    ' were used for the rate.
                    SQL += ",J0010 =  '" & (Me.Refer("附表事業名", "中名称",
                              "NENDO = '" & W年度 & "' And 区分 = 2 And CD = '" & W事業CD & "'", "") & "").Replace("'", "''") & "'"
                    ' J0013 holds the remainder: J0011 minus J0012, J0014 and J0015.
                    SQL += ",J0013 =  " & W単位数計 - W請求額負担額参 - W補助額 - W弾力的算定額
                    SQL += ",J0017 =  " & W調整率
                    SQL += ",J0018 =  " & W単位数
                    SQL += ",J0019 =  " & W回収基準額_控除後単価
                    SQL += " where PKSEQ = " & dR.Item("tb1_PKSEQ") & ";"

                    Me._database.ExecuteSql(SQL)
                Loop
            End If

            ret = True

        Catch ex As Exception

            Throw New Exception("J07031F更1 " & ex.Message, ex)

        Finally

            ' The reader is disposed whether the loop finishes or throws.
            If dR IsNot Nothing Then dR.Dispose()

        End Try
        Return ret
    End Function

End Class
