' Recalculates the screen-item totals of each 7413 row in JISY08KF741 for the current fiscal year
' and prefecture, then writes them back. It selects either the current insurer (gikbn1 = 0) or
' every insurer whose master SEL is 1 (gikbn1 = 1). Per row it copies descriptive fields from the
' matching JISY08F41 row and derives a rate, a base amount and a division-dependent result. Each
' UPDATE runs while the reader is still open on the selection.
Partial Public Class ClsKousinJ

    ''7413画面項目更新クエリ-UPDATE-JISY08KF

    Public Function J070413F更1(gikbn1 As Integer) As Boolean

        Dim Data11dr As Odbc.OdbcDataReader = Nothing
        Dim sql10 As String
        Dim sql As String

        J070413F更1 = False

        sql10 = "select "
        sql10 += " tb1.PKSEQ as tb1_PKSEQ"
        sql10 += ",tb1.NENDO as tb1_NENDO"
        sql10 += ",tb1.TUKI as tb1_TUKI"
        sql10 += ",tb1.TCD as tb1_TCD"
        sql10 += ",tb1.HCD as tb1_HCD"
        sql10 += ",tb1.DIV as tb1_DIV"
        sql10 += ",tb1.KBN as tb1_KBN"
        sql10 += ",tb1.CHKKEY as tb1_CHKKEY"
        sql10 += ",tb1.J0001 as tb1_J0001"
        sql10 += ",tb1.J0002 as tb1_J0002"
        sql10 += ",tb1.J0003 as tb1_J0003"
        sql10 += ",tb1.J0004 as tb1_J0004"
        sql10 += ",tb1.J0010 as tb1_J0010"
        sql10 += ",tb1.J0011 as tb1_J0011"
        sql10 += ",tb1.J0012 as tb1_J0012"
        sql10 += ",tb1.J0013 as tb1_J0013"
        sql10 += ",tb1.J0014 as tb1_J0014"
        sql10 += ",tb1.J0015 as tb1_J0015"
        sql10 += ",tb1.J0016 as tb1_J0016"
        sql10 += ",tb1.J0017 as tb1_J0017"
        sql10 += ",tb1.J0018 as tb1_J0018"
        sql10 += ",tb1.J0019 as tb1_J0019"
        sql10 += " from JISY08KF741 as tb1" ''14
        ' Any gikbn1 other than 0 or 1 matches neither insurer branch, so no rows are selected and
        ' the function still returns True.
        sql10 += "  where tb1.NENDO =  " & "'" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and  " & "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " & " and " & " tb1.HCD between 300 and 887" & " and " & " tb1.KBN = '7413' " ''2
        Try

            Data11dr = _database.ExecuteSql2(sql10)

            If Data11dr.HasRows() Then

                While Data11dr.Read

                    Dim tb1_NENDO As Date = Data11dr("tb1_NENDO")
                    Dim tb1_J0011, tb1_J0012, tb1_J0014, tb1_J0015, tb1_J0016, r, r1, 基礎率 As Decimal
                    Dim s, s1 As Decimal

                    tb1_J0011 = Data11dr("tb1_J0011")
                    tb1_J0012 = Data11dr("tb1_J0012")
                    tb1_J0014 = Data11dr("tb1_J0014")
                    tb1_J0015 = Data11dr("tb1_J0015")
                    tb1_J0016 = Data11dr("tb1_J0016")

                    ' The rate comes from the JISY08F41 row with the same year, prefecture,
                    ' insurer and division, rounded to 4 places.
                    r = _common.Round(Refer2("JISY08F41", "J0017", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: J0011 - J0014 = 1000 and r = 0.1234 give s = 123.4, rounded down to
                    ' 123.
                    s = _common.Round(((tb1_J0011 - tb1_J0014) * r), 0, enmRoundType.ROUND_DOWN) ''16
                    ' The zero check avoids dividing by zero. Continuing the example with J0016 =
                    ' 50: (800 + 50) / 1000 = 0.85, and 0.85 × 123 = 104.55, rounded down to 104.
                    r1 = If(tb1_J0011 - tb1_J0014 = 0, 0, _common.Round(_common.Round((_common.Round((tb1_J0011 - tb1_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0016) / (tb1_J0011 - tb1_J0014), 8, enmRoundType.ROUND_OFF) * s, 0, enmRoundType.ROUND_DOWN)) ''17
                    ' Example: J0012 = 500 with r = 0.1234 gives 61.7, rounded down to 61.
                    s1 = _common.Round(tb1_J0012 * r, 0, enmRoundType.ROUND_DOWN) ''18

                    基礎率 = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' With s = 123 and a base rate of 0.05: 98.4 becomes 98 and 6.15 becomes 6, so
                    ' b = 104.
                    Dim b As Decimal = (_common.Round(s * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(s * 基礎率, 0, enmRoundType.ROUND_DOWN))

                    ' DIV is checked against the text bounds "01"–"09" (result b) and "10"–"18"
                    ' (result r1). Any other division gets s1.
                    Dim gm7413_J0019 As Decimal = If(Data11dr("tb1_DIV") >= "01" And Data11dr("tb1_DIV") <= "09", b,
                                       If(Data11dr("tb1_DIV") >= "10" And Data11dr("tb1_DIV") <= "18", r1,
                                       s1))

                    sql = "UPDATE JISY08KF741 SET "
                    ' The looked-up values are written as quoted literals, with embedded single
                    ' quotes doubled so the literal stays closed.
                    sql += " J0001 =  " & "'" & Replace(CStr(Refer("JISY08F41", "J0001", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), "")), "'", "''") & "'"
                    sql += ",J0002 =  " & "'" & Replace(CStr(Refer("JISY08F41", "J0002", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), "")), "'", "''") & "'"
                    sql += ",J0003 =  " & "'" & Replace(CStr(Refer("JISY08F41", "J0003", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), "")), "'", "''") & "'"
                    sql += ",J0004 =  " & "'" & Replace(CStr(Refer("JISY08F41", "J0004", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), "")), "'", "''") & "'"
                    sql += ",J0010 =  " & "'" & Replace(CStr(Refer("JISY08F41", "J0010", "NENDO = '" & Data11dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Data11dr("tb1_TCD") & " And " & "HCD" & " = " & Data11dr("tb1_HCD") & " And " & "DIV" & " = " & Data11dr("tb1_DIV"), "")), "'", "''") & "'"
                    ' J0013 is stored as J0011 minus J0012, J0014 and J0015, using the values read
                    ' for this row.
                    sql += ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015
                    sql += ",J0017 =  " & r
                    sql += ",J0018 =  " & s
                    sql += ",J0019 =  " & gm7413_J0019
                    sql += " where PKSEQ = " & Data11dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                End While
            End If

            ' True is set only after every selected row has been updated. Failures are rethrown
            ' below rather than returning False.
            J070413F更1 = True

        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070413F更1 " & ex.Message, ex)
        Finally
            ' The Nothing check covers the case where the query threw before a reader was
            ' assigned.
            If Data11dr IsNot Nothing Then Data11dr.Dispose()
        End Try
    End Function
End Class
