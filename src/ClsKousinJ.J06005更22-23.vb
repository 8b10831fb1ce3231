' Resets and then refills the per-DIV columns of JISY07001A rows for one fiscal year, one
' prefecture and an insurer scope. J06005更22 blanks the text columns and zeroes the numeric
' columns for suffixes 01 to 09 of every matching row. J06005更23 copies values from matching
' JISY07WK rows into the suffix named by each work row's DIV, and derives the J2045 column as a
' rounded-down product. Both methods build the same scope filter from FiscalYear,
' PrefectureNumber, InsurerNumber and gikbn1, read rows through _database.ExecuteSql2, and issue
' one UPDATE per row, keyed on PKSEQ, through _database.ExecuteSql. When J06005更22 runs first, any
' suffix with no JISY07WK row is left blank or zero after J06005更23.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears every per-suffix value column of each JISY07001A row in scope. The result starts as
    ''' False, becomes True only after the loop finishes, and any failure is rethrown, so callers
    ''' see True or an exception.
    ''' </summary>
    Public Function J06005更22(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so that the Finally block can still reach the reader and
        ' dispose it.
        Dim rs As Odbc.OdbcDataReader = Nothing
        J06005更22 = False

        ' Each column is aliased with a tb1_ prefix; the update loop reads tb1_PKSEQ back under
        ' that alias.
        Dim strSQL As String = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J200101 as tb1_J200101"
        strSQL &= ",tb1.J200102 as tb1_J200102"
        strSQL &= ",tb1.J200103 as tb1_J200103"
        strSQL &= ",tb1.J200104 as tb1_J200104"
        strSQL &= ",tb1.J200105 as tb1_J200105"
        strSQL &= ",tb1.J200106 as tb1_J200106"
        strSQL &= ",tb1.J200107 as tb1_J200107"
        strSQL &= ",tb1.J200108 as tb1_J200108"
        strSQL &= ",tb1.J200109 as tb1_J200109"
        strSQL &= ",tb1.J200201 as tb1_J200201"
        strSQL &= ",tb1.J200202 as tb1_J200202"
        strSQL &= ",tb1.J200203 as tb1_J200203"
        strSQL &= ",tb1.J200204 as tb1_J200204"
        strSQL &= ",tb1.J200205 as tb1_J200205"
        strSQL &= ",tb1.J200206 as tb1_J200206"
        strSQL &= ",tb1.J200207 as tb1_J200207"
        strSQL &= ",tb1.J200208 as tb1_J200208"
        strSQL &= ",tb1.J200209 as tb1_J200209"
        strSQL &= ",tb1.J200301 as tb1_J200301"
        strSQL &= ",tb1.J200302 as tb1_J200302"
        strSQL &= ",tb1.J200303 as tb1_J200303"
        strSQL &= ",tb1.J200304 as tb1_J200304"
        strSQL &= ",tb1.J200305 as tb1_J200305"
        strSQL &= ",tb1.J200306 as tb1_J200306"
        strSQL &= ",tb1.J200307 as tb1_J200307"
        strSQL &= ",tb1.J200308 as tb1_J200308"
        strSQL &= ",tb1.J200309 as tb1_J200309"
        strSQL &= ",tb1.J200401 as tb1_J200401"
        strSQL &= ",tb1.J200402 as tb1_J200402"
        strSQL &= ",tb1.J200403 as tb1_J200403"
        strSQL &= ",tb1.J200404 as tb1_J200404"
        strSQL &= ",tb1.J200405 as tb1_J200405"
        strSQL &= ",tb1.J200406 as tb1_J200406"
        strSQL &= ",tb1.J200407 as tb1_J200407"
        strSQL &= ",tb1.J200408 as tb1_J200408"
        strSQL &= ",tb1.J200409 as tb1_J200409"
        strSQL &= ",tb1.J204001 as tb1_J204001"
        strSQL &= ",tb1.J204002 as tb1_J204002"
        strSQL &= ",tb1.J204003 as tb1_J204003"
        strSQL &= ",tb1.J204004 as tb1_J204004"
        strSQL &= ",tb1.J204005 as tb1_J204005"
        strSQL &= ",tb1.J204006 as tb1_J204006"
        strSQL &= ",tb1.J204007 as tb1_J204007"
        strSQL &= ",tb1.J204008 as tb1_J204008"
        strSQL &= ",tb1.J204009 as tb1_J204009"
        strSQL &= ",tb1.J204101 as tb1_J204101"
        strSQL &= ",tb1.J204102 as tb1_J204102"
        strSQL &= ",tb1.J204103 as tb1_J204103"
        strSQL &= ",tb1.J204104 as tb1_J204104"
        strSQL &= ",tb1.J204105 as tb1_J204105"
        strSQL &= ",tb1.J204106 as tb1_J204106"
        strSQL &= ",tb1.J204107 as tb1_J204107"
        strSQL &= ",tb1.J204108 as tb1_J204108"
        strSQL &= ",tb1.J204109 as tb1_J204109"
        strSQL &= ",tb1.J204401 as tb1_J204401"
        strSQL &= ",tb1.J204402 as tb1_J204402"
        strSQL &= ",tb1.J204403 as tb1_J204403"
        strSQL &= ",tb1.J204404 as tb1_J204404"
        strSQL &= ",tb1.J204405 as tb1_J204405"
        strSQL &= ",tb1.J204406 as tb1_J204406"
        strSQL &= ",tb1.J204407 as tb1_J204407"
        strSQL &= ",tb1.J204408 as tb1_J204408"
        strSQL &= ",tb1.J204409 as tb1_J204409"
        strSQL &= ",tb1.J204501 as tb1_J204501"
        strSQL &= ",tb1.J204502 as tb1_J204502"
        strSQL &= ",tb1.J204503 as tb1_J204503"
        strSQL &= ",tb1.J204504 as tb1_J204504"
        strSQL &= ",tb1.J204505 as tb1_J204505"
        strSQL &= ",tb1.J204506 as tb1_J204506"
        strSQL &= ",tb1.J204507 as tb1_J204507"
        strSQL &= ",tb1.J204508 as tb1_J204508"
        strSQL &= ",tb1.J204509 as tb1_J204509"
        strSQL &= " from JISY07001A as tb1"
        ' gikbn1 picks the scope. With 0, only rows whose HCD equals InsurerNumber match. With 1,
        ' any HCD in the prefecture matches if its 保険者マスタ row has SEL = 1. Any other value makes
        ' both branches false, so nothing is updated and the method still returns True. Under 1, a
        ' row with no 保険者マスタ entry gets NULL from the subquery and is not selected. FiscalYear
        ' goes in as a quoted string literal; PrefectureNumber and InsurerNumber go in unquoted.
        strSQL &= "  where " _
            & "tb1.NENDO = " & " '" & FiscalYear & "'" _
            & "  and " & " tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  (" & "(" & "tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0" & ")" _
            & " or " _
            & "( " _
            & "(select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")  = 1" _
            & "  and   " & gikbn1.ToString & "= 1" _
            & ")" _
            & ") "

        Try
            rs = _database.ExecuteSql2(strSQL)
            Dim WK As String
            ' With an empty result the loop is skipped, and the method still reaches the True
            ' assignment.
            If rs.HasRows = True Then
                ' Runs once per fetched row and stops as soon as Read returns False.
                Do Until rs.Read <> True

                    ' Covers nine suffixes, 01 to 09, for each column group. The J2001 to J2004
                    ' groups and the J2040 group are set to empty strings.
                    WK = "UPDATE JISY07001A SET "
                    WK &= " J200101 = ''"
                    WK &= ",J200102 = ''"
                    WK &= ",J200103 = ''"
                    WK &= ",J200104 = ''"
                    WK &= ",J200105 = ''"
                    WK &= ",J200106 = ''"
                    WK &= ",J200107 = ''"
                    WK &= ",J200108 = ''"
                    WK &= ",J200109 = ''"

                    WK &= ",J200201 = ''"
                    WK &= ",J200202 = ''"
                    WK &= ",J200203 = ''"
                    WK &= ",J200204 = ''"
                    WK &= ",J200205 = ''"
                    WK &= ",J200206 = ''"
                    WK &= ",J200207 = ''"
                    WK &= ",J200208 = ''"
                    WK &= ",J200209 = ''"

                    WK &= ",J200301 = ''"
                    WK &= ",J200302 = ''"
                    WK &= ",J200303 = ''"
                    WK &= ",J200304 = ''"
                    WK &= ",J200305 = ''"
                    WK &= ",J200306 = ''"
                    WK &= ",J200307 = ''"
                    WK &= ",J200308 = ''"
                    WK &= ",J200309 = ''"

                    WK &= ",J200401 = ''"
                    WK &= ",J200402 = ''"
                    WK &= ",J200403 = ''"
                    WK &= ",J200404 = ''"
                    WK &= ",J200405 = ''"
                    WK &= ",J200406 = ''"
                    WK &= ",J200407 = ''"
                    WK &= ",J200408 = ''"
                    WK &= ",J200409 = ''"

                    WK &= ",J204001 = ''"
                    WK &= ",J204002 = ''"
                    WK &= ",J204003 = ''"
                    WK &= ",J204004 = ''"
                    WK &= ",J204005 = ''"
                    WK &= ",J204006 = ''"
                    WK &= ",J204007 = ''"
                    WK &= ",J204008 = ''"
                    WK &= ",J204009 = ''"

                    ' The J2041, J2044 and J2045 groups get the integer 0, appended unquoted; for
                    ' example, the text becomes ",J204101 =  0".
                    WK &= ",J204101 =  " & 0
                    WK &= ",J204102 =  " & 0
                    WK &= ",J204103 =  " & 0
                    WK &= ",J204104 =  " & 0
                    WK &= ",J204105 =  " & 0
                    WK &= ",J204106 =  " & 0
                    WK &= ",J204107 =  " & 0
                    WK &= ",J204108 =  " & 0
                    WK &= ",J204109 =  " & 0

                    WK &= ",J204401 =  " & 0
                    WK &= ",J204402 =  " & 0
                    WK &= ",J204403 =  " & 0
                    WK &= ",J204404 =  " & 0
                    WK &= ",J204405 =  " & 0
                    WK &= ",J204406 =  " & 0
                    WK &= ",J204407 =  " & 0
                    WK &= ",J204408 =  " & 0
                    WK &= ",J204409 =  " & 0

                    WK &= ",J204501 =  " & 0
                    WK &= ",J204502 =  " & 0
                    WK &= ",J204503 =  " & 0
                    WK &= ",J204504 =  " & 0
                    WK &= ",J204505 =  " & 0
                    WK &= ",J204506 =  " & 0
                    WK &= ",J204507 =  " & 0
                    WK &= ",J204508 =  " & 0
                    WK &= ",J204509 =  " & 0

                    ' The WHERE uses PKSEQ alone, so each statement changes only the row just
                    ' read.
                    WK += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"
                    ' The statement runs inside the read loop, so rows are changed one at a time
                    ' while the reader stays open.
                    _database.ExecuteSql(WK)

                Loop
            End If


            J06005更22 = True

        Catch ex As System.Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J06005更22 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. The Nothing check covers a failure before
            ' ExecuteSql2 returned a reader.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes each JISY07WK row's values into the JISY07001A row that has the same NENDO, TCD and
    ''' HCD. The values go into the column suffix given by the work row's DIV. Like J06005更22, it
    ''' returns True after all rows, or it throws.
    ''' </summary>
    Public Function J06005更23(ByVal gikbn1 As Integer) As Boolean

        Dim rss As Odbc.OdbcDataReader = Nothing
        J06005更23 = False

        Dim strSQL As String = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J200101 as tb1_J200101"
        strSQL &= ",tb1.J200102 as tb1_J200102"
        strSQL &= ",tb1.J200103 as tb1_J200103"
        strSQL &= ",tb1.J200104 as tb1_J200104"
        strSQL &= ",tb1.J200105 as tb1_J200105"
        strSQL &= ",tb1.J200106 as tb1_J200106"
        strSQL &= ",tb1.J200107 as tb1_J200107"
        strSQL &= ",tb1.J200108 as tb1_J200108"
        strSQL &= ",tb1.J200109 as tb1_J200109"
        strSQL &= ",tb1.J200201 as tb1_J200201"
        strSQL &= ",tb1.J200202 as tb1_J200202"
        strSQL &= ",tb1.J200203 as tb1_J200203"
        strSQL &= ",tb1.J200204 as tb1_J200204"
        strSQL &= ",tb1.J200205 as tb1_J200205"
        strSQL &= ",tb1.J200206 as tb1_J200206"
        strSQL &= ",tb1.J200207 as tb1_J200207"
        strSQL &= ",tb1.J200208 as tb1_J200208"
        strSQL &= ",tb1.J200209 as tb1_J200209"
        strSQL &= ",tb1.J200301 as tb1_J200301"
        strSQL &= ",tb1.J200302 as tb1_J200302"
        strSQL &= ",tb1.J200303 as tb1_J200303"
        strSQL &= ",tb1.J200304 as tb1_J200304"
        strSQL &= ",tb1.J200305 as tb1_J200305"
        strSQL &= ",tb1.J200306 as tb1_J200306"
        strSQL &= ",tb1.J200307 as tb1_J200307"
        strSQL &= ",tb1.J200308 as tb1_J200308"
        strSQL &= ",tb1.J200309 as tb1_J200309"
        strSQL &= ",tb1.J200401 as tb1_J200401"
        strSQL &= ",tb1.J200402 as tb1_J200402"
        strSQL &= ",tb1.J200403 as tb1_J200403"
        strSQL &= ",tb1.J200404 as tb1_J200404"
        strSQL &= ",tb1.J200405 as tb1_J200405"
        strSQL &= ",tb1.J200406 as tb1_J200406"
        strSQL &= ",tb1.J200407 as tb1_J200407"
        strSQL &= ",tb1.J200408 as tb1_J200408"
        strSQL &= ",tb1.J200409 as tb1_J200409"
        strSQL &= ",tb1.J204001 as tb1_J204001"
        strSQL &= ",tb1.J204002 as tb1_J204002"
        strSQL &= ",tb1.J204003 as tb1_J204003"
        strSQL &= ",tb1.J204004 as tb1_J204004"
        strSQL &= ",tb1.J204005 as tb1_J204005"
        strSQL &= ",tb1.J204006 as tb1_J204006"
        strSQL &= ",tb1.J204007 as tb1_J204007"
        strSQL &= ",tb1.J204008 as tb1_J204008"
        strSQL &= ",tb1.J204009 as tb1_J204009"
        strSQL &= ",tb1.J204101 as tb1_J204101"
        strSQL &= ",tb1.J204102 as tb1_J204102"
        strSQL &= ",tb1.J204103 as tb1_J204103"
        strSQL &= ",tb1.J204104 as tb1_J204104"
        strSQL &= ",tb1.J204105 as tb1_J204105"
        strSQL &= ",tb1.J204106 as tb1_J204106"
        strSQL &= ",tb1.J204107 as tb1_J204107"
        strSQL &= ",tb1.J204108 as tb1_J204108"
        strSQL &= ",tb1.J204109 as tb1_J204109"
        strSQL &= ",tb1.J204401 as tb1_J204401"
        strSQL &= ",tb1.J204402 as tb1_J204402"
        strSQL &= ",tb1.J204403 as tb1_J204403"
        strSQL &= ",tb1.J204404 as tb1_J204404"
        strSQL &= ",tb1.J204405 as tb1_J204405"
        strSQL &= ",tb1.J204406 as tb1_J204406"
        strSQL &= ",tb1.J204407 as tb1_J204407"
        strSQL &= ",tb1.J204408 as tb1_J204408"
        strSQL &= ",tb1.J204409 as tb1_J204409"
        strSQL &= ",tb1.J204501 as tb1_J204501"
        strSQL &= ",tb1.J204502 as tb1_J204502"
        strSQL &= ",tb1.J204503 as tb1_J204503"
        strSQL &= ",tb1.J204504 as tb1_J204504"
        strSQL &= ",tb1.J204505 as tb1_J204505"
        strSQL &= ",tb1.J204506 as tb1_J204506"
        strSQL &= ",tb1.J204507 as tb1_J204507"
        strSQL &= ",tb1.J204508 as tb1_J204508"
        strSQL &= ",tb1.J204509 as tb1_J204509"
        ' tb2_DIV chooses the target suffix. J0001 to J0004 and J0040 are written as quoted text.
        ' J0041 and J0044 are written unquoted and also multiplied.
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.J0001 as tb2_J0001"
        strSQL &= ",tb2.J0002 as tb2_J0002"
        strSQL &= ",tb2.J0003 as tb2_J0003"
        strSQL &= ",tb2.J0004 as tb2_J0004"
        strSQL &= ",tb2.J0040 as tb2_J0040"
        strSQL &= ",tb2.J0041 as tb2_J0041"
        strSQL &= ",tb2.J0044 as tb2_J0044"
        strSQL &= " from JISY07001A as tb1"
        ' Each tb1 row pairs with every JISY07WK row that shares NENDO, TCD and HCD. One tb1 row
        ' can therefore appear several times, typically once per DIV.
        strSQL &= " inner join JISY07WK as tb2 on" _
                & " tb1.NENDO = " & " tb2.NENDO" _
                & " and tb1.TCD = " & " tb2.TCD" _
                & " and tb1.HCD = " & " tb2.HCD"
        ' Uses the same gikbn1 scope rules as J06005更22. The repeated key equalities match the
        ' join condition. tb2.DIV <= 9 keeps the suffix at or below 09, the highest suffix in the
        ' column lists.
        strSQL &= "  where " _
            & "tb1.NENDO = " & " '" & FiscalYear & "'" _
            & "  and " & " tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  (" & "(" & "tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0" & ")" _
            & " or " _
            & "( " _
            & "(select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")  = 1" _
            & "  and   " & gikbn1.ToString & "= 1" _
            & ")" _
            & ") " _
            & "and " & " tb1.NENDO = tb2.NENDO" _
            & "  and " & " tb1.TCD = tb2.TCD" _
            & "  and " & " tb1.HCD = tb2.HCD" _
            & "  and " & " tb2.DIV <= " & "9"

        Try
            rss = _database.ExecuteSql2(strSQL)
            Dim WK As String
            If rss.HasRows = True Then
                Do Until rss.Read <> True
                    ' The "d2" format pads DIV to two digits. For example, DIV 3 gives "03", so
                    ' J0001 lands in J200103 and J0044 in J204403.
                    Dim dv As Integer
                    dv = rss.Item("tb2_DIV")

                    WK = "UPDATE JISY07001A SET "
                    ' Each text value is quoted, and any single quote inside it is doubled, so a'b
                    ' is written as 'a''b'. Convert.ToString turns a DBNull into an empty string,
                    ' which produces ''.
                    WK += " J2001" & dv.ToString("d2") & "='" & Convert.ToString(rss.Item("tb2_J0001")).Replace("'", "''") & "'"
                    WK += ",J2002" & dv.ToString("d2") & "='" & Convert.ToString(rss.Item("tb2_J0002")).Replace("'", "''") & "'"
                    WK += ",J2003" & dv.ToString("d2") & "='" & Convert.ToString(rss.Item("tb2_J0003")).Replace("'", "''") & "'"
                    WK += ",J2004" & dv.ToString("d2") & "='" & Convert.ToString(rss.Item("tb2_J0004")).Replace("'", "''") & "'"
                    WK += ",J2040" & dv.ToString("d2") & "='" & Convert.ToString(rss.Item("tb2_J0040")).Replace("'", "''") & "'"
                    ' J0041 and J0044 are concatenated as the reader returns them, with no quoting
                    ' or escaping.
                    WK += ",J2041" & dv.ToString("d2") & "=" & rss.Item("tb2_J0041")
                    WK += ",J2044" & dv.ToString("d2") & "=" & rss.Item("tb2_J0044")
                    ' J2045 gets J0041 times J0044, rounded down to 0 decimals with _common.Round.
                    ' For example, 12.5 × 3 = 37.5 is written as 37. The format string prints
                    ' digits with no separators and at least one digit, so a zero result prints as
                    ' 0.
                    WK &= ",J2045" & dv.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(rss.Item("tb2_J0041") * rss.Item("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Several work rows can target the same PKSEQ. Each one writes only its own
                    ' suffix. If two of them share a DIV, the one read last wins, and with no
                    ' ORDER BY the database decides that order.
                    WK += " where PKSEQ = " & rss.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(WK)

                Loop
            End If

            ' This line is reached only after every joined row has been written; an empty join
            ' also ends here.
            J06005更23 = True

        Catch ex As System.Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J06005更23 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the method succeeds or throws. The Nothing check covers
            ' a failure before ExecuteSql2 returned a reader.
            If rss IsNot Nothing Then rss.Dispose()
        End Try

    End Function

End Class
