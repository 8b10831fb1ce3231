' Recomputes derived columns of JISY06 rows for the class's FiscalYear and PrefectureNumber,
' limited to DIV 01 and HCD 1 to 299. gikbn1 decides which rows are selected: either only the row
' for InsurerNumber, or every insurer flagged SEL = 1 in 保険者マスタ. For each selected row, six
' columns are rebuilt as the sum of matching values in JISNC11 and JISNC11A, fetched through
' Refer2. The remaining inputs are read from the row as stored, and the row's differences are
' computed in memory. The results go back with an UPDATE keyed by PKSEQ, sent through the same
' _database object while the reader is still open.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '---------------------------------------------------------------------
    '　機能：J05H更新を行う
    '---------------------------------------------------------------------
    Public Function J05H更(ByVal gikbn1 As Integer) As Boolean
        ' Declared as Nothing before the Try so that the Finally block can tell whether
        ' ExecuteSql2 ever produced a reader before disposing it.
        Dim dr As OdbcDataReader = Nothing
        J05H更 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads fields only by these
        ' aliases, e.g. dr("tb1_J0091"); renaming an alias here without changing the matching
        ' dr(...) lookup makes that lookup fail at run time.
        Dim sSql = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"
        sSql += ",tb1.CHKKEY as tb1_CHKKEY"
        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0012 as tb1_J0012"
        sSql += ",tb1.J0013 as tb1_J0013"
        sSql += ",tb1.J0016 as tb1_J0016"
        sSql += ",tb1.J0021 as tb1_J0021"
        sSql += ",tb1.J0022 as tb1_J0022"
        sSql += ",tb1.J0023 as tb1_J0023"
        sSql += ",tb1.J0026 as tb1_J0026"
        sSql += ",tb1.J0032 as tb1_J0032"
        sSql += ",tb1.J0042 as tb1_J0042"
        sSql += ",tb1.J0051 as tb1_J0051"
        sSql += ",tb1.J0052 as tb1_J0052"
        sSql += ",tb1.J0053 as tb1_J0053"
        sSql += ",tb1.J0056 as tb1_J0056"
        sSql += ",tb1.J0061 as tb1_J0061"
        sSql += ",tb1.J0062 as tb1_J0062"
        sSql += ",tb1.J0063 as tb1_J0063"
        sSql += ",tb1.J0066 as tb1_J0066"
        sSql += ",tb1.J0071 as tb1_J0071"
        sSql += ",tb1.J0072 as tb1_J0072"
        sSql += ",tb1.J0073 as tb1_J0073"
        sSql += ",tb1.J0076 as tb1_J0076"
        sSql += ",tb1.J0081 as tb1_J0081"
        sSql += ",tb1.J0082 as tb1_J0082"
        sSql += ",tb1.J0083 as tb1_J0083"
        sSql += ",tb1.J0086 as tb1_J0086"
        sSql += ",tb1.J0091 as tb1_J0091"
        sSql += ",tb1.J0092 as tb1_J0092"
        sSql += ",tb1.J0093 as tb1_J0093"
        sSql += ",tb1.J0096 as tb1_J0096"
        sSql += ",tb1.J0101 as tb1_J0101"
        sSql += ",tb1.J0102 as tb1_J0102"
        sSql += ",tb1.J0103 as tb1_J0103"
        sSql += ",tb1.J0106 as tb1_J0106"
        sSql += ",tb1.J0111 as tb1_J0111"
        sSql += ",tb1.J0112 as tb1_J0112"
        sSql += ",tb1.J0113 as tb1_J0113"
        sSql += ",tb1.J0114 as tb1_J0114"
        sSql += ",tb1.J0115 as tb1_J0115"
        sSql += ",tb1.J0121 as tb1_J0121"
        sSql += ",tb1.J0122 as tb1_J0122"
        sSql += ",tb1.J0123 as tb1_J0123"
        sSql += ",tb1.J0124 as tb1_J0124"
        sSql += ",tb1.J0125 as tb1_J0125"
        sSql += ",tb1.J0132 as tb1_J0132"
        sSql += ",tb1.J0142 as tb1_J0142"
        sSql += ",tb1.J0151 as tb1_J0151"
        sSql += ",tb1.J0152 as tb1_J0152"
        sSql += ",tb1.J0153 as tb1_J0153"
        sSql += ",tb1.J0154 as tb1_J0154"
        sSql += ",tb1.J0155 as tb1_J0155"
        sSql += ",tb1.J0161 as tb1_J0161"
        sSql += ",tb1.J0162 as tb1_J0162"
        sSql += ",tb1.J0163 as tb1_J0163"
        sSql += ",tb1.J0164 as tb1_J0164"
        sSql += ",tb1.J0165 as tb1_J0165"
        sSql += ",tb1.J0171 as tb1_J0171"
        sSql += ",tb1.J0172 as tb1_J0172"
        sSql += ",tb1.J0173 as tb1_J0173"
        sSql += ",tb1.J0174 as tb1_J0174"
        sSql += ",tb1.J0175 as tb1_J0175"
        sSql += ",tb1.J0181 as tb1_J0181"
        sSql += ",tb1.J0182 as tb1_J0182"
        sSql += ",tb1.J0183 as tb1_J0183"
        sSql += ",tb1.J0184 as tb1_J0184"
        sSql += ",tb1.J0185 as tb1_J0185"
        sSql += ",tb1.J0191 as tb1_J0191"
        sSql += ",tb1.J0192 as tb1_J0192"
        sSql += ",tb1.J0193 as tb1_J0193"
        sSql += ",tb1.J0194 as tb1_J0194"
        sSql += ",tb1.J0195 as tb1_J0195"
        sSql += ",tb1.J0201 as tb1_J0201"
        sSql += ",tb1.J0202 as tb1_J0202"
        sSql += ",tb1.J0203 as tb1_J0203"
        sSql += ",tb1.J0204 as tb1_J0204"
        sSql += ",tb1.J0205 as tb1_J0205"
        sSql += " from JISY06 as tb1"
        ' gikbn1 is spliced into both branches so exactly one can hold. With 0, the first branch
        ' reads "... and 0 = 0", so only HCD = InsurerNumber matches. With 1, the second branch
        ' applies and keeps every HCD whose master row has SEL = 1 for the same TCD and HCD. Any
        ' other value matches no rows. NENDO is compared as a quoted string; TCD, HCD and DIV are
        ' compared unquoted.
        sSql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299  and  tb1.DIV = 01 "
        Try
            ' ExecuteSql2 returns the open reader that the loop walks; the per-row UPDATEs below
            ' go through ExecuteSql on the same _database while this reader is still being read.
            dr = _database.ExecuteSql2(sSql)
            ' When the query finds no rows, the loop is skipped and the function still reaches the
            ' True result, so an empty selection counts as success.
            If dr.HasRows = True Then
                Do While dr.Read
                    '■Ｊ０１１
                    Dim J0011 = Refer2("JISNC11", "J5011", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0011 += Refer2("JISNC11A", "J7011", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ''■Ｊ０１２
                    Dim J0012 = CDec(dr("tb1_J0012"))

                    ''■Ｊ０１３
                    Dim J0013 = Refer2("JISNC11", "J5013+J5033", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0013 += Refer2("JISNC11A", "J7013+J7033", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ''■Ｊ０１６
                    Dim J0016 = Refer2("JISNC11", "J5016+J5036", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0016 += Refer2("JISNC11A", "J7016+J7036", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ''■Ｊ００２１
                    Dim J0021 = Refer2("JISNC11", "J5061+J5081", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0021 += Refer2("JISNC11A", "J7061+J7081", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ''■Ｊ００２２
                    Dim J0022 = CDec(dr("tb1_J0022"))

                    ''■Ｊ００２３
                    Dim J0023 = Refer2("JISNC11", "J5063+J5083", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0023 += Refer2("JISNC11A", "J7063+J7083", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ''■Ｊ００２６
                    Dim J0026 = Refer2("JISNC11", "J5066+J5086", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    J0026 += Refer2("JISNC11A", "J7066+J7086", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")


                    ''■Ｊ００７１
                    Dim J0071 = CDec(dr("tb1_J0071"))
                    ''■Ｊ００７２
                    Dim J0072 = CDec(dr("tb1_J0072"))
                    ''■Ｊ００７６
                    Dim J0076 = CDec(dr("tb1_J0076"))

                    ''■Ｊ００８１
                    Dim J0081 = CDec(dr("tb1_J0081"))
                    ''■Ｊ００８２
                    Dim J0082 = CDec(dr("tb1_J0082"))
                    ''■Ｊ００８６
                    Dim J0086 = CDec(dr("tb1_J0086"))

                    ''■Ｊ００９１
                    Dim J0091 = CDec(dr("tb1_J0091"))
                    ''■Ｊ００９２
                    Dim J0092 = CDec(dr("tb1_J0092"))
                    ''■Ｊ００９６
                    Dim J0096 = CDec(dr("tb1_J0096"))

                    ''■Ｊ０１０１
                    Dim J0101 = CDec(dr("tb1_J0101"))
                    ''■Ｊ０１０２
                    Dim J0102 = CDec(dr("tb1_J0102"))
                    ''■Ｊ０１０６
                    Dim J0106 = CDec(dr("tb1_J0106"))


                    ''■Ｊ０１１１
                    Dim J0111 = CDec(dr("tb1_J0111"))
                    ''■Ｊ０１１２
                    Dim J0112 = CDec(dr("tb1_J0112"))
                    ''■Ｊ０１１３
                    Dim J0113 = CDec(dr("tb1_J0113"))
                    ''■Ｊ０１１４
                    Dim J0114 = CDec(dr("tb1_J0114"))
                    ''■Ｊ０１１５
                    Dim J0115 = CDec(dr("tb1_J0115"))

                    ''■Ｊ０１２１
                    Dim J0121 = CDec(dr("tb1_J0121"))
                    ''■Ｊ０１２２
                    Dim J0122 = CDec(dr("tb1_J0122"))
                    ''■Ｊ０１２３
                    Dim J0123 = CDec(dr("tb1_J0123"))
                    ''■Ｊ０１２４
                    Dim J0124 = CDec(dr("tb1_J0124"))
                    ''■Ｊ０１２５
                    Dim J0125 = CDec(dr("tb1_J0125"))

                    ''■Ｊ０１７１
                    Dim J0171 = CDec(dr("tb1_J0171"))
                    ''■Ｊ０１７２
                    Dim J0172 = CDec(dr("tb1_J0172"))
                    ''■Ｊ０１７４
                    Dim J0174 = CDec(dr("tb1_J0174"))
                    ''■Ｊ０１７５
                    Dim J0175 = CDec(dr("tb1_J0175"))

                    ''■Ｊ０１８１
                    Dim J0181 = CDec(dr("tb1_J0181"))

                    ''■Ｊ０１８２
                    Dim J0182 = CDec(dr("tb1_J0182"))

                    ''■Ｊ０１８４
                    Dim J0184 = CDec(dr("tb1_J0184"))

                    ''■Ｊ０１８５
                    Dim J0185 = CDec(dr("tb1_J0185"))

                    ''■Ｊ０１９１
                    Dim J0191 = CDec(dr("tb1_J0191"))

                    ''■Ｊ０１９２
                    Dim J0192 = CDec(dr("tb1_J0192"))

                    ''■Ｊ０１９４
                    Dim J0194 = CDec(dr("tb1_J0194"))

                    ''■Ｊ０１９５
                    Dim J0195 = CDec(dr("tb1_J0195"))

                    ''■Ｊ０２０１
                    Dim J0201 = CDec(dr("tb1_J0201"))

                    ''■Ｊ０２０２
                    Dim J0202 = CDec(dr("tb1_J0202"))

                    ''■Ｊ０２０４
                    Dim J0204 = CDec(dr("tb1_J0204"))

                    ''■Ｊ０２０５
                    Dim J0205 = CDec(dr("tb1_J0205"))

                    ' J0093 and J0103 must be computed before J0053 and J0063, which subtract
                    ' them. Example: J0091 = 500, J0092 = 100, J0096 = 50 gives J0093 = 350; with
                    ' J0013 = 400, J0053 then becomes 50.
                    Dim J0093 = J0091 - J0092 - J0096
                    Dim J0103 = J0101 - J0102 - J0106
                    ' J0193 and J0203 subtract four terms, not three, and must exist before J0153
                    ' and J0163 use them below.
                    Dim J0193 = J0191 - J0192 - J0194 - J0195
                    Dim J0203 = J0201 - J0202 - J0204 - J0205
                    ' Each J005x and J006x is the freshly summed J001x or J002x value minus the
                    ' stored J009x or J010x counterpart, so it depends on the Refer2 results of
                    ' this same iteration.
                    Dim J0051 = J0011 - J0091
                    Dim J0052 = J0012 - J0092
                    Dim J0053 = J0013 - J0093
                    Dim J0056 = J0016 - J0096
                    Dim J0061 = J0021 - J0101
                    Dim J0062 = J0022 - J0102
                    Dim J0063 = J0023 - J0103
                    Dim J0066 = J0026 - J0106
                    ' J0073 and J0083 use only stored values from the current row, so they change
                    ' only if those columns were edited since the last run.
                    Dim J0073 = J0071 - J0072 - J0076
                    Dim J0083 = J0081 - J0082 - J0086
                    ' J0151 to J0165 pair each J011x/J012x value with its J019x/J020x counterpart.
                    ' J0153 and J0163 take the derived J0193 and J0203, not stored values.
                    Dim J0151 = J0111 - J0191
                    Dim J0152 = J0112 - J0192
                    Dim J0153 = J0113 - J0193
                    Dim J0154 = J0114 - J0194
                    Dim J0155 = J0115 - J0195
                    Dim J0161 = J0121 - J0201
                    Dim J0162 = J0122 - J0202
                    Dim J0163 = J0123 - J0203
                    Dim J0164 = J0124 - J0204
                    Dim J0165 = J0125 - J0205
                    ' J0173 and J0183 use the same four-term remainder shape as J0193 and J0203.
                    Dim J0173 = J0171 - J0172 - J0174 - J0175
                    Dim J0183 = J0181 - J0182 - J0184 - J0185


                    ' Only the re-summed and derived columns are written; every value read with
                    ' CDec above keeps its stored contents, so repeated runs on unchanged inputs
                    ' write the same results.
                    sSql = "UPDATE JISY06 SET "
                    sSql = sSql & " J0011 =  " & J0011
                    sSql = sSql & ",J0013 =  " & J0013
                    sSql = sSql & ",J0016 =  " & J0016
                    sSql = sSql & ",J0021 =  " & J0021
                    sSql = sSql & ",J0023 =  " & J0023
                    sSql = sSql & ",J0026 =  " & J0026
                    sSql = sSql & ",J0051 =  " & J0051
                    sSql = sSql & ",J0052 =  " & J0052
                    sSql = sSql & ",J0053 =  " & J0053
                    sSql = sSql & ",J0056 =  " & J0056
                    sSql = sSql & ",J0061 =  " & J0061
                    sSql = sSql & ",J0062 =  " & J0062
                    sSql = sSql & ",J0063 =  " & J0063
                    sSql = sSql & ",J0066 =  " & J0066
                    sSql = sSql & ",J0073 =  " & J0073
                    sSql = sSql & ",J0083 =  " & J0083
                    sSql = sSql & ",J0093 =  " & J0093
                    sSql = sSql & ",J0103 =  " & J0103
                    sSql = sSql & ",J0151 =  " & J0151
                    sSql = sSql & ",J0152 =  " & J0152
                    sSql = sSql & ",J0153 =  " & J0153
                    sSql = sSql & ",J0154 =  " & J0154
                    sSql = sSql & ",J0155 =  " & J0155
                    sSql = sSql & ",J0161 =  " & J0161
                    sSql = sSql & ",J0162 =  " & J0162
                    sSql = sSql & ",J0163 =  " & J0163
                    sSql = sSql & ",J0164 =  " & J0164
                    sSql = sSql & ",J0165 =  " & J0165
                    sSql = sSql & ",J0173 =  " & J0173
                    sSql = sSql & ",J0183 =  " & J0183
                    sSql = sSql & ",J0193 =  " & J0193
                    sSql = sSql & ",J0203 =  " & J0203
                    ' PKSEQ limits the UPDATE to the single row just read; the numeric values are
                    ' concatenated into the SQL text by VB string conversion.
                    sSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One UPDATE is issued per row inside the loop, so rows handled before an
                    ' exception have already had their statement sent.
                    _database.ExecuteSql(sSql)

                Loop
            End If
            ' True is reached only after every selected row has been read and updated; on any
            ' error the method throws instead of returning False.
            J05H更 = True
            Exit Function
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers see where the failure happened without losing the
            ' underlying cause.
            Throw New Exception("J05H更 " & ex.Message, ex)
        Finally
            ' Runs on both the success path and the error path, since Exit Function inside Try
            ' still passes through Finally, so the reader is disposed either way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Exit Function

    End Function

End Class
