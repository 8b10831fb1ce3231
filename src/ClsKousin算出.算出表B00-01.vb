Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin算出

    '***********************************************************************************
    Public Function 算出表B00(Optional ByVal gDIV As Integer = 0) As Boolean
        ' Clears the rows in 算出表B for PrefectureCode and InsurerNumber. Returns True on success; a
        ' database failure is rethrown with the method name in front, so False is never returned.
        Dim ret As Boolean = False
        ' The statement is assembled in this one string and sent to the database once; nothing is
        ' run until the Try block below.
        Dim SqlTxt As String

        ' The alias tb1 is what the where clauses below refer to, so it has to stay in step with
        ' them. Each branch adds its own closing semicolon.
        SqlTxt = "  Delete From 算出表B as tb1 "
        ' gDIV = 0, the default, removes every category for the insurer; any other value, negative
        ' included, limits the delete to rows with that DIV.
        If (gDIV = 0) Then
            ' The values are concatenated as they stand, with no quotes. For example,
            ' PrefectureCode 13 and InsurerNumber 1234 give "where tb1.TCD = 13 and tb1.HCD =
            ' 1234;". Because 0 picks this branch, rows whose DIV is 0 cannot be deleted on their
            ' own; calling with 0 always removes them together with every other DIV.
            SqlTxt = SqlTxt & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & ";"
        Else
            ' With gDIV = 3 the extra condition is " and tb1.DIV = 3", so rows of the same insurer
            ' with other DIV values stay. Calling 算出表B00(3) and then 算出表B01(3) therefore replaces
            ' only the category 3 rows.
            SqlTxt = SqlTxt & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & " and tb1.DIV = " & gDIV & ";"

        End If
        ' Only the execution is inside Try, so only errors raised while running the delete get the
        ' method name in front.
        Try
            ' The result of ExecuteSql is not looked at. A delete that matches no rows counts as
            ' success just like one that removes many.
            _database.ExecuteSql(SqlTxt, -1)
            ' ret is set only after ExecuteSql returns without throwing.
            ret = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed so
            ' the caller can tell which step failed.
            Throw New Exception("算出表B00 " & ex.Message, ex)

        End Try

        ' Reached only on the success path, because the Catch always throws.
        Return ret
    End Function
    '***********************************************************************************
    Public Function 算出表B01(ByVal gDIV As Integer) As Boolean
        ' Adds one zeroed 算出表B row for each 保険者マスタ record that matches PrefectureCode and
        ' InsurerNumber. Existing rows are left in place; clearing them is done by 算出表B00. Returns
        ' True on success, and failures are rethrown, so False is never returned.
        Dim dbReader As OdbcDataReader = Nothing
        ' ret stays False until the whole loop has finished; the Catch throws, so the False value
        ' never reaches a caller.
        Dim ret As Boolean = False
        ' The same variable first holds the select and is then reused for each insert, so the
        ' select text is gone once the loop starts.
        Dim SqlTxt As String

        ' Only TCD and HCD are read from the master. The aliases tb1_TCD and tb1_HCD are the names
        ' looked up on the reader inside the loop, so renaming an alias means changing those
        ' lookups too.
        SqlTxt = "select "
        SqlTxt = SqlTxt & " tb1.TCD as tb1_TCD"
        SqlTxt = SqlTxt & ",tb1.HCD as tb1_HCD"

        ' 保険者マスタ is read only to find which key pairs get a row. No other master column reaches
        ' 算出表B.
        SqlTxt = SqlTxt & " from 保険者マスタ as tb1"

        ' The integers are concatenated without quotes, so the condition compares numbers.
        SqlTxt = SqlTxt & " where tb1.TCD = " & (PrefectureCode).ToString & " and tb1.HCD = " & (InsurerNumber).ToString & ";"

        ' The Finally of this Try closes the reader, whether the inserts succeed or one of them
        ' throws.
        Try
            ' The reader stays open while the inserts below run through ExecuteSql on the same
            ' _database object. The database layer therefore has to allow a statement to run while
            ' this result set is still being read.
            dbReader = _database.ExecuteSql2(SqlTxt, -1)

            ' With no matching master record nothing is inserted and the method still returns
            ' True.
            If dbReader.HasRows Then

                ' One insert runs per master row read. If the master holds two rows with the same
                ' TCD and HCD, two identical 算出表B rows are written. Calling this method twice with
                ' the same gDIV, without 算出表B00 in between, also doubles the rows.
                While dbReader.Read

                    ' Values are matched to these columns by position, not by name, so this list
                    ' and the value list below must stay in the same order.
                    SqlTxt = "insert into 算出表B("
                    ' The first five columns are NENDO, TCD, HCD, DIV and 更DIV, matching the first
                    ' five values after "values(". The remaining 140 columns all receive zeros.
                    SqlTxt = SqlTxt & "  NENDO"
                    SqlTxt = SqlTxt & " ,TCD"
                    SqlTxt = SqlTxt & " ,HCD"
                    SqlTxt = SqlTxt & " ,DIV"
                    SqlTxt = SqlTxt & " ,更DIV"
                    ' This first block runs in sets of five per number, T11 to T15 through T111 to
                    ' T115, eleven sets in all.
                    SqlTxt = SqlTxt & " ,T11"
                    SqlTxt = SqlTxt & " ,T12"
                    SqlTxt = SqlTxt & " ,T13"
                    SqlTxt = SqlTxt & " ,T14"
                    SqlTxt = SqlTxt & " ,T15"
                    SqlTxt = SqlTxt & " ,T21"
                    SqlTxt = SqlTxt & " ,T22"
                    SqlTxt = SqlTxt & " ,T23"
                    SqlTxt = SqlTxt & " ,T24"
                    SqlTxt = SqlTxt & " ,T25"
                    SqlTxt = SqlTxt & " ,T31"
                    SqlTxt = SqlTxt & " ,T32"
                    SqlTxt = SqlTxt & " ,T33"
                    SqlTxt = SqlTxt & " ,T34"
                    SqlTxt = SqlTxt & " ,T35"
                    SqlTxt = SqlTxt & " ,T41"
                    SqlTxt = SqlTxt & " ,T42"
                    SqlTxt = SqlTxt & " ,T43"
                    SqlTxt = SqlTxt & " ,T44"
                    SqlTxt = SqlTxt & " ,T45"
                    SqlTxt = SqlTxt & " ,T51"
                    SqlTxt = SqlTxt & " ,T52"
                    SqlTxt = SqlTxt & " ,T53"
                    SqlTxt = SqlTxt & " ,T54"
                    SqlTxt = SqlTxt & " ,T55"
                    SqlTxt = SqlTxt & " ,T61"
                    SqlTxt = SqlTxt & " ,T62"
                    SqlTxt = SqlTxt & " ,T63"
                    SqlTxt = SqlTxt & " ,T64"
                    SqlTxt = SqlTxt & " ,T65"
                    SqlTxt = SqlTxt & " ,T71"
                    SqlTxt = SqlTxt & " ,T72"
                    SqlTxt = SqlTxt & " ,T73"
                    SqlTxt = SqlTxt & " ,T74"
                    SqlTxt = SqlTxt & " ,T75"
                    SqlTxt = SqlTxt & " ,T81"
                    SqlTxt = SqlTxt & " ,T82"
                    SqlTxt = SqlTxt & " ,T83"
                    SqlTxt = SqlTxt & " ,T84"
                    SqlTxt = SqlTxt & " ,T85"
                    SqlTxt = SqlTxt & " ,T91"
                    SqlTxt = SqlTxt & " ,T92"
                    SqlTxt = SqlTxt & " ,T93"
                    SqlTxt = SqlTxt & " ,T94"
                    SqlTxt = SqlTxt & " ,T95"
                    SqlTxt = SqlTxt & " ,T101"
                    SqlTxt = SqlTxt & " ,T102"
                    SqlTxt = SqlTxt & " ,T103"
                    SqlTxt = SqlTxt & " ,T104"
                    SqlTxt = SqlTxt & " ,T105"
                    SqlTxt = SqlTxt & " ,T111"
                    SqlTxt = SqlTxt & " ,T112"
                    SqlTxt = SqlTxt & " ,T113"
                    SqlTxt = SqlTxt & " ,T114"
                    SqlTxt = SqlTxt & " ,T115"
                    ' From here the sets hold four columns each, T211 to T214 through T311 to
                    ' T314, eleven sets in all.
                    SqlTxt = SqlTxt & " ,T211"
                    SqlTxt = SqlTxt & " ,T212"
                    SqlTxt = SqlTxt & " ,T213"
                    SqlTxt = SqlTxt & " ,T214"
                    SqlTxt = SqlTxt & " ,T221"
                    SqlTxt = SqlTxt & " ,T222"
                    SqlTxt = SqlTxt & " ,T223"
                    SqlTxt = SqlTxt & " ,T224"
                    SqlTxt = SqlTxt & " ,T231"
                    SqlTxt = SqlTxt & " ,T232"
                    SqlTxt = SqlTxt & " ,T233"
                    SqlTxt = SqlTxt & " ,T234"
                    SqlTxt = SqlTxt & " ,T241"
                    SqlTxt = SqlTxt & " ,T242"
                    SqlTxt = SqlTxt & " ,T243"
                    SqlTxt = SqlTxt & " ,T244"
                    SqlTxt = SqlTxt & " ,T251"
                    SqlTxt = SqlTxt & " ,T252"
                    SqlTxt = SqlTxt & " ,T253"
                    SqlTxt = SqlTxt & " ,T254"
                    SqlTxt = SqlTxt & " ,T261"
                    SqlTxt = SqlTxt & " ,T262"
                    SqlTxt = SqlTxt & " ,T263"
                    SqlTxt = SqlTxt & " ,T264"
                    SqlTxt = SqlTxt & " ,T271"
                    SqlTxt = SqlTxt & " ,T272"
                    SqlTxt = SqlTxt & " ,T273"
                    SqlTxt = SqlTxt & " ,T274"
                    SqlTxt = SqlTxt & " ,T281"
                    SqlTxt = SqlTxt & " ,T282"
                    SqlTxt = SqlTxt & " ,T283"
                    SqlTxt = SqlTxt & " ,T284"
                    SqlTxt = SqlTxt & " ,T291"
                    SqlTxt = SqlTxt & " ,T292"
                    SqlTxt = SqlTxt & " ,T293"
                    SqlTxt = SqlTxt & " ,T294"
                    SqlTxt = SqlTxt & " ,T301"
                    SqlTxt = SqlTxt & " ,T302"
                    SqlTxt = SqlTxt & " ,T303"
                    SqlTxt = SqlTxt & " ,T304"
                    SqlTxt = SqlTxt & " ,T311"
                    SqlTxt = SqlTxt & " ,T312"
                    SqlTxt = SqlTxt & " ,T313"
                    SqlTxt = SqlTxt & " ,T314"
                    ' This single set of five is the only one between T3xx and T6xx; there is no
                    ' T5xx column in the list.
                    SqlTxt = SqlTxt & " ,T411"
                    SqlTxt = SqlTxt & " ,T412"
                    SqlTxt = SqlTxt & " ,T413"
                    SqlTxt = SqlTxt & " ,T414"
                    SqlTxt = SqlTxt & " ,T415"
                    ' Nine sets of four follow, T611 to T614 through T691 to T694, ending the
                    ' column list.
                    SqlTxt = SqlTxt & " ,T611"
                    SqlTxt = SqlTxt & " ,T612"
                    SqlTxt = SqlTxt & " ,T613"
                    SqlTxt = SqlTxt & " ,T614"
                    SqlTxt = SqlTxt & " ,T621"
                    SqlTxt = SqlTxt & " ,T622"
                    SqlTxt = SqlTxt & " ,T623"
                    SqlTxt = SqlTxt & " ,T624"
                    SqlTxt = SqlTxt & " ,T631"
                    SqlTxt = SqlTxt & " ,T632"
                    SqlTxt = SqlTxt & " ,T633"
                    SqlTxt = SqlTxt & " ,T634"
                    SqlTxt = SqlTxt & " ,T641"
                    SqlTxt = SqlTxt & " ,T642"
                    SqlTxt = SqlTxt & " ,T643"
                    SqlTxt = SqlTxt & " ,T644"
                    SqlTxt = SqlTxt & " ,T651"
                    SqlTxt = SqlTxt & " ,T652"
                    SqlTxt = SqlTxt & " ,T653"
                    SqlTxt = SqlTxt & " ,T654"
                    SqlTxt = SqlTxt & " ,T661"
                    SqlTxt = SqlTxt & " ,T662"
                    SqlTxt = SqlTxt & " ,T663"
                    SqlTxt = SqlTxt & " ,T664"
                    SqlTxt = SqlTxt & " ,T671"
                    SqlTxt = SqlTxt & " ,T672"
                    SqlTxt = SqlTxt & " ,T673"
                    SqlTxt = SqlTxt & " ,T674"
                    SqlTxt = SqlTxt & " ,T681"
                    SqlTxt = SqlTxt & " ,T682"
                    SqlTxt = SqlTxt & " ,T683"
                    SqlTxt = SqlTxt & " ,T684"
                    SqlTxt = SqlTxt & " ,T691"
                    SqlTxt = SqlTxt & " ,T692"
                    SqlTxt = SqlTxt & " ,T693"
                    SqlTxt = SqlTxt & " ,T694"
                    ' This closes a list of 145 columns in all: the five key and category columns
                    ' plus the 140 T columns.
                    SqlTxt = SqlTxt & ")"
                    ' From here the values must come to exactly 145 as well, in the same order as
                    ' the column list.
                    SqlTxt = SqlTxt & " values("
                    ' The date goes into the statement as quoted text, so its format is whatever
                    ' the DateTime-to-String conversion produces, and the NENDO column has to
                    ' accept that form.
                    SqlTxt = SqlTxt & " '" & (FiscalYear) & "'"
                    ' TCD and HCD are taken from the master row, which by the where clause above
                    ' equal PrefectureCode and InsurerNumber.
                    SqlTxt = SqlTxt & "," & dbReader("tb1_TCD")
                    ' Reader values are concatenated unquoted, like the key values in the select,
                    ' so they go into the statement in their plain text form.
                    SqlTxt = SqlTxt & "," & dbReader("tb1_HCD")
                    ' DIV is stored exactly as passed in, 0 included; only 更DIV is mapped.
                    SqlTxt = SqlTxt & "," & gDIV
                    ' 更DIV is derived from the category: 1 gives 1, 2 gives 7, 3 gives 5, 4 gives
                    ' 4, and 5 or any other value, 0 included, gives 99. For example gDIV = 3
                    ' stores DIV 3 with 更DIV 5.
                    Select Case gDIV
                        ' Case 5 and Case Else give the same 99. For example, gDIV = 5 and gDIV =
                        ' 9 both store 更DIV 99, while their DIV values stay 5 and 9.
                        Case 5
                            SqlTxt = SqlTxt & "," & (99)
                        ' gDIV = 4 is the only case apart from 1 where 更DIV equals DIV.
                        Case 4
                            SqlTxt = SqlTxt & "," & (4)
                        ' gDIV = 3 stores 更DIV 5.
                        Case 3
                            SqlTxt = SqlTxt & "," & (5)
                        ' gDIV = 2 stores 更DIV 7.
                        Case 2
                            SqlTxt = SqlTxt & "," & (7)
                        ' gDIV = 1 stores 更DIV 1.
                        Case 1
                            SqlTxt = SqlTxt & "," & (1)
                        ' Negative values and 0 also land here and get 99.
                        Case Else
                            SqlTxt = SqlTxt & "," & (99)
                    End Select

                    ' The zeros are grouped by blank lines to match the column list: 55 for T11 to
                    ' T115, 44 for T211 to T314, 5 for T411 to T415 and 36 for T611 to T694, 140
                    ' in all. Adding or removing a column needs a zero in the same group here, or
                    ' the insert fails on a column and value count mismatch.
                    SqlTxt = SqlTxt & "," & (0)
                    ' Each zero is a bare numeric literal with a leading comma. The comma before
                    ' the first zero separates it from the 更DIV value, so none of these lines may
                    ' drop its comma.
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)

                    ' These zeros pair with T211 to T314 in the column list.
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)

                    ' These five zeros pair with T411 to T415.
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)

                    ' These zeros pair with T611 to T694, the last columns in the list.
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)
                    SqlTxt = SqlTxt & "," & (0)

                    ' This closes the values list and ends the statement; each insert is complete
                    ' in itself.
                    SqlTxt = SqlTxt & ");"

                    ' Each row's insert runs right away, before the next row is read. Nothing in
                    ' this method removes rows that were already inserted if a later insert
                    ' throws.
                    _database.ExecuteSql(SqlTxt, -1)
                End While
            End If

            ' Reached once the loop ends or when the reader has no rows, so an insurer missing
            ' from the master still gives True.
            ret = True

        Catch ex As Exception
            ' As in 算出表B00, the method name is put in front of the message and the original
            ' exception is kept as the inner one. A failure in the select and a failure in any
            ' insert look the same to the caller apart from the message text.
            Throw New Exception("算出表B01 " & ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure, after all inserts for its rows
            ' have been issued.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        ' Only reached when the select and every insert have run without an exception.
        Return ret
    End Function
    '***********************************************************************************


End Class
