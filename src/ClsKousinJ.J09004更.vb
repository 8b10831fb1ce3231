' Recalculates the aggregate rows (DIV 03) of JISY10 for one fiscal year and prefecture. A single
' select picks the target rows. For each row, values are looked up through Refer2 from JISY07001,
' JISY07002, JISY0923 and JISY0933, keyed by that row's NENDO, TCD and HCD, and written back with
' an UPDATE keyed on PKSEQ. Totals such as J0231, J0331 and J0531 are computed here rather than
' read, and J0532 is a ratio of two such sums. FiscalYear, PrefectureNumber, InsurerNumber,
' _database and _common are shared class members.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '何度も使用するため共通クラスメンバー化

    ' 共通クラスメンバー化

    Public Function J09004更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader on both the success
        ' and the error path.
        Dim db_reader As OdbcDataReader = Nothing
        Dim sSQL As String
        Dim wJ2211 As Decimal
        Dim wJ2221 As Decimal
        Dim wJ0192 As Decimal
        Dim wJ3211 As Decimal
        Dim wJ3221 As Decimal
        Dim wJ0202 As Decimal
        Dim wJ5211 As Decimal
        Dim wJ5221 As Decimal
        ' wJ0212 and wJ0213 are not written as columns of their own; they only feed the J0532
        ' ratio.
        Dim wJ0212 As Decimal
        Dim wJ0213 As Decimal

        J09004更 = False

        sSQL = "select "
        sSQL += " tb1.PKSEQ as tb1_PKSEQ"
        sSQL += ",tb1.NENDO as tb1_NENDO"
        sSQL += ",tb1.TUKI as tb1_TUKI"
        sSQL += ",tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += ",tb1.DIV as tb1_DIV"
        sSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL += ",tb1.J0211 as tb1_J0211"
        sSQL += ",tb1.J0221 as tb1_J0221"
        sSQL += ",tb1.J0231 as tb1_J0231"
        sSQL += ",tb1.J0232 as tb1_J0232"
        sSQL += ",tb1.J0233 as tb1_J0233"
        sSQL += ",tb1.J0311 as tb1_J0311"
        sSQL += ",tb1.J0321 as tb1_J0321"
        sSQL += ",tb1.J0331 as tb1_J0331"
        sSQL += ",tb1.J0332 as tb1_J0332"
        sSQL += ",tb1.J0333 as tb1_J0333"
        sSQL += ",tb1.J0511 as tb1_J0511"
        sSQL += ",tb1.J0521 as tb1_J0521"
        sSQL += ",tb1.J0531 as tb1_J0531"
        sSQL += ",tb1.J0532 as tb1_J0532"
        sSQL += ",tb1.J0533 as tb1_J0533"
        sSQL += " from JISY10 as tb1"

        ' gikbn1 chooses how insurers are selected: 0 limits rows to HCD = InsurerNumber, and 1
        ' takes every HCD whose 保険者マスタ row for the same TCD has SEL = 1. Any other value matches
        ' neither branch, so no rows are selected and nothing is updated. In every case HCD must
        ' be 1 to 299 and DIV must be 03.
        sSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
             & " and " _
             & " tb1.TCD =  " & PrefectureNumber.tostring & " " _
             & " and " _
             & " (" _
             & "(tb1.HCD =  " & InsurerNumber.tostring & " " _
             & " and  " _
             & " " & gikbn1.tostring & " = 0" _
             & ") or ( " _
             & "(select SEL from 保険者マスタ where " _
             & " TCD = tb1.TCD " _
             & " and " _
             & " HCD = tb1.HCD" _
             & ")  = 1 " _
             & " and  " _
             & " " & gikbn1.tostring & "= 1" _
             & ")" _
             & ") " _
             & " and " _
             & " tb1.HCD between 001 and 299 " _
             & " and " _
             & " DIV = 03 "
        '集計＝03

        Try
            db_reader = _database.ExecuteSql2(sSQL)        ' SQL文の実行
            Dim sSQLw As String
            ' With no matching rows the loop is skipped and the function still returns True.
            If db_reader.HasRows = True Then
                Do While db_reader.Read()
                    ' Each lookup reuses the current row's NENDO (quoted as text), TCD and HCD.
                    ' The JISY07001 and JISY07002 lookups also require DIV = 03. The results are
                    ' assigned to Decimal variables, which relies on the implicit conversion that
                    ' Option Strict Off allows.
                    wJ2211 = Refer2("JISY07001", "J2215",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")
                    wJ2221 = Refer2("JISY07002", "J2191",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")
                    ' The JISY0923 and JISY0933 lookups have no DIV condition, unlike the JISY07
                    ' tables.
                    wJ0192 = Refer2("JISY0923", "J0192",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD"), "")
                    wJ3211 = Refer2("JISY07002", "J3215",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")
                    wJ3221 = Refer2("JISY07002", "J3191",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")
                    wJ0202 = Refer2("JISY0933", "J0192",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD"), "")
                    wJ5211 = Refer2("JISY07002", "J5215",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")
                    wJ5221 = Refer2("JISY07002", "J5191",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD") & " And " &
                                  "DIV" & " = " & "03", "")

                    ' Example: wJ5211 = 200 and wJ5221 = 300 give wJ0212 = 500. With wJ0192 = 100
                    ' and wJ0202 = 150, wJ0213 = 250, so J0532 becomes 0.5, rounded to 8 decimals.
                    ' When wJ0212 is 0, the value 0 is written instead of dividing by zero.
                    wJ0212 = wJ5211 + wJ5221
                    wJ0213 = wJ0192 + wJ0202
                    sSQLw = "UPDATE JISY10 SET "
                    sSQLw = sSQLw & " J0211 =  " & wJ2211
                    sSQLw = sSQLw & ",J0221 =  " & wJ2221
                    ' Because + binds tighter than &, the two Decimals are added before being
                    ' appended, so the stored value is their sum (for example, 10 and 5 give 15,
                    ' not "105").
                    sSQLw = sSQLw & ",J0231 =  " & wJ2211 + wJ2221
                    ' J0232 and J0332 come straight from column J0193 of JISY0923 and JISY0933
                    ' without being kept in a variable.
                    sSQLw = sSQLw & ",J0232 =  " & Refer2("JISY0923", "J0193",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD"), "")
                    sSQLw = sSQLw & ",J0233 =  " & wJ0192
                    sSQLw = sSQLw & ",J0311 =  " & wJ3211
                    sSQLw = sSQLw & ",J0321 =  " & wJ3221
                    sSQLw = sSQLw & ",J0331 =  " & wJ3211 + wJ3221
                    sSQLw = sSQLw & ",J0332 =  " & Refer2("JISY0933", "J0193",
                                  "NENDO = '" & db_reader("tb1_NENDO") & "'" & " And " &
                                  "TCD" & " = " & db_reader("tb1_TCD") & " And " &
                                  "HCD" & " = " & db_reader("tb1_HCD"), "")
                    sSQLw = sSQLw & ",J0333 =  " & wJ0202
                    sSQLw = sSQLw & ",J0511 =  " & wJ5211
                    sSQLw = sSQLw & ",J0521 =  " & wJ5221
                    sSQLw = sSQLw & ",J0531 =  " & wJ5211 + wJ5221
                    '通貨扶助費（＝①①－②③）が０のとき0にする
                    sSQLw = sSQLw & ",J0532 =  " & If(wJ0212 = 0, 0, _common.Round(wJ0213 / wJ0212, 8, enmRoundType.ROUND_OFF))
                    '②③＋④
                    sSQLw = sSQLw & ",J0533 =  " & wJ0192 + wJ0202

                    ' PKSEQ from the row being read pins the UPDATE to exactly that JISY10 row.
                    sSQLw += " where PKSEQ = " & db_reader("tb1_PKSEQ") & ";"
                    ' Each row is written by its own statement while the select's reader is still
                    ' open.
                    _database.ExecuteSql(sSQLw)        ' SQL文の実行

                Loop
            End If

            '更新成功
            J09004更 = True

            ' Leaving here still runs the Finally block, so the reader is disposed.
            Exit Function

        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' InnerException. Because every failure is rethrown, a caller sees either True or an
            ' exception, never False.
            Throw New Exception("J09004更 " & ex.Message, ex)

        Finally
            If db_reader IsNot Nothing Then
                db_reader.Dispose()
            End If
        End Try

    End Function

End Class
