' Recomputes derived figures on JISY102 rows for the instance's fiscal year and prefecture. It
' selects the matching rows, then for each row pulls source values from JISY07021, JISY07022,
' JISY0912A and JISY08B through Refer2, keyed on that row's NENDO, TCD and HCD. It combines those
' values into sums and ratios and writes them back with one UPDATE per PKSEQ. Any error is
' rethrown with the method name prefixed, and the reader is disposed in every case.
Option Explicit On 
Imports System.Data.odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the row filter: 0 keeps only the instance's InsurerNumber, and 1 keeps every
    ''' HCD whose 保険者マスタ SEL equals 1. Any other value matches no rows, and the method then returns
    ''' True without updating anything.
    ''' </summary>
    Public Function J09022更(ByVal gikbn1 As Integer) As Boolean

        Dim dr1 As OdbcDataReader = Nothing

        J09022更 = False

        Dim SQL As String = ""

        ' Of the selected row columns, only the keys NENDO, TCD and HCD, PKSEQ, J0611, J0621 and
        ' J0633 are read later.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0211 as tb1_J0211"
        SQL = SQL & ",tb1.J0221 as tb1_J0221"
        SQL = SQL & ",tb1.J0231 as tb1_J0231"
        SQL = SQL & ",tb1.J0232 as tb1_J0232"
        SQL = SQL & ",tb1.J0233 as tb1_J0233"
        SQL = SQL & ",tb1.J0311 as tb1_J0311"
        SQL = SQL & ",tb1.J0321 as tb1_J0321"
        SQL = SQL & ",tb1.J0331 as tb1_J0331"
        SQL = SQL & ",tb1.J0332 as tb1_J0332"
        SQL = SQL & ",tb1.J0333 as tb1_J0333"
        SQL = SQL & ",tb1.J0511 as tb1_J0511"
        SQL = SQL & ",tb1.J0521 as tb1_J0521"
        SQL = SQL & ",tb1.J0531 as tb1_J0531"
        SQL = SQL & ",tb1.J0532 as tb1_J0532"
        SQL = SQL & ",tb1.J0533 as tb1_J0533"
        SQL = SQL & ",tb1.J0611 as tb1_J0611"
        SQL = SQL & ",tb1.J0621 as tb1_J0621"
        SQL = SQL & ",tb1.J0631 as tb1_J0631"
        SQL = SQL & ",tb1.J0632 as tb1_J0632"
        SQL = SQL & ",tb1.J0633 as tb1_J0633"

        SQL = SQL & " from JISY102 as tb1"

        ' FiscalYear is compared as a quoted string, while TCD and HCD are compared as numbers.
        SQL = SQL & "  where tb1.NENDO =  '" & Me.FiscalYear & "' "
        SQL = SQL & " and " & " tb1.TCD =  " & Me.PrefectureNumber.ToString
        ' gikbn1 is inlined as a literal so the SQL itself picks a branch. For example, with
        ' gikbn1 = 1 the first branch becomes "1 = 0" and only the SEL test can match.
        SQL = SQL & "  and " & " ((tb1.HCD =  " & Me.InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD" & "  and " & " HCD = tb1.HCD)" & "  = 1" & "  and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive, so HCD 300 and 887 both qualify, on top of the insurer clause.
        SQL = SQL & "  and " & " tb1.HCD between 300 and 887"
        SQL = SQL & "  and " & " tb1.DIV = 01 "

        Try

            dr1 = _database.ExecuteSql2(SQL)

            ' With no matching rows nothing is updated, and the method still returns True.
            If dr1.HasRows Then
                Dim strUpdateSql As String
                While dr1.Read()

                    ' Each Refer2 call reads one column for the same year, prefecture and insurer,
                    ' and the result is converted to Decimal. Lookups into JISY0912A and JISY08B
                    ' carry no DIV condition.
                    Dim J0211 As Decimal = Refer2("JISY07021", "J2215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J0221 As Decimal = Refer2("JISY07022", "J2191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J0333 As Decimal = Refer2("JISY0912A", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD"), "")
                    Dim J0313 As Decimal = Refer2("JISY07022", "J3215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J0323 As Decimal = Refer2("JISY07022", "J3191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J0333_2 As Decimal = Refer2("JISY08B", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD"), "")
                    Dim J0521 As Decimal = Refer2("JISY07022", "J5215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim J0531 As Decimal = Refer2("JISY07022", "J5191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "01", "")


                    ' These values come from the current row itself. The row's J0633 becomes
                    ' J0613, the numerator for the J0632 ratio.
                    Dim J0612 As Decimal = dr1("tb1_J0611")
                    Dim J0622 As Decimal = dr1("tb1_J0621")
                    Dim J0613 As Decimal = dr1("tb1_J0633")
                    ' For example, J0521 = 120 and J0531 = 30 give J0523 = 150, which is written
                    ' to J0531 and is the J0532 denominator.
                    Dim J0523 As Decimal = J0521 + J0531
                    Dim J0533 As Decimal = J0333 + J0333_2
                    Dim J0633 As Decimal = J0612 + J0622


                    ' Targets shift: the looked-up J0313 and J0323 land in J0311 and J0321, and
                    ' J0521 and J0531 land in J0511 and J0521.
                    strUpdateSql = "UPDATE JISY102 SET "

                    strUpdateSql = strUpdateSql & " J0211 =  " & J0211
                    strUpdateSql = strUpdateSql & ",J0221 =  " & J0221
                    strUpdateSql = strUpdateSql & ",J0231 =  " & (J0211 + J0221)
                    ' J0232 and J0332 are looked up inline and rounded to 8 decimal places in
                    ' ROUND_OFF mode.
                    strUpdateSql = strUpdateSql & ",J0232 =  " & _common.Round(Refer2("JISY0912A", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD"), ""), 8, enmRoundType.ROUND_OFF)
                    strUpdateSql = strUpdateSql & ",J0233 =  " & J0333
                    strUpdateSql = strUpdateSql & ",J0311 =  " & J0313
                    strUpdateSql = strUpdateSql & ",J0321 =  " & J0323
                    strUpdateSql = strUpdateSql & ",J0331 =  " & (J0313 + J0323)
                    strUpdateSql = strUpdateSql & ",J0332 =  " & _common.Round(Refer2("JISY08B", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD"), ""), 8, enmRoundType.ROUND_OFF)
                    strUpdateSql = strUpdateSql & ",J0333 =  " & J0333_2
                    strUpdateSql = strUpdateSql & ",J0511 =  " & J0521
                    strUpdateSql = strUpdateSql & ",J0521 =  " & J0531
                    strUpdateSql = strUpdateSql & ",J0531 =  " & J0523
                    ' A zero denominator writes 0 rather than dividing. For example, J0533 = 45
                    ' over J0523 = 150 writes 0.3.
                    strUpdateSql = strUpdateSql & ",J0532 =  " & If(J0523 = 0, 0, _common.Round(J0533 / J0523, 8, enmRoundType.ROUND_OFF))
                    strUpdateSql = strUpdateSql & ",J0533 =  " & J0533
                    strUpdateSql = strUpdateSql & ",J0631 =  " & J0633
                    ' The same guard applies here, with the denominator J0633 equal to the row's
                    ' own J0611 plus J0621.
                    strUpdateSql = strUpdateSql & ",J0632 =  " & If(J0633 = 0, 0, _common.Round(J0613 / J0633, 8, enmRoundType.ROUND_OFF))

                    strUpdateSql = strUpdateSql & " where "

                    ' Each UPDATE touches one row by PKSEQ and runs while the reader is still
                    ' open.
                    strUpdateSql = strUpdateSql & "PKSEQ" & " = " & dr1("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strUpdateSql)

                End While
            End If

            ' True is set only after every row has been processed.
            J09022更 = True

        Catch ex As Exception

            ' The original exception is kept as the inner exception, so callers get an exception
            ' here rather than a False result.
            Throw New Exception("J09022更 " & ex.Message, ex)

        Finally

            ' The null check covers ExecuteSql2 failing before dr1 is assigned.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If

        End Try

    End Function

End Class
