' Recomputes derived amounts on JISY08KF721 rows of kind '7212Z' for the current fiscal year and
' prefecture, then writes them back one row at a time. For each row it takes a rate and five text
' columns from the JISY08F21F row with the same NENDO, TCD, HCD and DIV. It then derives J0013,
' J0017, J0018 and J0019 and issues an UPDATE keyed by PKSEQ. The gikbn1 argument chooses which
' insurers are covered, and any failure is rethrown with the method name prefixed.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Public Function J070212FZ更1(ByVal gikbn1 As Integer) As Boolean
        J070212FZ更1 = False
        Dim Rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sqlu As String = ""
        Dim NENDO As Date
        Dim J0011 As Decimal
        Dim J0012 As Decimal
        Dim J0014 As Decimal
        Dim J0015 As Decimal
        Dim J0016 As Decimal
        Dim J0017 As Decimal
        Dim J0018 As Decimal
        Dim J0019 As Decimal
        Dim J0021 As Decimal
        Dim J0022 As Decimal
        Dim Rate13 As Decimal
        Dim J0019A As Decimal
        sql = "select "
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
        sql = sql & " from JISY08KF721 as tb1"
        sql = sql & "  where "
        sql = sql & "tb1.NENDO = " & " '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        sql = sql & " and  ("
        ' gikbn1 is written into the SQL as a literal so the database picks the branch: 0 keeps
        ' only InsurerNumber's rows, 1 keeps rows whose insurer has SEL = 1 in 保険者マスタ, and any
        ' other value matches no row.
        sql = sql & "(tb1.HCD = " & " " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        sql = sql & " or "
        sql = sql & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)"
        sql = sql & ") "

        ' This HCD range applies to both branches above.
        sql = sql & " and  " & "tb1.HCD between 300 and 887 "

        sql = sql & " and  " & "tb1.KBN = '7212Z' "

        Try
            Rs = _database.ExecuteSql2(sql)
            If Rs.HasRows = True Then
                Do While Rs.Read
                    NENDO = CDate(Rs("tb1_NENDO"))
                    J0011 = CDec(Rs("tb1_J0011"))                   '// A
                    J0012 = CDec(Rs("tb1_J0012"))                   '// B
                    J0014 = CDec(Rs("tb1_J0014"))                   '// C
                    J0015 = CDec(Rs("tb1_J0015"))                   '// D
                    J0016 = CDec(Rs("tb1_J0016"))                   '// E
                    ' The rate F is read from the matching JISY08F21F row and rounded to 4 decimal
                    ' places; the lookup keys are concatenated from the current row's own values.
                    J0017 = _common.Round(Refer2("JISY08F21F", "J0017", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' J0018 truncates (A - C) * F: A = 1000, C = 200, F = 0.1234 gives 800 *
                    ' 0.1234 = 98.72, stored as 98.
                    J0018 = _common.Round((J0011 - J0014) * J0017, 0, enmRoundType.ROUND_DOWN)                            '// (A-C)*F 1位四捨五入
                    ' Yields 0 when A - C is 0, which avoids dividing by zero. Otherwise trunc((A
                    ' - C) * 0.8) + E is divided by A - C, rounded to 8 places, multiplied by
                    ' J0018 and truncated: A - C = 800, E = 100, J0018 = 98 gives 740 / 800 =
                    ' 0.925, and 0.925 * 98 = 90.65, so 90.
                    J0021 = If(J0011 - J0014 = 0, 0, _common.Round(_common.Round((_common.Round((J0011 - J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0016) / (J0011 - J0014), 8, enmRoundType.ROUND_OFF) * J0018, 0, enmRoundType.ROUND_DOWN))
                    J0022 = _common.Round(J0012 * J0017, 0, enmRoundType.ROUND_DOWN)                               '// B*F 1位四捨五入
                    ' Rate13 is the 基礎率 entry for this year with 区分コード 13, rounded to 8 places.
                    Rate13 = _common.Round(Refer2("基礎率", "率", "年度 = '" & NENDO & "' And " & "区分コード" & " = " & "13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Each part is truncated separately: J0018 = 98 with Rate13 = 0.05 gives 78 +
                    ' 4 = 82.
                    J0019A = _common.Round(J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * Rate13, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text, so two-digit codes order correctly. "01" to "15"
                    ' take J0019A, "16" to "30" take J0021, and any other code takes J0022.
                    J0019 = If(Rs("tb1_DIV") >= "01" And Rs("tb1_DIV") <= "15", J0019A, If(Rs("tb1_DIV") >= "16" And Rs("tb1_DIV") <= "30", J0021, J0022))

                    sqlu = "UPDATE JISY08KF721 SET "
                    ' Single quotes in the copied text are doubled so the value stays inside the
                    ' SQL string literal.
                    sqlu = sqlu & " J0001 = " & " '" & (Refer("JISY08F21F", "J0001", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlu = sqlu & ",J0002 = " & " '" & (Refer("JISY08F21F", "J0002", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlu = sqlu & ",J0003 = " & " '" & (Refer("JISY08F21F", "J0003", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlu = sqlu & ",J0004 = " & " '" & (Refer("JISY08F21F", "J0004", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlu = sqlu & ",J0010 = " & " '" & (Refer("JISY08F21F", "J0010", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is A - B - C - D and is not rounded.
                    sqlu = sqlu & ",J0013 = " & " " & CStr(J0011 - J0012 - J0014 - J0015)
                    sqlu = sqlu & ",J0017 = " & " " & CStr(J0017)
                    sqlu = sqlu & ",J0018 = " & " " & CStr(J0018)
                    sqlu = sqlu & ",J0019 = " & " " & CStr(J0019)
                    sqlu = sqlu & " where " & "PKSEQ = " & Rs("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs at once while the reader is still open on the same table.
                    _database.ExecuteSql(sqlu)

                Loop

            End If

            ' Returns True even when no rows matched.
            J070212FZ更1 = True

        Catch ex As Exception
            Throw New Exception("J070212FZ更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completed or threw.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try
    End Function
End Class
