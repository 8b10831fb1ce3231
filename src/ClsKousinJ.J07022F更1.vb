' Recalculates the contribution amounts in JISY08F21C for the current FiscalYear and
' PrefectureNumber, one row at a time. It covers either the single InsurerNumber or every insurer
' whose 保険者マスタ SEL is 1. For each row it looks up rates with Refer2 and Refer, derives the payment
' figures, and writes them back with an UPDATE keyed on PKSEQ. The reader stays open while each
' UPDATE runs through _database.ExecuteSql, and it is disposed in Finally.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J07022F更1 老人保険事業拠出金 事業納付額記入(S77.1～)"
    '********************************************************************************
    '機能：J07022F更1 老人保険事業拠出金 事業納付額記入　1/2
    '
    '返り値： True=正常,False=異常
    '
    '　===>　Access Update　Function
    '********************************************************************************
    Public Function J07022F更1(gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        J07022F更1 = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0010 as tb1_J0010"
        SQL = SQL & ",tb1.J0011 as tb1_J0011"
        SQL = SQL & ",tb1.J0012 as tb1_J0012"
        SQL = SQL & ",tb1.J0013 as tb1_J0013"
        SQL = SQL & ",tb1.J0014 as tb1_J0014"
        SQL = SQL & ",tb1.J0015 as tb1_J0015"
        SQL = SQL & ",tb1.J0016 as tb1_J0016"
        SQL = SQL & ",tb1.J0017 as tb1_J0017"
        SQL = SQL & ",tb1.J0018 as tb1_J0018"
        SQL = SQL & ",tb1.J0019 as tb1_J0019"
        SQL = SQL & " from JISY08F21C as tb1"
        ' gikbn1 = 0 limits the rows to InsurerNumber, and gikbn1 = 1 takes every insurer with SEL
        ' = 1; any other value matches no rows. HCD must be between 1 and 887.
        SQL = SQL & "  where " _
                & "tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1  and   " & gikbn1.ToString & "= 1))" _
                & "  and  tb1.HCD between 001 and 887 "
        Try
            rs = _database.ExecuteSql2(SQL)
            If rs.HasRows Then
                Do While rs.Read
                    Dim tb1_NENDO As Date = rs.Item("tb1_NENDO")
                    Dim tb1_HCD As Decimal = rs.Item("tb1_HCD")
                    Dim tb1_J0001 As String
                    If IsDBNull(rs.Item("tb1_J0001")) Then
                        tb1_J0001 = ""
                    Else
                        tb1_J0001 = rs.Item("tb1_J0001")
                    End If
                    Dim tb1_J0011 As Decimal = rs.Item("tb1_J0011")
                    Dim tb1_J0012 As Decimal = rs.Item("tb1_J0012")
                    Dim tb1_J0014 As Decimal = rs.Item("tb1_J0014")
                    Dim tb1_J0015 As Decimal = rs.Item("tb1_J0015")
                    Dim tb1_J0016 As Decimal = rs.Item("tb1_J0016")
                    Dim wk_J0017 As Decimal
                    Dim wk_J0017_A As Decimal = 0
                    Dim wk_J0018 As Decimal
                    Dim wk_J0018_A As Decimal
                    Dim wk_J0019 As Decimal
                    Dim wk_J0019_A As Decimal
                    Dim wk_J0019_B As Decimal
                    Dim wk_2 As Decimal

                    ' HCD 1–299 takes the base rate for 区分コード 09, and 300–887 takes the one for
                    ' 13; for any other HCD, wk_J0017_A stays 0.
                    If tb1_HCD >= 1 And tb1_HCD <= 299 Then
                        wk_J0017_A = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 09", "")
                    ElseIf tb1_HCD >= 300 And tb1_HCD <= 887 Then
                        wk_J0017_A = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "")
                    End If
                    ' The adjustment rate is keyed by year, 区分 2 and the item code J0001.
                    wk_J0017 = Refer2("附表事業名", "調整率", "NENDO = '" & tb1_NENDO & "'" _
                            & " And 区分 = 2 And CD = '" & tb1_J0001.Replace("'", "''") & "'", "")
                    ' Each Format yields a grouped string that Option Strict Off converts back to
                    ' Decimal. For example, J0011=1000, J0014=200 and a rate of 0.5 give
                    ' floor(800*0.5) = 400.
                    wk_J0018_A = Format(_common.Round(((tb1_J0011 - tb1_J0014) * wk_J0017), 0, enmRoundType.ROUND_DOWN) _
                            , "###,###,###,##0")
                    ' This takes 90% of wk_J0018_A, rounded down, so 400 becomes 360.
                    wk_J0018 = Format(_common.Round((wk_J0018_A * 9 / 10), 0, enmRoundType.ROUND_DOWN) _
                            , "###,###,###,##0")
                    ' This is the base-rate share of wk_J0018_A, rounded down, which wk_J0019 adds
                    ' to the 90% figure.
                    wk_J0019_A = Format(_common.Round((wk_J0018_A * wk_J0017_A), 0, enmRoundType.ROUND_DOWN) _
                            , "###,###,###,##0")
                    wk_J0019 = wk_J0018 + wk_J0019_A
                    ' This first value of wk_J0019_B is only an input to the unit price. With
                    ' J0016=80, it is floor(800*0.9)+80 = 800.
                    wk_J0019_B = Format(_common.Round(((tb1_J0011 - tb1_J0014) * 9 / 10), 0, enmRoundType.ROUND_DOWN) + tb1_J0016 _
                            , "###,###,###,##0")
                    '単価(E) ==> wk_2
                    If (tb1_J0011 - tb1_J0014) = 0 Then
                        ' A zero difference would divide by zero below, so the unit price is
                        ' forced to 0 instead.
                        wk_2 = 0
                    Else
                        ' The unit price is rounded to 8 decimals; for example, 800/800 gives
                        ' 1.00000000.
                        wk_2 = Format(_common.Round((wk_J0019_B / (tb1_J0011 - tb1_J0014)), 8, enmRoundType.ROUND_OFF) _
                                , "###,###,###,##0.00000000")
                    End If
                    ' This overwrites wk_J0019_B with floor(unit price * wk_J0018_A), so the
                    ' example gives 1.0*400 = 400.
                    wk_J0019_B = Format(_common.Round((wk_2 * wk_J0018_A), 0, enmRoundType.ROUND_DOWN) _
                            , "###,###,###,##0")

                    Dim tb1_J0017 As Decimal
                    Dim tb1_J0019 As Decimal
                    ' This uses J0012, not J0011 - J0014, with the adjustment rate.
                    tb1_J0017 = Format(_common.Round((tb1_J0012 * wk_J0017), 0, enmRoundType.ROUND_DOWN) _
                            , "###,###,###,##0")
                    ' DIV 1–9 stores wk_J0019, DIV 10–18 stores the recomputed wk_J0019_B, and any
                    ' other DIV stores tb1_J0017.
                    tb1_J0019 = If((rs.Item("tb1_DIV") >= 1) And (rs.Item("tb1_DIV") <= 9) _
                            , wk_J0019, If((rs.Item("tb1_DIV") >= 10) And (rs.Item("tb1_DIV") <= 18) _
                                    , wk_J0019_B, tb1_J0017))

                    SQL = "UPDATE JISY08F21C SET "
                    SQL = SQL & " J0001 =  '" & tb1_J0001.Replace("'", "''") & "'"
                    ' A non-empty J0001 must be at least 6 characters long; otherwise Substring
                    ' throws and the whole run stops.
                    If tb1_J0001 = "" Then
                        SQL = SQL & ",J0002 =  ''"
                        SQL = SQL & ",J0003 =  ''"
                        SQL = SQL & ",J0004 =  ''"
                    Else
                        SQL = SQL & ",J0002 =  '" & tb1_J0001.Substring(0, 2).Replace("'", "''") & "'"
                        SQL = SQL & ",J0003 =  '" & tb1_J0001.Substring(2, 2).Replace("'", "''") & "'"
                        SQL = SQL & ",J0004 =  '" & tb1_J0001.Substring(4, 2).Replace("'", "''") & "'"
                    End If
                    ' J0010 takes the 中名称 from the same 附表事業名 row as the adjustment rate.
                    SQL = SQL & ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & tb1_NENDO & "'" _
                            & " And 区分 = 2 And CD = '" & tb1_J0001.Replace("'", "''") & "'", ""), "'", "''") & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015, computed from the values read,
                    ' not from the updated ones.
                    SQL = SQL & ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015
                    SQL = SQL & ",J0017 =  " & wk_J0017
                    ' J0018 receives wk_J0018_A, the figure before the 90% reduction.
                    SQL = SQL & ",J0018 =  " & wk_J0018_A
                    SQL = SQL & ",J0019 =  " & tb1_J0019
                    SQL += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)

                Loop
            End If
            ' The result is True whether or not any rows matched. Any failure leaves via the
            ' exception below rather than returning False, and rows updated before the failure
            ' keep their changes.
            J07022F更1 = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner one.
            Throw New Exception("J07022F更1 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
    End Function
#End Region
End Class
