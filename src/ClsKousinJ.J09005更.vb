' Recomputes five groups of amount columns on JISY10A rows for the current fiscal year and
' prefecture, covering either the current insurer alone or every insurer flagged in 保険者マスタ, as
' gikbn1 selects. A reader walks the matching rows. For each row, Refer2 pulls values for that
' row's year, prefecture and insurer from JISY07001A, JISY07002A and the JISY082, JISY0822,
' JISY0823 and JISY0824 tables. One UPDATE per row, keyed on PKSEQ, writes the values back while
' the reader is still open. The fifth group holds a total and a ratio built from the other four
' groups' JISY082x values.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 sets the scope: 0 limits the run to InsurerNumber, and 1 takes every insurer whose
    ''' master SEL is 1. Any other value matches no row, because both branches compare that literal
    ''' against 0 or 1.
    ''' </summary>
    Public Function J09005更(gikbn1 As Integer) As Boolean

        '   処理コード:J09005 
        '   処理名   :補助金額事業量按分処理
        Dim dr1 As OdbcDataReader = Nothing
        ' r stays False unless the whole Try block completes, and the Catch rethrows. So the final
        ' Return is only reached with True, and failures surface as exceptions rather than as
        ' False.
        Dim r As Boolean = False
        Dim w_sql As String

        ' Per-row values: for group n, Jn215 and Jn191 fill columns J0n11 and J0n21, and their sum
        ' fills J0n31.
        Dim J1215 As Decimal
        Dim J1191 As Decimal
        Dim J2215 As Decimal
        Dim J2191 As Decimal
        Dim J3215 As Decimal
        Dim J3191 As Decimal
        Dim J4215 As Decimal
        Dim J4191 As Decimal
        Dim J5215 As Decimal
        Dim J5191 As Decimal
        ' JA5, JA5S, JA5S3 and JA5S4 hold J0192 from JISY082, JISY0822, JISY0823 and JISY0824
        ' respectively. Each fills its own group's J0n33, and all four are summed for group five.
        Dim JA5 As Decimal

        Dim JA5S As Decimal
        Dim JA5S3 As Decimal
        Dim JA5S4 As Decimal

        Try
            w_sql = "select "
            w_sql &= " tb1.PKSEQ as tb1_PKSEQ"
            w_sql &= ",tb1.NENDO as tb1_NENDO"
            w_sql &= ",tb1.TUKI as tb1_TUKI"
            w_sql &= ",tb1.TCD as tb1_TCD"
            w_sql &= ",tb1.HCD as tb1_HCD"
            w_sql &= ",tb1.DIV as tb1_DIV"
            w_sql &= ",tb1.CHKKEY as tb1_CHKKEY"
            w_sql &= ",tb1.J0111 as tb1_J0111"
            w_sql &= ",tb1.J0121 as tb1_J0121"
            w_sql &= ",tb1.J0131 as tb1_J0131"
            w_sql &= ",tb1.J0132 as tb1_J0132"
            w_sql &= ",tb1.J0133 as tb1_J0133"
            w_sql &= ",tb1.J0211 as tb1_J0211"
            w_sql &= ",tb1.J0221 as tb1_J0221"
            w_sql &= ",tb1.J0231 as tb1_J0231"
            w_sql &= ",tb1.J0232 as tb1_J0232"
            w_sql &= ",tb1.J0233 as tb1_J0233"
            w_sql &= ",tb1.J0311 as tb1_J0311"
            w_sql &= ",tb1.J0321 as tb1_J0321"
            w_sql &= ",tb1.J0331 as tb1_J0331"
            w_sql &= ",tb1.J0332 as tb1_J0332"
            w_sql &= ",tb1.J0333 as tb1_J0333"
            w_sql &= ",tb1.J0411 as tb1_J0411"
            w_sql &= ",tb1.J0421 as tb1_J0421"
            w_sql &= ",tb1.J0431 as tb1_J0431"
            w_sql &= ",tb1.J0432 as tb1_J0432"
            w_sql &= ",tb1.J0433 as tb1_J0433"
            w_sql &= ",tb1.J0511 as tb1_J0511"
            w_sql &= ",tb1.J0521 as tb1_J0521"
            w_sql &= ",tb1.J0531 as tb1_J0531"
            w_sql &= ",tb1.J0532 as tb1_J0532"
            w_sql &= ",tb1.J0533 as tb1_J0533"
            w_sql &= " from JISY10A as tb1"
            ' FiscalYear is compared as quoted text, while TCD and HCD are compared as numbers,
            ' the same way the Refer2 conditions below are built.
            w_sql &= "  where tb1.NENDO =  '" & FiscalYear & "'"
            w_sql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString()
            w_sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
            ' gikbn1 is pasted in as a literal. With 0 the text reads "0 = 0", so only the first
            ' branch can hold; with 1, only the subquery branch can.
            w_sql &= "  and   " & gikbn1.ToString() & " = 0)"
            ' The correlated subquery reads SEL for the same TCD and HCD. An insurer with no
            ' master row yields NULL, which does not equal 1, so that row is skipped.
            w_sql &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD"
            w_sql &= "  and  HCD = tb1.HCD)  = 1"
            w_sql &= "  and   " & gikbn1.ToString() & "= 1))"
            ' Only insurer codes 1 through 299 are processed, in both modes.
            w_sql &= "  and  tb1.HCD between 001 and 299 "
            dr1 = _database.ExecuteSql2(w_sql)

            ' When no rows match, nothing is updated and the method still returns True.
            If dr1.HasRows = True Then
                While (dr1.Read)
                    'データ取得
                    J1215 = Refer2("JISY07001A", "J1215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J1191 = Refer2("JISY07002A", "J1191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    JA5 = Refer2("JISY082", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J2215 = Refer2("JISY07001A", "J2215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J2191 = Refer2("JISY07002A", "J2191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    JA5S = Refer2("JISY0822", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    ' Groups three to five read their 215 values from JISY07002A, while groups one
                    ' and two read theirs from JISY07001A.
                    J3215 = Refer2("JISY07002A", "J3215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J3191 = Refer2("JISY07002A", "J3191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    JA5S3 = Refer2("JISY0823", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J4215 = Refer2("JISY07002A", "J4215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J4191 = Refer2("JISY07002A", "J4191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    JA5S4 = Refer2("JISY0824", "J0192", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J5215 = Refer2("JISY07002A", "J5215", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    J5191 = Refer2("JISY07002A", "J5191", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    ' The denominator is group five's 215 plus 191, the same sum written to J0531.
                    ' The numerator is the sum of the four J0192 values, the same sum written to
                    ' J0533.
                    Dim J06173Bunnbo As Decimal = J5215 + J5191
                    Dim J06173Bunnshi As Decimal = JA5 + JA5S + JA5S3 + JA5S4

                    'データの更新
                    Dim w_update As String
                    w_update = "UPDATE JISY10A SET "
                    w_update &= " J0111 =  " & J1215
                    w_update &= ",J0121 =  " & J1191
                    w_update &= ",J0131 =  " & ((J1215) + (J1191))
                    ' Each J0n32 takes J0193 from the same JISY082x table whose J0192 fills J0n33.
                    ' It is fetched inline here and not kept in a variable.
                    w_update &= ",J0132 =  " & Refer2("JISY082", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    w_update &= ",J0133 =  " & JA5
                    w_update &= ",J0211 =  " & J2215
                    w_update &= ",J0221 =  " & J2191
                    w_update &= ",J0231 =  " & ((J2215) + (J2191))
                    w_update &= ",J0232 =  " & Refer2("JISY0822", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    w_update &= ",J0233 =  " & JA5S
                    w_update &= ",J0311 =  " & J3215
                    w_update &= ",J0321 =  " & J3191
                    w_update &= ",J0331 =  " & ((J3215) + (J3191))
                    w_update &= ",J0332 =  " & Refer2("JISY0823", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    w_update &= ",J0333 =  " & JA5S3
                    w_update &= ",J0411 =  " & J4215
                    w_update &= ",J0421 =  " & J4191
                    w_update &= ",J0431 =  " & ((J4215) + (J4191))
                    w_update &= ",J0432 =  " & Refer2("JISY0824", "J0193", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                                   "TCD" & " = " & dr1("tb1_TCD") & " And " &
                                   "HCD" & " = " & dr1("tb1_HCD"), "")
                    w_update &= ",J0433 =  " & JA5S4
                    w_update &= ",J0511 =  " & J5215
                    w_update &= ",J0521 =  " & J5191
                    w_update &= ",J0531 =  " & ((J5215) + (J5191))
                    ' Example: with JA5=100, JA5S=50, JA5S3=30 and JA5S4=20 the numerator is 200;
                    ' with J5215=300 and J5191=100 the denominator is 400, so 200/400 writes 0.5.
                    ' Results are rounded to 8 decimal places by _common.Round. A zero denominator
                    ' writes 0 rather than dividing.
                    w_update &= ",J0532 =  " & If(J06173Bunnbo = 0, 0D, _common.Round((J06173Bunnshi) / (J06173Bunnbo), 8, enmRoundType.ROUND_OFF))
                    w_update &= ",J0533 =  " & ((JA5) + (JA5S) + (JA5S3) + (JA5S4))
                    ' The update targets the row just read, by its PKSEQ, so each selected JISY10A
                    ' row is rewritten once per call.
                    w_update += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    ' Each row is updated as soon as it is read, not batched after the loop ends.
                    _database.ExecuteSql(w_update)
                End While
            End If

            r = True
        Catch ex As Exception
            ' Adding the routine name and keeping the inner exception lets the caller tell which
            ' processing step failed.
            Throw New Exception("J09005更 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. dr1 is still Nothing when
            ' the failure came before ExecuteSql2 assigned it.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try

        Return (r)
    End Function
End Class
