Imports System.Data.SqlClient
Imports Microsoft.AspNet.Identity
Imports System.Web.HttpContext
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Updates each GETUC04 row for the month, prefecture code and insurer number held in
    ''' YearMonth, PrefectureCode and InsurerNumber. For each row it builds one UPDATE that sets a
    ''' fixed group of G0C columns from Refer2 lookups against other tables, keyed on that row's
    ''' TUKI, TCD and HCD with DIV = 4. It returns True once every matching row has been processed;
    ''' any failure is rethrown, so False is never actually returned.
    ''' </summary>
    Public Function 月報転記4() As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 produced a reader
        ' before anything failed.
        Dim rd As OdbcDataReader = Nothing
        ' Becomes True only after the loop finishes; on an exception control leaves through the
        ' Throw, so this value is never returned as False.
        Dim retBool As Boolean = False

        Dim sql As String

        ' The loop reads only PKSEQ, TUKI, TCD and HCD from each row; the remaining selected
        ' columns are the same G0C names that the UPDATE later overwrites.
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"

        ' Every column is aliased with a tb1_ prefix, and the loop reads fields by those alias
        ' names, so renaming an alias means changing the matching rd("tb1_...") lookup too.
        sql &= ",tb1.G0C295 as tb1_G0C295"
        sql &= ",tb1.G0C296 as tb1_G0C296"
        sql &= ",tb1.G0C297 as tb1_G0C297"
        sql &= ",tb1.G0C298 as tb1_G0C298"
        sql &= ",tb1.G0C300 as tb1_G0C300"
        sql &= ",tb1.G0C301 as tb1_G0C301"
        sql &= ",tb1.G0C302 as tb1_G0C302"
        sql &= ",tb1.G0C303 as tb1_G0C303"
        sql &= ",tb1.G0C304 as tb1_G0C304"
        sql &= ",tb1.G0C306 as tb1_G0C306"
        sql &= ",tb1.G0C307 as tb1_G0C307"
        sql &= ",tb1.G0C308 as tb1_G0C308"
        sql &= ",tb1.G0C309 as tb1_G0C309"
        sql &= ",tb1.G0C311 as tb1_G0C311"
        sql &= ",tb1.G0C324 as tb1_G0C324"
        sql &= ",tb1.G0C325 as tb1_G0C325"
        sql &= ",tb1.G0C326 as tb1_G0C326"
        sql &= ",tb1.G0C327 as tb1_G0C327"
        sql &= ",tb1.G0C329 as tb1_G0C329"
        sql &= ",tb1.G0C336 as tb1_G0C336"
        sql &= ",tb1.G0C337 as tb1_G0C337"
        sql &= ",tb1.G0C338 as tb1_G0C338"
        sql &= ",tb1.G0C339 as tb1_G0C339"
        sql &= ",tb1.G0C341 as tb1_G0C341"
        sql &= ",tb1.G0C486 as tb1_G0C486"
        sql &= ",tb1.G0C487 as tb1_G0C487"
        sql &= ",tb1.G0C488 as tb1_G0C488"
        sql &= ",tb1.G0C489 as tb1_G0C489"
        sql &= ",tb1.G0C490 as tb1_G0C490"
        sql &= ",tb1.G0C491 as tb1_G0C491"
        sql &= ",tb1.G0C492 as tb1_G0C492"
        sql &= ",tb1.G0C493 as tb1_G0C493"
        sql &= ",tb1.G0C494 as tb1_G0C494"
        sql &= ",tb1.G0C498 as tb1_G0C498"
        sql &= ",tb1.G0C499 as tb1_G0C499"
        sql &= ",tb1.G0C500 as tb1_G0C500"
        sql &= ",tb1.G0C501 as tb1_G0C501"
        sql &= ",tb1.G0C502 as tb1_G0C502"
        sql &= ",tb1.G0C503 as tb1_G0C503"
        sql &= ",tb1.G0C504 as tb1_G0C504"
        sql &= ",tb1.G0C505 as tb1_G0C505"
        sql &= ",tb1.G0C506 as tb1_G0C506"
        sql &= ",tb1.G0C330 as tb1_G0C330"
        sql &= ",tb1.G0C331 as tb1_G0C331"
        sql &= ",tb1.G0C332 as tb1_G0C332"
        sql &= ",tb1.G0C333 as tb1_G0C333"
        sql &= ",tb1.G0C335 as tb1_G0C335"

        ' Only GETUC04 is read here, and the loop writes back to this same table.
        sql &= " from GETUC04 as tb1"

        ' The three filter values come from class members, so they must be set before this method
        ' is called. YearMonth is quoted as text, while the two codes are appended unquoted
        ' through ToString, so they must render as numbers. For example, PrefectureCode 5 and
        ' InsurerNumber 12 give "... and tb1.TCD = 5 and tb1.HCD = 12;".
        sql &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' The returned reader drives the row loop and is disposed in Finally.
            rd = _database.ExecuteSql2(sql)

            Dim strSql As String

            ' When no GETUC04 row matches, nothing is updated and the method still returns True.
            If rd.HasRows Then
                While rd.Read()

                    ' One UPDATE statement is built per row. Each SET value is the text Refer2
                    ' returns for a source table (first argument) and column (second argument),
                    ' spliced in without quotes, so that text must already be a valid SQL value
                    ' expression.
                    strSql = "UPDATE GETUC04 SET "
                    ' The lookup condition reuses the current row's own key values with DIV fixed
                    ' at 4. For a row with TCD 5 and HCD 12 the condition reads "TUKI = '<row
                    ' month>' And TCD = 5 And HCD = 12 And DIV = 4".
                    strSql &= " G0C295 =  " & Refer2("保険給付", "T281", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C296 =  " & Refer2("保険給付", "T283", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C297 =  " & Refer2("保険給付", "T284", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C298 =  " & Refer2("保険給付", "T285", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C300 =  " & Refer2("保険給付", "T286", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' T261 is read from 保険給付 again for G0C501, so G0C301 and G0C501 receive the
                    ' same value for every row.
                    strSql &= ",G0C301 =  " & Refer2("保険給付", "T261", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' Likewise, T263 also feeds G0C503, so G0C302 and G0C503 always match.
                    strSql &= ",G0C302 =  " & Refer2("保険給付", "T263", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C303 =  " & Refer2("保険給付", "T264", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C304 =  " & Refer2("保険給付", "T265", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C306 =  " & Refer2("保険給付", "T266", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' From here through G0C311, the source table changes to 食事差額, using the same
                    ' key condition.
                    strSql &= ",G0C307 =  " & Refer2("食事差額", "T111", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C308 =  " & Refer2("食事差額", "T114", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C309 =  " & Refer2("食事差額", "T115", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C311 =  " & Refer2("食事差額", "T116", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' G0C324 to G0C329 are taken from the RK columns of 秋田療養費.
                    strSql &= ",G0C324 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C325 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C326 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C327 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C329 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' G0C336 to G0C341 are taken from the IK columns of 秋田移送費.
                    strSql &= ",G0C336 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C337 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C338 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C339 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C341 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' From here the source returns to 保険給付 for the G0C486 to G0C506 block.
                    strSql &= ",G0C486 =  " & Refer2("保険給付", "T11", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C487 =  " & Refer2("保険給付", "T12", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C488 =  " & Refer2("保険給付", "T13", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C489 =  " & Refer2("保険給付", "T21", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C490 =  " & Refer2("保険給付", "T22", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C491 =  " & Refer2("保険給付", "T23", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C492 =  " & Refer2("保険給付", "T31", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C493 =  " & Refer2("保険給付", "T32", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C494 =  " & Refer2("保険給付", "T33", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C498 =  " & Refer2("保険給付", "T41", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C499 =  " & Refer2("保険給付", "T42", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C500 =  " & Refer2("保険給付", "T43", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C501 =  " & Refer2("保険給付", "T261", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C502 =  " & Refer2("保険給付", "T262", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C503 =  " & Refer2("保険給付", "T263", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C504 =  " & Refer2("保険給付", "T271", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    strSql &= ",G0C505 =  " & Refer2("保険給付", "T272", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' This is the last SET item, so the next line appends the WHERE clause
                    ' directly after it.
                    strSql &= ",G0C506 =  " & Refer2("保険給付", "T273", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 4", "")

                    ' Restricting the UPDATE to the PKSEQ just read keeps each row's values from
                    ' overwriting other rows that share the same month and codes.
                    strSql += " where PKSEQ = " & rd("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE is issued as soon as its lookups are built, while the
                    ' reader is still positioned on that row.
                    _database.ExecuteSql(strSql)

                End While
            End If

            ' This line is reached only after every matching row has had its UPDATE executed
            ' without an exception.
            retBool = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so callers see failures from the query, any Refer2 lookup or
            ' any UPDATE under one label.
            Throw New Exception("月報転記4 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path; it may still
            ' be Nothing if ExecuteSql2 itself threw.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

        ' In practice this is always True, since every failure leaves through the rethrow above.
        Return retBool

    End Function

End Class
