' Recalculates and writes back figures for the KBN '7322' rows of JISY08KF731 that belong to the
' current FiscalYear and PrefectureNumber. J070322F更1 reads those rows through
' _database.ExecuteSql2. For each row it looks up rates from JISY08F111 and 基礎率 and derives J0013,
' J0017, J0018 and J0019. It also copies the text columns J0001–J0004 and J0010 from the matching
' JISY08F111 row, then runs one UPDATE keyed on PKSEQ through _database.ExecuteSql before reading
' the next row.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J070322F更1
    ''' </summary>
    Public Function J070322F更1(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing   'Fill()実施の場合、使用する
        Dim rtn As Boolean = False       'Boolean 戻り値

        'SELECT SQL作成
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
        sql += " from JISY08KF731 as tb1"

        ' gikbn1 is written into the SQL as a literal, so it switches the insurer filter. With 0,
        ' only InsurerNumber matches. With 1, every HCD whose 保険者マスタ row has SEL = 1 matches. Any
        ' other value makes both branches false and selects no rows. Both cases are still limited
        ' to HCD 300–887.
        sql += "  where tb1.NENDO = " _
               & " '" & FiscalYear & "' " _
               & " " & "and" _
               & "  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
               & " " & "and" _
               & "  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString & " = 0) or ( " _
               & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
               & " = 1 " _
               & " and " _
               & "  " & gikbn1.ToString & "= 1))" _
               & "  " & "and" _
               & "  tb1.HCD between 300 and 887 " _
               & " " & "and" _
               & "  tb1.KBN = '7322' "

        Try
            'SELECTを実行する 
            dr = _database.ExecuteSql2(sql)

            'Readする
            If dr.HasRows Then

                ' Each row is updated while the reader is still open, so the rows are processed
                ' one at a time in read order.
                While dr.Read
                    Dim tb1_NENDO As Date = dr!tb1_NENDO
                    Dim tb1_J0011 As Decimal = dr!tb1_J0011
                    Dim tb1_J0012 As Decimal = dr!tb1_J0012
                    Dim tb1_J0014 As Decimal = dr!tb1_J0014
                    Dim tb1_J0015 As Decimal = dr!tb1_J0015
                    Dim tb1_J0016 As Decimal = dr!tb1_J0016
                    ' The rate for this row comes from the JISY08F111 row with the same NENDO,
                    ' TCD, HCD and DIV. It is rounded to 4 places and is also stored as J0017.
                    Dim Item17 As Decimal = _common.Round(Refer2("JISY08F111", "J0017",
                                  "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                  & "And" & " " _
                                  & "TCD" & " = " & dr!tb1_TCD & " " _
                                  & "And" & " " _
                                  & "HCD" & " = " & dr!tb1_HCD & " " _
                                  & "And" & " " _
                                  & "DIV" & " = " & dr!tb1_DIV, ""), 4, enmRoundType.ROUND_OFF)
                    ' For example, with J0011 - J0014 = 1000 and Item17 = 0.05, J0018 = floor(50)
                    ' = 50.
                    Dim J0018 As Decimal = _common.Round((tb1_J0011 - tb1_J0014) * Item17, 0, enmRoundType.ROUND_DOWN)
                    ' The If operator evaluates only the chosen branch, so a zero base yields 0
                    ' instead of dividing by zero. Continuing the example with J0016 = 100:
                    ' floor(1000 × 8 / 10) = 800, plus 100 gives 900, and 900 / 1000 = 0.9 at 8
                    ' places. Then 0.9 × 50 = 45, so J0019 = 45.
                    Dim J0019 As Decimal = If(tb1_J0011 - tb1_J0014 = 0, 0, _common.Round(_common.Round((_common.Round((tb1_J0011 - tb1_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0016) / (tb1_J0011 - tb1_J0014), 8, enmRoundType.ROUND_OFF) * J0018, 0, enmRoundType.ROUND_DOWN))
                    ' This alternative figure applies the same rate to J0012 instead of to the
                    ' J0011 - J0014 base.
                    Dim tempJ0019 As Decimal = _common.Round(tb1_J0012 * Item17, 0, enmRoundType.ROUND_DOWN)
                    ' This rate, taken from 基礎率 for the row's year, feeds only into SISET below.
                    Dim DExpr1 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' J0013 is what is left of J0011 after subtracting J0012, J0014 and J0015.
                    Dim J0013 = tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015
                    ' The two parts are truncated separately before they are added. With J0018 =
                    ' 50 and DExpr1 = 0.1, this gives 40 + 5 = 45.
                    Dim SISET As Decimal = _common.Round(J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * DExpr1, 0, enmRoundType.ROUND_DOWN)

                    ' DIV chooses which candidate is stored as J0019. Codes "01"–"09" take SISET,
                    ' "10"–"18" take J0019, and any other code takes tempJ0019.
                    Dim ITEM19 As Decimal = If(dr!tb1_DIV >= "01" And dr!tb1_DIV <= "09", SISET, If(dr!tb1_DIV >= "10" And dr!tb1_DIV <= "18", J0019, tempJ0019))


                    '<ADD start>---------------------------------------------------------------------------------------------------------------------
                    sql = "UPDATE JISY08KF731 SET "

                    ' Single quotes in the copied text are doubled so the value stays inside the
                    ' SQL string literal.
                    sql += " J0001 = " _
                       & " '" & Replace(Refer("JISY08F111", "J0001",
                                    "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                    & "And" & " " _
                                    & "TCD" & " = " & dr!tb1_TCD & " " _
                                    & "And" & " " _
                                    & "HCD" & " = " & dr!tb1_HCD & " " _
                                    & "And" & " " _
                                    & "DIV" & " = " & dr!tb1_DIV, ""), "'", "''") & "'"

                    sql += ",J0002 = " _
                           & " '" & Replace(Refer("JISY08F111", "J0002",
                                        "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                        & "And" & " " _
                                        & "TCD" & " = " & dr!tb1_TCD & " " _
                                        & "And" & " " _
                                        & "HCD" & " = " & dr!tb1_HCD & " " _
                                        & "And" & " " _
                                        & "DIV" & " = " & dr!tb1_DIV, ""), "'", "''") & "'"

                    sql += ",J0003 = " _
                           & " '" & Replace(Refer("JISY08F111", "J0003",
                                        "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                        & "And" & " " _
                                        & "TCD" & " = " & dr!tb1_TCD & " " _
                                        & "And" & " " _
                                        & "HCD" & " = " & dr!tb1_HCD & " " _
                                        & "And" & " " _
                                        & "DIV" & " = " & dr!tb1_DIV, ""), "'", "''") & "'"

                    sql += ",J0004 = " _
                           & " '" & Replace(Refer("JISY08F111", "J0004",
                                        "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                        & "And" & " " _
                                        & "TCD" & " = " & dr!tb1_TCD & " " _
                                        & "And" & " " _
                                        & "HCD" & " = " & dr!tb1_HCD & " " _
                                        & "And" & " " _
                                        & "DIV" & " = " & dr!tb1_DIV, ""), "'", "''") & "'"

                    sql += ",J0010 = " _
                           & " '" & Replace(Refer("JISY08F111", "J0010",
                                        "NENDO" & " = " & "'" & dr!tb1_NENDO & "'" & " " _
                                        & "And" & " " _
                                        & "TCD" & " = " & dr!tb1_TCD & " " _
                                        & "And" & " " _
                                        & "HCD" & " = " & dr!tb1_HCD & " " _
                                        & "And" & " " _
                                        & "DIV" & " = " & dr!tb1_DIV, ""), "'", "''") & "'"
                    ' The numeric results are appended without quotes, unlike the copied text
                    ' columns above.
                    sql += ",J0013 =  " & CStr(J0013)
                    sql += ",J0017 =  " & CStr(Item17)
                    sql += ",J0018 =  " & CStr(J0018)
                    sql += ",J0019 =  " & CStr(ITEM19)

                    '<ADD end>---------------------------------------------------------------------------------------------------------------------

                    sql += " where PKSEQ = " & dr!tb1_PKSEQ & ";"

                    'UPDATE文を実行する
                    Call _database.ExecuteSql(sql)
                End While

            End If
            '正常終了
            rtn = True
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J070322F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or fails.
            If dr IsNot Nothing Then
                dr.Dispose()   'Fill()実施の場合、使用する
            End If
        End Try

        ' True is returned whenever the loop completes, including when no rows match. Failures
        ' reach the caller as exceptions, not as False.
        Return rtn
    End Function

End Class
