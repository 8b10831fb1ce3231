' Recomputes the amount fields of the KBN '7213' rows in JISY08KF721 for the current fiscal year
' and prefecture, then writes each row back. One SELECT opens a reader. For each row, the method
' reads a rate and five text fields from the JISY08F221 row with the same NENDO, TCD, HCD and DIV,
' and a rate from 基礎率. It derives J0013, J0017, J0018 and J0019 and issues an UPDATE keyed by
' PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber, _database and _common are members shared
' with the rest of ClsKousinJ.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '事業主記録データ 共通変数定義部分 *********************

#Region "事業主記録データ Jコード 更新"
    '----------------------------------------------------------------------
    ' 機能      : 事業主記録データ Jコードの更新処理を行う
    ' 返り値    : True  - 更新成功
    '             False - 更新失敗
    '----------------------------------------------------------------------
    Public Function J070213F更1(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As OdbcDataReader = Nothing

        ' The result stays False unless every row is processed; any failure is rethrown as an
        ' exception rather than returned as False.
        J070213F更1 = False

        Dim sql As String = "select "

        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.KBN as tb1_KBN"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0012 as tb1_J0012"
        sql += ",tb1.J0013 as tb1_J0013"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += ",tb1.J0015 as tb1_J0015"
        sql += ",tb1.J0016 as tb1_J0016"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0018 as tb1_J0018"
        sql += ",tb1.J0019 as tb1_J0019"

        sql += " from JISY08KF721 as tb1"

        ' gikbn1 is pasted in as a literal, so the test becomes "0 = 0" or "1 = 1". With 0, only
        ' InsurerNumber's rows match; with 1, only insurers whose 保険者マスタ.SEL is 1 match. Any other
        ' value makes both branches false, so no rows are selected.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
               " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
               " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
               " and   " & gikbn1.ToString & " = 0) or ( " & _
               "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & _
               " and   " & gikbn1.ToString & "= 1)) " & _
               " and  tb1.HCD between 300 and 887 " & _
               " and  tb1.KBN = '7213' "

        Try

            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then

                While dr.Read

                    ' NENDO is kept as a Date so it can be passed to the 基礎率 lookup, whose result
                    ' J0030 is used in J0031.
                    Dim wNENDO As Date = dr("tb1_NENDO")

                    Dim J0011 As Decimal = dr("tb1_J0011")
                    Dim J0012 As Decimal = dr("tb1_J0012")
                    Dim J0014 As Decimal = dr("tb1_J0014")
                    Dim J0015 As Decimal = dr("tb1_J0015")
                    Dim J0016 As Decimal = dr("tb1_J0016")

                    ' The per-row rate is looked up with the same NENDO, TCD, HCD and DIV key used
                    ' for the text fields below. It is rounded to 4 decimal places.
                    Dim J0017 As Decimal = _common.Round(Refer2("JISY08F221" _
                                                        , "J0017" _
                                                        , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                        & "DIV" & " = " & dr("tb1_DIV") _
                                                        , ""), 4, enmRoundType.ROUND_OFF)

                    ' The base is J0011 minus J0014. For example, 1000 - 200 = 800, and at a rate
                    ' of 0.0123 this gives 9.84 before rounding to 0 places.
                    Dim J0018 As Decimal = _common.Round((J0011 - J0014) * J0017, 0, enmRoundType.ROUND_DOWN)

                    Dim J0019 As Decimal

                    ' A zero base would divide by zero in the ratio below, so J0019 is set to 0
                    ' instead.
                    If J0011 - J0014 = 0 Then
                        J0019 = 0
                    Else
                        ' Eight tenths of the base, rounded to 0 places, plus J0016, is divided by
                        ' the base and rounded to 8 places, then scaled by J0018. For example, a
                        ' base of 800 with J0016 = 60 gives (640 + 60) / 800 = 0.875 before J0018
                        ' is applied.
                        J0019 = _common.Round(_common.Round((_common.Round(((J0011 - J0014) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + J0016) / (J0011 - J0014), 8, enmRoundType.ROUND_OFF) * J0018, 0, enmRoundType.ROUND_DOWN)
                    End If

                    ' This uses J0012 instead of the base with the same rate, and becomes the
                    ' fallback result for DIV values outside both ranges.
                    Dim J0032 As Decimal = _common.Round(J0012 * J0017, 0, enmRoundType.ROUND_DOWN)

                    'J070300套 Y01-Y12:2013/04/01以降
                    Dim J0030 As Decimal = _common.Round(Refer2("基礎率" _
                                                        , "率" _
                                                        , "年度 = '" & wNENDO & "'" & " And " _
                                                        & "区分コード = 13" _
                                                        , ""), 8, enmRoundType.ROUND_OFF)

                    ' Eight tenths of J0018, rounded to 0 places, plus J0018 times the 基礎率 rate,
                    ' also rounded to 0 places.
                    Dim J0031 As Decimal = _common.Round((J0018 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * J0030, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared against "01"–"15", which selects J0031, and "16"–"30", which
                    ' selects J0019. Anything else selects J0032.
                    Dim J0020 As Decimal = If(dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "15", J0031, If(dr("tb1_DIV") >= "16" And dr("tb1_DIV") <= "30", J0019, J0032))

                    '事業主記録データ　Ｊコード　Update文作成

                    Dim sql2 As String

                    sql2 = "UPDATE JISY08KF721 SET "

                    ' J0001–J0004 and J0010 are copied from the matching JISY08F221 row. Single
                    ' quotes are doubled so each value stays inside its SQL string literal.
                    sql2 += " J0001 =  " & "'" & Replace(Refer("JISY08F221" _
                                                          , "J0001" _
                                                          , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV") _
                                                          , ""), "'", "''") & "'"

                    sql2 += ",J0002 =  " & "'" & Replace(Refer("JISY08F221" _
                                                          , "J0002" _
                                                          , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV") _
                                                          , ""), "'", "''") & "'"

                    sql2 += ",J0003 =  " & "'" & Replace(Refer("JISY08F221" _
                                                          , "J0003" _
                                                          , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV") _
                                                          , ""), "'", "''") & "'"

                    sql2 += ",J0004 =  " & "'" & Replace(Refer("JISY08F221" _
                                                          , "J0004" _
                                                          , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV") _
                                                          , ""), "'", "''") & "'"

                    sql2 += ",J0010 =  " & "'" & Replace(Refer("JISY08F221" _
                                                          , "J0010" _
                                                          , "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV") _
                                                          , ""), "'", "''") & "'"

                    ' J0013 is recalculated from the row's own values rather than looked up.
                    sql2 += ",J0013 =  " & J0011 - J0012 - J0014 - J0015

                    sql2 += ",J0017 =  " & J0017

                    sql2 += ",J0018 =  " & J0018

                    ' The column J0019 receives the DIV-selected J0020, not the local J0019
                    ' variable.
                    sql2 += ",J0019 =  " & J0020

                    ' PKSEQ identifies the single row read in this iteration.
                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as it is built, while the reader is still open on
                    ' the SELECT.
                    _database.ExecuteSql(sql2)

                End While

            End If

            J070213F更1 = True

        Catch e As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070213F更1 " & e.Message, e)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function
#End Region

End Class
