' Recalculates figures on JISY09F11 rows for the current fiscal year and prefecture, limited to
' HCD 300–887. For each selected row it copies J0001–J0004 and J0010 from the JISY08F121 row with
' the same NENDO, TCD, HCD and DIV, takes J0017 and a rate from 基礎率, derives J0013, J0018 and a
' DIV-dependent J0019, and writes them back by PKSEQ. Each update runs through a separate call
' while the reader is still open. The reader is disposed in Finally, and errors are rethrown with
' the method name prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 = 0 selects only the InsurerNumber row, and 1 selects every insurer whose 保険者マスタ.SEL
    ''' is 1. Any other value matches nothing. The function returns True on completion, and failures
    ''' throw instead of returning False.
    ''' </summary>
    Function J0801F更1(gikbn1 As Integer) As Boolean
        Dim drJ9 As OdbcDataReader = Nothing
        J0801F更1 = False
        Dim strJ9 As String
        Dim strSQL As String
        strJ9 = "select "
        strJ9 = strJ9 & " tb1.PKSEQ as tb1_PKSEQ"
        strJ9 = strJ9 & ",tb1.NENDO as tb1_NENDO"
        strJ9 = strJ9 & ",tb1.TUKI as tb1_TUKI"
        strJ9 = strJ9 & ",tb1.TCD as tb1_TCD"
        strJ9 = strJ9 & ",tb1.HCD as tb1_HCD"
        strJ9 = strJ9 & ",tb1.DIV as tb1_DIV"
        strJ9 = strJ9 & ",tb1.CHKKEY as tb1_CHKKEY"
        strJ9 = strJ9 & ",tb1.J0001 as tb1_J0001"
        strJ9 = strJ9 & ",tb1.J0002 as tb1_J0002"
        strJ9 = strJ9 & ",tb1.J0003 as tb1_J0003"
        strJ9 = strJ9 & ",tb1.J0004 as tb1_J0004"
        strJ9 = strJ9 & ",tb1.J0010 as tb1_J0010"
        strJ9 = strJ9 & ",tb1.J0011 as tb1_J0011"
        strJ9 = strJ9 & ",tb1.J0012 as tb1_J0012"
        strJ9 = strJ9 & ",tb1.J0013 as tb1_J0013"
        strJ9 = strJ9 & ",tb1.J0161 as tb1_J0161"
        strJ9 = strJ9 & ",tb1.J0014 as tb1_J0014"
        strJ9 = strJ9 & ",tb1.J0015 as tb1_J0015"
        strJ9 = strJ9 & ",tb1.J0016 as tb1_J0016"
        strJ9 = strJ9 & ",tb1.J0017 as tb1_J0017"
        strJ9 = strJ9 & ",tb1.J0018 as tb1_J0018"
        strJ9 = strJ9 & ",tb1.J0019 as tb1_J0019"
        strJ9 = strJ9 & ",tb1.入力フラグ as tb1_入力フラグ"
        strJ9 = strJ9 & " from JISY09F11 as tb1"
        ' The gikbn1 test is embedded as a literal comparison such as "0 = 0", so one query serves
        ' both modes. The HCD range applies to both.
        strJ9 = strJ9 & " " & " where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " &
                    " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)" &
                    " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " & " " & gikbn1.ToString & "= 1))" & "  and  " &
                    "tb1.HCD between 300 and 887 "
        Try
            drJ9 = _database.ExecuteSql2(strJ9)

            If drJ9.HasRows = True Then
                While (drJ9.Read = True)
                    ' If this lookup comes back empty, 入力フラグ is forced to 0, so J0018 and J0019
                    ' are recalculated rather than kept.
                    Dim I0003 As String = Refer("JISY08F121", "J0001", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), "")
                    ' A nonzero flag keeps the row's stored J0018 and J0019 instead of the
                    ' computed values.
                    Dim 入力フラグ As Decimal = If(I0003 = "", 0, drJ9.Item("tb1_入力フラグ"))
                    Dim Hnendo As Date = drJ9.Item("tb1_NENDO")
                    Dim J0011 As Decimal = drJ9.Item("tb1_J0011")
                    Dim J0012 As Decimal = drJ9.Item("tb1_J0012")
                    Dim J0161 As Decimal = drJ9.Item("tb1_J0161")
                    Dim J0014 As Decimal = drJ9.Item("tb1_J0014")
                    Dim J0015 As Decimal = drJ9.Item("tb1_J0015")
                    Dim J0016 As Decimal = drJ9.Item("tb1_J0016")

                    ' Rate for the row's year with 区分コード 13, rounded to 8 decimal places.
                    Dim l率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & Hnendo & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    Dim WJ0017 As Decimal = _common.Round(Refer2("JISY08F121", "J0017", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' floor((J0011 − J0014) × J0017). For example, (1000 − 200) × 0.1234 = 98.72,
                    ' which gives 98.
                    Dim WJ0018 As Decimal = If(入力フラグ = 0, _common.Round(((J0011 - J0014) * WJ0017), 0, enmRoundType.ROUND_DOWN), drJ9.Item("tb1_J0018"))
                    ' floor(J0018 × 7/10) − floor(J0161 × J0017) + floor(J0018 × rate). Continuing
                    ' the example with J0161 = 100 and rate 0.05: 68 − 12 + 4 = 60.
                    Dim WJ0019 As Decimal = If(入力フラグ = 0, _common.Round(((WJ0018 * 7) / 10), 0, enmRoundType.ROUND_DOWN) - _common.Round((J0161 * WJ0017), 0, enmRoundType.ROUND_DOWN) + _common.Round((WJ0018 * l率), 0, enmRoundType.ROUND_DOWN), drJ9.Item("tb1_J0019"))
                    ' Scales J0018 by the ratio (floor(base × 0.7) − J0161 + J0016) / base, where
                    ' base is J0011 − J0014. The ratio is rounded to 8 places before multiplying.
                    ' A zero base yields 0, which avoids division by zero.
                    Dim WJ0019k As Decimal = If(入力フラグ = 0, If((J0011 - J0014) = 0, 0, _common.Round(_common.Round(((_common.Round(((J0011 - J0014) * 7) / 10, 0, enmRoundType.ROUND_DOWN) - J0161 + J0016) / (J0011 - J0014)), 8, enmRoundType.ROUND_OFF) * WJ0018, 0, enmRoundType.ROUND_DOWN)), drJ9.Item("tb1_J0019"))
                    ' floor(J0012 × J0017).
                    Dim WJ0019t As Decimal = If(入力フラグ = 0, _common.Round(J0012 * WJ0017, 0, enmRoundType.ROUND_DOWN), drJ9.Item("tb1_J0019"))

                    ' DIV is compared as text, so it relies on two-digit zero-padded codes.
                    ' "01"–"15" use the first formula, "16"–"30" the ratio formula, and anything
                    ' else the J0012 formula.
                    Dim WJ0019w As Decimal = If(drJ9.Item("tb1_DIV") >= "01" And drJ9.Item("tb1_DIV") <= "15", WJ0019, If(drJ9.Item("tb1_DIV") >= "16" And drJ9.Item("tb1_DIV") <= "30", WJ0019k, WJ0019t))

                    strSQL = "UPDATE JISY09F11 SET "
                    ' Text values have single quotes doubled so the SQL literal stays intact.
                    ' Numeric values are appended unquoted.
                    strSQL = strSQL & " J0001 =  " & "'" & I0003.Replace("'", "''") & "'"
                    strSQL = strSQL & ",J0002 =  " & "'" & (Refer("JISY08F121", "J0002", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL = strSQL & ",J0003 =  " & "'" & (Refer("JISY08F121", "J0003", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL = strSQL & ",J0004 =  " & "'" & (Refer("JISY08F121", "J0004", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strSQL = strSQL & ",J0010 =  " & "'" & (Refer("JISY08F121", "J0010", "NENDO = '" & drJ9.Item("tb1_NENDO") & "' And " & "TCD" & " = " & drJ9.Item("tb1_TCD") & " And " & "HCD" & " = " & drJ9.Item("tb1_HCD") & " And " & "DIV" & " = " & drJ9.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is recomputed whatever the value of 入力フラグ.
                    strSQL = strSQL & ",J0013 =  " & J0011 - J0012 - J0014 - J0015
                    strSQL = strSQL & ",J0017 =  " & WJ0017
                    strSQL = strSQL & ",J0018 =  " & WJ0018
                    strSQL = strSQL & ",J0019 =  " & WJ0019w
                    strSQL = strSQL & ",入力フラグ =  " & 入力フラグ
                    strSQL += " where PKSEQ = " & drJ9.Item("tb1_PKSEQ") & ";"
                    Call _database.ExecuteSql(strSQL)
                End While
            End If
            J0801F更1 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J0801F更1 " & ex.Message, ex)

        Finally
            If drJ9 IsNot Nothing Then drJ9.Dispose()

        End Try
    End Function

End Class
