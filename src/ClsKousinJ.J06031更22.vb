Partial Public Class ClsKousinJ

#Region " 第4章  第2節 データチェックモジュール "
#Region " Ｊ06031更22 口座情報被保険者データ第3号・第4号（被保険者台帳） "
    '-----------------------------------------------------------------------
    ' 機能：Ｊ06031更22 口座情報被保険者データ第3号・第4号（被保険者台帳）
    '-----------------------------------------------------------------------
    Public Function J06031更22(ByVal gikbn1 As Integer) As Boolean

        ' dr is declared before the Try and starts as Nothing so that the Finally block can test
        ' it; if ExecuteSql2 throws before returning a reader, dr stays Nothing and Dispose is
        ' skipped.
        Dim dr As Odbc.OdbcDataReader = Nothing

        ' Every path that returns normally sets this to True first, while any failure leaves
        ' through the Throw in Catch, so a caller sees either True or an exception.
        Dim result As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the update loop reads values by those
        ' aliases. Renaming a column here means renaming its dr.Item key too.
        Dim SQLstr As String = "select "
        ' PKSEQ is the value the WHERE clause of each UPDATE uses to pick the row, so it must stay
        ' in this list and keep its tb1_PKSEQ alias.
        SQLstr += " tb1.PKSEQ as tb1_PKSEQ"
        SQLstr += ",tb1.NENDO as tb1_NENDO"
        ' TUKI does not appear in the UPDATE's SET list, so whatever is stored in it stays as it
        ' is after the update.
        SQLstr += ",tb1.TUKI as tb1_TUKI"
        SQLstr += ",tb1.TCD as tb1_TCD"
        SQLstr += ",tb1.HCD as tb1_HCD"
        SQLstr += ",tb1.DIV as tb1_DIV"
        SQLstr += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLstr += ",tb1.J200101 as tb1_J200101"
        SQLstr += ",tb1.J200102 as tb1_J200102"
        SQLstr += ",tb1.J200103 as tb1_J200103"
        SQLstr += ",tb1.J200104 as tb1_J200104"
        SQLstr += ",tb1.J200105 as tb1_J200105"
        SQLstr += ",tb1.J200106 as tb1_J200106"
        SQLstr += ",tb1.J200107 as tb1_J200107"
        SQLstr += ",tb1.J200108 as tb1_J200108"
        SQLstr += ",tb1.J200109 as tb1_J200109"
        SQLstr += ",tb1.J200201 as tb1_J200201"
        SQLstr += ",tb1.J200202 as tb1_J200202"
        SQLstr += ",tb1.J200203 as tb1_J200203"
        SQLstr += ",tb1.J200204 as tb1_J200204"
        SQLstr += ",tb1.J200205 as tb1_J200205"
        SQLstr += ",tb1.J200206 as tb1_J200206"
        SQLstr += ",tb1.J200207 as tb1_J200207"
        SQLstr += ",tb1.J200208 as tb1_J200208"
        SQLstr += ",tb1.J200209 as tb1_J200209"
        SQLstr += ",tb1.J200301 as tb1_J200301"
        SQLstr += ",tb1.J200302 as tb1_J200302"
        SQLstr += ",tb1.J200303 as tb1_J200303"
        SQLstr += ",tb1.J200304 as tb1_J200304"
        SQLstr += ",tb1.J200305 as tb1_J200305"
        SQLstr += ",tb1.J200306 as tb1_J200306"
        SQLstr += ",tb1.J200307 as tb1_J200307"
        SQLstr += ",tb1.J200308 as tb1_J200308"
        SQLstr += ",tb1.J200309 as tb1_J200309"
        SQLstr += ",tb1.J200401 as tb1_J200401"
        SQLstr += ",tb1.J200402 as tb1_J200402"
        SQLstr += ",tb1.J200403 as tb1_J200403"
        SQLstr += ",tb1.J200404 as tb1_J200404"
        SQLstr += ",tb1.J200405 as tb1_J200405"
        SQLstr += ",tb1.J200406 as tb1_J200406"
        SQLstr += ",tb1.J200407 as tb1_J200407"
        SQLstr += ",tb1.J200408 as tb1_J200408"
        SQLstr += ",tb1.J200409 as tb1_J200409"
        SQLstr += ",tb1.J204001 as tb1_J204001"
        SQLstr += ",tb1.J204002 as tb1_J204002"
        SQLstr += ",tb1.J204003 as tb1_J204003"
        SQLstr += ",tb1.J204004 as tb1_J204004"
        SQLstr += ",tb1.J204005 as tb1_J204005"
        SQLstr += ",tb1.J204006 as tb1_J204006"
        SQLstr += ",tb1.J204007 as tb1_J204007"
        SQLstr += ",tb1.J204008 as tb1_J204008"
        SQLstr += ",tb1.J204009 as tb1_J204009"
        SQLstr += ",tb1.J204101 as tb1_J204101"
        SQLstr += ",tb1.J204102 as tb1_J204102"
        SQLstr += ",tb1.J204103 as tb1_J204103"
        SQLstr += ",tb1.J204104 as tb1_J204104"
        SQLstr += ",tb1.J204105 as tb1_J204105"
        SQLstr += ",tb1.J204106 as tb1_J204106"
        SQLstr += ",tb1.J204107 as tb1_J204107"
        SQLstr += ",tb1.J204108 as tb1_J204108"
        SQLstr += ",tb1.J204109 as tb1_J204109"
        ' J2042xx is one of the three groups whose read values are copied back into the UPDATE, so
        ' these nine aliases must match the dr.Item keys used there.
        SQLstr += ",tb1.J204201 as tb1_J204201"
        SQLstr += ",tb1.J204202 as tb1_J204202"
        SQLstr += ",tb1.J204203 as tb1_J204203"
        SQLstr += ",tb1.J204204 as tb1_J204204"
        SQLstr += ",tb1.J204205 as tb1_J204205"
        SQLstr += ",tb1.J204206 as tb1_J204206"
        SQLstr += ",tb1.J204207 as tb1_J204207"
        SQLstr += ",tb1.J204208 as tb1_J204208"
        SQLstr += ",tb1.J204209 as tb1_J204209"
        SQLstr += ",tb1.J204401 as tb1_J204401"
        SQLstr += ",tb1.J204402 as tb1_J204402"
        SQLstr += ",tb1.J204403 as tb1_J204403"
        SQLstr += ",tb1.J204404 as tb1_J204404"
        SQLstr += ",tb1.J204405 as tb1_J204405"
        SQLstr += ",tb1.J204406 as tb1_J204406"
        SQLstr += ",tb1.J204407 as tb1_J204407"
        SQLstr += ",tb1.J204408 as tb1_J204408"
        SQLstr += ",tb1.J204409 as tb1_J204409"
        SQLstr += ",tb1.J204501 as tb1_J204501"
        SQLstr += ",tb1.J204502 as tb1_J204502"
        SQLstr += ",tb1.J204503 as tb1_J204503"
        SQLstr += ",tb1.J204504 as tb1_J204504"
        SQLstr += ",tb1.J204505 as tb1_J204505"
        SQLstr += ",tb1.J204506 as tb1_J204506"
        SQLstr += ",tb1.J204507 as tb1_J204507"
        SQLstr += ",tb1.J204508 as tb1_J204508"
        SQLstr += ",tb1.J204509 as tb1_J204509"
        ' J2047xx and J2048xx are also copied back from the reader, so together with J2042xx they
        ' are the only J columns whose stored values survive the update.
        SQLstr += ",tb1.J204701 as tb1_J204701"
        SQLstr += ",tb1.J204702 as tb1_J204702"
        SQLstr += ",tb1.J204703 as tb1_J204703"
        SQLstr += ",tb1.J204704 as tb1_J204704"
        SQLstr += ",tb1.J204705 as tb1_J204705"
        SQLstr += ",tb1.J204706 as tb1_J204706"
        SQLstr += ",tb1.J204707 as tb1_J204707"
        SQLstr += ",tb1.J204708 as tb1_J204708"
        SQLstr += ",tb1.J204709 as tb1_J204709"
        SQLstr += ",tb1.J204801 as tb1_J204801"
        SQLstr += ",tb1.J204802 as tb1_J204802"
        SQLstr += ",tb1.J204803 as tb1_J204803"
        SQLstr += ",tb1.J204804 as tb1_J204804"
        SQLstr += ",tb1.J204805 as tb1_J204805"
        SQLstr += ",tb1.J204806 as tb1_J204806"
        SQLstr += ",tb1.J204807 as tb1_J204807"
        SQLstr += ",tb1.J204808 as tb1_J204808"
        SQLstr += ",tb1.J204809 as tb1_J204809"
        ' The alias tb1 is needed by the WHERE clause appended next, whose subquery on 保険者マスタ
        ' refers to tb1.TCD and tb1.HCD for the current row.
        SQLstr += " from JISY07031 as tb1"

        ' gikbn1 = 0 limits the rows to InsurerNumber; gikbn1 = 1 takes every insurer whose 保険者マスタ
        ' row for the same TCD and HCD has SEL = 1. Any other value matches no row, and the
        ' function still returns True.
        SQLstr += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  " _
                & "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
                & "or " _
                & "( " _
                & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and   " & gikbn1.ToString & "= 1" _
                & ")) " _
                & " and " _
                & " tb1.DIV = 00 "

        ' Everything from running the query to disposing the reader is inside one Try, so a
        ' failure in the SELECT, in a Read or in any UPDATE ends up in the same Catch.
        Try
            ' ExecuteSql2 returns an OdbcDataReader over the matched rows, which is read forward
            ' only, one row per call to Read.
            dr = _database.ExecuteSql2(SQLstr)
            ' When the query matched nothing, the loop is skipped and control goes straight to
            ' setting the result to True.
            If dr.HasRows Then
                ' Read moves to the next matched row and returns False after the last one, which
                ' ends the loop; values from dr.Item refer to the row Read just moved to.
                Do While dr.Read
                    ' Each row read gets its own UPDATE, keyed by PKSEQ. The reader stays open
                    ' while these statements run on the same _database object.
                    SQLstr = "UPDATE JISY07031 SET "

                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row keeps its keys.
                    SQLstr += " NENDO =  '" & ToSqlLiteralText(dr.Item("tb1_NENDO")) & "'"

                    ' TCD and HCD are concatenated without quotes, so each read value is placed in
                    ' the SQL as a bare literal; for example a TCD of 13 adds ",TCD =  13".
                    SQLstr += ",TCD =  " & dr.Item("tb1_TCD")
                    SQLstr += ",HCD =  " & dr.Item("tb1_HCD")
                    ' The WHERE clause of the SELECT only admits rows whose DIV equals 00, so the
                    ' value written back here is the one that passed that filter.
                    SQLstr += ",DIV =  " & dr.Item("tb1_DIV")
                    ' CHKKEY goes through ToSqlLiteralText and is wrapped in quotes, so it is
                    ' written back as text with any quote inside it doubled, in the same way as
                    ' NENDO.
                    SQLstr += ",CHKKEY =  '" & ToSqlLiteralText(dr.Item("tb1_CHKKEY")) & "'"
                    ' The text groups J2001xx to J2004xx and J2040xx are set to empty strings.
                    SQLstr += ",J200101 =  ''"
                    SQLstr += ",J200102 =  ''"
                    SQLstr += ",J200103 =  ''"
                    SQLstr += ",J200104 =  ''"
                    SQLstr += ",J200105 =  ''"
                    SQLstr += ",J200106 =  ''"
                    SQLstr += ",J200107 =  ''"
                    SQLstr += ",J200108 =  ''"
                    SQLstr += ",J200109 =  ''"
                    SQLstr += ",J200201 =  ''"
                    SQLstr += ",J200202 =  ''"
                    SQLstr += ",J200203 =  ''"
                    SQLstr += ",J200204 =  ''"
                    SQLstr += ",J200205 =  ''"
                    SQLstr += ",J200206 =  ''"
                    SQLstr += ",J200207 =  ''"
                    SQLstr += ",J200208 =  ''"
                    SQLstr += ",J200209 =  ''"
                    SQLstr += ",J200301 =  ''"
                    SQLstr += ",J200302 =  ''"
                    SQLstr += ",J200303 =  ''"
                    SQLstr += ",J200304 =  ''"
                    SQLstr += ",J200305 =  ''"
                    SQLstr += ",J200306 =  ''"
                    SQLstr += ",J200307 =  ''"
                    SQLstr += ",J200308 =  ''"
                    SQLstr += ",J200309 =  ''"
                    SQLstr += ",J200401 =  ''"
                    SQLstr += ",J200402 =  ''"
                    SQLstr += ",J200403 =  ''"
                    SQLstr += ",J200404 =  ''"
                    SQLstr += ",J200405 =  ''"
                    SQLstr += ",J200406 =  ''"
                    SQLstr += ",J200407 =  ''"
                    SQLstr += ",J200408 =  ''"
                    SQLstr += ",J200409 =  ''"
                    ' J2040xx belongs to the cleared text group, so each of these nine columns
                    ' becomes an empty string whatever the row held before.
                    SQLstr += ",J204001 =  ''"
                    SQLstr += ",J204002 =  ''"
                    SQLstr += ",J204003 =  ''"
                    SQLstr += ",J204004 =  ''"
                    SQLstr += ",J204005 =  ''"
                    SQLstr += ",J204006 =  ''"
                    SQLstr += ",J204007 =  ''"
                    SQLstr += ",J204008 =  ''"
                    SQLstr += ",J204009 =  ''"
                    ' The numeric groups J2041xx, J2044xx and J2045xx are set to 0.
                    SQLstr += ",J204101 =  " & 0
                    ' Concatenating the Integer 0 converts it to the text 0, so this line adds
                    ' ",J204102 =  0" to the statement.
                    SQLstr += ",J204102 =  " & 0
                    SQLstr += ",J204103 =  " & 0
                    SQLstr += ",J204104 =  " & 0
                    SQLstr += ",J204105 =  " & 0
                    SQLstr += ",J204106 =  " & 0
                    SQLstr += ",J204107 =  " & 0
                    SQLstr += ",J204108 =  " & 0
                    SQLstr += ",J204109 =  " & 0
                    ' J2042xx, J2047xx and J2048xx are written back unchanged. Their values are
                    ' added without quotes, so these columns are treated as numbers.
                    SQLstr += ",J204201 =  " & dr.Item("tb1_J204201")
                    ' Traced with a stored value of 15, this line adds ",J204202 =  15", so the
                    ' column keeps the number it already had.
                    SQLstr += ",J204202 =  " & dr.Item("tb1_J204202")
                    SQLstr += ",J204203 =  " & dr.Item("tb1_J204203")
                    SQLstr += ",J204204 =  " & dr.Item("tb1_J204204")
                    SQLstr += ",J204205 =  " & dr.Item("tb1_J204205")
                    SQLstr += ",J204206 =  " & dr.Item("tb1_J204206")
                    SQLstr += ",J204207 =  " & dr.Item("tb1_J204207")
                    SQLstr += ",J204208 =  " & dr.Item("tb1_J204208")
                    SQLstr += ",J204209 =  " & dr.Item("tb1_J204209")
                    ' The SET list alternates between groups that are reset and groups that are
                    ' kept; each column is named only once, so the order of these items does not
                    ' change the outcome.
                    SQLstr += ",J204401 =  " & 0
                    SQLstr += ",J204402 =  " & 0
                    SQLstr += ",J204403 =  " & 0
                    SQLstr += ",J204404 =  " & 0
                    SQLstr += ",J204405 =  " & 0
                    SQLstr += ",J204406 =  " & 0
                    SQLstr += ",J204407 =  " & 0
                    SQLstr += ",J204408 =  " & 0
                    SQLstr += ",J204409 =  " & 0
                    ' J2045xx is the last of the groups reset to 0; after it come only the columns
                    ' copied back from the reader.
                    SQLstr += ",J204501 =  " & 0
                    SQLstr += ",J204502 =  " & 0
                    SQLstr += ",J204503 =  " & 0
                    SQLstr += ",J204504 =  " & 0
                    SQLstr += ",J204505 =  " & 0
                    SQLstr += ",J204506 =  " & 0
                    SQLstr += ",J204507 =  " & 0
                    SQLstr += ",J204508 =  " & 0
                    SQLstr += ",J204509 =  " & 0
                    ' J2047xx is copied back exactly like J2042xx, with no quotes, so the read
                    ' value lands in the SQL as a bare literal.
                    SQLstr += ",J204701 =  " & dr.Item("tb1_J204701")
                    SQLstr += ",J204702 =  " & dr.Item("tb1_J204702")
                    SQLstr += ",J204703 =  " & dr.Item("tb1_J204703")
                    SQLstr += ",J204704 =  " & dr.Item("tb1_J204704")
                    SQLstr += ",J204705 =  " & dr.Item("tb1_J204705")
                    SQLstr += ",J204706 =  " & dr.Item("tb1_J204706")
                    SQLstr += ",J204707 =  " & dr.Item("tb1_J204707")
                    SQLstr += ",J204708 =  " & dr.Item("tb1_J204708")
                    SQLstr += ",J204709 =  " & dr.Item("tb1_J204709")
                    ' J2048xx is the last SET item and the WHERE clause follows it directly, so no
                    ' comma comes before WHERE; any column added to the SET list must go before
                    ' this group's last line or take its own leading comma.
                    SQLstr += ",J204801 =  " & dr.Item("tb1_J204801")
                    SQLstr += ",J204802 =  " & dr.Item("tb1_J204802")
                    SQLstr += ",J204803 =  " & dr.Item("tb1_J204803")
                    SQLstr += ",J204804 =  " & dr.Item("tb1_J204804")
                    SQLstr += ",J204805 =  " & dr.Item("tb1_J204805")
                    SQLstr += ",J204806 =  " & dr.Item("tb1_J204806")
                    SQLstr += ",J204807 =  " & dr.Item("tb1_J204807")
                    SQLstr += ",J204808 =  " & dr.Item("tb1_J204808")
                    SQLstr += ",J204809 =  " & dr.Item("tb1_J204809")
                    ' PKSEQ alone picks the row, so the key columns set above do not narrow the
                    ' update.
                    SQLstr += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as its row has been read; if one fails, the loop
                    ' stops there, control moves to Catch, and rows after it are not updated by
                    ' this call.
                    _database.ExecuteSql(SQLstr)
                Loop
            End If
            ' The result is True whenever no exception occurs, including when no rows matched.
            result = True
            ' Return inside the Try still runs the Finally block before the value reaches the
            ' caller, so the reader is disposed even on success.
            Return result
        Catch ex As Exception
            ' The message is prefixed with the routine name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06031更22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every exit, including the Return inside Try and any
            ' exception.
            If dr IsNot Nothing Then
                ' Disposing the reader also closes it, which ends the SELECT's result set on the
                ' connection behind _database.
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a single-quoted SQL literal body by doubling each quote, for example a'b becomes
    ''' a''b. Concatenating with "" turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function ToSqlLiteralText(ByVal value As Object) As String
        ' For a String this keeps the value as it is, and for other objects VB converts the value
        ' to its text; for example the Integer 2023 becomes "2023".
        Dim text As String = "" & value
        ' Every single quote is doubled, so text made of two quotes becomes four; text without
        ' quotes is returned unchanged.
        Return text.Replace("'", "''")
    End Function
#End Region

#End Region
End Class
