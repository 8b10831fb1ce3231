' Copies values from the JISY07WK work table into one numbered slot of each matching JISY07011 row
' whose DIV is 03, for one fiscal year and prefecture. The rows come either from the current
' insurer or from every insurer whose 保険者マスタ SEL is 1, depending on gikbn1. J060111更13 reads the
' joined rows through one ODBC reader. For each row it builds and runs an UPDATE keyed on PKSEQ,
' while that reader is still open. The column suffix written is taken from tb2.DIV, and three
' derived columns hold truncated products of a rounded amount with an index, a count and a cost.
' The method relies on FiscalYear, PrefectureNumber, InsurerNumber, _database and _common being
' set before it is called.
Partial Public Class ClsKousinJ

    '共通クラス

    'DBアクセスクラス

    Function J060111更13(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        ' blnRet becomes True only after every fetched row has been updated; any failure surfaces
        ' as an exception, not as a False return.
        Dim blnRet As Boolean = False
        Dim strSQL As String

        ' Every column gets a tb1_ or tb2_ alias because DIV exists in both tables, and the loop
        ' reads fields by these alias names; renaming an alias here means changing the matching
        ' dr(...) lookup below.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        'tb1
        'tb1.J1001
        strSQL += ",tb1.J100101 as tb1_J100101"
        strSQL += ",tb1.J100102 as tb1_J100102"
        strSQL += ",tb1.J100103 as tb1_J100103"
        strSQL += ",tb1.J100104 as tb1_J100104"
        strSQL += ",tb1.J100105 as tb1_J100105"
        strSQL += ",tb1.J100106 as tb1_J100106"
        strSQL += ",tb1.J100107 as tb1_J100107"
        strSQL += ",tb1.J100108 as tb1_J100108"
        strSQL += ",tb1.J100109 as tb1_J100109"
        'tb1.J1002
        strSQL += ",tb1.J100201 as tb1_J100201"
        strSQL += ",tb1.J100202 as tb1_J100202"
        strSQL += ",tb1.J100203 as tb1_J100203"
        strSQL += ",tb1.J100204 as tb1_J100204"
        strSQL += ",tb1.J100205 as tb1_J100205"
        strSQL += ",tb1.J100206 as tb1_J100206"
        strSQL += ",tb1.J100207 as tb1_J100207"
        strSQL += ",tb1.J100208 as tb1_J100208"
        strSQL += ",tb1.J100209 as tb1_J100209"
        'tb1.J1003
        strSQL += ",tb1.J100301 as tb1_J100301"
        strSQL += ",tb1.J100302 as tb1_J100302"
        strSQL += ",tb1.J100303 as tb1_J100303"
        strSQL += ",tb1.J100304 as tb1_J100304"
        strSQL += ",tb1.J100305 as tb1_J100305"
        strSQL += ",tb1.J100306 as tb1_J100306"
        strSQL += ",tb1.J100307 as tb1_J100307"
        strSQL += ",tb1.J100308 as tb1_J100308"
        strSQL += ",tb1.J100309 as tb1_J100309"
        'tb1.J1004
        strSQL += ",tb1.J100401 as tb1_J100401"
        strSQL += ",tb1.J100402 as tb1_J100402"
        strSQL += ",tb1.J100403 as tb1_J100403"
        strSQL += ",tb1.J100404 as tb1_J100404"
        strSQL += ",tb1.J100405 as tb1_J100405"
        strSQL += ",tb1.J100406 as tb1_J100406"
        strSQL += ",tb1.J100407 as tb1_J100407"
        strSQL += ",tb1.J100408 as tb1_J100408"
        strSQL += ",tb1.J100409 as tb1_J100409"

        'tb1.J1040
        strSQL += ",tb1.J104001 as tb1_J104001"
        strSQL += ",tb1.J104002 as tb1_J104002"
        strSQL += ",tb1.J104003 as tb1_J104003"
        strSQL += ",tb1.J104004 as tb1_J104004"
        strSQL += ",tb1.J104005 as tb1_J104005"
        strSQL += ",tb1.J104006 as tb1_J104006"
        strSQL += ",tb1.J104007 as tb1_J104007"
        strSQL += ",tb1.J104008 as tb1_J104008"
        strSQL += ",tb1.J104009 as tb1_J104009"

        'tb1.J1041
        strSQL += ",tb1.J104101 as tb1_J104101"
        strSQL += ",tb1.J104102 as tb1_J104102"
        strSQL += ",tb1.J104103 as tb1_J104103"
        strSQL += ",tb1.J104104 as tb1_J104104"
        strSQL += ",tb1.J104105 as tb1_J104105"
        strSQL += ",tb1.J104106 as tb1_J104106"
        strSQL += ",tb1.J104107 as tb1_J104107"
        strSQL += ",tb1.J104108 as tb1_J104108"
        strSQL += ",tb1.J104109 as tb1_J104109"

        'tb1.J1044
        strSQL += ",tb1.J104401 as tb1_J104401"
        strSQL += ",tb1.J104402 as tb1_J104402"
        strSQL += ",tb1.J104403 as tb1_J104403"
        strSQL += ",tb1.J104404 as tb1_J104404"
        strSQL += ",tb1.J104405 as tb1_J104405"
        strSQL += ",tb1.J104406 as tb1_J104406"
        strSQL += ",tb1.J104407 as tb1_J104407"
        strSQL += ",tb1.J104408 as tb1_J104408"
        strSQL += ",tb1.J104409 as tb1_J104409"

        'tb1.J1045
        strSQL += ",tb1.J104501 as tb1_J104501"
        strSQL += ",tb1.J104502 as tb1_J104502"
        strSQL += ",tb1.J104503 as tb1_J104503"
        strSQL += ",tb1.J104504 as tb1_J104504"
        strSQL += ",tb1.J104505 as tb1_J104505"
        strSQL += ",tb1.J104506 as tb1_J104506"
        strSQL += ",tb1.J104507 as tb1_J104507"
        strSQL += ",tb1.J104508 as tb1_J104508"
        strSQL += ",tb1.J104509 as tb1_J104509"

        'tb1.J1341
        strSQL += ",tb1.J134101 as tb1_J134101"
        strSQL += ",tb1.J134102 as tb1_J134102"
        strSQL += ",tb1.J134103 as tb1_J134103"
        strSQL += ",tb1.J134104 as tb1_J134104"
        strSQL += ",tb1.J134105 as tb1_J134105"
        strSQL += ",tb1.J134106 as tb1_J134106"
        strSQL += ",tb1.J134107 as tb1_J134107"
        strSQL += ",tb1.J134108 as tb1_J134108"
        strSQL += ",tb1.J134109 as tb1_J134109"

        'tb1.J1345
        strSQL += ",tb1.J134501 as tb1_J134501"
        strSQL += ",tb1.J134502 as tb1_J134502"
        strSQL += ",tb1.J134503 as tb1_J134503"
        strSQL += ",tb1.J134504 as tb1_J134504"
        strSQL += ",tb1.J134505 as tb1_J134505"
        strSQL += ",tb1.J134506 as tb1_J134506"
        strSQL += ",tb1.J134507 as tb1_J134507"
        strSQL += ",tb1.J134508 as tb1_J134508"
        strSQL += ",tb1.J134509 as tb1_J134509"

        'tb1.J1641
        strSQL += ",tb1.J164101 as tb1_J164101"
        strSQL += ",tb1.J164102 as tb1_J164102"
        strSQL += ",tb1.J164103 as tb1_J164103"
        strSQL += ",tb1.J164104 as tb1_J164104"
        strSQL += ",tb1.J164105 as tb1_J164105"
        strSQL += ",tb1.J164106 as tb1_J164106"
        strSQL += ",tb1.J164107 as tb1_J164107"
        strSQL += ",tb1.J164108 as tb1_J164108"
        strSQL += ",tb1.J164109 as tb1_J164109"

        'tb1.J1645
        strSQL += ",tb1.J164501 as tb1_J164501"
        strSQL += ",tb1.J164502 as tb1_J164502"
        strSQL += ",tb1.J164503 as tb1_J164503"
        strSQL += ",tb1.J164504 as tb1_J164504"
        strSQL += ",tb1.J164505 as tb1_J164505"
        strSQL += ",tb1.J164506 as tb1_J164506"
        strSQL += ",tb1.J164507 as tb1_J164507"
        strSQL += ",tb1.J164508 as tb1_J164508"
        strSQL += ",tb1.J164509 as tb1_J164509"

        'tb2
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"

        strSQL += ",tb2.J0040 as tb2_J0040"

        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"

        strSQL += ",tb2.J0341 as tb2_J0341"

        strSQL += ",tb2.J0641 as tb2_J0641"

        strSQL += " from " _
               & "JISY07011" _
               & " as tb1"

        ' The join on NENDO, TCD and HCD pairs a tb1 row with every matching tb2 row, so one tb1
        ' row can be updated several times, once per tb2 DIV.
        strSQL += " inner join " _
               & "JISY07WK" _
               & " as tb2 on " _
               & "tb1.NENDO =  tb2.NENDO and " _
               & "tb1.TCD =  tb2.TCD and " _
               & "tb1.HCD =  tb2.HCD"

        ' gikbn1 acts as a switch inside the SQL. With 0, only the current insurer's HCD matches.
        ' With 1, only insurers whose 保険者マスタ SEL is 1 match. Any other value satisfies neither
        ' branch, so no rows are returned and the method still returns True.
        strSQL += "  where " _
                          & "tb1.NENDO =  '" & FiscalYear & "' " _
                          & " and  " _
                          & "tb1.TCD =  " & PrefectureNumber.ToString & " " _
                          & " and  " _
                          & "((tb1.HCD =  " & InsurerNumber.ToString & " " _
                          & " and   " & gikbn1.ToString & " = 0)" _
                          & " or (" _
                          & " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                          & " = 1 " _
                          & " and   " & gikbn1.ToString & "= 1))" _
                          & " and  " _
                          & "tb1.NENDO = tb2.NENDO " _
                          & " and  " _
                          & "tb1.TCD = tb2.TCD " _
                          & " and  " _
                          & "tb1.HCD = tb2.HCD " _
                          & " and  " _
                          & "tb1.DIV = 03 and tb2.DIV <= 9"

        Try
            'SQL文の実行
            dr = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped, nothing is updated, and the method
            ' returns True.
            If dr.HasRows Then

                Do While dr.Read()
                    ' These assignments convert the reader values to Decimal, so a NULL in tb2
                    ' J0041, J0044, J0341 or J0641 fails the conversion and is rethrown by the
                    ' Catch below.
                    Dim th_sisuu As Decimal = dr("tb2_J0041")
                    ' The amount is rounded to four decimal places once and reused both as J1044xx
                    ' and as the multiplier for the three product columns, so all of them derive
                    ' from the same value.
                    Dim th_kingaku As Decimal = _common.Round(dr("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    Dim th_ninzu As Decimal = dr("tb2_J0341")
                    Dim th_hiyou As Decimal = dr("tb2_J0641")

                    Dim strSQLup As String

                    ' The SET list rewrites NENDO, TCD, HCD, DIV and CHKKEY with the row's own
                    ' values, which leaves them unchanged while the slot columns are filled in.
                    strSQLup = "UPDATE JISY07011 SET "
                    strSQLup += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    strSQLup += ",TCD =  " & dr("tb1_TCD")
                    strSQLup += ",HCD =  " & dr("tb1_HCD")
                    strSQLup += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes are doubled so text values stay inside the SQL string literal.
                    strSQLup += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"


                    With dr
                        ' The slot suffix is tb2.DIV formatted to two digits; for example, DIV 3
                        ' gives "03", so J0001 is written to J100103 and J0041 to J104103.
                        Dim intDiv As Integer = CInt(.Item("tb2_DIV"))
                        strSQLup += ",J1001" & intDiv.ToString("d2") & "='" & .Item("tb2_J0001").ToString.Replace("'", "''") & "'"
                        strSQLup += ",J1002" & intDiv.ToString("d2") & "='" & .Item("tb2_J0002").ToString.Replace("'", "''") & "'"
                        strSQLup += ",J1003" & intDiv.ToString("d2") & "='" & .Item("tb2_J0003").ToString.Replace("'", "''") & "'"
                        strSQLup += ",J1004" & intDiv.ToString("d2") & "='" & .Item("tb2_J0004").ToString.Replace("'", "''") & "'"

                        strSQLup += ",J1040" & intDiv.ToString("d2") & "='" & .Item("tb2_J0040").ToString.Replace("'", "''") & "'"

                        ' Numeric values are concatenated without quotes, while the text columns
                        ' above are quoted.
                        strSQLup += ",J1041" & intDiv.ToString("d2") & "=" & th_sisuu
                        strSQLup += ",J1044" & intDiv.ToString("d2") & "=" & th_kingaku
                        ' The product is truncated to a whole number; for example, an index of 12
                        ' times an amount of 1234.5679 is 14814.8148, which is stored as 14814.
                        strSQLup += ",J1045" & intDiv.ToString("d2") & "=" _
                              & _common.Round(th_sisuu * th_kingaku, 0, enmRoundType.ROUND_DOWN)
                        strSQLup += ",J1341" & intDiv.ToString("d2") & "=" & th_ninzu
                        ' The count times the amount is truncated in the same way and goes into
                        ' the matching J1345 slot.
                        strSQLup += ",J1345" & intDiv.ToString("d2") & "=" _
                              & _common.Round(th_ninzu * th_kingaku, 0, enmRoundType.ROUND_DOWN)

                        strSQLup += ",J1641" & intDiv.ToString("d2") & "=" & th_hiyou
                        ' The cost times the amount is truncated in the same way and goes into the
                        ' matching J1645 slot.
                        strSQLup += ",J1645" & intDiv.ToString("d2") & "=" _
                              & _common.Round(th_hiyou * th_kingaku, 0, enmRoundType.ROUND_DOWN)

                        ' PKSEQ identifies the single tb1 row fetched, so each UPDATE touches
                        ' exactly that row's chosen slot.
                        strSQLup += " where " _
                                          & "PKSEQ = " & dr("tb1_PKSEQ") & ";"

                        ' The UPDATE runs on _database while the reader from ExecuteSql2 is still
                        ' open, one statement per fetched row.
                        _database.ExecuteSql(strSQLup)

                    End With


                Loop
            End If
            blnRet = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which update step
            ' failed, and the original exception is kept as InnerException.
            Throw New Exception("J060111更13 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 threw, so the check stops Dispose from being called
            ' on Nothing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return blnRet

    End Function
End Class
