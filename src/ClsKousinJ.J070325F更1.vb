' Recalculates stored rows of JISY08KF731 with KBN '7325' for the current FiscalYear and
' PrefectureNumber. Each selected row is read, and its rate and text columns are fetched from the
' JISY08F111 row with the same NENDO/TCD/HCD/DIV key. Derived counts and amounts are computed from
' the row's J0011–J0016 values. The row is then written back by PKSEQ while the reader is still
' open.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Partial Public Class ClsKousinJ
    Function J070325F更1(ByVal gikbn1 As Integer) As Boolean
        Dim OdbcDsj1 As OdbcDataReader = Nothing
        ' Only set to True after every row is updated; any failure is rethrown instead, so callers
        ' never see False from an error.
        J070325F更1 = False
        Dim sqlstr1 As String = "select "
        sqlstr1 += " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr1 += ",tb1.NENDO as tb1_NENDO"
        sqlstr1 += ",tb1.TUKI as tb1_TUKI"
        sqlstr1 += ",tb1.TCD as tb1_TCD"
        sqlstr1 += ",tb1.HCD as tb1_HCD"
        sqlstr1 += ",tb1.DIV as tb1_DIV"
        sqlstr1 += ",tb1.KBN as tb1_KBN"
        sqlstr1 += ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr1 += ",tb1.J0001 as tb1_J0001"
        sqlstr1 += ",tb1.J0002 as tb1_J0002"
        sqlstr1 += ",tb1.J0003 as tb1_J0003"
        sqlstr1 += ",tb1.J0004 as tb1_J0004"
        sqlstr1 += ",tb1.J0010 as tb1_J0010"
        sqlstr1 += ",tb1.J0011 as tb1_J0011"
        sqlstr1 += ",tb1.J0012 as tb1_J0012"
        sqlstr1 += ",tb1.J0013 as tb1_J0013"
        sqlstr1 += ",tb1.J0014 as tb1_J0014"
        sqlstr1 += ",tb1.J0015 as tb1_J0015"
        sqlstr1 += ",tb1.J0016 as tb1_J0016"
        sqlstr1 += ",tb1.J0017 as tb1_J0017"
        sqlstr1 += ",tb1.J0018 as tb1_J0018"
        sqlstr1 += ",tb1.J0019 as tb1_J0019"
        sqlstr1 += " from JISY08KF731 as tb1"
        ' gikbn1 = 0 restricts to the single InsurerNumber; gikbn1 = 1 instead takes every HCD
        ' whose 保険者マスタ SEL is 1; any other value matches no row. HCD must also lie in 300–887.
        sqlstr1 += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                   " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                   " and " & _
                   " ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                   " and  " & gikbn1.ToString & " = 0) or " & _
                   " ( (select SEL from 保険者マスタ where " & _
                   " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " & gikbn1.ToString & "= 1)) " & _
                   " and  tb1.HCD between 300 and 887 " & _
                   " and  tb1.KBN = '7325' "

        Try
            OdbcDsj1 = _database.ExecuteSql2(sqlstr1)
            If OdbcDsj1.HasRows Then
                While OdbcDsj1.Read
                    Dim 年度 As Date = OdbcDsj1("tb1_NENDO")
                    Dim 被保険者数 As Decimal = OdbcDsj1("tb1_J0011")
                    Dim 該当者数 As Decimal = OdbcDsj1("tb1_J0012")
                    Dim 軽減者数 As Decimal = OdbcDsj1("tb1_J0014")
                    Dim 複拠点他 As Decimal = OdbcDsj1("tb1_J0015")
                    Dim カット数 As Decimal = OdbcDsj1("tb1_J0016")
                    ' The rate comes from JISY08F111.J0017 on the same NENDO/TCD/HCD/DIV key as
                    ' this row; Refer2 is passed "" as its last argument.
                    Dim 率 As Decimal = [Refer2]("JISY08F111", _
                        "J0017", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "")
                    ' Truncated to a whole number, e.g. 被保険者数 100, 軽減者数 20, 率 0.5 gives (100 − 20)
                    ' × 0.5 = 40.
                    Dim 人数の率分 As Decimal = _common.Round((被保険者数 - 軽減者数) * 率, 0, enmRoundType.ROUND_DOWN)
                    Dim 基礎率 As Decimal = [Refer2]("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 13", "")
                    ' Two separately truncated parts: with 人数の率分 40 and 基礎率 0.25, floor(32) +
                    ' floor(10) = 42.
                    Dim 金額 As Decimal = _common.Round(人数の率分 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(人数の率分 * 基礎率, 0, enmRoundType.ROUND_DOWN)
                    ' The ratio is rounded to 8 places before scaling, and a zero difference
                    ' yields 0 instead of dividing by zero. Example: 80 people and カット数 6 give
                    ' (floor(64) + 6) / 80 = 0.875, and 0.875 × 40 = 35.
                    Dim 法施行時特例減額 As Decimal = _common.Round(If(被保険者数 - 軽減者数 = 0, 0, _common.Round((_common.Round((被保険者数 - 軽減者数) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + カット数) / (被保険者数 - 軽減者数), 8, enmRoundType.ROUND_OFF) * 人数の率分), 0, enmRoundType.ROUND_DOWN)
                    ' With 該当者数 10 and 率 0.5 this is 5.
                    Dim 特特 As Decimal = _common.Round(該当者数 * 率, 0, enmRoundType.ROUND_DOWN)
                    Dim 特例計の金額 As Decimal
                    ' DIV is compared against the string bounds "01"–"09" and "10"–"18"; every
                    ' other DIV takes 特特.
                    If OdbcDsj1("tb1_DIV") >= "01" And OdbcDsj1("tb1_DIV") <= "09" Then
                        特例計の金額 = 金額
                    ElseIf OdbcDsj1("tb1_DIV") >= "10" And OdbcDsj1("tb1_DIV") <= "18" Then
                        特例計の金額 = 法施行時特例減額
                    Else
                        特例計の金額 = 特特
                    End If
                    Dim sqlstr2 As String = "UPDATE JISY08KF731" & " SET "
                    ' J0001–J0004 and J0010 are copied as text from the JISY08F111 row with the
                    ' same key, with single quotes doubled inside the literal.
                    sqlstr2 += " J0001 =  '" & (Refer("JISY08F111", _
                        "J0001", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlstr2 += ",J0002 =  '" & (Refer("JISY08F111", _
                        "J0002", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlstr2 += ",J0003 =  '" & (Refer("JISY08F111", _
                        "J0003", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlstr2 += ",J0004 =  '" & (Refer("JISY08F111", _
                        "J0004", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlstr2 += ",J0010 =  '" & (Refer("JISY08F111", _
                        "J0010", _
                        "NENDO = '" & OdbcDsj1("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & OdbcDsj1("tb1_TCD") & _
                        " And " & _
                        "HCD" & " = " & OdbcDsj1("tb1_HCD") & _
                        " And " & _
                        "DIV" & " = " & OdbcDsj1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' The remainder after subtracting three counts, e.g. 100 − 10 − 20 − 5 = 65;
                    ' it is not clamped, so it can go negative.
                    sqlstr2 += ",J0013 =  " & 被保険者数 - 該当者数 - 軽減者数 - 複拠点他
                    sqlstr2 += ",J0017 =  " & 率
                    sqlstr2 += ",J0018 =  " & 人数の率分
                    sqlstr2 += ",J0019 =  " & 特例計の金額
                    ' PKSEQ identifies the single row being rewritten.
                    sqlstr2 += " where PKSEQ = " & OdbcDsj1("tb1_PKSEQ") & ";"
                    ' Issued once per row inside the read loop, while OdbcDsj1 is still open.
                    _database.ExecuteSql(sqlstr2)
                End While
            End If
            J070325F更1 = True
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070325F更1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when an update throws
            ' partway through the rows.
            If OdbcDsj1 IsNot Nothing Then
                OdbcDsj1.Dispose()
            End If

        End Try
    End Function

End Class
