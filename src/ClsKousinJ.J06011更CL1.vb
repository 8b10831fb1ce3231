' Clears the detail columns of selected JISY07011 rows for the current fiscal year and prefecture,
' keeping each row's key columns. J06011更CL1 first runs one SELECT to find the rows. For each row
' it reads, it builds and runs one UPDATE, matched on PKSEQ, while the reader is still open. The
' filter and the connection come from instance members: FiscalYear, PrefectureNumber,
' InsurerNumber and _database. The gikbn1 argument decides whether one insurer is targeted or
' every insurer flagged in 保険者マスタ.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "事業所DB　JISY07011　更新処理"
    ''' <summary>J06011更CL1</summary>
    Public Function J06011更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can test it even when ExecuteSql2 throws before a
        ' reader is assigned.
        Dim Reader As OdbcDataReader = Nothing
        ' Becomes True only after the loop finishes. Any exception leaves through the Catch as a
        ' new exception, so the method never returns this False value.
        Dim ret As Boolean = False
        Dim SqlCmd As String
        ' Every column gets a tb1_ alias. The loop reads back only tb1_PKSEQ, tb1_NENDO, tb1_TCD,
        ' tb1_HCD, tb1_DIV and tb1_CHKKEY by those alias names, so renaming an alias here means
        ' changing the matching Reader(...) lookup too.
        SqlCmd = "select "
        SqlCmd += " tb1.PKSEQ as tb1_PKSEQ"
        SqlCmd += ",tb1.NENDO as tb1_NENDO"
        SqlCmd += ",tb1.TUKI as tb1_TUKI"
        SqlCmd += ",tb1.TCD as tb1_TCD"
        SqlCmd += ",tb1.HCD as tb1_HCD"
        SqlCmd += ",tb1.DIV as tb1_DIV"
        SqlCmd += ",tb1.CHKKEY as tb1_CHKKEY"
        SqlCmd += ",tb1.J100101 as tb1_J100101"
        SqlCmd += ",tb1.J100102 as tb1_J100102"
        SqlCmd += ",tb1.J100103 as tb1_J100103"
        SqlCmd += ",tb1.J100104 as tb1_J100104"
        SqlCmd += ",tb1.J100105 as tb1_J100105"
        SqlCmd += ",tb1.J100106 as tb1_J100106"
        SqlCmd += ",tb1.J100107 as tb1_J100107"
        SqlCmd += ",tb1.J100108 as tb1_J100108"
        SqlCmd += ",tb1.J100109 as tb1_J100109"
        SqlCmd += ",tb1.J100201 as tb1_J100201"
        SqlCmd += ",tb1.J100202 as tb1_J100202"
        SqlCmd += ",tb1.J100203 as tb1_J100203"
        SqlCmd += ",tb1.J100204 as tb1_J100204"
        SqlCmd += ",tb1.J100205 as tb1_J100205"
        SqlCmd += ",tb1.J100206 as tb1_J100206"
        SqlCmd += ",tb1.J100207 as tb1_J100207"
        SqlCmd += ",tb1.J100208 as tb1_J100208"
        SqlCmd += ",tb1.J100209 as tb1_J100209"
        SqlCmd += ",tb1.J100301 as tb1_J100301"
        SqlCmd += ",tb1.J100302 as tb1_J100302"
        SqlCmd += ",tb1.J100303 as tb1_J100303"
        SqlCmd += ",tb1.J100304 as tb1_J100304"
        SqlCmd += ",tb1.J100305 as tb1_J100305"
        SqlCmd += ",tb1.J100306 as tb1_J100306"
        SqlCmd += ",tb1.J100307 as tb1_J100307"
        SqlCmd += ",tb1.J100308 as tb1_J100308"
        SqlCmd += ",tb1.J100309 as tb1_J100309"
        SqlCmd += ",tb1.J100401 as tb1_J100401"
        SqlCmd += ",tb1.J100402 as tb1_J100402"
        SqlCmd += ",tb1.J100403 as tb1_J100403"
        SqlCmd += ",tb1.J100404 as tb1_J100404"
        SqlCmd += ",tb1.J100405 as tb1_J100405"
        SqlCmd += ",tb1.J100406 as tb1_J100406"
        SqlCmd += ",tb1.J100407 as tb1_J100407"
        SqlCmd += ",tb1.J100408 as tb1_J100408"
        SqlCmd += ",tb1.J100409 as tb1_J100409"
        SqlCmd += ",tb1.J104001 as tb1_J104001"
        SqlCmd += ",tb1.J104002 as tb1_J104002"
        SqlCmd += ",tb1.J104003 as tb1_J104003"
        SqlCmd += ",tb1.J104004 as tb1_J104004"
        SqlCmd += ",tb1.J104005 as tb1_J104005"
        SqlCmd += ",tb1.J104006 as tb1_J104006"
        SqlCmd += ",tb1.J104007 as tb1_J104007"
        SqlCmd += ",tb1.J104008 as tb1_J104008"
        SqlCmd += ",tb1.J104009 as tb1_J104009"
        SqlCmd += ",tb1.J104101 as tb1_J104101"
        SqlCmd += ",tb1.J104102 as tb1_J104102"
        SqlCmd += ",tb1.J104103 as tb1_J104103"
        SqlCmd += ",tb1.J104104 as tb1_J104104"
        SqlCmd += ",tb1.J104105 as tb1_J104105"
        SqlCmd += ",tb1.J104106 as tb1_J104106"
        SqlCmd += ",tb1.J104107 as tb1_J104107"
        SqlCmd += ",tb1.J104108 as tb1_J104108"
        SqlCmd += ",tb1.J104109 as tb1_J104109"
        SqlCmd += ",tb1.J104401 as tb1_J104401"
        SqlCmd += ",tb1.J104402 as tb1_J104402"
        SqlCmd += ",tb1.J104403 as tb1_J104403"
        SqlCmd += ",tb1.J104404 as tb1_J104404"
        SqlCmd += ",tb1.J104405 as tb1_J104405"
        SqlCmd += ",tb1.J104406 as tb1_J104406"
        SqlCmd += ",tb1.J104407 as tb1_J104407"
        SqlCmd += ",tb1.J104408 as tb1_J104408"
        SqlCmd += ",tb1.J104409 as tb1_J104409"
        SqlCmd += ",tb1.J104501 as tb1_J104501"
        SqlCmd += ",tb1.J104502 as tb1_J104502"
        SqlCmd += ",tb1.J104503 as tb1_J104503"
        SqlCmd += ",tb1.J104504 as tb1_J104504"
        SqlCmd += ",tb1.J104505 as tb1_J104505"
        SqlCmd += ",tb1.J104506 as tb1_J104506"
        SqlCmd += ",tb1.J104507 as tb1_J104507"
        SqlCmd += ",tb1.J104508 as tb1_J104508"
        SqlCmd += ",tb1.J104509 as tb1_J104509"
        SqlCmd += ",tb1.J200101 as tb1_J200101"
        SqlCmd += ",tb1.J200102 as tb1_J200102"
        SqlCmd += ",tb1.J200103 as tb1_J200103"
        SqlCmd += ",tb1.J200104 as tb1_J200104"
        SqlCmd += ",tb1.J200105 as tb1_J200105"
        SqlCmd += ",tb1.J200106 as tb1_J200106"
        SqlCmd += ",tb1.J200107 as tb1_J200107"
        SqlCmd += ",tb1.J200108 as tb1_J200108"
        SqlCmd += ",tb1.J200109 as tb1_J200109"
        SqlCmd += ",tb1.J200201 as tb1_J200201"
        SqlCmd += ",tb1.J200202 as tb1_J200202"
        SqlCmd += ",tb1.J200203 as tb1_J200203"
        SqlCmd += ",tb1.J200204 as tb1_J200204"
        SqlCmd += ",tb1.J200205 as tb1_J200205"
        SqlCmd += ",tb1.J200206 as tb1_J200206"
        SqlCmd += ",tb1.J200207 as tb1_J200207"
        SqlCmd += ",tb1.J200208 as tb1_J200208"
        SqlCmd += ",tb1.J200209 as tb1_J200209"
        SqlCmd += ",tb1.J200301 as tb1_J200301"
        SqlCmd += ",tb1.J200302 as tb1_J200302"
        SqlCmd += ",tb1.J200303 as tb1_J200303"
        SqlCmd += ",tb1.J200304 as tb1_J200304"
        SqlCmd += ",tb1.J200305 as tb1_J200305"
        SqlCmd += ",tb1.J200306 as tb1_J200306"
        SqlCmd += ",tb1.J200307 as tb1_J200307"
        SqlCmd += ",tb1.J200308 as tb1_J200308"
        SqlCmd += ",tb1.J200309 as tb1_J200309"
        SqlCmd += ",tb1.J200401 as tb1_J200401"
        SqlCmd += ",tb1.J200402 as tb1_J200402"
        SqlCmd += ",tb1.J200403 as tb1_J200403"
        SqlCmd += ",tb1.J200404 as tb1_J200404"
        SqlCmd += ",tb1.J200405 as tb1_J200405"
        SqlCmd += ",tb1.J200406 as tb1_J200406"
        SqlCmd += ",tb1.J200407 as tb1_J200407"
        SqlCmd += ",tb1.J200408 as tb1_J200408"
        SqlCmd += ",tb1.J200409 as tb1_J200409"
        SqlCmd += ",tb1.J204001 as tb1_J204001"
        SqlCmd += ",tb1.J204002 as tb1_J204002"
        SqlCmd += ",tb1.J204003 as tb1_J204003"
        SqlCmd += ",tb1.J204004 as tb1_J204004"
        SqlCmd += ",tb1.J204005 as tb1_J204005"
        SqlCmd += ",tb1.J204006 as tb1_J204006"
        SqlCmd += ",tb1.J204007 as tb1_J204007"
        SqlCmd += ",tb1.J204008 as tb1_J204008"
        SqlCmd += ",tb1.J204009 as tb1_J204009"
        SqlCmd += ",tb1.J204101 as tb1_J204101"
        SqlCmd += ",tb1.J204102 as tb1_J204102"
        SqlCmd += ",tb1.J204103 as tb1_J204103"
        SqlCmd += ",tb1.J204104 as tb1_J204104"
        SqlCmd += ",tb1.J204105 as tb1_J204105"
        SqlCmd += ",tb1.J204106 as tb1_J204106"
        SqlCmd += ",tb1.J204107 as tb1_J204107"
        SqlCmd += ",tb1.J204108 as tb1_J204108"
        SqlCmd += ",tb1.J204109 as tb1_J204109"
        SqlCmd += ",tb1.J204401 as tb1_J204401"
        SqlCmd += ",tb1.J204402 as tb1_J204402"
        SqlCmd += ",tb1.J204403 as tb1_J204403"
        SqlCmd += ",tb1.J204404 as tb1_J204404"
        SqlCmd += ",tb1.J204405 as tb1_J204405"
        SqlCmd += ",tb1.J204406 as tb1_J204406"
        SqlCmd += ",tb1.J204407 as tb1_J204407"
        SqlCmd += ",tb1.J204408 as tb1_J204408"
        SqlCmd += ",tb1.J204409 as tb1_J204409"
        SqlCmd += ",tb1.J204501 as tb1_J204501"
        SqlCmd += ",tb1.J204502 as tb1_J204502"
        SqlCmd += ",tb1.J204503 as tb1_J204503"
        SqlCmd += ",tb1.J204504 as tb1_J204504"
        SqlCmd += ",tb1.J204505 as tb1_J204505"
        SqlCmd += ",tb1.J204506 as tb1_J204506"
        SqlCmd += ",tb1.J204507 as tb1_J204507"
        SqlCmd += ",tb1.J204508 as tb1_J204508"
        SqlCmd += ",tb1.J204509 as tb1_J204509"
        SqlCmd += " from JISY07011 as tb1"
        ' FiscalYear is quoted as a string literal, while TCD, HCD and gikbn1 are spliced in as
        ' bare numbers. The gikbn1 text appears on both sides of the OR, and this picks the
        ' branch. With InsurerNumber 301 and gikbn1 0, the first branch becomes "HCD = 301 and 0 =
        ' 0" and the second contains "0= 1", so only insurer 301 is cleared. With gikbn1 1, the
        ' first branch fails on "1 = 0", so a row is kept when its 保険者マスタ row (same TCD and HCD)
        ' has SEL = 1. If no master row matches, the subquery yields NULL, the comparison is not
        ' true, and the row is skipped. Any other gikbn1 value makes both branches false, so
        ' nothing is selected.
        SqlCmd += "  where tb1.NENDO =  '" & FiscalYear & "'" _
               & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
               & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
               & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
               & " TCD = tb1.TCD " _
               & " and " _
               & " HCD = tb1.HCD) " _
               & " = 1 " _
               & " and  " _
               & " " & gikbn1.ToString & "= 1))" _
               & "  and " _
                & " tb1.HCD between 300 and 887" _
               & "   and  tb1.DIV = 00 "
        ' Both the SELECT and every per-row UPDATE run inside this Try, so a failure in any one of
        ' them ends the loop at that row.
        Try
            ' The reader stays open for the whole loop, while _database.ExecuteSql runs the
            ' UPDATEs against the same table.
            Reader = _database.ExecuteSql2(SqlCmd)
            ' When no rows match, the loop is skipped and the method still reaches ret = True. An
            ' empty selection therefore counts as success.
            If Reader.HasRows Then
                While Reader.Read
                    ' SqlCmd is rebuilt from scratch for every row. The SELECT text is no longer
                    ' needed once the reader exists.
                    SqlCmd = "UPDATE JISY07011 SET "

                    ' NENDO, TCD, HCD and DIV are written back with the row's own values, so the
                    ' row's identity stays the same. NENDO is quoted like in the WHERE clause;
                    ' TCD, HCD and DIV are written unquoted.
                    SqlCmd += " NENDO =  '" & Reader("tb1_NENDO") & "'"
                    SqlCmd += ",TCD =  " & Reader("tb1_TCD")
                    SqlCmd += ",HCD =  " & Reader("tb1_HCD")
                    SqlCmd += ",DIV =  " & Reader("tb1_DIV")
                    ' CHKKEY is the only column copied from the row that has its quotes escaped.
                    ' Each single quote is doubled, so a value O'X becomes the literal 'O''X' and
                    ' the statement stays well formed.
                    SqlCmd += ",CHKKEY =  '" & Reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J1001xx through J1004xx groups and the J1040xx group, nine columns each,
                    ' are assigned an empty string literal.
                    SqlCmd += ",J100101 =  ''"
                    SqlCmd += ",J100102 =  ''"
                    SqlCmd += ",J100103 =  ''"
                    SqlCmd += ",J100104 =  ''"
                    SqlCmd += ",J100105 =  ''"
                    SqlCmd += ",J100106 =  ''"
                    SqlCmd += ",J100107 =  ''"
                    SqlCmd += ",J100108 =  ''"
                    SqlCmd += ",J100109 =  ''"
                    SqlCmd += ",J100201 =  ''"
                    SqlCmd += ",J100202 =  ''"
                    SqlCmd += ",J100203 =  ''"
                    SqlCmd += ",J100204 =  ''"
                    SqlCmd += ",J100205 =  ''"
                    SqlCmd += ",J100206 =  ''"
                    SqlCmd += ",J100207 =  ''"
                    SqlCmd += ",J100208 =  ''"
                    SqlCmd += ",J100209 =  ''"
                    SqlCmd += ",J100301 =  ''"
                    SqlCmd += ",J100302 =  ''"
                    SqlCmd += ",J100303 =  ''"
                    SqlCmd += ",J100304 =  ''"
                    SqlCmd += ",J100305 =  ''"
                    SqlCmd += ",J100306 =  ''"
                    SqlCmd += ",J100307 =  ''"
                    SqlCmd += ",J100308 =  ''"
                    SqlCmd += ",J100309 =  ''"
                    SqlCmd += ",J100401 =  ''"
                    SqlCmd += ",J100402 =  ''"
                    SqlCmd += ",J100403 =  ''"
                    SqlCmd += ",J100404 =  ''"
                    SqlCmd += ",J100405 =  ''"
                    SqlCmd += ",J100406 =  ''"
                    SqlCmd += ",J100407 =  ''"
                    SqlCmd += ",J100408 =  ''"
                    SqlCmd += ",J100409 =  ''"
                    SqlCmd += ",J104001 =  ''"
                    SqlCmd += ",J104002 =  ''"
                    SqlCmd += ",J104003 =  ''"
                    SqlCmd += ",J104004 =  ''"
                    SqlCmd += ",J104005 =  ''"
                    SqlCmd += ",J104006 =  ''"
                    SqlCmd += ",J104007 =  ''"
                    SqlCmd += ",J104008 =  ''"
                    SqlCmd += ",J104009 =  ''"
                    ' Here the J1041xx, J1044xx and J1045xx groups are reset instead.
                    ' Concatenating the Integer 0 puts a bare 0 into the SQL, not a quoted empty
                    ' string, so these columns get a numeric zero.
                    SqlCmd += ",J104101 =  " & 0
                    SqlCmd += ",J104102 =  " & 0
                    SqlCmd += ",J104103 =  " & 0
                    SqlCmd += ",J104104 =  " & 0
                    SqlCmd += ",J104105 =  " & 0
                    SqlCmd += ",J104106 =  " & 0
                    SqlCmd += ",J104107 =  " & 0
                    SqlCmd += ",J104108 =  " & 0
                    SqlCmd += ",J104109 =  " & 0
                    SqlCmd += ",J104401 =  " & 0
                    SqlCmd += ",J104402 =  " & 0
                    SqlCmd += ",J104403 =  " & 0
                    SqlCmd += ",J104404 =  " & 0
                    SqlCmd += ",J104405 =  " & 0
                    SqlCmd += ",J104406 =  " & 0
                    SqlCmd += ",J104407 =  " & 0
                    SqlCmd += ",J104408 =  " & 0
                    SqlCmd += ",J104409 =  " & 0
                    SqlCmd += ",J104501 =  " & 0
                    SqlCmd += ",J104502 =  " & 0
                    SqlCmd += ",J104503 =  " & 0
                    SqlCmd += ",J104504 =  " & 0
                    SqlCmd += ",J104505 =  " & 0
                    SqlCmd += ",J104506 =  " & 0
                    SqlCmd += ",J104507 =  " & 0
                    SqlCmd += ",J104508 =  " & 0
                    SqlCmd += ",J104509 =  " & 0
                    SqlCmd += ",J200101 =  ''"
                    SqlCmd += ",J200102 =  ''"
                    SqlCmd += ",J200103 =  ''"
                    SqlCmd += ",J200104 =  ''"
                    SqlCmd += ",J200105 =  ''"
                    SqlCmd += ",J200106 =  ''"
                    SqlCmd += ",J200107 =  ''"
                    SqlCmd += ",J200108 =  ''"
                    SqlCmd += ",J200109 =  ''"
                    SqlCmd += ",J200201 =  ''"
                    SqlCmd += ",J200202 =  ''"
                    SqlCmd += ",J200203 =  ''"
                    SqlCmd += ",J200204 =  ''"
                    SqlCmd += ",J200205 =  ''"
                    SqlCmd += ",J200206 =  ''"
                    SqlCmd += ",J200207 =  ''"
                    SqlCmd += ",J200208 =  ''"
                    SqlCmd += ",J200209 =  ''"
                    SqlCmd += ",J200301 =  ''"
                    SqlCmd += ",J200302 =  ''"
                    SqlCmd += ",J200303 =  ''"
                    SqlCmd += ",J200304 =  ''"
                    SqlCmd += ",J200305 =  ''"
                    SqlCmd += ",J200306 =  ''"
                    SqlCmd += ",J200307 =  ''"
                    SqlCmd += ",J200308 =  ''"
                    SqlCmd += ",J200309 =  ''"
                    SqlCmd += ",J200401 =  ''"
                    SqlCmd += ",J200402 =  ''"
                    SqlCmd += ",J200403 =  ''"
                    SqlCmd += ",J200404 =  ''"
                    SqlCmd += ",J200405 =  ''"
                    SqlCmd += ",J200406 =  ''"
                    SqlCmd += ",J200407 =  ''"
                    SqlCmd += ",J200408 =  ''"
                    SqlCmd += ",J200409 =  ''"
                    SqlCmd += ",J204001 =  ''"
                    SqlCmd += ",J204002 =  ''"
                    SqlCmd += ",J204003 =  ''"
                    SqlCmd += ",J204004 =  ''"
                    SqlCmd += ",J204005 =  ''"
                    SqlCmd += ",J204006 =  ''"
                    SqlCmd += ",J204007 =  ''"
                    SqlCmd += ",J204008 =  ''"
                    SqlCmd += ",J204009 =  ''"
                    ' J2041xx, J2044xx and J2045xx get the bare numeric 0, the same as J1041xx,
                    ' J1044xx and J1045xx above.
                    SqlCmd += ",J204101 =  " & 0
                    SqlCmd += ",J204102 =  " & 0
                    SqlCmd += ",J204103 =  " & 0
                    SqlCmd += ",J204104 =  " & 0
                    SqlCmd += ",J204105 =  " & 0
                    SqlCmd += ",J204106 =  " & 0
                    SqlCmd += ",J204107 =  " & 0
                    SqlCmd += ",J204108 =  " & 0
                    SqlCmd += ",J204109 =  " & 0
                    SqlCmd += ",J204401 =  " & 0
                    SqlCmd += ",J204402 =  " & 0
                    SqlCmd += ",J204403 =  " & 0
                    SqlCmd += ",J204404 =  " & 0
                    SqlCmd += ",J204405 =  " & 0
                    SqlCmd += ",J204406 =  " & 0
                    SqlCmd += ",J204407 =  " & 0
                    SqlCmd += ",J204408 =  " & 0
                    SqlCmd += ",J204409 =  " & 0
                    SqlCmd += ",J204501 =  " & 0
                    SqlCmd += ",J204502 =  " & 0
                    SqlCmd += ",J204503 =  " & 0
                    SqlCmd += ",J204504 =  " & 0
                    SqlCmd += ",J204505 =  " & 0
                    SqlCmd += ",J204506 =  " & 0
                    SqlCmd += ",J204507 =  " & 0
                    SqlCmd += ",J204508 =  " & 0
                    SqlCmd += ",J204509 =  " & 0
                    ' Matching on PKSEQ limits each UPDATE to the single row just read. The key
                    ' columns set above therefore change nothing, because they hold the same
                    ' values the row already has.
                    SqlCmd += " where PKSEQ = " & Reader("tb1_PKSEQ") & ";"
                    ' Each row is updated as its own statement. This method opens no transaction,
                    ' so rows already updated stay changed if a later row's statement throws,
                    ' unless a caller rolls them back.
                    _database.ExecuteSql(SqlCmd)
                End While
            End If
            ' Reached only after every selected row has had its UPDATE run without an exception.
            ret = True
        Catch ex As Exception
            ' The method name is put in front of the database message, and the original exception
            ' is kept as InnerException for callers that need the underlying error details.
            Throw New Exception("J06011更CL1 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, so the reader from ExecuteSql2 is
            ' released even when an UPDATE fails partway through the rows.
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
        ' True on normal completion, including when zero rows were selected.
        Return ret
    End Function
#End Region

End Class
