' Recomputes derived columns on JISY08KF741 rows whose KBN is '7411', for the current FiscalYear
' and PrefectureNumber, with HCD between 300 and 887. Rows are picked either by InsurerNumber
' (gikbn1 = 0) or by the SEL flag in 保険者マスタ (gikbn1 = 1). For each row it copies J0001–J0004 and
' J0010 from the JISY08F41 row with the same NENDO/TCD/HCD/DIV, and takes a rate from that row's
' J0017 and a base rate from 基礎率. It then derives J0013, J0017, J0018 and J0019 and updates the
' row by PKSEQ while the reader is still open.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' [J070411F]数式更新(前計算)
    ''' </summary>
    Public Function J070411F更1(ByVal gikbn1 As Integer) As Boolean
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        J070411F更1 = False

        Dim strSQL1 As String = ""

        strSQL1 = "select "
        strSQL1 += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL1 += ",tb1.NENDO as tb1_NENDO"
        strSQL1 += ",tb1.TUKI as tb1_TUKI"
        strSQL1 += ",tb1.TCD as tb1_TCD"
        strSQL1 += ",tb1.HCD as tb1_HCD"
        strSQL1 += ",tb1.DIV as tb1_DIV"
        strSQL1 += ",tb1.KBN as tb1_KBN"
        strSQL1 += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL1 += ",tb1.J0001 as tb1_J0001"
        strSQL1 += ",tb1.J0002 as tb1_J0002"
        strSQL1 += ",tb1.J0003 as tb1_J0003"
        strSQL1 += ",tb1.J0004 as tb1_J0004"
        strSQL1 += ",tb1.J0010 as tb1_J0010"
        strSQL1 += ",tb1.J0011 as tb1_J0011"
        strSQL1 += ",tb1.J0012 as tb1_J0012"
        strSQL1 += ",tb1.J0013 as tb1_J0013"
        strSQL1 += ",tb1.J0014 as tb1_J0014"
        strSQL1 += ",tb1.J0015 as tb1_J0015"
        strSQL1 += ",tb1.J0016 as tb1_J0016"
        strSQL1 += ",tb1.J0017 as tb1_J0017"
        strSQL1 += ",tb1.J0018 as tb1_J0018"
        strSQL1 += ",tb1.J0019 as tb1_J0019"
        strSQL1 += " from JISY08KF741 as tb1"
        ' gikbn1 is written into the SQL as a literal, so it switches between the two OR branches;
        ' any value other than 0 or 1 selects no rows.
        strSQL1 += "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
            & " and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" _
            & " and  HCD = tb1.HCD)  = 1" _
            & " and   " & gikbn1.ToString & "= 1))" _
            & " and  tb1.HCD between 300 and 887" _
            & " and  tb1.KBN = '7411' "

        Try
            Dim item1 As Decimal
            Dim item2 As Decimal
            Dim item3 As Decimal
            Dim item4 As Decimal
            Dim item5 As Decimal
            Dim item6 As Decimal
            Dim item7 As Decimal
            Dim item8 As Decimal
            Dim item9 As Decimal
            Dim item10 As Decimal
            Dim item11 As Decimal
            Dim item13 As Decimal

            Dim 年度 As DateTime

            reader = _database.ExecuteSql2(strSQL1)

            If reader.HasRows = True Then
                Do Until reader.Read() = False
                    '他のテーブル参照
                    年度 = reader.Item("tb1_NENDO")
                    item1 = reader.Item("tb1_J0011") '通常総医療費
                    item2 = reader.Item("tb1_J0012") '療養の給付
                    item3 = reader.Item("tb1_J0014") '通常療養費
                    item4 = reader.Item("tb1_J0015") '高額療養費
                    item5 = reader.Item("tb1_J0016") '移送費
                    item6 = _common.Round(Refer2("JISY08F41", "J0017", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)     'ＪＪ１３／（Ｊ１４－Ｊ３）

                    ' Truncated (J0011 − J0014) × rate, e.g. (1,000,000 − 100,000) × 0.5 =
                    ' 450,000.
                    item7 = _common.Round((item1 - item3) * item6, 0, enmRoundType.ROUND_DOWN)
                    ' A zero base gives 0 instead of dividing. Otherwise, with base 900,000 and
                    ' J0016 10,000: (720,000 + 10,000) / 900,000 rounds to 0.81111111. Multiplied
                    ' by item7 = 450,000 this gives 364,999.9995, truncated to 364,999.
                    item8 = If(item1 - item3 = 0, 0, _common.Round(_common.Round((_common.Round((item1 - item3) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + item5) / (item1 - item3), 8, enmRoundType.ROUND_OFF) * item7, 0, enmRoundType.ROUND_DOWN))
                    item9 = _common.Round(item2 * item6, 0, enmRoundType.ROUND_DOWN)

                    ' The 基礎率 rate for category code 13 of the row's year, rounded to 8 decimals.
                    item10 = _common.Round(Refer2("基礎率", "率", "年度 = '" & CType(年度, String) & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' 80% of item7 truncated, plus item7 × item10 truncated, e.g. 450,000 with
                    ' 0.05 gives 360,000 + 22,500 = 382,500.
                    item11 = _common.Round((item7 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round(item7 * item10, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text. "01"–"09" take item11, "10"–"18" take item8, and
                    ' every other code takes item9, so codes must be two-digit zero-padded to fall
                    ' in the intended band.
                    item13 = If(reader.Item("tb1_DIV") >= "01" And reader.Item("tb1_DIV") <= "09", item11, If(reader.Item("tb1_DIV") >= "10" And reader.Item("tb1_DIV") <= "18", item8, item9))


                    strSQL1 = "UPDATE JISY08KF741 SET "
                    ' The lookup result is appended to an empty string to give a String for
                    ' Replace. Doubling single quotes keeps the copied text inside its SQL
                    ' literal.
                    strSQL1 += " J0001 =  '" & (Refer("JISY08F41", "J0001", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL1 += ",J0002 =  '" & (Refer("JISY08F41", "J0002", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL1 += ",J0003 =  '" & (Refer("JISY08F41", "J0003", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL1 += ",J0004 =  '" & (Refer("JISY08F41", "J0004", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL1 += ",J0010 =  '" & (Refer("JISY08F41", "J0010", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "DIV" & " = " & reader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is J0011 − J0012 − J0014 − J0015, computed from the values read in
                    ' this row.
                    strSQL1 += ",J0013 =  " & CType(item1 - item2 - item3 - item4, String)
                    strSQL1 += ",J0017 =  " & CType(item6, String)
                    strSQL1 += ",J0018 =  " & CType(item7, String)
                    strSQL1 += ",J0019 =  " & CType(item13, String)
                    strSQL1 += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"

                    ' Each row is updated with its own statement while the select reader is still
                    ' positioned on it.
                    _database.ExecuteSql(strSQL1)
                Loop
            End If
            ' True is returned even when the select matched no rows.
            J070411F更1 = True

            Return J070411F更1
        Catch ex As Exception
            ' Every failure is rethrown with the method name prefixed and the original as inner
            ' exception, so False is never actually returned.
            Throw New Exception("J070411F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the exception path.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

    End Function

End Class
