' Recalculates the stored amounts on each JISY08KF721 row of kind '7215' that matches the current
' fiscal year, prefecture and insurer selection. Descriptive columns are copied from the matching
' JISY08F221 row, and derived amounts are written to J0013 and J0017 to J0019. Rows are read
' through one OdbcDataReader, and each row gets its own UPDATE while the reader is still open.
' Option Strict Off lets reader values go straight into Date and Decimal variables and be compared
' with strings without explicit conversion.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

    Function J070215F更1(gikbn1 As Integer) As Boolean

        Dim strSql As String
        Dim objReader As OdbcDataReader = Nothing    ' OdbcDataReader

        Try
            ' The result stays False unless the loop below runs to the end.
            J070215F更1 = False

            strSql = "select "

            strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
            strSql = strSql & ",tb1.NENDO as tb1_NENDO"
            strSql = strSql & ",tb1.TUKI as tb1_TUKI"
            strSql = strSql & ",tb1.TCD as tb1_TCD"
            strSql = strSql & ",tb1.HCD as tb1_HCD"
            strSql = strSql & ",tb1.DIV as tb1_DIV"
            strSql = strSql & ",tb1.KBN as tb1_KBN"
            strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
            strSql = strSql & ",tb1.J0001 as tb1_J0001"
            strSql = strSql & ",tb1.J0002 as tb1_J0002"
            strSql = strSql & ",tb1.J0003 as tb1_J0003"
            strSql = strSql & ",tb1.J0004 as tb1_J0004"
            strSql = strSql & ",tb1.J0010 as tb1_J0010"
            strSql = strSql & ",tb1.J0011 as tb1_J0011"
            strSql = strSql & ",tb1.J0012 as tb1_J0012"
            strSql = strSql & ",tb1.J0013 as tb1_J0013"
            strSql = strSql & ",tb1.J0014 as tb1_J0014"
            strSql = strSql & ",tb1.J0015 as tb1_J0015"
            strSql = strSql & ",tb1.J0016 as tb1_J0016"
            strSql = strSql & ",tb1.J0017 as tb1_J0017"
            strSql = strSql & ",tb1.J0018 as tb1_J0018"
            strSql = strSql & ",tb1.J0019 as tb1_J0019"

            strSql = strSql & " from JISY08KF721 as tb1"
            ' When gikbn1 is 0, only the current InsurerNumber matches. When it is 1, every
            ' insurer whose 保険者マスタ SEL is 1 matches. Any other value matches no rows. HCD is
            ' further limited to 300 through 887.
            strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                            & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                            & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" _
                            & " or ( (select SEL from 保険者マスタ where " _
                            & " TCD = tb1.TCD " _
                            & " and " & " HCD = tb1.HCD)  = 1 " _
                            & " and   " & gikbn1.ToString() & "= 1)) " _
                            & " and  tb1.HCD between 300 and 887 " _
                            & " and " & " tb1.KBN = '7215' "


            objReader = _database.ExecuteSql2(strSql)

            If objReader.HasRows = True Then
                Do Until objReader.Read() = False

                    Dim tb1_NENDO As Date = objReader("tb1_NENDO")
                    Dim shotokuwaritsuki As Decimal = objReader("tb1_J0011")
                    Dim shotokuwarituragae As Decimal = objReader("tb1_J0012")
                    Dim tokuteitaisyou As Decimal = objReader("tb1_J0014")
                    Dim tokuteikojintank As Decimal = objReader("tb1_J0015")
                    Dim tokuteikojinhosi As Decimal = objReader("tb1_J0016")

                    ' J0017 comes from the JISY08F221 row with the same NENDO, TCD, HCD and DIV.
                    ' It is the multiplier for every amount below.
                    Dim J0017 As Decimal = Refer2("JISY08F221", "J0017", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "")


                    ' The base is J0011 minus J0014, times J0017, truncated. For example, (1000 -
                    ' 200) * 3 gives 2400.
                    Dim tokuteikojinSANTEI As Decimal = _common.Round((shotokuwaritsuki - tokuteitaisyou) * J0017, 0, enmRoundType.ROUND_DOWN) '20160810

                    ' The rate is the 基礎率 row for the same year with 区分コード 13.
                    Dim 基礎率 As Decimal = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "") '20160810

                    ' This adds 80% of the calculated amount and the rate's share, each truncated
                    ' separately. For example, 2400 at rate 0.05 gives 1920 + 120 = 2040.
                    Dim zenki_tanka As Decimal = _common.Round(tokuteikojinSANTEI * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(tokuteikojinSANTEI * 基礎率, 0, enmRoundType.ROUND_DOWN) '20160810

                    ' A zero base yields 0, which avoids dividing by zero. Otherwise the ratio
                    ' (truncated 80% of base + J0016) / base is rounded to 8 places, applied to
                    ' the calculated amount and truncated. For example, base 800 with J0016 40
                    ' gives 680 / 800 = 0.85, and 0.85 * 2400 = 2040.
                    Dim kouki_tanka As Decimal = _common.Round(If((shotokuwaritsuki - tokuteitaisyou) = 0, 0, _
                                           _common.Round((_common.Round((shotokuwaritsuki - tokuteitaisyou) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tokuteikojinhosi) / _
                                                      (shotokuwaritsuki - tokuteitaisyou), 8, enmRoundType.ROUND_OFF) * tokuteikojinSANTEI), 0, enmRoundType.ROUND_DOWN)
                    Dim T1 As Decimal = _common.Round(shotokuwarituragae * J0017, 0, enmRoundType.ROUND_DOWN)
                    ' DIV in the "01" to "15" range takes zenki_tanka and DIV in "16" to "30"
                    ' takes kouki_tanka. Every other DIV takes T1, which is J0012 times J0017,
                    ' truncated.
                    Dim TOKUTEI As Decimal = If(objReader("tb1_DIV") >= "01" And objReader("tb1_DIV") <= "15", zenki_tanka, If(objReader("tb1_DIV") >= "16" And objReader("tb1_DIV") <= "30", kouki_tanka, T1))

                    strSql = "UPDATE JISY08KF721 SET "
                    ' Refer results are embedded as text literals, so each single quote is doubled
                    ' to keep the statement well formed.
                    strSql = strSql & " J0001 = " & " '" & (Refer("JISY08F221", "J0001", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSql = strSql & ",J0002 = " & " '" & (Refer("JISY08F221", "J0002", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSql = strSql & ",J0003 = " & " '" & (Refer("JISY08F221", "J0003", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSql = strSql & ",J0004 = " & " '" & (Refer("JISY08F221", "J0004", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSql = strSql & ",J0010 = " & " '" & (Refer("JISY08F221", "J0010", "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "DIV" & " = " & objReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    ' J0013 is J0011 - J0012 - J0014 - J0015. For example, 1000 - 100 - 200 - 50
                    ' gives 650.
                    strSql = strSql & ",J0013 = " & " " & shotokuwaritsuki - shotokuwarituragae - tokuteitaisyou - tokuteikojintank '20160810

                    strSql = strSql & ",J0017 = " & " " & J0017  '20160810
                    strSql = strSql & ",J0018 = " & " " & tokuteikojinSANTEI  '20160810
                    strSql = strSql & ",J0019 = " & " " & TOKUTEI  '20160810

                    ' PKSEQ limits the update to the row just read.
                    strSql += " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"

                    ' The update runs while the reader still holds its result set, so the
                    ' connection behind _database must allow that.
                    _database.ExecuteSql(strSql)

                Loop

            End If

            J070215F更1 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J070215F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try

    End Function

End Class
