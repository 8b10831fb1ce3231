Option Explicit On

Imports System.Data.Odbc
Imports System.Data.Common

Partial Public Class ClsKousinJ


#Region " J07045F更1 "

    ''' <summary>
    ''' For each selected JISY08F41A row, pulls a per-person amount A from the JISY08F41 row with
    ''' the same NENDO, TCD, HCD and DIV. It derives three candidate amounts from A and the row's
    ''' counts, picks one by DIV into J0019, and writes it back by PKSEQ. It also copies J0001 to
    ''' J0004 and J0010 from JISY08F41 and stores J0013, J0017 and J0018.
    ''' </summary>
    Public Function J07045F更1(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before something failed.
        Dim _myReader As OdbcDataReader = Nothing

        ' The result becomes True only after the loop finishes. Any failure raises an exception
        ' instead of returning False.
        J07045F更1 = False

        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & " from JISY08F41A as tb1"

        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        strSQL = strSQL & " and "
        strSQL = strSQL & " ("
        ' gikbn1 = 0 keeps only rows of the single InsurerNumber. gikbn1 = 1 keeps every insurer
        ' whose 保険者マスタ row has SEL = 1. Any other value matches no rows.
        strSQL = strSQL & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        strSQL = strSQL & " or "
        strSQL = strSQL & "( "
        strSQL = strSQL & "(select SEL from 保険者マスタ where "
        strSQL = strSQL & " TCD = tb1.TCD "
        strSQL = strSQL & " and "
        strSQL = strSQL & " HCD = tb1.HCD) "
        strSQL = strSQL & " = 1 "
        strSQL = strSQL & " and   " & gikbn1.ToString & "= 1"
        strSQL = strSQL & ")"
        strSQL = strSQL & ")"
        ' The numeric range check applies in both modes, so HCD values outside 1 through 299 are
        ' never updated.
        strSQL = strSQL & " and  tb1.HCD between 001 and 299 "

        Try
            _myReader = _database.ExecuteSql2(strSQL)
            If _myReader.HasRows = True Then
                While (_myReader.Read())
                    ' These reads convert straight to Date or Decimal. A NULL in any of these
                    ' columns fails the conversion and aborts the whole run through the Catch.
                    Dim 年度 As Date = _myReader("tb1_NENDO")
                    Dim 被保険者数 As Decimal = _myReader("tb1_J0011")
                    Dim 居宅サービス別予防給付費計算表用資料作成件数 As Decimal = _myReader("tb1_J0012")
                    Dim 福祉用具貸与の減数 As Decimal = _myReader("tb1_J0014")
                    Dim 自動償還払いは減数 As Decimal = _myReader("tb1_J0015")
                    Dim 高額該当の減数 As Decimal = _myReader("tb1_J0016")
                    ' The lookup key uses the raw reader values, while the rate lookup below uses
                    ' NENDO after conversion to Date.
                    Dim 受給者一人あたり給付費Ａ As Decimal = Refer2("JISY08F41", "J0017",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "")
                    ' This rate depends only on the year, yet it is fetched again for every row.
                    Dim 調整率 As Decimal = Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 09", "")

                    ' Net count times A, rounded to 0 decimals with ROUND_DOWN, then formatted and
                    ' parsed back to Decimal. Example: J0011 100, J0014 10 and A 1,500 give 90 ×
                    ' 1,500 = 135,000.
                    Dim 調整前受給者一人あたり給付費 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((被保険者数 - 福祉用具貸与の減数) * 受給者一人あたり給付費Ａ, 0, enmRoundType.ROUND_DOWN)))
                    ' Continuing the example, 135,000 × 8 / 10 gives 108,000.
                    Dim 調整前受給者一人あたり給付費の10分の8 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(調整前受給者一人あたり給付費 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' With a rate of 0.1 this gives 13,500, so the DIV 1 to 9 amount on the next
                    ' line is 121,500.
                    Dim 受給者一人あたり給付費の調整分 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(調整前受給者一人あたり給付費 * 調整率, 0, enmRoundType.ROUND_DOWN)))

                    Dim 福祉用具数量分 As Decimal = 調整前受給者一人あたり給付費の10分の8 + 受給者一人あたり給付費の調整分

                    ' Eighty percent of the net count, rounded, plus J0016. Example: a net of 90
                    ' and J0016 of 0 give 72.
                    Dim 自動償還払いの件数 As Decimal = CDec(String.Format("{0:###,###,###,##0}",
                      _common.Round((被保険者数 - 福祉用具貸与の減数) * 8 / 10, 0, enmRoundType.ROUND_DOWN) _
                      + 高額該当の減数))
                    ' A zero net count forces the ratio to 0, so no division is attempted.
                    ' Otherwise the ratio is rounded to 8 decimals with ROUND_OFF. Example: 72 /
                    ' 90 gives 0.8.
                    Dim 自動償還払いの割合 As Decimal = CDec(If(被保険者数 - 福祉用具貸与の減数 = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(自動償還払いの件数 / (被保険者数 - 福祉用具貸与の減数), 8, enmRoundType.ROUND_OFF))))
                    ' Continuing the example, 0.8 × 135,000 gives 108,000.
                    Dim 自動償還払いの計上額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(自動償還払いの割合 * 調整前受給者一人あたり給付費, 0, enmRoundType.ROUND_DOWN)))
                    ' J0012 times A, rounded. Example: J0012 of 4 and A of 1,500 give 6,000.
                    Dim 高額該当数量分 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(居宅サービス別予防給付費計算表用資料作成件数 * 受給者一人あたり給付費Ａ, 0, enmRoundType.ROUND_DOWN)))

                    ' DIV 1 to 9 takes the 80% plus adjustment amount, and DIV 10 to 18 takes the
                    ' ratio amount. Every other DIV, including 0 and anything above 18, takes the
                    ' J0012-based amount.
                    Dim J0019 As Decimal = If(_myReader("tb1_DIV") >= 1 And _myReader("tb1_DIV") <= 9, 福祉用具数量分, If(_myReader("tb1_DIV") >= 10 And _myReader("tb1_DIV") <= 18, 自動償還払いの計上額, 高額該当数量分))

                    strSQL = "UPDATE JISY08F41A SET "
                    ' Appending "" turns a missing lookup result into an empty string before
                    ' Replace. Doubling single quotes keeps each copied value inside one SQL
                    ' literal.
                    strSQL = strSQL & " J0001 =  '" & (Refer("JISY08F41", "J0001",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "") & "").Replace("'", "''") _
                                                                 & "'"
                    strSQL = strSQL & ",J0002 =  '" & (Refer("JISY08F41", "J0002",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "") & "").Replace("'", "''") _
                                                                 & "'"
                    strSQL = strSQL & ",J0003 =  '" & (Refer("JISY08F41", "J0003",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "") & "").Replace("'", "''") _
                                                                 & "'"
                    strSQL = strSQL & ",J0004 =  '" & (Refer("JISY08F41", "J0004",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "") & "").Replace("'", "''") _
                                                                 & "'"
                    strSQL = strSQL & ",J0010 =  '" & (Refer("JISY08F41", "J0010",
                                                                 "NENDO = '" & _myReader("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & _myReader("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & _myReader("tb1_HCD") _
                                                                 & " And " & "DIV" & " = " & _myReader("tb1_DIV"), "") & "").Replace("'", "''") _
                                                                 & "'"
                    ' Subtracts four counts, unlike the net used above, which subtracts only
                    ' J0014. Example: 100 − 4 − 10 − 0 gives 86. J0015 is used only here.
                    strSQL = strSQL & ",J0013 =  " & 被保険者数 - 居宅サービス別予防給付費計算表用資料作成件数 - 福祉用具貸与の減数 - 自動償還払いは減数
                    strSQL = strSQL & ",J0017 =  " & 受給者一人あたり給付費Ａ
                    ' Stores the pre-adjustment amount, that is, net count times A rounded.
                    strSQL = strSQL & ",J0018 =  " & 調整前受給者一人あたり給付費
                    strSQL = strSQL & ",J0019 =  " & J0019

                    ' Each row is updated by its own PKSEQ, and its UPDATE is sent before the next
                    ' row is read.
                    strSQL += " where PKSEQ = " & _myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)

                End While
            End If
            ' True is also returned when no rows matched, so it does not mean any record changed.
            J07045F更1 = True
        Catch ex As Exception
            ' The message is prefixed with the function name, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("J07045F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure paths.
            If _myReader IsNot Nothing Then
                _myReader.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
