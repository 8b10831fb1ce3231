' Copies values from JISY07WK work rows into numbered slot columns of JISY07031 rows, for the
' current fiscal year and prefecture. J06032更23 reads each pair of a JISY07031 row with DIV 1 and
' a JISY07WK row with the same NENDO, TCD and HCD whose DIV is at most 7. For each pair it runs
' one UPDATE keyed on the JISY07031 row's PKSEQ. The work row's DIV picks the two-digit suffix of
' the J2001 to J2045 column groups that receive its values. FiscalYear, PrefectureNumber,
' InsurerNumber, _database and _common are read from the rest of the partial class.
Partial Public Class ClsKousinJ

#Region "J06032更23"
    ''' <returns>true/false</returns>
    Public Function J06032更23(ByVal gikbn1 As Integer) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it even when
        ' ExecuteSql2 or a later update throws.
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String

        ' Every column is aliased with a tb1_ or tb2_ prefix because both tables have DIV and the
        ' join keys. Without the prefixes, tb1_DIV and tb2_DIV could not be told apart in the
        ' reader.
        strSQL = "select "

        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J200101 as tb1_J200101"
        strSQL = strSQL & ",tb1.J200102 as tb1_J200102"
        strSQL = strSQL & ",tb1.J200103 as tb1_J200103"
        strSQL = strSQL & ",tb1.J200104 as tb1_J200104"
        strSQL = strSQL & ",tb1.J200105 as tb1_J200105"
        strSQL = strSQL & ",tb1.J200106 as tb1_J200106"
        strSQL = strSQL & ",tb1.J200107 as tb1_J200107"
        strSQL = strSQL & ",tb1.J200201 as tb1_J200201"
        strSQL = strSQL & ",tb1.J200202 as tb1_J200202"
        strSQL = strSQL & ",tb1.J200203 as tb1_J200203"
        strSQL = strSQL & ",tb1.J200204 as tb1_J200204"
        strSQL = strSQL & ",tb1.J200205 as tb1_J200205"
        strSQL = strSQL & ",tb1.J200206 as tb1_J200206"
        strSQL = strSQL & ",tb1.J200207 as tb1_J200207"
        strSQL = strSQL & ",tb1.J200301 as tb1_J200301"
        strSQL = strSQL & ",tb1.J200302 as tb1_J200302"
        strSQL = strSQL & ",tb1.J200303 as tb1_J200303"
        strSQL = strSQL & ",tb1.J200304 as tb1_J200304"
        strSQL = strSQL & ",tb1.J200305 as tb1_J200305"
        strSQL = strSQL & ",tb1.J200306 as tb1_J200306"
        strSQL = strSQL & ",tb1.J200307 as tb1_J200307"
        strSQL = strSQL & ",tb1.J200401 as tb1_J200401"
        strSQL = strSQL & ",tb1.J200402 as tb1_J200402"
        strSQL = strSQL & ",tb1.J200403 as tb1_J200403"
        strSQL = strSQL & ",tb1.J200404 as tb1_J200404"
        strSQL = strSQL & ",tb1.J200405 as tb1_J200405"
        strSQL = strSQL & ",tb1.J200406 as tb1_J200406"
        strSQL = strSQL & ",tb1.J200407 as tb1_J200407"
        strSQL = strSQL & ",tb1.J204001 as tb1_J204001"
        strSQL = strSQL & ",tb1.J204002 as tb1_J204002"
        strSQL = strSQL & ",tb1.J204003 as tb1_J204003"
        strSQL = strSQL & ",tb1.J204004 as tb1_J204004"
        strSQL = strSQL & ",tb1.J204005 as tb1_J204005"
        strSQL = strSQL & ",tb1.J204006 as tb1_J204006"
        strSQL = strSQL & ",tb1.J204007 as tb1_J204007"
        strSQL = strSQL & ",tb1.J204101 as tb1_J204101"
        strSQL = strSQL & ",tb1.J204102 as tb1_J204102"
        strSQL = strSQL & ",tb1.J204103 as tb1_J204103"
        strSQL = strSQL & ",tb1.J204104 as tb1_J204104"
        strSQL = strSQL & ",tb1.J204105 as tb1_J204105"
        strSQL = strSQL & ",tb1.J204106 as tb1_J204106"
        strSQL = strSQL & ",tb1.J204107 as tb1_J204107"
        strSQL = strSQL & ",tb1.J204201 as tb1_J204201"
        strSQL = strSQL & ",tb1.J204202 as tb1_J204202"
        strSQL = strSQL & ",tb1.J204203 as tb1_J204203"
        strSQL = strSQL & ",tb1.J204204 as tb1_J204204"
        strSQL = strSQL & ",tb1.J204205 as tb1_J204205"
        strSQL = strSQL & ",tb1.J204206 as tb1_J204206"
        strSQL = strSQL & ",tb1.J204207 as tb1_J204207"
        strSQL = strSQL & ",tb1.J204401 as tb1_J204401"
        strSQL = strSQL & ",tb1.J204402 as tb1_J204402"
        strSQL = strSQL & ",tb1.J204403 as tb1_J204403"
        strSQL = strSQL & ",tb1.J204404 as tb1_J204404"
        strSQL = strSQL & ",tb1.J204405 as tb1_J204405"
        strSQL = strSQL & ",tb1.J204406 as tb1_J204406"
        strSQL = strSQL & ",tb1.J204407 as tb1_J204407"
        strSQL = strSQL & ",tb1.J204501 as tb1_J204501"
        strSQL = strSQL & ",tb1.J204502 as tb1_J204502"
        strSQL = strSQL & ",tb1.J204503 as tb1_J204503"
        strSQL = strSQL & ",tb1.J204504 as tb1_J204504"
        strSQL = strSQL & ",tb1.J204505 as tb1_J204505"
        strSQL = strSQL & ",tb1.J204506 as tb1_J204506"
        strSQL = strSQL & ",tb1.J204507 as tb1_J204507"
        strSQL = strSQL & ",tb1.J204701 as tb1_J204701"
        strSQL = strSQL & ",tb1.J204702 as tb1_J204702"
        strSQL = strSQL & ",tb1.J204703 as tb1_J204703"
        strSQL = strSQL & ",tb1.J204704 as tb1_J204704"
        strSQL = strSQL & ",tb1.J204705 as tb1_J204705"
        strSQL = strSQL & ",tb1.J204706 as tb1_J204706"
        strSQL = strSQL & ",tb1.J204707 as tb1_J204707"
        strSQL = strSQL & ",tb1.J204801 as tb1_J204801"
        strSQL = strSQL & ",tb1.J204802 as tb1_J204802"
        strSQL = strSQL & ",tb1.J204803 as tb1_J204803"
        strSQL = strSQL & ",tb1.J204804 as tb1_J204804"
        strSQL = strSQL & ",tb1.J204805 as tb1_J204805"
        strSQL = strSQL & ",tb1.J204806 as tb1_J204806"
        strSQL = strSQL & ",tb1.J204807 as tb1_J204807"
        strSQL = strSQL & ",tb2.DIV as tb2_DIV"
        strSQL = strSQL & ",tb2.J0001 as tb2_J0001"
        strSQL = strSQL & ",tb2.J0002 as tb2_J0002"
        strSQL = strSQL & ",tb2.J0003 as tb2_J0003"
        strSQL = strSQL & ",tb2.J0004 as tb2_J0004"
        strSQL = strSQL & ",tb2.J0040 as tb2_J0040"
        strSQL = strSQL & ",tb2.J0041 as tb2_J0041"
        strSQL = strSQL & ",tb2.J0044 as tb2_J0044"
        strSQL = strSQL & ",tb2.J0045 as tb2_J0045"
        ' Because this is an inner join, JISY07031 rows with no matching work row are not touched.
        ' A JISY07031 row that matches several work rows comes back once for each of them.
        strSQL = strSQL & " from JISY07031 as tb1"
        strSQL = strSQL & " inner join JISY07WK as tb2"
        strSQL = strSQL & " on tb1.NENDO =  tb2.NENDO"
        strSQL = strSQL & " and tb1.TCD =  tb2.TCD"
        strSQL = strSQL & " and tb1.HCD =  tb2.HCD"
        strSQL = strSQL & "  where "
        ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber are written into
        ' the SQL as bare numbers.
        strSQL = strSQL & "tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  "
        strSQL = strSQL & "tb1.TCD =  " & PrefectureNumber.ToString() & "  "
        strSQL = strSQL & "and  "
        ' gikbn1 is placed in the SQL as a literal, so the test becomes "0 = 0" or "1 = 1" and
        ' selects a branch. With 0, only the insurer InsurerNumber is processed. With 1, every
        ' insurer in the prefecture whose 保険者マスタ SEL is 1 is processed. Any other value matches
        ' neither branch, so no rows are read and the method still returns True.
        strSQL = strSQL & "((tb1.HCD =  " & InsurerNumber.ToString() & "  "
        strSQL = strSQL & "and   " & gikbn1.ToString() & " = 0)"
        strSQL = strSQL & " or "
        strSQL = strSQL & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  "
        strSQL = strSQL & "and   " & gikbn1.ToString() & "= 1))"
        strSQL = strSQL & " and  "
        strSQL = strSQL & "tb1.NENDO = tb2.NENDO "
        strSQL = strSQL & " and  "
        strSQL = strSQL & "tb1.TCD = tb2.TCD "
        strSQL = strSQL & " and  "
        strSQL = strSQL & "tb1.HCD = tb2.HCD "
        strSQL = strSQL & " and  "
        ' Limiting the work row's DIV to 7 keeps the slot number within the 01 to 07 suffixes that
        ' the column groups have.
        strSQL = strSQL & "tb2.DIV <= 7  "
        strSQL = strSQL & " and  "
        strSQL = strSQL & "tb1.DIV = 01"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If (reader.HasRows = True) Then
                While (reader.Read() = True)
                    ' These three numeric values are cast directly. A DBNull in any of them raises
                    ' an exception, which stops the loop at that row and is rethrown.
                    Dim WK_J0041 As Decimal = CType(reader("tb2_J0041"), Decimal)
                    ' J0044 is rounded to 4 decimal places through _common.Round in ROUND_OFF mode
                    ' before it is stored. J0041 and J0045 are stored as read.
                    Dim WK_J0044 As Decimal = _common.Round(CType(reader("tb2_J0044"), Decimal), 4, enmRoundType.ROUND_OFF)
                    Dim WK_J0045 As Decimal = CType(reader("tb2_J0045"), Decimal)
                    strSQL = "UPDATE JISY07031 SET "
                    ' Single quotes are doubled so text values stay inside the SQL literal. The &
                    ' "" turns a DBNull into an empty string before Replace runs.
                    strSQL = strSQL & " NENDO =  " & "'" & Replace(reader("tb1_NENDO") & "", "'", "''") & "'"
                    ' The key columns and the J2042, J2047 and J2048 groups are written back with
                    ' the values just read from the same row, so the statement leaves them as they
                    ' were at read time.
                    strSQL = strSQL & ",TCD =  " & reader("tb1_TCD")
                    strSQL = strSQL & ",HCD =  " & reader("tb1_HCD")
                    strSQL = strSQL & ",DIV =  " & reader("tb1_DIV")
                    strSQL = strSQL & ",CHKKEY =  " & "'" & Replace(reader("tb1_CHKKEY") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J204201 =  " & reader("tb1_J204201")
                    strSQL = strSQL & ",J204202 =  " & reader("tb1_J204202")
                    strSQL = strSQL & ",J204203 =  " & reader("tb1_J204203")
                    strSQL = strSQL & ",J204204 =  " & reader("tb1_J204204")
                    strSQL = strSQL & ",J204205 =  " & reader("tb1_J204205")
                    strSQL = strSQL & ",J204206 =  " & reader("tb1_J204206")
                    strSQL = strSQL & ",J204207 =  " & reader("tb1_J204207")
                    strSQL = strSQL & ",J204701 =  " & reader("tb1_J204701")
                    strSQL = strSQL & ",J204702 =  " & reader("tb1_J204702")
                    strSQL = strSQL & ",J204703 =  " & reader("tb1_J204703")
                    strSQL = strSQL & ",J204704 =  " & reader("tb1_J204704")
                    strSQL = strSQL & ",J204705 =  " & reader("tb1_J204705")
                    strSQL = strSQL & ",J204706 =  " & reader("tb1_J204706")
                    strSQL = strSQL & ",J204707 =  " & reader("tb1_J204707")
                    strSQL = strSQL & ",J204801 =  " & reader("tb1_J204801")
                    strSQL = strSQL & ",J204802 =  " & reader("tb1_J204802")
                    strSQL = strSQL & ",J204803 =  " & reader("tb1_J204803")
                    strSQL = strSQL & ",J204804 =  " & reader("tb1_J204804")
                    strSQL = strSQL & ",J204805 =  " & reader("tb1_J204805")
                    strSQL = strSQL & ",J204806 =  " & reader("tb1_J204806")
                    strSQL = strSQL & ",J204807 =  " & reader("tb1_J204807")

                    ' gyoNo formatted with "d2" builds the column suffix. For example, a work row
                    ' with DIV 3 writes J200103, J200203, J200303, J200403, J204003, J204103,
                    ' J204403 and J204503. Each work row fills only its own slot, so several work
                    ' rows for one JISY07031 row fill several slots through separate UPDATEs.
                    Dim gyoNo As Integer = CType(reader("tb2_DIV"), Integer)
                    strSQL = strSQL & ",J2001" & gyoNo.ToString("d2") & "=" & "'" & Replace(reader("tb2_J0001") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J2002" & gyoNo.ToString("d2") & "=" & "'" & Replace(reader("tb2_J0002") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J2003" & gyoNo.ToString("d2") & "=" & "'" & Replace(reader("tb2_J0003") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J2004" & gyoNo.ToString("d2") & "=" & "'" & Replace(reader("tb2_J0004") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J2040" & gyoNo.ToString("d2") & "=" & "'" & Replace(reader("tb2_J0040") & "", "'", "''") & "'"
                    strSQL = strSQL & ",J2041" & gyoNo.ToString("d2") & "=" & WK_J0041
                    strSQL = strSQL & ",J2044" & gyoNo.ToString("d2") & "=" & WK_J0044
                    strSQL = strSQL & ",J2045" & gyoNo.ToString("d2") & "=" & WK_J0045
                    ' PKSEQ comes from the tb1 side of the pair, so the update goes to the
                    ' JISY07031 row that was joined, not to the work row.
                    strSQL = strSQL & " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' This line is reached after the loop ends, and also when the query returned no rows.
            result = True
        Catch ex As Exception
            ' The wrapper keeps the original exception as InnerException and puts the method name
            ' in front of its message.
            Throw New Exception("J06032更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every path, including failures, so it is released before
            ' any exception leaves the method.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return result

    End Function
#End Region

End Class
