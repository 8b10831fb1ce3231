' Rewrites one month's rows of GETUC04_AK for the class's current year-month, prefecture code and
' insurer number, filling their benefit columns from values looked up through Refer2. 月報転記4_前
' first selects the matching rows. For each one it builds and executes a single UPDATE that sets
' dozens of G0C columns from Refer2 lookups keyed on that row's TUKI, TCD and HCD with DIV fixed
' at 4, and resets five further columns to 0. It relies on the shared YearMonth, PrefectureCode
' and InsurerNumber members being set before the call, and uses _database for both reading and
' writing. Any failure is rethrown with the method name prefixed, and the reader is disposed
' either way.
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches; errors
    ''' reach the caller as exceptions rather than as a False result.
    ''' </summary>
    Public Function 月報転記4_前() As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing

        月報転記4_前 = False

        ' The select list names every column the UPDATE touches, each aliased with a tb1_ prefix;
        ' the loop reads values back by these aliases, so renaming an alias means changing the
        ' matching reader(...) lookups too.
        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.G0C295 as tb1_G0C295"
        SQL += ",tb1.G0C296 as tb1_G0C296"
        SQL += ",tb1.G0C297 as tb1_G0C297"
        SQL += ",tb1.G0C298 as tb1_G0C298"
        SQL += ",tb1.G0C300 as tb1_G0C300"
        SQL += ",tb1.G0C301 as tb1_G0C301"
        SQL += ",tb1.G0C302 as tb1_G0C302"
        SQL += ",tb1.G0C303 as tb1_G0C303"
        SQL += ",tb1.G0C304 as tb1_G0C304"
        SQL += ",tb1.G0C306 as tb1_G0C306"
        SQL += ",tb1.G0C307 as tb1_G0C307"
        SQL += ",tb1.G0C308 as tb1_G0C308"
        SQL += ",tb1.G0C309 as tb1_G0C309"
        SQL += ",tb1.G0C311 as tb1_G0C311"
        SQL += ",tb1.G0C324 as tb1_G0C324"
        SQL += ",tb1.G0C325 as tb1_G0C325"
        SQL += ",tb1.G0C326 as tb1_G0C326"
        SQL += ",tb1.G0C327 as tb1_G0C327"
        SQL += ",tb1.G0C329 as tb1_G0C329"
        SQL += ",tb1.G0C336 as tb1_G0C336"
        SQL += ",tb1.G0C337 as tb1_G0C337"
        SQL += ",tb1.G0C338 as tb1_G0C338"
        SQL += ",tb1.G0C339 as tb1_G0C339"
        SQL += ",tb1.G0C341 as tb1_G0C341"
        SQL += ",tb1.G0C486 as tb1_G0C486"
        SQL += ",tb1.G0C487 as tb1_G0C487"
        SQL += ",tb1.G0C488 as tb1_G0C488"
        SQL += ",tb1.G0C489 as tb1_G0C489"
        SQL += ",tb1.G0C490 as tb1_G0C490"
        SQL += ",tb1.G0C491 as tb1_G0C491"
        SQL += ",tb1.G0C492 as tb1_G0C492"
        SQL += ",tb1.G0C493 as tb1_G0C493"
        SQL += ",tb1.G0C494 as tb1_G0C494"
        SQL += ",tb1.G0C498 as tb1_G0C498"
        SQL += ",tb1.G0C499 as tb1_G0C499"
        SQL += ",tb1.G0C500 as tb1_G0C500"
        SQL += ",tb1.G0C501 as tb1_G0C501"
        SQL += ",tb1.G0C502 as tb1_G0C502"
        SQL += ",tb1.G0C503 as tb1_G0C503"
        SQL += ",tb1.G0C504 as tb1_G0C504"
        SQL += ",tb1.G0C505 as tb1_G0C505"
        SQL += ",tb1.G0C506 as tb1_G0C506"
        SQL += ",tb1.G0C330 as tb1_G0C330"
        SQL += ",tb1.G0C331 as tb1_G0C331"
        SQL += ",tb1.G0C332 as tb1_G0C332"
        SQL += ",tb1.G0C333 as tb1_G0C333"
        SQL += ",tb1.G0C335 as tb1_G0C335"
        SQL += " from GETUC04_AK as tb1"

        ' The filter is built by concatenation: YearMonth is quoted as text, while PrefectureCode
        ' and InsurerNumber are inserted unquoted via ToString, so they must render as numeric
        ' literals. With PrefectureCode 13 and InsurerNumber 1234 the tail reads where tb1.TUKI =
        ' '<YearMonth>' and tb1.TCD = 13 and tb1.HCD = 1234;
        SQL += " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' ExecuteSql2 hands back a reader that this method then owns; the Finally block
            ' disposes it.
            reader = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and nothing is written, yet the method
            ' still returns True.
            If reader.HasRows = True Then
                While reader.Read = True

                    ' One UPDATE is assembled per row read. Its WHERE clause repeats the same
                    ' TUKI, TCD and HCD that filtered the select, so every row read produces an
                    ' identical statement that applies to all rows with those keys, for instance
                    ' once per DIV value present.
                    Dim SQL2 As String = "UPDATE GETUC04_AK SET "
                    ' Each SET value is whatever text Refer2 returns for a group label, an item
                    ' code and a condition built from this row's keys with DIV = 4. That text is
                    ' pasted into the SQL unquoted, so it must already be a valid SQL value
                    ' expression. For TUKI 'x', TCD 13 and HCD 1234 the condition is TUKI = 'x'
                    ' And TCD = 13 And HCD = 1234 And DIV = 4.
                    SQL2 &= " G0C295 =  " & Refer2("保険給付", "T281", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C296 =  " & Refer2("保険給付", "T283", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C297 =  " & Refer2("保険給付", "T284", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C298 =  " & Refer2("保険給付", "T285", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C300 =  " & Refer2("保険給付", "T286", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C301 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C302 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C303 =  " & Refer2("保険給付", "T264", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C304 =  " & Refer2("保険給付", "T265", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C306 =  " & Refer2("保険給付", "T266", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    ' From here the 食事差額 group feeds G0C307 to G0C311, followed by 秋田療養費 (RK271 to
                    ' RK275) and 秋田移送費 (IK31 to IK35), all with the same row condition.
                    SQL2 &= ",G0C307 =  " & Refer2("食事差額", "T111", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C308 =  " & Refer2("食事差額", "T114", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C309 =  " & Refer2("食事差額", "T115", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C311 =  " & Refer2("食事差額", "T116", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C324 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C325 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C326 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C327 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C329 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C336 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C337 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C338 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C339 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C341 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    ' G0C486 to G0C500 take 保険給付 items T11 to T43 in column order.
                    SQL2 &= ",G0C486 =  " & Refer2("保険給付", "T11", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C487 =  " & Refer2("保険給付", "T12", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C488 =  " & Refer2("保険給付", "T13", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C489 =  " & Refer2("保険給付", "T21", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C490 =  " & Refer2("保険給付", "T22", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C491 =  " & Refer2("保険給付", "T23", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C492 =  " & Refer2("保険給付", "T31", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C493 =  " & Refer2("保険給付", "T32", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C494 =  " & Refer2("保険給付", "T33", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C498 =  " & Refer2("保険給付", "T41", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C499 =  " & Refer2("保険給付", "T42", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C500 =  " & Refer2("保険給付", "T43", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")

                    ' T261 and T263 were already used for G0C301 and G0C302, so G0C501 and G0C503
                    ' receive the same looked-up values as those columns.
                    SQL2 &= ",G0C501 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C502 =  " & Refer2("保険給付", "T262", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C503 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C504 =  " & Refer2("保険給付", "T271", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C505 =  " & Refer2("保険給付", "T272", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    SQL2 &= ",G0C506 =  " & Refer2("保険給付", "T273", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 4", "")
                    ' These five columns are cleared to 0 rather than looked up, overwriting
                    ' whatever the row held.
                    SQL2 &= ",G0C330 = 0"
                    SQL2 &= ",G0C331 = 0"
                    SQL2 &= ",G0C332 = 0"
                    SQL2 &= ",G0C333 = 0"
                    SQL2 &= ",G0C335 = 0"
                    ' The target rows are keyed only on TUKI, TCD and HCD; NENDO, DIV and CHKKEY
                    ' do not narrow the update.
                    SQL2 += " where TUKI = '" & reader("tb1_TUKI") & "' and TCD = " & reader("tb1_TCD") & " and HCD = " & reader("tb1_HCD") & ";"

                    ' Each UPDATE is executed as soon as it is built, while the reader is still
                    ' open. If one throws, the loop stops, and this method does not undo rows
                    ' updated in earlier iterations.
                    _database.ExecuteSql(SQL2)

                End While
            End If

            Return True

        Catch ex As Exception
            ' The caught exception is kept as InnerException while the message gains the method
            ' name, so callers can tell which transfer step failed.
            Throw New Exception("月報転記4_前 " & ex.Message, ex)

        Finally
            ' Disposal runs on both success and failure; the Nothing check covers ExecuteSql2
            ' throwing before a reader was assigned.
            If reader Is Nothing = False Then reader.Dispose()

        End Try

    End Function


End Class
