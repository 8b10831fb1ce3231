' Recalculates the derived columns of JISY08KF721 rows whose KBN is '7214Z' for one FiscalYear and
' PrefectureNumber, then writes each row back by PKSEQ. The values come from the row itself,
' matching JISY08F21F rows and a 基礎率 rate. The select stays open as a reader while each row's
' UPDATE runs through _database.ExecuteSql. Any failure is rethrown with the method name prefixed,
' and the reader is disposed whether or not it succeeds.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once the loop finishes, including when no rows match; errors are rethrown, so
    ''' False is never returned.
    ''' </summary>
    Public Function J070214FZ更1(ByVal gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.KBN as tb1_KBN"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0010 as tb1_J0010"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= " from JISY08KF721 as tb1"
        ' gikbn1 is a switch inside the SQL: 0 matches only HCD = InsurerNumber, and 1 matches
        ' insurers whose 保険者マスタ SEL is 1; any other value selects nothing.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.KBN = '7214Z' "
        Try
            Dim updateSql As String
            reader = _database.ExecuteSql2(sql)
            If reader.HasRows Then
                While reader.Read()
                    Dim nendo As Date = CDate(reader("tb1_NENDO"))
                    Dim j0011 As Decimal = CDec(reader("tb1_J0011"))
                    Dim j0012 As Decimal = CDec(reader("tb1_J0012"))
                    Dim j0014 As Decimal = CDec(reader("tb1_J0014"))
                    Dim j0015 As Decimal = CDec(reader("tb1_J0015"))
                    Dim j0016 As Decimal = CDec(reader("tb1_J0016"))
                    ' J0017 is not read from this table but looked up in JISY08F21F, keyed on
                    ' NENDO, TCD, HCD and DIV.
                    Dim j0017 As Decimal = Refer2("JISY08F21F", "J0017", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), "")
                    ' Truncated product, e.g. (1000 - 200) × 0.5 = 400.
                    Dim j0018 As Decimal = _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN)
                    Dim baseRate As Decimal = Refer2("基礎率", "率", "年度 = '" & nendo & "' And 区分コード = 13", "")
                    ' Low amount is 80% of J0018 plus J0018 × base rate, each truncated; with
                    ' J0018 = 400 and rate 0.1 this gives 320 + 40 = 360.
                    Dim amountLow As Decimal = _common.Round(j0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(j0018 * baseRate, 0, enmRoundType.ROUND_DOWN)
                    ' When J0011 - J0014 is 0 this is 0, which avoids dividing by zero. Otherwise
                    ' the ratio (floor(diff × 0.8) + J0016) / diff is rounded to 8 places and
                    ' multiplied by J0018. With diff 800, J0016 40 and J0018 400: (640 + 40) / 800
                    ' = 0.85, and 0.85 × 400 = 340.
                    Dim amountMiddle As Decimal = _common.Round(If(j0011 - j0014 = 0, 0D, _common.Round((_common.Round((j0011 - j0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF) * j0018), 0, enmRoundType.ROUND_DOWN)
                    Dim amountHigh As Decimal = _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text, so "01"–"15" picks the low amount, "16"–"30" the
                    ' middle and anything else the high amount; this relies on two-character
                    ' codes.
                    Dim j0019 As Decimal = If(reader("tb1_DIV") >= "01" And reader("tb1_DIV") <= "15", amountLow, If(reader("tb1_DIV") >= "16" And reader("tb1_DIV") <= "30", amountMiddle, amountHigh))
                    updateSql = "UPDATE JISY08KF721 SET "
                    ' Text columns are copied from the matching JISY08F21F row, with single quotes
                    ' doubled to stay inside the SQL literal.
                    updateSql = updateSql & " J0001 =  '" & Replace(Refer("JISY08F21F", "J0001", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), ""), "'", "''") & "'"
                    updateSql = updateSql & ",J0002 =  '" & Replace(Refer("JISY08F21F", "J0002", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), ""), "'", "''") & "'"
                    updateSql = updateSql & ",J0003 =  '" & Replace(Refer("JISY08F21F", "J0003", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), ""), "'", "''") & "'"
                    updateSql = updateSql & ",J0004 =  '" & Replace(Refer("JISY08F21F", "J0004", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), ""), "'", "''") & "'"
                    updateSql = updateSql & ",J0010 =  '" & Replace(Refer("JISY08F21F", "J0010", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is recomputed from the values read for this row.
                    updateSql = updateSql & ",J0013 =  " & (j0011 - j0012 - j0014 - j0015)
                    updateSql = updateSql & ",J0017 =  " & j0017
                    updateSql = updateSql & ",J0018 =  " & j0018
                    updateSql = updateSql & ",J0019 =  " & j0019
                    updateSql = updateSql + (" where PKSEQ = " & reader("tb1_PKSEQ") & ";")
                    _database.ExecuteSql(updateSql)
                End While
            End If
            result = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J070214FZ更1 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        Return result
    End Function

End Class
