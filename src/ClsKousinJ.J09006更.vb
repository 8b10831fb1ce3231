' Recomputes the stored figures of each selected JISY10B row from totals held in other tables,
' then writes them back one row at a time. J09006更 reads the matching rows, and for each one looks
' up values through Refer2, filtered by that row's NENDO, TCD and HCD. It builds an UPDATE from
' sums of pairs of those values and a rounded ratio, and runs it against the row's PKSEQ. The
' reader stays open for the whole loop while each UPDATE runs, and it is disposed in Finally.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses which insurers are selected: 0 selects the single insurer in InsurerNumber,
    ''' and 1 selects every insurer flagged SEL = 1 in 保険者マスタ. Any other value matches no row, so
    ''' nothing is updated and the method still returns True.
    ''' </summary>
    Public Function J09006更(ByVal gikbn1 As Integer) As Boolean

        Dim dr2 As Odbc.OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        ' Of the columns selected here, the loop reads only NENDO, TCD, HCD and PKSEQ; the J
        ' columns are overwritten, never read.
        Dim strSQL As String = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0111 as tb1_J0111"
        strSQL &= ",tb1.J0121 as tb1_J0121"
        strSQL &= ",tb1.J0131 as tb1_J0131"
        strSQL &= ",tb1.J0132 as tb1_J0132"
        strSQL &= ",tb1.J0133 as tb1_J0133"
        strSQL &= ",tb1.J0211 as tb1_J0211"
        strSQL &= ",tb1.J0221 as tb1_J0221"
        strSQL &= ",tb1.J0231 as tb1_J0231"
        strSQL &= ",tb1.J0232 as tb1_J0232"
        strSQL &= ",tb1.J0233 as tb1_J0233"
        strSQL &= ",tb1.J0311 as tb1_J0311"
        strSQL &= ",tb1.J0321 as tb1_J0321"
        strSQL &= ",tb1.J0331 as tb1_J0331"
        strSQL &= ",tb1.J0332 as tb1_J0332"
        strSQL &= ",tb1.J0333 as tb1_J0333"
        strSQL &= ",tb1.J0411 as tb1_J0411"
        strSQL &= ",tb1.J0421 as tb1_J0421"
        strSQL &= ",tb1.J0431 as tb1_J0431"
        strSQL &= ",tb1.J0432 as tb1_J0432"
        strSQL &= ",tb1.J0433 as tb1_J0433"
        strSQL &= ",tb1.J0511 as tb1_J0511"
        strSQL &= ",tb1.J0521 as tb1_J0521"
        strSQL &= ",tb1.J0531 as tb1_J0531"
        strSQL &= ",tb1.J0532 as tb1_J0532"
        strSQL &= ",tb1.J0533 as tb1_J0533"

        strSQL &= " from JISY10B as tb1"
        strSQL &= "  where"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers,
        ' both here and in every Refer2 condition built below.
        strSQL &= " tb1.NENDO =  " & "'" & FiscalYear & "'  "
        strSQL &= "and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so only one side of the OR can be true.
        ' With 0 the clause becomes HCD = InsurerNumber, and with 1 it becomes the subquery test
        ' SEL = 1 for this row's TCD and HCD.
        strSQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or" & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" & "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' 001 and 299 are numeric literals, so this limits HCD to the range 1 to 299 on top of
        ' whichever branch above matched.
        strSQL &= "  and  tb1.HCD between 001 and 299 "

        Try
            Dim strSQL2 As String
            ' With no matching rows, HasRows is false and the method returns True without updating
            ' anything.
            dr2 = _database.ExecuteSql2(strSQL)
            If dr2.HasRows = True Then
                ' Each pass makes fifteen Refer2 lookups with the same NENDO, TCD and HCD
                ' condition, then four more inside the UPDATE below, so the cost grows with both
                ' the number of rows and the number of lookups.
                While dr2.Read = True
                    '①J1215から計算
                    Dim J1215 As Decimal = Refer2("JISY07001B", "J1215", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '②J1191から計算
                    Dim J1191 As Decimal = Refer2("JISY07002B", "J1191", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '③J0192から計算
                    Dim J0192 As Decimal = Refer2("JISY083", "J0192", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '④J2215から計算
                    Dim J2215 As Decimal = Refer2("JISY07001B", "J2215", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑤J2191から計算
                    Dim J2191 As Decimal = Refer2("JISY07002B", "J2191", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑥J0192から計算
                    Dim J0192_2 As Decimal = Refer2("JISY0832", "J0192", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑦J3215から計算
                    Dim J3215 As Decimal = Refer2("JISY07002B", "J3215", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑧J3191から計算
                    Dim J3191 As Decimal = Refer2("JISY07002B", "J3191", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑨J0192から計算
                    Dim J0192_3 As Decimal = Refer2("JISY0833", "J0192", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑩J4215から計算
                    Dim J4215 As Decimal = Refer2("JISY07002B", "J4215", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑪J4191から計算
                    Dim J4191 As Decimal = Refer2("JISY07002B", "J4191", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑫J0192から計算
                    Dim J0192_4 As Decimal = Refer2("JISY0834", "J0192", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑭J5215から計算
                    Dim J5215 As Decimal = Refer2("JISY07002B", "J5215", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑮J5191から計算
                    Dim J5191 As Decimal = Refer2("JISY07002B", "J5191", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")

                    '⑯J5215+J5191から計算
                    Dim J5192 As Decimal = J5215 + J5191

                    'J0532(分子)算出
                    Dim J0532_1 As Decimal = J0192 + J0192_2 + J0192_3 + J0192_4

                    strSQL2 = "UPDATE JISY10B SET "

                    ' The fields come in groups of five, one group for each prefix J01 to J05. In
                    ' each group, x11 and x21 take the two looked-up values, x31 takes their sum,
                    ' and x32 and x33 take J0193 and J0192 from the matching JISY083x table.
                    strSQL2 &= " J0111 =  " & J1215
                    strSQL2 &= ",J0121 =  " & J1191
                    strSQL2 &= ",J0131 =  " & J1215 + J1191
                    strSQL2 &= ",J0132 =  " & Refer2("JISY083", "J0193", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")
                    strSQL2 &= ",J0133 =  " & J0192
                    strSQL2 &= ",J0211 =  " & J2215
                    strSQL2 &= ",J0221 =  " & J2191
                    strSQL2 &= ",J0231 =  " & J2215 + J2191
                    strSQL2 &= ",J0232 =  " & Refer2("JISY0832", "J0193", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")
                    strSQL2 &= ",J0233 =  " & J0192_2
                    strSQL2 &= ",J0311 =  " & J3215
                    strSQL2 &= ",J0321 =  " & J3191
                    strSQL2 &= ",J0331 =  " & J3215 + J3191
                    strSQL2 &= ",J0332 =  " & Refer2("JISY0833", "J0193", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")
                    strSQL2 &= ",J0333 =  " & J0192_3
                    strSQL2 &= ",J0411 =  " & J4215
                    strSQL2 &= ",J0421 =  " & J4191
                    strSQL2 &= ",J0431 =  " & J4215 + J4191
                    strSQL2 &= ",J0432 =  " & Refer2("JISY0834", "J0193", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD"), "")
                    strSQL2 &= ",J0433 =  " & J0192_4
                    strSQL2 &= ",J0511 =  " & J5215
                    strSQL2 &= ",J0521 =  " & J5191
                    strSQL2 &= ",J0531 =  " & J5215 + J5191
                    ' The ratio is the sum of the four J0192 values divided by J5215 + J5191, and
                    ' it is 0 when that divisor is 0, so there is no division by zero. For
                    ' example, J0192 values summing to 30 with J5215 = 40 and J5191 = 20 give 30 /
                    ' 60 = 0.5, rounded to 8 decimals.
                    strSQL2 &= ",J0532 =  " & If(J5192 = 0, 0, _common.Round(J0532_1 / J5192, 8, enmRoundType.ROUND_OFF))
                    ' This is the same numerator as J0532_1, summed again.
                    strSQL2 &= ",J0533 =  " & J0192 + J0192_2 + J0192_3 + J0192_4
                    ' PKSEQ pins the UPDATE to the row just read, so each pass changes exactly
                    ' that row.
                    strSQL2 += " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs at once, inside the loop. If a later row fails, the
                    ' rows already updated keep their new values as far as this code goes.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            blnRtn = True
            ' Exit Try skips to Finally, so the reader is disposed before the method returns.
            Exit Try
        Catch ex As Exception
            ' Every failure is thrown again with the method name added to the message, and the
            ' original exception is kept as the inner exception. This means callers never receive
            ' False.
            Throw New Exception("J09006更 " & ex.Message, ex)
        Finally
            ' dr2 is still Nothing if the SELECT itself failed, and this check prevents a second
            ' exception in that case.
            If dr2 IsNot Nothing Then
                dr2.Dispose()
            End If
        End Try

        ' This is reached only after blnRtn has been set to True, because every failure path
        ' throws instead.
        Return blnRtn
    End Function

End Class
