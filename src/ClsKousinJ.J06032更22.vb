' Resets selected rows of the JISY07031 table for the current fiscal year and prefecture. It first
' reads the matching rows with one SELECT, then issues one UPDATE per row keyed by PKSEQ. Some
' column groups are blanked or zeroed, others are written back with their read values. The
' FiscalYear, PrefectureNumber, InsurerNumber and _database members set the scope and supply the
' connection, so they must be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "ＪＩＳ配列"
    ''' <summary>
    ''' gikbn1 chooses the scope: 0 touches only the row for InsurerNumber, 1 touches every insurer
    ''' in the prefecture whose 保険者マスタ SEL is 1, and any other value matches nothing, so the
    ''' function returns True without updating. Exceptions are rethrown with the function name
    ''' prefixed, so False is returned only if an exception escapes.
    ''' </summary>
    Public Function J06032更22(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a
        ' reader.
        Dim rJ線09 As Odbc.OdbcDataReader = Nothing
        J06032更22 = False
        ' The aliased tb1_ names are the keys the update loop uses to read values back.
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
        strSQL &= ",tb1.J200201 as tb1_J200201"
        strSQL &= ",tb1.J200202 as tb1_J200202"
        strSQL &= ",tb1.J200203 as tb1_J200203"
        strSQL &= ",tb1.J200204 as tb1_J200204"
        strSQL &= ",tb1.J200205 as tb1_J200205"
        strSQL &= ",tb1.J200206 as tb1_J200206"
        strSQL &= ",tb1.J200207 as tb1_J200207"
        strSQL &= ",tb1.J200301 as tb1_J200301"
        strSQL &= ",tb1.J200302 as tb1_J200302"
        strSQL &= ",tb1.J200303 as tb1_J200303"
        strSQL &= ",tb1.J200304 as tb1_J200304"
        strSQL &= ",tb1.J200305 as tb1_J200305"
        strSQL &= ",tb1.J200306 as tb1_J200306"
        strSQL &= ",tb1.J200307 as tb1_J200307"
        strSQL &= ",tb1.J200401 as tb1_J200401"
        strSQL &= ",tb1.J200402 as tb1_J200402"
        strSQL &= ",tb1.J200403 as tb1_J200403"
        strSQL &= ",tb1.J200404 as tb1_J200404"
        strSQL &= ",tb1.J200405 as tb1_J200405"
        strSQL &= ",tb1.J200406 as tb1_J200406"
        strSQL &= ",tb1.J200407 as tb1_J200407"
        strSQL &= ",tb1.J204001 as tb1_J204001"
        strSQL &= ",tb1.J204002 as tb1_J204002"
        strSQL &= ",tb1.J204003 as tb1_J204003"
        strSQL &= ",tb1.J204004 as tb1_J204004"
        strSQL &= ",tb1.J204005 as tb1_J204005"
        strSQL &= ",tb1.J204006 as tb1_J204006"
        strSQL &= ",tb1.J204007 as tb1_J204007"
        strSQL &= ",tb1.J204101 as tb1_J204101"
        strSQL &= ",tb1.J204102 as tb1_J204102"
        strSQL &= ",tb1.J204103 as tb1_J204103"
        strSQL &= ",tb1.J204104 as tb1_J204104"
        strSQL &= ",tb1.J204105 as tb1_J204105"
        strSQL &= ",tb1.J204106 as tb1_J204106"
        strSQL &= ",tb1.J204107 as tb1_J204107"
        strSQL &= ",tb1.J204201 as tb1_J204201"
        strSQL &= ",tb1.J204202 as tb1_J204202"
        strSQL &= ",tb1.J204203 as tb1_J204203"
        strSQL &= ",tb1.J204204 as tb1_J204204"
        strSQL &= ",tb1.J204205 as tb1_J204205"
        strSQL &= ",tb1.J204206 as tb1_J204206"
        strSQL &= ",tb1.J204207 as tb1_J204207"
        strSQL &= ",tb1.J204401 as tb1_J204401"
        strSQL &= ",tb1.J204402 as tb1_J204402"
        strSQL &= ",tb1.J204403 as tb1_J204403"
        strSQL &= ",tb1.J204404 as tb1_J204404"
        strSQL &= ",tb1.J204405 as tb1_J204405"
        strSQL &= ",tb1.J204406 as tb1_J204406"
        strSQL &= ",tb1.J204407 as tb1_J204407"
        strSQL &= ",tb1.J204501 as tb1_J204501"
        strSQL &= ",tb1.J204502 as tb1_J204502"
        strSQL &= ",tb1.J204503 as tb1_J204503"
        strSQL &= ",tb1.J204504 as tb1_J204504"
        strSQL &= ",tb1.J204505 as tb1_J204505"
        strSQL &= ",tb1.J204506 as tb1_J204506"
        strSQL &= ",tb1.J204507 as tb1_J204507"
        strSQL &= ",tb1.J204701 as tb1_J204701"
        strSQL &= ",tb1.J204702 as tb1_J204702"
        strSQL &= ",tb1.J204703 as tb1_J204703"
        strSQL &= ",tb1.J204704 as tb1_J204704"
        strSQL &= ",tb1.J204705 as tb1_J204705"
        strSQL &= ",tb1.J204706 as tb1_J204706"
        strSQL &= ",tb1.J204707 as tb1_J204707"
        strSQL &= ",tb1.J204801 as tb1_J204801"
        strSQL &= ",tb1.J204802 as tb1_J204802"
        strSQL &= ",tb1.J204803 as tb1_J204803"
        strSQL &= ",tb1.J204804 as tb1_J204804"
        strSQL &= ",tb1.J204805 as tb1_J204805"
        strSQL &= ",tb1.J204806 as tb1_J204806"
        strSQL &= ",tb1.J204807 as tb1_J204807"
        strSQL &= " from JISY07031 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared as bare numbers.
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        strSQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is pasted into the SQL as a constant test, so the database picks the branch. With
        ' gikbn1 = 0 this branch reads "HCD = n and 0 = 0" and the other branch's "0= 1" is false.
        ' With gikbn1 = 1 the reverse holds.
        strSQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        strSQL &= " or "
        ' The subquery looks up SEL in 保険者マスタ for the row's own TCD/HCD. If no master row matches,
        ' it yields NULL and the row is left out. The trailing DIV = 01 is a numeric literal, so
        ' DIV is compared against 1 and applies to both branches.
        strSQL &= "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD" & "  and " & " HCD = tb1.HCD" & ")" & "  = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) " & " and " & " tb1.DIV = 01 "
        Try
            ' ExecuteSql2's result is cast to an ODBC reader, so _database must return one for
            ' this query.
            rJ線09 = CType(_database.ExecuteSql2(strSQL), Odbc.OdbcDataReader)

            Dim msg As String
            ' With no matching rows the loop is skipped and the function still reports success.
            If (rJ線09.HasRows = True) Then
                While rJ線09.Read
                    ' Each row gets its own statement built from scratch, and the row is run
                    ' before the next Read.
                    msg = "UPDATE JISY07031 SET "
                    ' The key columns are rewritten with the values just read, so they stay
                    ' unchanged. NENDO and CHKKEY are quoted, and TCD, HCD and DIV are inserted
                    ' bare.
                    msg += " NENDO =  " & "'" & rJ線09("tb1_NENDO") & "'"
                    msg += ",TCD =  " & rJ線09("tb1_TCD")
                    msg += ",HCD =  " & rJ線09("tb1_HCD")
                    msg += ",DIV =  " & rJ線09("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled so the value stays a valid SQL string
                    ' literal.
                    msg += ",CHKKEY =  " & "'" & rJ線09("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J2001xx to J2004xx and J2040xx groups are cleared to empty strings.
                    msg += ",J200101 =  " & "''"
                    msg += ",J200102 =  " & "''"
                    msg += ",J200103 =  " & "''"
                    msg += ",J200104 =  " & "''"
                    msg += ",J200105 =  " & "''"
                    msg += ",J200106 =  " & "''"
                    msg += ",J200107 =  " & "''"
                    msg += ",J200201 =  " & "''"
                    msg += ",J200202 =  " & "''"
                    msg += ",J200203 =  " & "''"
                    msg += ",J200204 =  " & "''"
                    msg += ",J200205 =  " & "''"
                    msg += ",J200206 =  " & "''"
                    msg += ",J200207 =  " & "''"
                    msg += ",J200301 =  " & "''"
                    msg += ",J200302 =  " & "''"
                    msg += ",J200303 =  " & "''"
                    msg += ",J200304 =  " & "''"
                    msg += ",J200305 =  " & "''"
                    msg += ",J200306 =  " & "''"
                    msg += ",J200307 =  " & "''"
                    msg += ",J200401 =  " & "''"
                    msg += ",J200402 =  " & "''"
                    msg += ",J200403 =  " & "''"
                    msg += ",J200404 =  " & "''"
                    msg += ",J200405 =  " & "''"
                    msg += ",J200406 =  " & "''"
                    msg += ",J200407 =  " & "''"
                    msg += ",J204001 =  " & "''"
                    msg += ",J204002 =  " & "''"
                    msg += ",J204003 =  " & "''"
                    msg += ",J204004 =  " & "''"
                    msg += ",J204005 =  " & "''"
                    msg += ",J204006 =  " & "''"
                    msg += ",J204007 =  " & "''"
                    ' The J2041xx group is reset to zero.
                    msg += ",J204101 =  " & 0
                    msg += ",J204102 =  " & 0
                    msg += ",J204103 =  " & 0
                    msg += ",J204104 =  " & 0
                    msg += ",J204105 =  " & 0
                    msg += ",J204106 =  " & 0
                    msg += ",J204107 =  " & 0
                    ' The J2042xx group is written back with the values read, so it keeps its
                    ' contents. The values are inserted unquoted, so they must render as numeric
                    ' literals.
                    msg += ",J204201 =  " & rJ線09("tb1_J204201")
                    msg += ",J204202 =  " & rJ線09("tb1_J204202")
                    msg += ",J204203 =  " & rJ線09("tb1_J204203")
                    msg += ",J204204 =  " & rJ線09("tb1_J204204")
                    msg += ",J204205 =  " & rJ線09("tb1_J204205")
                    msg += ",J204206 =  " & rJ線09("tb1_J204206")
                    msg += ",J204207 =  " & rJ線09("tb1_J204207")
                    ' The J2044xx and J2045xx groups are reset to zero as well.
                    msg += ",J204401 =  " & 0
                    msg += ",J204402 =  " & 0
                    msg += ",J204403 =  " & 0
                    msg += ",J204404 =  " & 0
                    msg += ",J204405 =  " & 0
                    msg += ",J204406 =  " & 0
                    msg += ",J204407 =  " & 0
                    msg += ",J204501 =  " & 0
                    msg += ",J204502 =  " & 0
                    msg += ",J204503 =  " & 0
                    msg += ",J204504 =  " & 0
                    msg += ",J204505 =  " & 0
                    msg += ",J204506 =  " & 0
                    msg += ",J204507 =  " & 0
                    ' The J2047xx and J2048xx groups are copied back unchanged, like J2042xx.
                    msg += ",J204701 =  " & rJ線09("tb1_J204701")
                    msg += ",J204702 =  " & rJ線09("tb1_J204702")
                    msg += ",J204703 =  " & rJ線09("tb1_J204703")
                    msg += ",J204704 =  " & rJ線09("tb1_J204704")
                    msg += ",J204705 =  " & rJ線09("tb1_J204705")
                    msg += ",J204706 =  " & rJ線09("tb1_J204706")
                    msg += ",J204707 =  " & rJ線09("tb1_J204707")
                    msg += ",J204801 =  " & rJ線09("tb1_J204801")
                    msg += ",J204802 =  " & rJ線09("tb1_J204802")
                    msg += ",J204803 =  " & rJ線09("tb1_J204803")
                    msg += ",J204804 =  " & rJ線09("tb1_J204804")
                    msg += ",J204805 =  " & rJ線09("tb1_J204805")
                    msg += ",J204806 =  " & rJ線09("tb1_J204806")
                    msg += ",J204807 =  " & rJ線09("tb1_J204807")
                    ' PKSEQ limits each UPDATE to the single row that was read.
                    msg += " where PKSEQ = " & rJ線09("tb1_PKSEQ") & ";"
                    ' The update runs while the reader is still open, so _database must allow a
                    ' second command during an active read.
                    _database.ExecuteSql(msg)
                End While
            End If

            ' Reached only after every row has been updated. An exception on any row stops the
            ' loop, and earlier updates are not undone here.
            J06032更22 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed to
            ' show which routine failed.
            Throw New Exception("J06032更22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure, and the null check covers a
            ' failure inside ExecuteSql2.
            If rJ線09 IsNot Nothing Then rJ線09.Dispose()

        End Try


    End Function

#End Region


End Class
