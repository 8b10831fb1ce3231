' Recomputes projection figures for JISY08KF741 rows of the current fiscal year, prefecture and
' KBN '7414' whose HCD lies between 300 and 887. For each selected row it pulls J0017 and several
' text fields from the matching JISY08F41 row and a rate from 基礎率. It then derives rounded
' amounts, picks one by DIV, and writes the results back with an UPDATE keyed by PKSEQ. Each
' update runs while the reader is still iterating, and the reader is disposed in Finally.
Imports System.Data.OleDb
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

        ''' <summary>
        ''' gikbn1 = 0 limits rows to InsurerNumber, and gikbn1 = 1 limits them to insurers whose
        ''' SEL is 1 in 保険者マスタ. Any other value satisfies neither branch, so no rows are selected
        ''' and the function still returns True.
        ''' </summary>
        Public Function J070414F更1(gikbn1 As Integer) As Boolean

            Dim dr As Odbc.OdbcDataReader = Nothing
            ' Every exception is rethrown, so the function either returns True or throws.
            Dim ret As Boolean = False

            Dim sql As String = "select "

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

            sql = sql & " from JISY08KF741 as tb1"

            ' FiscalYear is quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 are
            ' inserted as bare numbers.
            sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' " _
                      & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
                      & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" & " " _
                      & "or ( " & "(" & "select SEL from 保険者マスタ where " & " TCD = " & "tb1.TCD" & " " & " and " & " HCD = " & "tb1.HCD" & ")" & "  = 1 " _
                      & " and   " & gikbn1.ToString & "= 1)) " _
                      & " and " & " tb1.HCD between 300 and 887 " _
                      & " and " & " tb1.KBN = " & "'7414' "

            Try
                dr = _database.ExecuteSql2(sql)

                Dim sqlUp0 As String

                ' With no matching rows the loop is skipped and the result is still True.
                If dr.HasRows Then
                    Do While dr.Read

                        Dim tb1_NENDO As Date
                        Dim tb1_J0011, tb1_J0012, tb1_J0014, tb1_J0015, tb1_J0016 As Decimal
                        Dim J0017, J0025 As Decimal

                        Dim g_伸び率 As Decimal
                        Dim g_給付見込額 As Decimal
                        Dim g_給付見込額10_18 As Decimal
                        Dim g_給付見込額その他 As Decimal
                        Dim J0019 As Decimal

                        tb1_NENDO = dr.Item("tb1_NENDO")
                        tb1_J0011 = dr.Item("tb1_J0011")
                        tb1_J0012 = dr.Item("tb1_J0012")
                        tb1_J0014 = dr.Item("tb1_J0014")
                        tb1_J0015 = dr.Item("tb1_J0015")
                        tb1_J0016 = dr.Item("tb1_J0016")

                        ' The JISY08F41 lookup is keyed on the same NENDO, TCD, HCD and DIV as the
                        ' current row, with DIV inserted unquoted.
                        J0017 = Refer2("JISY08F41", "J0017", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                   & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                   & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                   & "DIV" & " = " & dr.Item("tb1_DIV"), "")
                        ' For example, J0011 = 1000, J0014 = 200 and J0017 = 1.05 give 800 × 1.05
                        ' = 840 after rounding down.
                        g_伸び率 = _common.Round(((tb1_J0011 - tb1_J0014) * J0017), 0, enmRoundType.ROUND_DOWN)

                        ' Fetches the 率 for the row's year from 基礎率 with 区分コード 13, using the Date
                        ' read above turned back into text.
                        J0025 = Refer2("基礎率", "率", "年度 = " & "'" & tb1_NENDO & "'" & " And " _
                       & "区分コード" & " = " & "13", "")

                        ' Two separately rounded-down parts are added. With g_伸び率 = 840 and J0025
                        ' = 0.1, this gives 672 + 84 = 756.
                        g_給付見込額 = _common.Round((g_伸び率 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(g_伸び率 * J0025, 0, enmRoundType.ROUND_DOWN)

                        ' When J0011 − J0014 is zero the amount is 0, which avoids a division by
                        ' zero. Otherwise the ratio is (floor(base × 8 / 10) + J0016) / base,
                        ' rounded to 8 places and then applied to g_伸び率. With base 800 and J0016 =
                        ' 40: (640 + 40) / 800 = 0.85, and 0.85 × 840 = 714.
                        g_給付見込額10_18 = _common.Round(If(tb1_J0011 - tb1_J0014 = 0, 0D,
                                                _common.Round((_common.Round((tb1_J0011 - tb1_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0016) / (tb1_J0011 - tb1_J0014), 8, enmRoundType.ROUND_OFF) * g_伸び率), 0, enmRoundType.ROUND_DOWN)

                        g_給付見込額その他 = _common.Round(tb1_J0012 * J0017, 0, enmRoundType.ROUND_DOWN)

                        ' A DIV from 01 to 09 takes g_給付見込額, a DIV from 10 to 18 takes
                        ' g_給付見込額10_18, and any other DIV takes g_給付見込額その他.
                        J0019 = If(dr.Item("tb1_DIV") >= "01" And dr.Item("tb1_DIV") <= "09", g_給付見込額,
                                   If(dr.Item("tb1_DIV") >= "10" And dr.Item("tb1_DIV") <= "18", g_給付見込額10_18, g_給付見込額その他))

                        sqlUp0 = "UPDATE JISY08KF741 SET "

                        ' J0001 to J0004 and J0010 are copied from the matching JISY08F41 row.
                        ' Single quotes are doubled so each value can be embedded as an SQL string
                        ' literal.
                        sqlUp0 = sqlUp0 & " J0001 = " & " '" & Replace(Refer("JISY08F41", "J0001", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                          & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                          & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                          & "DIV" & " = " & dr.Item("tb1_DIV"), ""), "'", "''") & "'"

                        sqlUp0 = sqlUp0 & ",J0002 = " & " '" & Replace(Refer("JISY08F41", "J0002", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                          & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                          & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                          & "DIV" & " = " & dr.Item("tb1_DIV"), ""), "'", "''") & "'"

                        sqlUp0 = sqlUp0 & ",J0003 = " & " '" & Replace(Refer("JISY08F41", "J0003", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                          & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                          & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                          & "DIV" & " = " & dr.Item("tb1_DIV"), ""), "'", "''") & "'"

                        sqlUp0 = sqlUp0 & ",J0004 = " & " '" & Replace(Refer("JISY08F41", "J0004", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                          & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                          & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                          & "DIV" & " = " & dr.Item("tb1_DIV"), ""), "'", "''") & "'"

                        sqlUp0 = sqlUp0 & ",J0010 = " & " '" & Replace(Refer("JISY08F41", "J0010", "NENDO = " & "'" & dr.Item("tb1_NENDO") & "'" & " And " _
                                          & "TCD" & " = " & dr.Item("tb1_TCD") & " And " _
                                          & "HCD" & " = " & dr.Item("tb1_HCD") & " And " _
                                          & "DIV" & " = " & dr.Item("tb1_DIV"), ""), "'", "''") & "'"

                        ' J0013 is computed from the selected row alone. For example, 1000 − 100 −
                        ' 200 − 50 = 650.
                        sqlUp0 = sqlUp0 & ",J0013 =  " & (tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015)
                        sqlUp0 = sqlUp0 & ",J0017 =  " & J0017
                        sqlUp0 = sqlUp0 & ",J0018 =  " & g_伸び率
                        sqlUp0 = sqlUp0 & ",J0019 =  " & J0019

                        ' PKSEQ limits the update to the row currently being read.
                        sqlUp0 += (" where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";")
                        _database.ExecuteSql(sqlUp0)
                    Loop
                End If

                ret = True

            Catch ex As Exception
                ' The message is prefixed with the function name, and the original exception is
                ' kept as the inner exception.
                Throw New Exception("J070414F更1 " & ex.Message, ex)
            Finally
                ' The reader is released on both success and failure.
                If dr IsNot Nothing Then
                    dr.Dispose()
                End If
            End Try

            Return ret
        End Function

    End Class
