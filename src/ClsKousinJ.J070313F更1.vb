' Recomputes derived amounts on the JISY08KF731 rows with KBN '7313' for the current fiscal year
' and prefecture, and writes them back. The select keeps either the one configured insurer (gikbn1
' = 0) or every insurer flagged SEL = 1 in 保険者マスタ (gikbn1 = 1), only within HCD 300 to 887. For
' each row read, it looks up J0017 and the text columns J0001 to J0010 in JISY08F31 by the row's
' NENDO, TCD, HCD and DIV. It then computes J0013, J0018 and J0019 and issues one UPDATE keyed by
' PKSEQ. It returns True after the loop, and any error is rethrown with the function name
' prefixed.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Public Function J070313F更1(gikbn1 As Integer) As Boolean

        Dim dt As OdbcDataReader = Nothing

        J070313F更1 = False

        Try

            Dim sql As String

            sql = "select "
            sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
            sql = sql & ",tb1.NENDO as tb1_NENDO"
            sql = sql & ",tb1.TUKI as tb1_TUKI"
            sql = sql & ",tb1.TCD as tb1_TCD"
            sql = sql & ",tb1.HCD as tb1_HCD"
            sql = sql & ",tb1.DIV as tb1_DIV"
            sql = sql & ",tb1.KBN as tb1_KBN"
            sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
            sql = sql & ",tb1.J0001 as tb1_J0001"
            sql = sql & ",tb1.J0002 as tb1_J0002"
            sql = sql & ",tb1.J0003 as tb1_J0003"
            sql = sql & ",tb1.J0004 as tb1_J0004"
            sql = sql & ",tb1.J0010 as tb1_J0010"
            sql = sql & ",tb1.J0011 as tb1_J0011"
            sql = sql & ",tb1.J0012 as tb1_J0012"
            sql = sql & ",tb1.J0013 as tb1_J0013"
            sql = sql & ",tb1.J0014 as tb1_J0014"
            sql = sql & ",tb1.J0015 as tb1_J0015"
            sql = sql & ",tb1.J0016 as tb1_J0016"
            sql = sql & ",tb1.J0017 as tb1_J0017"
            sql = sql & ",tb1.J0018 as tb1_J0018"
            sql = sql & ",tb1.J0019 as tb1_J0019"
            sql = sql & " from JISY08KF731 as tb1"
            sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
            sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString
            ' gikbn1 is written into the SQL as a literal, so the text "0 = 0" or "1 = 1" picks
            ' which branch of the OR can match. Any other value selects no rows.
            sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
            sql = sql & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
            sql = sql & " and   " & gikbn1.ToString & "= 1)) "
            sql = sql & " and  tb1.HCD between 300 and 887 "
            sql = sql & " and  tb1.KBN = '7313' "
            dt = _database.ExecuteSql2(sql)


            If dt.HasRows Then

                Do While dt.Read()

                    ' NENDO is converted to Date through late binding. This Date is what later
                    ' goes into the 基礎率 lookup filter, not the raw column text.
                    Dim データ保険者名_NENDO As Date = dt("tb1_NENDO")

                    Dim データ保険者名_J0011 As Decimal = dt("tb1_J0011")
                    Dim データ保険者名_J0012 As Decimal = dt("tb1_J0012")
                    Dim データ保険者名_J0014 As Decimal = dt("tb1_J0014")
                    Dim データ保険者名_J0015 As Decimal = dt("tb1_J0015")
                    Dim データ保険者名_J0016 As Decimal = dt("tb1_J0016")
                    ' The rate is taken from the JISY08F31 row with the same NENDO, TCD, HCD and
                    ' DIV, then rounded half-up to 4 decimals.
                    Dim データ保険者名_J0017 As Decimal = _common.Round(Me.Refer2("JISY08F31", "J0017", _
                                             "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)


                    ' Example: J0011 1000, J0014 200, J0017 0.1234 gives 800 × 0.1234 = 98.72,
                    ' truncated to 98.
                    Dim データ保険者名_J0018 As Decimal = _common.Round((データ保険者名_J0011 - データ保険者名_J0014) * データ保険者名_J0017, 0, enmRoundType.ROUND_DOWN)

                    Dim データ保険者名_J0019 As Decimal

                    ' A zero base would divide by zero, so J0019 is set to 0 instead. Example:
                    ' base 800, J0016 40 gives floor(560) = 560, then (560 + 40) / 800 = 0.75, and
                    ' 0.75 × 98 = 73.5 truncates to 73.
                    If データ保険者名_J0011 - データ保険者名_J0014 = 0 Then
                        データ保険者名_J0019 = 0
                    Else
                        データ保険者名_J0019 = _common.Round(_common.Round((_common.Round((データ保険者名_J0011 - データ保険者名_J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + データ保険者名_J0016) / (データ保険者名_J0011 - データ保険者名_J0014), 8, enmRoundType.ROUND_OFF) * データ保険者名_J0018, 0, enmRoundType.ROUND_DOWN)
                    End If

                    Dim データ保険者名_J特別係数 As Decimal = _common.Round(データ保険者名_J0012 * データ保険者名_J0017, 0, enmRoundType.ROUND_DOWN)
                    ' The rate comes from 基礎率 for the row's year with 区分コード 13, rounded to 8
                    ' decimals.
                    Dim サンプル基礎率 As Decimal = _common.Round(Me.Refer2("基礎率", "率", "年度 = '" & データ保険者名_NENDO & "'" & " And " & "区分コード" & " = " & 13, ""), 8, enmRoundType.ROUND_OFF)

                    ' The two parts are truncated separately before adding. With J0018 98, this is
                    ' 68 plus floor(98 × rate).
                    Dim データ保険者名_令和12年度以降_記号以外費用額_定額 As Decimal = _common.Round(データ保険者名_J0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _
                                                                                        _common.Round(データ保険者名_J0018 * サンプル基礎率, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared with two-character strings. '01' to '09' stores the fixed
                    ' amount, '10' to '18' stores the computed J0019, and anything else stores
                    ' floor(J0012 × J0017).
                    Dim データ保険者名_J0019設定値 As Decimal = If(dt("tb1_DIV") >= "01" And _
                                                            dt("tb1_DIV") <= "09", _
                                            データ保険者名_令和12年度以降_記号以外費用額_定額, If(dt("tb1_DIV") >= "10" And dt("tb1_DIV") <= "18", データ保険者名_J0019, データ保険者名_J特別係数))

                    ' Text values copied from JISY08F31 have single quotes doubled, so they stay
                    ' inside their SQL literals.
                    sql = "UPDATE JISY08KF731 SET "
                    sql = sql & " J0001 =  '" & (Me.Refer("JISY08F31", "J0001", _
                                                         "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    sql = sql & ",J0002 =  '" & (Me.Refer("JISY08F31", "J0002", _
                                                         "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    sql = sql & ",J0003 =  '" & (Me.Refer("JISY08F31", "J0003", _
                                                         "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    sql = sql & ",J0004 =  '" & (Me.Refer("JISY08F31", "J0004", _
                                                         "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    sql = sql & ",J0010 =  '" & (Me.Refer("JISY08F31", "J0010", _
                                                         "NENDO = '" & dt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt("tb1_TCD") & " And " & "HCD" & " = " & dt("tb1_HCD") & " And " & "DIV" & " = " & dt("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    ' J0013 is built from the values read from this row, not from the values
                    ' recomputed above.
                    sql = sql & ",J0013 =  " & (データ保険者名_J0011 - データ保険者名_J0012 - データ保険者名_J0014 - データ保険者名_J0015)
                    sql = sql & ",J0017 =  " & データ保険者名_J0017
                    sql = sql & ",J0018 =  " & データ保険者名_J0018
                    sql = sql & ",J0019 =  " & データ保険者名_J0019設定値

                    ' Each statement updates exactly the row being read, identified by its PKSEQ.
                    sql += " where PKSEQ = " & dt("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)

                Loop

            End If

            J070313F更1 = True


        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J070313F更1 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
        End Try

    End Function

End Class
