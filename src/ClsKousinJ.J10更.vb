' Recalculates rate-applied amounts in JISY11 for one fiscal year and prefecture. J10更 selects the
' matching JISY11 rows. For each row it gathers base amounts through Refer2 from JISY10 (by DIV
' code), JISY10A, JISY10B and JISY07001C, each keyed by that row's NENDO, TCD and HCD. Each base
' is multiplied by a fixed percentage and rounded down with _common.Round, and the bases, rated
' amounts and totals are written back to the same row by PKSEQ. The FiscalYear, PrefectureNumber
' and InsurerNumber members set which rows are chosen, so they must hold the intended values
' before the call.
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 = 0 limits the run to the single insurer InsurerNumber, and gikbn1 = 1 covers every
    ''' insurer whose 保険者マスタ row has SEL = 1. Any other value matches no rows, so nothing is updated
    ''' and True is still returned.
    ''' </summary>
    Public Function J10更(ByVal gikbn1 As Integer) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        ' The result stays False until the whole loop finishes. Because the Catch rethrows, a
        ' normal return always carries True.
        J10更 = False
        Dim SQLtxt As String = "select "
        SQLtxt = SQLtxt & " tb1.PKSEQ as tb1_PKSEQ"
        SQLtxt = SQLtxt & ",tb1.NENDO as tb1_NENDO"
        SQLtxt = SQLtxt & ",tb1.TUKI as tb1_TUKI"
        SQLtxt = SQLtxt & ",tb1.TCD as tb1_TCD"
        SQLtxt = SQLtxt & ",tb1.HCD as tb1_HCD"
        SQLtxt = SQLtxt & ",tb1.DIV as tb1_DIV"
        SQLtxt = SQLtxt & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLtxt = SQLtxt & ",tb1.J0011 as tb1_J0011"
        SQLtxt = SQLtxt & ",tb1.J0021 as tb1_J0021"
        SQLtxt = SQLtxt & ",tb1.J0031 as tb1_J0031"
        SQLtxt = SQLtxt & ",tb1.J0041 as tb1_J0041"
        SQLtxt = SQLtxt & ",tb1.J0042 as tb1_J0042"
        SQLtxt = SQLtxt & ",tb1.J0051 as tb1_J0051"
        SQLtxt = SQLtxt & ",tb1.J0052 as tb1_J0052"
        SQLtxt = SQLtxt & ",tb1.J0061 as tb1_J0061"
        SQLtxt = SQLtxt & ",tb1.J0062 as tb1_J0062"
        SQLtxt = SQLtxt & ",tb1.J0081 as tb1_J0081"
        SQLtxt = SQLtxt & ",tb1.J0091 as tb1_J0091"
        SQLtxt = SQLtxt & ",tb1.J0092 as tb1_J0092"
        SQLtxt = SQLtxt & ",tb1.J0141 as tb1_J0141"
        SQLtxt = SQLtxt & ",tb1.J0142 as tb1_J0142"
        SQLtxt = SQLtxt & ",tb1.J0151 as tb1_J0151"
        SQLtxt = SQLtxt & ",tb1.J0152 as tb1_J0152"
        SQLtxt = SQLtxt & ",tb1.J0101 as tb1_J0101"
        SQLtxt = SQLtxt & ",tb1.J0102 as tb1_J0102"
        SQLtxt = SQLtxt & ",tb1.J0111 as tb1_J0111"
        SQLtxt = SQLtxt & ",tb1.J0112 as tb1_J0112"
        SQLtxt = SQLtxt & ",tb1.J0161 as tb1_J0161"
        SQLtxt = SQLtxt & ",tb1.J0162 as tb1_J0162"
        SQLtxt = SQLtxt & ",tb1.J0191 as tb1_J0191"
        SQLtxt = SQLtxt & ",tb1.J0192 as tb1_J0192"
        SQLtxt = SQLtxt & ",tb1.J0171 as tb1_J0171"
        SQLtxt = SQLtxt & ",tb1.J0172 as tb1_J0172"
        SQLtxt = SQLtxt & ",tb1.J0121 as tb1_J0121"
        SQLtxt = SQLtxt & ",tb1.J0122 as tb1_J0122"
        SQLtxt = SQLtxt & ",tb1.J0131 as tb1_J0131"
        SQLtxt = SQLtxt & ",tb1.J0132 as tb1_J0132"
        SQLtxt = SQLtxt & ",tb1.J0201 as tb1_J0201"
        SQLtxt = SQLtxt & ",tb1.J0202 as tb1_J0202"
        SQLtxt = SQLtxt & ",tb1.J0301 as tb1_J0301"
        SQLtxt = SQLtxt & ",tb1.J0302 as tb1_J0302"
        SQLtxt = SQLtxt & " from JISY11 as tb1"
        ' The gikbn1 tests are written as literal comparisons inside SQL, so the database chooses
        ' between the two insurer branches. For example, gikbn1 = 1 turns the first branch into "1
        ' = 0", which is false, leaving only the SEL = 1 branch. The between clause caps HCD at
        ' 299 whichever branch applies.
        SQLtxt = SQLtxt & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "
        Try
            dataReader = _database.ExecuteSql2(SQLtxt)
            If dataReader.HasRows = True Then
                While dataReader.Read()
                    ' This base is J0533 for DIV 00 plus DIV 01, minus J0533 for DIV 02 and DIV
                    ' 03, minus J0533 from JISY10A and JISY10B, and minus J0082 for DIV 00. It
                    ' then adds the JISY07001C expression, which the database evaluates. For
                    ' example, 1000 + 200 − 50 − 30 − 100 − 20 − 10 + 5 gives 995.
                    Dim J00531 As Decimal = Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") - Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "02", "") - Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "03", "") - Refer2("JISY10A", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") - Refer2("JISY10B", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") - Refer2("JISY10", "J0082", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY07001C", "(-J5323-J5303+J5313)", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J00711 As Decimal = Refer2("JISY10", "J0071", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY10", "J0071", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J52111 As Decimal = Refer2("JISY07001C", "J5211", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J0533_2 As Decimal = Refer2("JISY10A", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J0533_3 As Decimal = Refer2("JISY10B", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J52251 As Decimal = Refer2("JISY07001C", "J5225", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    ' The column argument is an expression, so the subtraction J5241 − J5331
                    ' happens in SQL before the value returns. The same holds for J5252 − J5332
                    ' below.
                    Dim J52411 As Decimal = Refer2("JISY07001C", "J5241-J5331", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J52521 As Decimal = Refer2("JISY07001C", "J5252-J5332", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    Dim J52121 As Decimal = Refer2("JISY07001C", "J5212", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    ' This is the DIV 02 plus DIV 03 part of J0533 that J00531 subtracts. It gets
                    ' its own 34% rate below.
                    Dim J05331_2 As Decimal = Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "02", "") + Refer2("JISY10", "J0533", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "03", "")
                    Dim J05611 As Decimal = Refer2("JISY10", "J0561", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY10", "J0561", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    ' Every rated amount follows the pattern base × percent / 100 with the
                    ' fraction dropped. For example, J00531 = 995 gives 995 × 32 / 100 = 318.4,
                    ' which becomes 318. The rates are 32% here, 40% for J00711 and J0533_3, 36%
                    ' for J0533_2 and 34% for J05331_2.
                    Dim J0013 As Decimal = _common.Round((J00531 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J05333 As Decimal = _common.Round((J00711 * 40) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0021 As Decimal = _common.Round((J52111 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0032 As Decimal = _common.Round((J0533_2 * 36) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0033 As Decimal = _common.Round((J0533_3 * 40) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0041 As Decimal = _common.Round((J52251 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' J0024 is the same value as J0041. Both J0101/J0102 and J0111/J0112 below
                    ' receive the J5225 pair.
                    Dim J0024 As Decimal = J0041
                    Dim J0051 As Decimal = _common.Round((J52411 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0052 As Decimal = _common.Round((J52521 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J05312 As Decimal = J0051 + J0052
                    Dim J0043 As Decimal = _common.Round((J52121 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim J0022 As Decimal = J0021 + J0043
                    Dim J05313 As Decimal = _common.Round((J05331_2 * 34) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' This totals the rated amounts. It leaves out J05333, the 40% of J00711,
                    ' which is carried separately as J05322.
                    Dim J05321 As Decimal = J0013 + J05313 + J0032 + J0033 + J0024 + J05312 + J0022
                    Dim J05322 As Decimal = J05333
                    SQLtxt = "UPDATE JISY11 SET "
                    ' In VB, & binds more loosely than +. The Decimal sum is therefore computed
                    ' first and only then appended as text, so J0011 equals J05321.
                    SQLtxt = SQLtxt & " J0011 =  " & J0013 + J05313 + J0032 + J0033 + J0024 + J05312 + J0022
                    SQLtxt = SQLtxt & ",J0021 =  " & J05333
                    ' J0031 is the grand total, J0011 + J0021.
                    SQLtxt = SQLtxt & ",J0031 =  " & J05321 + J05322
                    SQLtxt = SQLtxt & ",J0041 =  " & J00531
                    SQLtxt = SQLtxt & ",J0042 =  " & J0013
                    SQLtxt = SQLtxt & ",J0051 =  " & J00711
                    SQLtxt = SQLtxt & ",J0052 =  " & J05333
                    ' J0061 sums five bases, and J0062 sums the rated amounts of those same five
                    ' bases. J0062 does not include J0024, J05312 or J0022.
                    SQLtxt = SQLtxt & ",J0061 =  " & J00531 + J05331_2 + J0533_2 + J0533_3 + J00711
                    SQLtxt = SQLtxt & ",J0062 =  " & J0013 + J05313 + J0032 + J0033 + J05333
                    SQLtxt = SQLtxt & ",J0091 =  " & J52111
                    SQLtxt = SQLtxt & ",J0092 =  " & J0021
                    SQLtxt = SQLtxt & ",J0141 =  " & J0533_2
                    SQLtxt = SQLtxt & ",J0142 =  " & J0032
                    SQLtxt = SQLtxt & ",J0151 =  " & J0533_3
                    SQLtxt = SQLtxt & ",J0152 =  " & J0033
                    SQLtxt = SQLtxt & ",J0101 =  " & J52251
                    SQLtxt = SQLtxt & ",J0102 =  " & J0041
                    SQLtxt = SQLtxt & ",J0111 =  " & J52251
                    SQLtxt = SQLtxt & ",J0112 =  " & J0041
                    SQLtxt = SQLtxt & ",J0161 =  " & J52411
                    SQLtxt = SQLtxt & ",J0162 =  " & J0051
                    SQLtxt = SQLtxt & ",J0191 =  " & J52521
                    SQLtxt = SQLtxt & ",J0192 =  " & J0052
                    ' The 0171/0172 pair holds the sums of the 0161 and 0191 pairs. Likewise
                    ' 0131/0132 combines 0091/0092 with 0121/0122.
                    SQLtxt = SQLtxt & ",J0171 =  " & J52411 + J52521
                    SQLtxt = SQLtxt & ",J0172 =  " & J0051 + J0052
                    SQLtxt = SQLtxt & ",J0121 =  " & J52121
                    SQLtxt = SQLtxt & ",J0122 =  " & J0043
                    SQLtxt = SQLtxt & ",J0131 =  " & J52111 + J52121
                    SQLtxt = SQLtxt & ",J0132 =  " & J0021 + J0043
                    SQLtxt = SQLtxt & ",J0201 =  " & J05331_2
                    SQLtxt = SQLtxt & ",J0202 =  " & J05313
                    SQLtxt = SQLtxt & ",J0301 =  " & J05611
                    ' J0302 is rated inline at 32% with the same round-down, with no local
                    ' variable.
                    SQLtxt = SQLtxt & ",J0302 =  " & _common.Round((J05611 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ from the current reader row ties each UPDATE to exactly the row whose
                    ' keys fed the lookups above. This way each row is rewritten once per pass.
                    SQLtxt += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQLtxt)
                End While
            End If
            J10更 = True
        Catch Ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. Callers see which step failed, while the underlying stack is still
            ' there.
            Throw New Exception("J10更 " & Ex.Message, Ex)
        Finally
            ' The null check covers a failure inside ExecuteSql2, where no reader was ever
            ' assigned. Otherwise the reader is disposed on both success and error.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try
        Return J10更
    End Function
End Class
