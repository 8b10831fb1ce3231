' Resets figures in table JISY07032 for one fiscal year and prefecture, in place and row by row.
' J06031更32 first reads the matching rows, DIV 00 only, through _database.ExecuteSql2. For each
' row it then runs one UPDATE through _database.ExecuteSql, keyed by PKSEQ. The UPDATE blanks the
' J3001–J3004 and J3040 columns and zeroes the J3041, J3044 and J3045 columns. It writes the
' J3042, J3047 and J3048 columns back with the values just read. The filter uses the class members
' FiscalYear, PrefectureNumber and InsurerNumber, so they must be set before the call.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the rows to reset: 0 means only the current InsurerNumber, 1 means every
    ''' insurer whose 保険者マスタ row has SEL = 1. Returns True once every selected row has been
    ''' processed, including when none matched. Any failure is rethrown rather than returned as
    ''' False.
    ''' </summary>
    Public Function J06031更32(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2
        ' throws.
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Stays False if an exception escapes, although the Catch rethrows, so callers see an
        ' exception rather than this value.
        J06031更32 = False
        ' Each column is aliased with a tb1_ prefix, and the update loop reads the values back
        ' under those aliases. A column renamed here must also be renamed in the reader(...)
        ' lookups below.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304201 as tb1_J304201"
        strSQL += ",tb1.J304202 as tb1_J304202"
        strSQL += ",tb1.J304203 as tb1_J304203"
        strSQL += ",tb1.J304204 as tb1_J304204"
        strSQL += ",tb1.J304205 as tb1_J304205"
        strSQL += ",tb1.J304206 as tb1_J304206"
        strSQL += ",tb1.J304207 as tb1_J304207"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304701 as tb1_J304701"
        strSQL += ",tb1.J304702 as tb1_J304702"
        strSQL += ",tb1.J304703 as tb1_J304703"
        strSQL += ",tb1.J304704 as tb1_J304704"
        strSQL += ",tb1.J304705 as tb1_J304705"
        strSQL += ",tb1.J304706 as tb1_J304706"
        strSQL += ",tb1.J304707 as tb1_J304707"
        strSQL += ",tb1.J304801 as tb1_J304801"
        strSQL += ",tb1.J304802 as tb1_J304802"
        strSQL += ",tb1.J304803 as tb1_J304803"
        strSQL += ",tb1.J304804 as tb1_J304804"
        strSQL += ",tb1.J304805 as tb1_J304805"
        strSQL += ",tb1.J304806 as tb1_J304806"
        strSQL += ",tb1.J304807 as tb1_J304807"

        ' tb1 is the alias that the correlated subquery in the WHERE clause relies on to match
        ' 保険者マスタ by TCD and HCD.
        strSQL += " from JISY07032 as tb1"
        ' gikbn1 is pasted in as a literal, so exactly one branch of the OR can hold. With gikbn1
        ' = 0 the text reads "0 = 0" and "0= 1", giving rows with HCD = InsurerNumber. With gikbn1
        ' = 1 only the SEL = 1 branch survives. Any other value makes both branches false, so no
        ' rows are selected and the method still returns True. NENDO is compared as quoted text,
        ' while TCD and HCD are compared unquoted.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" & " or " & "( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) " & " and " & " tb1.DIV = 00 "
        Try

            ' The reader stays open while the loop issues its UPDATE statements.
            reader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method reports success without
            ' writing anything.
            If reader.HasRows Then
                While reader.Read
                    ' The key columns NENDO, TCD, HCD, DIV and CHKKEY are written back with the
                    ' values just read, so the statement changes only the J columns. The row is
                    ' located by PKSEQ alone.
                    Dim strSQL2 As String = "UPDATE JISY07032 SET "
                    strSQL2 += " NENDO =  '" & reader("tb1_NENDO") & "'"
                    strSQL2 += ",TCD =  " & reader("tb1_TCD")
                    strSQL2 += ",HCD =  " & reader("tb1_HCD")
                    strSQL2 += ",DIV =  " & reader("tb1_DIV")
                    ' CHKKEY is the only read-back value whose single quotes are doubled, so that
                    ' it survives inside the SQL string literal.
                    strSQL2 += ",CHKKEY =  '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' These text columns, J3001xx through J3004xx and J3040xx, are reset to the
                    ' empty string rather than NULL.
                    strSQL2 += ",J300101 =  ''"
                    strSQL2 += ",J300102 =  ''"
                    strSQL2 += ",J300103 =  ''"
                    strSQL2 += ",J300104 =  ''"
                    strSQL2 += ",J300105 =  ''"
                    strSQL2 += ",J300106 =  ''"
                    strSQL2 += ",J300107 =  ''"
                    strSQL2 += ",J300201 =  ''"
                    strSQL2 += ",J300202 =  ''"
                    strSQL2 += ",J300203 =  ''"
                    strSQL2 += ",J300204 =  ''"
                    strSQL2 += ",J300205 =  ''"
                    strSQL2 += ",J300206 =  ''"
                    strSQL2 += ",J300207 =  ''"
                    strSQL2 += ",J300301 =  ''"
                    strSQL2 += ",J300302 =  ''"
                    strSQL2 += ",J300303 =  ''"
                    strSQL2 += ",J300304 =  ''"
                    strSQL2 += ",J300305 =  ''"
                    strSQL2 += ",J300306 =  ''"
                    strSQL2 += ",J300307 =  ''"
                    strSQL2 += ",J300401 =  ''"
                    strSQL2 += ",J300402 =  ''"
                    strSQL2 += ",J300403 =  ''"
                    strSQL2 += ",J300404 =  ''"
                    strSQL2 += ",J300405 =  ''"
                    strSQL2 += ",J300406 =  ''"
                    strSQL2 += ",J300407 =  ''"
                    strSQL2 += ",J304001 =  ''"
                    strSQL2 += ",J304002 =  ''"
                    strSQL2 += ",J304003 =  ''"
                    strSQL2 += ",J304004 =  ''"
                    strSQL2 += ",J304005 =  ''"
                    strSQL2 += ",J304006 =  ''"
                    strSQL2 += ",J304007 =  ''"
                    ' The numeric J3041xx group is reset to zero. The 0 is concatenated as the
                    ' text "0".
                    strSQL2 += ",J304101 =  " & 0
                    strSQL2 += ",J304102 =  " & 0
                    strSQL2 += ",J304103 =  " & 0
                    strSQL2 += ",J304104 =  " & 0
                    strSQL2 += ",J304105 =  " & 0
                    strSQL2 += ",J304106 =  " & 0
                    strSQL2 += ",J304107 =  " & 0

                    ' J3042xx is not reset; each column is rewritten with its current value,
                    ' unquoted, so it keeps its stored number.
                    strSQL2 += ",J304201 =  " & reader("tb1_J304201")
                    strSQL2 += ",J304202 =  " & reader("tb1_J304202")
                    strSQL2 += ",J304203 =  " & reader("tb1_J304203")
                    strSQL2 += ",J304204 =  " & reader("tb1_J304204")
                    strSQL2 += ",J304205 =  " & reader("tb1_J304205")
                    strSQL2 += ",J304206 =  " & reader("tb1_J304206")
                    strSQL2 += ",J304207 =  " & reader("tb1_J304207")

                    ' The numeric J3044xx and J3045xx groups are also reset to zero.
                    strSQL2 += ",J304401 =  " & 0
                    strSQL2 += ",J304402 =  " & 0
                    strSQL2 += ",J304403 =  " & 0
                    strSQL2 += ",J304404 =  " & 0
                    strSQL2 += ",J304405 =  " & 0
                    strSQL2 += ",J304406 =  " & 0
                    strSQL2 += ",J304407 =  " & 0
                    strSQL2 += ",J304501 =  " & 0
                    strSQL2 += ",J304502 =  " & 0
                    strSQL2 += ",J304503 =  " & 0
                    strSQL2 += ",J304504 =  " & 0
                    strSQL2 += ",J304505 =  " & 0
                    strSQL2 += ",J304506 =  " & 0
                    strSQL2 += ",J304507 =  " & 0
                    ' J3047xx and J3048xx, like J3042xx, are carried over unchanged from the row
                    ' just read.
                    strSQL2 += ",J304701 =  " & reader("tb1_J304701")
                    strSQL2 += ",J304702 =  " & reader("tb1_J304702")
                    strSQL2 += ",J304703 =  " & reader("tb1_J304703")
                    strSQL2 += ",J304704 =  " & reader("tb1_J304704")
                    strSQL2 += ",J304705 =  " & reader("tb1_J304705")
                    strSQL2 += ",J304706 =  " & reader("tb1_J304706")
                    strSQL2 += ",J304707 =  " & reader("tb1_J304707")
                    strSQL2 += ",J304801 =  " & reader("tb1_J304801")
                    strSQL2 += ",J304802 =  " & reader("tb1_J304802")
                    strSQL2 += ",J304803 =  " & reader("tb1_J304803")
                    strSQL2 += ",J304804 =  " & reader("tb1_J304804")
                    strSQL2 += ",J304805 =  " & reader("tb1_J304805")
                    strSQL2 += ",J304806 =  " & reader("tb1_J304806")
                    strSQL2 += ",J304807 =  " & reader("tb1_J304807")
                    ' PKSEQ comes from the same row, so each UPDATE touches exactly the record
                    ' that was read. Each statement is executed on its own, and the method opens
                    ' no transaction here.
                    strSQL2 += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' Reached only after every UPDATE has run without an exception.
            J06031更32 = True
        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException. Updates already executed before the failure are not undone here.
            Throw New Exception("J06031更32 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike. The check guards the case where ExecuteSql2
            ' threw before a reader was assigned.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function

End Class
