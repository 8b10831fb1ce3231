' Recomputes derived amounts for the code-7416 rows of JISY08KF741 and writes them back one row at
' a time. J070416F更1 selects rows by FiscalYear, PrefectureNumber and InsurerNumber, takes per-row
' values from JISY08F41 and a rate from 基礎率, and picks one of three formulas by DIV. Each row's
' UPDATE goes through _database.ExecuteSql, keyed on PKSEQ, while the reader from ExecuteSql2 is
' still open.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' A gikbn1 of 0 matches only the InsurerNumber row. A value of 1 matches every insurer whose
    ''' 保険者マスタ SEL is 1. Any other value matches no rows, yet the function still returns True.
    ''' </summary>
    Public Function J070416F更1(ByVal gikbn1 As Integer) As Boolean
        Dim rd As Odbc.OdbcDataReader = Nothing
        J070416F更1 = False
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
        sql += " from JISY08KF741 as tb1"
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql += " and " & " (" & "(" & "tb1.HCD =  " & InsurerNumber.ToString & " "
        sql += " and " & " " & gikbn1.ToString & " = 0" & ")" & " or " & "( " & "(" & "select " & "SEL" & " from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ")" & " " & " = 1" & " " & " and " & " " & gikbn1.ToString & "= 1" & ")" & ")" & " "
        ' The 300–887 HCD range and the KBN filter apply in both gikbn1 branches.
        sql += " and " & " tb1.HCD between 300 and 887" & " "
        sql += " and " & " tb1.KBN = '7416'" & " "
        Try
            rd = _database.ExecuteSql2(sql)
            If rd.HasRows Then
                While rd.Read
                    Dim wkNendo As Date = rd.Item("tb1_NENDO")
                    Dim wkJ0011 As Decimal = rd.Item("tb1_J0011")
                    Dim wkJ0012 As Decimal = rd.Item("tb1_J0012")
                    Dim wkJ0014 As Decimal = rd.Item("tb1_J0014")
                    Dim wkJ0015 As Decimal = rd.Item("tb1_J0015")
                    Dim wkJ0016 As Decimal = rd.Item("tb1_J0016")
                    ' The factor is read from the JISY08F41 row with the same NENDO, TCD, HCD and
                    ' DIV as the current row.
                    Dim dJ0017 As Decimal = Refer2("JISY08F41", "J0017", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "")
                    ' Example: J0011 1000, J0014 200 and factor 0.5 give (800 × 0.5) with
                    ' ROUND_DOWN to 0 decimals, which is 400.
                    Dim dJ0018 As Decimal = _common.Round((wkJ0011 - wkJ0014) * dJ0017, 0, enmRoundType.ROUND_DOWN)
                    ' 2012/01/27
                    Dim dJ0014 As Decimal = Refer2("基礎率", "率", "年度" & " = '" & wkNendo & "'" & " And " & "区分コード" & " = 13", "")
                    ' Both parts are rounded down separately before adding. With dJ0018 400, the
                    ' first part is 320, plus 400 × the 基礎率 rate for 区分コード 13.
                    Dim INP0001 As Decimal = _common.Round((dJ0018 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round((dJ0018 * dJ0014), 0, enmRoundType.ROUND_DOWN)
                    ' The zero check avoids dividing by J0011 − J0014. Example: base 800, J0016 40
                    ' gives (640 + 40) / 800 = 0.85, rounded to 8 places; 0.85 × 400 = 340.
                    Dim INP0002 As Decimal = _common.Round(If((wkJ0011 - wkJ0014) = 0, 0D, _common.Round((_common.Round(((wkJ0011 - wkJ0014) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + wkJ0016) / (wkJ0011 - wkJ0014), 8, enmRoundType.ROUND_OFF) * dJ0018), 0, enmRoundType.ROUND_DOWN)
                    Dim INP0003 As Decimal = _common.Round(wkJ0012 * dJ0017, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text, so 05 takes INP0001, 12 takes INP0002, and 20 or
                    ' any other code takes INP0003.
                    Dim J0001 As Decimal = If(rd.Item("tb1_DIV") >= "01" And rd.Item("tb1_DIV") <= "09", INP0001, If(rd.Item("tb1_DIV") >= "10" And rd.Item("tb1_DIV") <= "18", INP0002, INP0003))

                    sql = "UPDATE JISY08KF741 SET "
                    ' The looked-up text has single quotes doubled so it stays inside the SQL
                    ' literal.
                    sql += " J0001 =  " & "'" & (Refer("JISY08F41", "J0001", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0002 =  " & "'" & (Refer("JISY08F41", "J0002", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0003 =  " & "'" & (Refer("JISY08F41", "J0003", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0004 =  " & "'" & (Refer("JISY08F41", "J0004", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0010 =  " & "'" & (Refer("JISY08F41", "J0010", "NENDO" & " = '" & rd.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd.Item("tb1_TCD") & " And " & "HCD" & " = " & rd.Item("tb1_HCD") & " And " & "DIV" & " = " & rd.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' Example: J0011 1000, J0012 50, J0014 200 and J0015 30 store 720.
                    sql += ",J0013 =  " & wkJ0011 - wkJ0012 - wkJ0014 - wkJ0015
                    sql += ",J0017 =  " & dJ0017
                    sql += ",J0018 =  " & dJ0018
                    ' The column J0019 receives the formula result held in the local J0001, not
                    ' the copied J0001 column.
                    sql += ",J0019 =  " & J0001

                    sql += " where PKSEQ = " & rd.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                End While
            End If

            ' Set only after every selected row has been updated without an exception.
            J070416F更1 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception.
            Throw New Exception("J070416F更1 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

    End Function

End Class
