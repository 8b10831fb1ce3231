Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Copies totals into the GETUC03 rows of one month, prefecture and insurer. The values come
    ''' from other sources through Refer2. It returns True once every matching row has been updated,
    ''' and raises an exception otherwise, so callers never actually see False.
    ''' </summary>
    Public Function 月報転記3() As Boolean
        ' Declared outside the Try and set to Nothing so the Finally block can tell whether
        ' ExecuteSql2 ever returned a reader before disposing it.
        Dim myReader As OdbcDataReader = Nothing
        Dim StrSql As String
        Dim StrSql2 As String
        ' Stays False until the loop finishes, but the only other exit is the rethrow in Catch, so
        ' the False value is never returned.
        Dim blnReturn As Boolean = False

        ' Builds the read query by concatenation; each column is aliased with a tb1_ prefix, and
        ' the loop below must read fields by those aliased names (tb1_TUKI, tb1_PKSEQ and so on),
        ' not the bare column names.
        StrSql = "select "

        StrSql += " tb1.PKSEQ as tb1_PKSEQ"
        StrSql += ",tb1.NENDO as tb1_NENDO"
        StrSql += ",tb1.TUKI as tb1_TUKI"
        StrSql += ",tb1.TCD as tb1_TCD"
        StrSql += ",tb1.HCD as tb1_HCD"
        StrSql += ",tb1.DIV as tb1_DIV"
        StrSql += ",tb1.CHKKEY as tb1_CHKKEY"
        StrSql += ",tb1.G0C241 as tb1_G0C241"
        StrSql += ",tb1.G0C242 as tb1_G0C242"
        StrSql += ",tb1.G0C243 as tb1_G0C243"
        StrSql += ",tb1.G0C244 as tb1_G0C244"
        StrSql += ",tb1.G0C246 as tb1_G0C246"
        StrSql += ",tb1.G0C247 as tb1_G0C247"
        StrSql += ",tb1.G0C248 as tb1_G0C248"
        StrSql += ",tb1.G0C249 as tb1_G0C249"
        StrSql += ",tb1.G0C250 as tb1_G0C250"
        StrSql += ",tb1.G0C252 as tb1_G0C252"
        StrSql += ",tb1.G0C253 as tb1_G0C253"
        StrSql += ",tb1.G0C254 as tb1_G0C254"
        StrSql += ",tb1.G0C255 as tb1_G0C255"
        StrSql += ",tb1.G0C257 as tb1_G0C257"
        StrSql += ",tb1.G0C270 as tb1_G0C270"
        StrSql += ",tb1.G0C271 as tb1_G0C271"
        StrSql += ",tb1.G0C272 as tb1_G0C272"
        StrSql += ",tb1.G0C273 as tb1_G0C273"
        StrSql += ",tb1.G0C275 as tb1_G0C275"
        StrSql += ",tb1.G0C282 as tb1_G0C282"
        StrSql += ",tb1.G0C283 as tb1_G0C283"
        StrSql += ",tb1.G0C284 as tb1_G0C284"
        StrSql += ",tb1.G0C285 as tb1_G0C285"
        StrSql += ",tb1.G0C287 as tb1_G0C287"
        StrSql += ",tb1.G0C462 as tb1_G0C462"
        StrSql += ",tb1.G0C463 as tb1_G0C463"
        StrSql += ",tb1.G0C464 as tb1_G0C464"
        StrSql += ",tb1.G0C465 as tb1_G0C465"
        StrSql += ",tb1.G0C466 as tb1_G0C466"
        StrSql += ",tb1.G0C467 as tb1_G0C467"
        StrSql += ",tb1.G0C468 as tb1_G0C468"
        StrSql += ",tb1.G0C469 as tb1_G0C469"
        StrSql += ",tb1.G0C470 as tb1_G0C470"
        StrSql += ",tb1.G0C474 as tb1_G0C474"
        StrSql += ",tb1.G0C475 as tb1_G0C475"
        StrSql += ",tb1.G0C476 as tb1_G0C476"
        StrSql += ",tb1.G0C477 as tb1_G0C477"
        StrSql += ",tb1.G0C478 as tb1_G0C478"
        StrSql += ",tb1.G0C479 as tb1_G0C479"
        StrSql += ",tb1.G0C480 as tb1_G0C480"
        StrSql += ",tb1.G0C481 as tb1_G0C481"
        StrSql += ",tb1.G0C482 as tb1_G0C482"
        StrSql += ",tb1.G0C276 as tb1_G0C276"
        StrSql += ",tb1.G0C277 as tb1_G0C277"
        StrSql += ",tb1.G0C278 as tb1_G0C278"
        StrSql += ",tb1.G0C279 as tb1_G0C279"
        StrSql += ",tb1.G0C281 as tb1_G0C281"

        ' The FROM and WHERE pieces start with a space so they do not run into the last selected
        ' column alias.
        StrSql += " from GETUC03 as tb1"
        ' YearMonth is wrapped in quotes as a text literal, while PrefectureCode and InsurerNumber
        ' are inserted bare as numbers. For example, YearMonth "X", PrefectureCode 5 and
        ' InsurerNumber 123 give: where tb1.TUKI = 'X' and tb1.TCD = 5 and tb1.HCD = 123;
        StrSql += " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' The reader stays open for the whole loop, so the database layer must accept
            ' ExecuteSql update calls while this reader is still being consumed.
            myReader = _database.ExecuteSql2(StrSql)

            ' With no matching rows the loop is skipped and the method still returns True, so an
            ' empty month counts as success.
            If myReader.HasRows Then
                While myReader.Read
                    ' One UPDATE statement is rebuilt from scratch for each row read. Each SET
                    ' value is whatever text Refer2 returns, placed directly after the equals
                    ' sign, so that text must already be a valid SQL value expression.
                    StrSql2 = "UPDATE GETUC03 SET "
                    StrSql2 += " G0C241 =  " & Refer2("保険給付", "T281", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C242 =  " & Refer2("保険給付", "T283", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C243 =  " & Refer2("保険給付", "T284", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C244 =  " & Refer2("保険給付", "T285", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C246 =  " & Refer2("保険給付", "T286", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C247 =  " & Refer2("保険給付", "T261", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C248 =  " & Refer2("保険給付", "T263", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C249 =  " & Refer2("保険給付", "T264", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C250 =  " & Refer2("保険給付", "T265", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C252 =  " & Refer2("保険給付", "T266", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' G0C253 through G0C257 are taken from the 食事差額 source, columns T111, T114,
                    ' T115 and T116, instead of 保険給付.
                    StrSql2 += ",G0C253 =  " & Refer2("食事差額", "T111", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C254 =  " & Refer2("食事差額", "T114", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C255 =  " & Refer2("食事差額", "T115", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C257 =  " & Refer2("食事差額", "T116", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' G0C270 through G0C275 come from 秋田療養費, columns RK271 to RK275, in ascending
                    ' order.
                    StrSql2 += ",G0C270 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C271 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C272 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C273 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C275 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' G0C282 through G0C287 come from 秋田移送費, columns IK31 to IK35, in ascending
                    ' order.
                    StrSql2 += ",G0C282 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C283 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C284 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C285 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C287 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' From here to G0C476, the columns map to 保険給付 codes T11 to T43, taken in
                    ' groups of three: T11–T13, T21–T23, T31–T33 and T41–T43. G0C471 to G0C473 are
                    ' skipped in the target numbering.
                    StrSql2 += ",G0C462 =  " & Refer2("保険給付", "T11", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C463 =  " & Refer2("保険給付", "T12", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C464 =  " & Refer2("保険給付", "T13", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C465 =  " & Refer2("保険給付", "T21", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C466 =  " & Refer2("保険給付", "T22", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C467 =  " & Refer2("保険給付", "T23", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C468 =  " & Refer2("保険給付", "T31", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C469 =  " & Refer2("保険給付", "T32", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C470 =  " & Refer2("保険給付", "T33", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C474 =  " & Refer2("保険給付", "T41", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C475 =  " & Refer2("保険給付", "T42", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C476 =  " & Refer2("保険給付", "T43", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' T261 and T263 were already read for G0C247 and G0C248, so G0C477 and G0C479
                    ' receive the same looked-up values as those two columns.
                    StrSql2 += ",G0C477 =  " & Refer2("保険給付", "T261", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C478 =  " & Refer2("保険給付", "T262", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C479 =  " & Refer2("保険給付", "T263", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C480 =  " & Refer2("保険給付", "T271", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C481 =  " & Refer2("保険給付", "T272", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    StrSql2 += ",G0C482 =  " & Refer2("保険給付", "T273", "TUKI = '" & myReader.Item("tb1_TUKI") & "' And TCD = " & myReader.Item("tb1_TCD") & " And HCD = " & myReader.Item("tb1_HCD") & " And DIV = 3", "")
                    ' The row is identified only by its PKSEQ, so each statement changes exactly
                    ' the row just read. PKSEQ is inserted unquoted and must be numeric for the
                    ' statement to parse.
                    StrSql2 += " where PKSEQ = " & myReader.Item("tb1_PKSEQ") & ";"
                    ' Each row is written immediately, one statement per row. If a later row
                    ' fails, the rows already updated stay changed, because nothing in this method
                    ' undoes them.
                    _database.ExecuteSql(StrSql2)
                End While
            End If
            ' Reached only after the loop has run to the end without an exception.
            blnReturn = True
            Return blnReturn

        Catch ex As Exception
            ' Prefixes the message with the method name so the caller can see which step failed,
            ' and keeps the original exception as InnerException for the full detail.
            Throw New Exception("月報転記3 " & ex.Message, ex)
        Finally
            ' Runs on both the success path and the exception path. It closes the reader even when
            ' an UPDATE in the loop threw part way through.
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

End Class
