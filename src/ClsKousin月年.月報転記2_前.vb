' Recalculates a block of monthly-report columns in GETUC02_AK for the month, prefecture code and
' insurer number held on the class. A select first finds the matching rows. For each row read, an
' UPDATE is built whose values come from Refer2 lookups under four category names (保険給付, 食事差額,
' 秋田療養費, 秋田移送費), each filtered to that row's TUKI, TCD and HCD with DIV = 2, and five more columns
' are reset to 0. Each UPDATE runs through _database.ExecuteSql while the reader from ExecuteSql2
' is still open. The reader is disposed whatever the outcome, and any failure is rethrown with the
' method name in front of the message.
Imports System.Data.Odbc

Partial Public Class ClsKousin月年
#Region "月報転記2_前"

    ''' <summary>
    ''' Returns True when every row has been processed, including when no row matches. Any error is
    ''' rethrown rather than returned, so a caller sees either True or an exception, never False.
    ''' </summary>
    Function 月報転記2_前() As Boolean
        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if
        ' ExecuteSql2 throws before returning a reader.
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        ' Every column is aliased with a tb1_ prefix, and the loop reads values through these
        ' aliases, so renaming an alias means changing the matching rs("tb1_...") lookups as well.
        Dim sql As String = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.G0C187 as tb1_G0C187"
        sql &= ",tb1.G0C188 as tb1_G0C188"
        sql &= ",tb1.G0C189 as tb1_G0C189"
        sql &= ",tb1.G0C190 as tb1_G0C190"
        sql &= ",tb1.G0C192 as tb1_G0C192"
        sql &= ",tb1.G0C193 as tb1_G0C193"
        sql &= ",tb1.G0C194 as tb1_G0C194"
        sql &= ",tb1.G0C195 as tb1_G0C195"
        sql &= ",tb1.G0C196 as tb1_G0C196"
        sql &= ",tb1.G0C198 as tb1_G0C198"
        sql &= ",tb1.G0C199 as tb1_G0C199"
        sql &= ",tb1.G0C200 as tb1_G0C200"
        sql &= ",tb1.G0C201 as tb1_G0C201"
        sql &= ",tb1.G0C203 as tb1_G0C203"
        sql &= ",tb1.G0C216 as tb1_G0C216"
        sql &= ",tb1.G0C217 as tb1_G0C217"
        sql &= ",tb1.G0C218 as tb1_G0C218"
        sql &= ",tb1.G0C219 as tb1_G0C219"
        sql &= ",tb1.G0C221 as tb1_G0C221"
        sql &= ",tb1.G0C228 as tb1_G0C228"
        sql &= ",tb1.G0C229 as tb1_G0C229"
        sql &= ",tb1.G0C230 as tb1_G0C230"
        sql &= ",tb1.G0C231 as tb1_G0C231"
        sql &= ",tb1.G0C233 as tb1_G0C233"
        sql &= ",tb1.G0C438 as tb1_G0C438"
        sql &= ",tb1.G0C439 as tb1_G0C439"
        sql &= ",tb1.G0C440 as tb1_G0C440"
        sql &= ",tb1.G0C441 as tb1_G0C441"
        sql &= ",tb1.G0C442 as tb1_G0C442"
        sql &= ",tb1.G0C443 as tb1_G0C443"
        sql &= ",tb1.G0C444 as tb1_G0C444"
        sql &= ",tb1.G0C445 as tb1_G0C445"
        sql &= ",tb1.G0C446 as tb1_G0C446"
        sql &= ",tb1.G0C450 as tb1_G0C450"
        sql &= ",tb1.G0C451 as tb1_G0C451"
        sql &= ",tb1.G0C452 as tb1_G0C452"
        sql &= ",tb1.G0C453 as tb1_G0C453"
        sql &= ",tb1.G0C454 as tb1_G0C454"
        sql &= ",tb1.G0C455 as tb1_G0C455"
        sql &= ",tb1.G0C456 as tb1_G0C456"
        sql &= ",tb1.G0C457 as tb1_G0C457"
        sql &= ",tb1.G0C458 as tb1_G0C458"
        sql &= ",tb1.G0C222 as tb1_G0C222"
        sql &= ",tb1.G0C223 as tb1_G0C223"
        sql &= ",tb1.G0C224 as tb1_G0C224"
        sql &= ",tb1.G0C225 as tb1_G0C225"
        sql &= ",tb1.G0C227 as tb1_G0C227"
        sql &= " from GETUC02_AK as tb1"
        ' YearMonth is quoted as text, while PrefectureCode and InsurerNumber are inserted as bare
        ' numbers. With YearMonth "X", code 5 and insurer 123, the clause reads: where tb1.TUKI =
        ' 'X' and tb1.TCD = 5 and tb1.HCD = 123;
        sql &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"
        Try
            Dim prmset As String
            rs = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped, no UPDATE runs, and the method still
            ' reports success.
            If rs.HasRows Then
                Do While rs.Read
                    prmset = "UPDATE GETUC02_AK SET "
                    ' Whatever Refer2 returns is pasted straight after "=", so it must already be
                    ' valid SQL expression text. Every call here passes an empty fourth argument
                    ' and the same condition: the current row's TUKI (quoted), TCD and HCD, plus
                    ' DIV = 2.
                    prmset &= " G0C187 =  " & Refer2("保険給付", "T281", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C188 =  " & Refer2("保険給付", "T283", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C189 =  " & Refer2("保険給付", "T284", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C190 =  " & Refer2("保険給付", "T285", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C192 =  " & Refer2("保険給付", "T286", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' The 保険給付 keys T261 and T263 are looked up again below for G0C453 and G0C455,
                    ' so G0C193/G0C453 and G0C194/G0C455 receive the same lookup result.
                    prmset &= ",G0C193 =  " & Refer2("保険給付", "T261", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C194 =  " & Refer2("保険給付", "T263", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C195 =  " & Refer2("保険給付", "T264", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C196 =  " & Refer2("保険給付", "T265", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C198 =  " & Refer2("保険給付", "T266", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' The next four columns take their values from the 食事差額 category (T111, T114,
                    ' T115, T116) instead of 保険給付.
                    prmset &= ",G0C199 =  " & Refer2("食事差額", "T111", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C200 =  " & Refer2("食事差額", "T114", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C201 =  " & Refer2("食事差額", "T115", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C203 =  " & Refer2("食事差額", "T116", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' The 秋田療養費 keys RK271 to RK275 fill G0C216, G0C217, G0C218, G0C219 and G0C221
                    ' in that order, skipping G0C220.
                    prmset &= ",G0C216 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C217 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C218 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C219 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C221 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' The 秋田移送費 keys IK31 to IK35 fill G0C228 to G0C231 and then G0C233.
                    prmset &= ",G0C228 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C229 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C230 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C231 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C233 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' This run of 保険給付 keys fills G0C438 to G0C458, skipping G0C447 to G0C449. The
                    ' key suffixes jump from T43 to T261, so each column's source is set by this
                    ' explicit pairing, not by any numbering pattern.
                    prmset &= ",G0C438 =  " & Refer2("保険給付", "T11", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C439 =  " & Refer2("保険給付", "T12", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C440 =  " & Refer2("保険給付", "T13", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C441 =  " & Refer2("保険給付", "T21", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C442 =  " & Refer2("保険給付", "T22", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C443 =  " & Refer2("保険給付", "T23", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C444 =  " & Refer2("保険給付", "T31", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C445 =  " & Refer2("保険給付", "T32", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C446 =  " & Refer2("保険給付", "T33", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C450 =  " & Refer2("保険給付", "T41", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C451 =  " & Refer2("保険給付", "T42", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C452 =  " & Refer2("保険給付", "T43", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C453 =  " & Refer2("保険給付", "T261", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C454 =  " & Refer2("保険給付", "T262", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C455 =  " & Refer2("保険給付", "T263", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C456 =  " & Refer2("保険給付", "T271", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C457 =  " & Refer2("保険給付", "T272", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    prmset &= ",G0C458 =  " & Refer2("保険給付", "T273", "TUKI = '" & rs("tb1_TUKI") & "' And TCD = " & rs("tb1_TCD") & " And HCD = " & rs("tb1_HCD") & " And DIV = 2", "")
                    ' These five columns are cleared to a constant 0 instead of being looked up.
                    ' They are still read by the select above.
                    prmset &= ",G0C222 = 0"
                    prmset &= ",G0C223 = 0"
                    prmset &= ",G0C224 = 0"
                    prmset &= ",G0C225 = 0"
                    prmset &= ",G0C227 = 0"

                    ' The UPDATE filter does not include DIV, so it changes every row with these
                    ' TUKI, TCD and HCD values. If the select returns two rows that differ only in
                    ' DIV, the same UPDATE runs twice and gives the same result.
                    prmset += " where TUKI = '" & rs("tb1_TUKI") & "' and TCD = " & rs("tb1_TCD") & " and HCD = " & rs("tb1_HCD") & ";"

                    ' This runs on the same _database object while rs is still being read, so
                    ' ExecuteSql must be able to work alongside an open ExecuteSql2 reader.
                    Call _database.ExecuteSql(prmset)
                Loop
            End If
            ' Reached only after every UPDATE has completed without throwing.
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed so
            ' the failing step can be identified. Rows updated before the failure are not undone
            ' by anything in this method.
            Throw New Exception("月報転記2_前 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader existed.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' On this path rtn is always True, because every failure leaves through the rethrow above.
        Return rtn
    End Function
#End Region

End Class
