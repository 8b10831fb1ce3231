' For one fiscal year and prefecture, J070326F更1 recalculates benefit amounts on JISY08KF731 rows
' whose KBN is '7326' and whose HCD is between 300 and 887. Each row's amounts are combined with a
' rate from the matching JISY08F111 row (same NENDO, TCD, HCD, DIV) and with a rate from 基礎率. One
' result is chosen by DIV range. The row is then written back by PKSEQ, together with J0001–J0004
' and J0010 copied from JISY08F111. The reader stays open while each row's UPDATE runs, and it is
' disposed at the end.
Partial Public Class ClsKousinJ


    Public Function J070326F更1(ByVal gikbn1 As Integer) As Boolean

        Dim aryDr As Odbc.OdbcDataReader = Nothing
        Dim stSQL As String
        Dim stUPD As String
        Dim blnRtn As Boolean = False

        stSQL = "select "
        stSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        stSQL &= ",tb1.NENDO as tb1_NENDO"
        stSQL &= ",tb1.TUKI as tb1_TUKI"
        stSQL &= ",tb1.TCD as tb1_TCD"
        stSQL &= ",tb1.HCD as tb1_HCD"
        stSQL &= ",tb1.DIV as tb1_DIV"
        stSQL &= ",tb1.KBN as tb1_KBN"
        stSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        stSQL &= ",tb1.J0001 as tb1_J0001"
        stSQL &= ",tb1.J0002 as tb1_J0002"
        stSQL &= ",tb1.J0003 as tb1_J0003"
        stSQL &= ",tb1.J0004 as tb1_J0004"
        stSQL &= ",tb1.J0010 as tb1_J0010"
        stSQL &= ",tb1.J0011 as tb1_J0011"
        stSQL &= ",tb1.J0012 as tb1_J0012"
        stSQL &= ",tb1.J0013 as tb1_J0013"
        stSQL &= ",tb1.J0014 as tb1_J0014"
        stSQL &= ",tb1.J0015 as tb1_J0015"
        stSQL &= ",tb1.J0016 as tb1_J0016"
        stSQL &= ",tb1.J0017 as tb1_J0017"
        stSQL &= ",tb1.J0018 as tb1_J0018"
        stSQL &= ",tb1.J0019 as tb1_J0019"
        stSQL &= " from JISY08KF731 as tb1"

        ' gikbn1 is placed into the SQL as a literal, so only one branch can match. With 0, only
        ' the insurer InsurerNumber is selected. With 1, every insurer whose 保険者マスタ SEL is 1 is
        ' selected. Any other value matches no rows, and the method still returns True without
        ' updating anything.
        stSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & _
                 " tb1.TCD =  " & PrefectureNumber.ToString & " and " & _
                 " ((tb1.HCD =  " & InsurerNumber.ToString & " and " & _
                 "  " & gikbn1.ToString & " = 0) " & _
                 "or ( " & _
                 "(select SEL from 保険者マスタ where " & _
                 " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 " & " and " & _
                 "  " & gikbn1.ToString & "= 1)) " & _
                 " and " & _
                 " tb1.HCD between 300 and 887 " & _
                 " and " & _
                 " tb1.KBN = '7326' "


        Try
            aryDr = _database.ExecuteSql2(stSQL)

            ' An empty result skips the loop and still counts as success.
            If (aryDr.HasRows) Then
                Do While aryDr.Read()

                    Dim wDate As DateTime

                    ' wDate is used only in the 基礎率 condition, where it is joined into the SQL
                    ' text.
                    wDate = CType(aryDr("tb1_NENDO"), DateTime)

                    Dim 医科診療報酬 As Decimal
                    医科診療報酬 = CType(aryDr("tb1_J0011"), Decimal)

                    Dim 歯科診療報酬 As Decimal
                    歯科診療報酬 = CType(aryDr("tb1_J0012"), Decimal)

                    Dim 自己負担額 As Decimal
                    自己負担額 = CType(aryDr("tb1_J0014"), Decimal)

                    Dim 調剤報酬 As Decimal
                    調剤報酬 = CType(aryDr("tb1_J0015"), Decimal)

                    Dim 療養費マッサージ As Decimal
                    療養費マッサージ = CType(aryDr("tb1_J0016"), Decimal)

                    ' The same rate is written back to J0017 below, so the row ends up holding the
                    ' rate that was used in these formulas.
                    Dim 療養費率 As Decimal
                    療養費率 = Refer2("JISY08F111", "J0017", "NENDO = '" & _
                                   aryDr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & aryDr("tb1_DIV"), "")

                    ' Example: 医科 1000 and 自己負担 200 with rate 0.73 give 800 × 0.73 = 584, which
                    ' rounds down to 584.
                    Dim 一部負担持病棟 As Decimal
                    一部負担持病棟 = _common.Round((医科診療報酬 - 自己負担額) * 療養費率, 0, enmRoundType.ROUND_DOWN)

                    Dim 一般の率 As Decimal
                    一般の率 = Refer2("基礎率", "率", "年度 = '" & wDate & "'" & " And " & "区分コード" & " = 13", "")

                    ' Each part is rounded down separately before adding. With 584 and 一般の率 0.1,
                    ' 467.2 becomes 467 and 58.4 becomes 58, for a total of 525.
                    Dim 入院時生活療養費 As Decimal
                    入院時生活療養費 = _common.Round(一部負担持病棟 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(一部負担持病棟 * 一般の率, 0, enmRoundType.ROUND_DOWN)

                    ' A zero difference yields 0, which avoids dividing by zero. Otherwise the
                    ' difference × 0.8, rounded down, plus the massage amount is divided by the
                    ' difference. That ratio is rounded to 8 places and applied to 一部負担持病棟.
                    ' Example: difference 800, massage 40, giving (640 + 40) / 800 = 0.85, and
                    ' 0.85 × 584 = 496.4, which rounds down to 496.
                    Dim 保険外併用療養費 As Decimal
                    保険外併用療養費 = _common.Round(If((医科診療報酬 - 自己負担額) = 0, 0, _common.Round((_common.Round(((医科診療報酬 - 自己負担額) * 8 / 10), 0, enmRoundType.ROUND_DOWN) + 療養費マッサージ) / (医科診療報酬 - 自己負担額), 8, enmRoundType.ROUND_OFF) * 一部負担持病棟), 0, enmRoundType.ROUND_DOWN)

                    Dim 療養費 As Decimal
                    療養費 = _common.Round(歯科診療報酬 * 療養費率, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text, which relies on two-digit values. "01"–"09" picks
                    ' 入院時生活療養費, "10"–"18" picks 保険外併用療養費, and anything else picks 療養費.
                    Dim 一般療養費 As Decimal
                    一般療養費 = If((aryDr("tb1_DIV") >= "01" And aryDr("tb1_DIV") <= "09"), 入院時生活療養費, If(aryDr("tb1_DIV") >= "10" And aryDr("tb1_DIV") <= "18", 保険外併用療養費, 療養費))

                    ' Text columns are quoted with their single quotes doubled. The numeric
                    ' results below are joined in unquoted.
                    stUPD = "UPDATE JISY08KF731 SET "
                    stUPD &= " J0001 =  '" & (Refer("JISY08F111", "J0001", "NENDO = '" & _
                                  aryDr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & aryDr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    stUPD &= ",J0002 =  '" & (Refer("JISY08F111", "J0002", "NENDO = '" & _
                                 aryDr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & aryDr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    stUPD &= ",J0003 =  '" & (Refer("JISY08F111", "J0003", "NENDO = '" & _
                                 aryDr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & aryDr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    stUPD &= ",J0004 =  '" & (Refer("JISY08F111", "J0004", "NENDO = '" & _
                                 aryDr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & aryDr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    stUPD &= ",J0010 =  '" & (Refer("JISY08F111", "J0010", "NENDO = '" & _
                                 aryDr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & aryDr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & aryDr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & aryDr("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    ' J0013 is a straight difference. Example: 1000 − 100 − 200 − 50 = 650.
                    stUPD &= ",J0013 =  " & 医科診療報酬 - 歯科診療報酬 - 自己負担額 - 調剤報酬
                    stUPD &= ",J0017 =  " & 療養費率
                    stUPD &= ",J0018 =  " & 一部負担持病棟
                    stUPD &= ",J0019 =  " & 一般療養費
                    stUPD += " where PKSEQ = " & aryDr("tb1_PKSEQ") & ";"

                    ' Each row is updated as soon as it is read, so rows already processed stay
                    ' changed if a later row throws.
                    Call _database.ExecuteSql(stUPD)


                Loop
            End If
            blnRtn = True

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner one. Because of this, the method either returns True or throws.
            Throw New Exception("J070326F更1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released in both cases.
            If aryDr IsNot Nothing Then
                aryDr.Dispose()
            End If
        End Try

        Return blnRtn


    End Function

End Class
