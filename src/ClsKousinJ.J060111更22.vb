' Resets one group of J columns in table JISY07011 for the current fiscal year and prefecture. A
' SELECT built from the class's FiscalYear, PrefectureNumber and InsurerNumber values picks the
' DIV 3 rows. The argument chooses whether those rows belong to one insurer or to every insurer
' flagged in 保険者マスタ. Each returned row is then rewritten with its own key values, with some J
' columns set to empty strings and the rest set to zero, through one UPDATE per row keyed by
' PKSEQ. The reader is opened through _database and disposed on every exit path.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports BRINOVAN.Const
Imports BRINOVAN.Fnc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 selects the scope. 0 limits the work to rows whose HCD equals InsurerNumber, and 1
    ''' takes every row whose insurer has SEL = 1 in 保険者マスタ. Any other value matches no rows, so
    ''' nothing is updated and the function still returns True. Failures are rethrown rather than
    ''' reported as False.
    ''' </summary>
    Public Function J060111更22(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if the
        ' query throws before assignment.
        Dim dr11 As Odbc.OdbcDataReader = Nothing
        Dim strUpdate As String
        ' Default result, replaced by True only after the loop finishes, because the Catch
        ' rethrows instead of returning.
        J060111更22 = False
        ' The row loop reads back only PKSEQ, NENDO, TCD, HCD, DIV and CHKKEY, each through its
        ' tb1_ alias.
        Dim strsel1 As String = "select "
        strsel1 &= " tb1.PKSEQ as tb1_PKSEQ"
        strsel1 &= ",tb1.NENDO as tb1_NENDO"
        strsel1 &= ",tb1.TUKI as tb1_TUKI"
        strsel1 &= ",tb1.TCD as tb1_TCD"
        strsel1 &= ",tb1.HCD as tb1_HCD"
        strsel1 &= ",tb1.DIV as tb1_DIV"
        strsel1 &= ",tb1.CHKKEY as tb1_CHKKEY"
        strsel1 &= ",tb1.J200101 as tb1_J200101"
        strsel1 &= ",tb1.J200102 as tb1_J200102"
        strsel1 &= ",tb1.J200103 as tb1_J200103"
        strsel1 &= ",tb1.J200104 as tb1_J200104"
        strsel1 &= ",tb1.J200105 as tb1_J200105"
        strsel1 &= ",tb1.J200106 as tb1_J200106"
        strsel1 &= ",tb1.J200107 as tb1_J200107"
        strsel1 &= ",tb1.J200108 as tb1_J200108"
        strsel1 &= ",tb1.J200109 as tb1_J200109"
        strsel1 &= ",tb1.J200201 as tb1_J200201"
        strsel1 &= ",tb1.J200202 as tb1_J200202"
        strsel1 &= ",tb1.J200203 as tb1_J200203"
        strsel1 &= ",tb1.J200204 as tb1_J200204"
        strsel1 &= ",tb1.J200205 as tb1_J200205"
        strsel1 &= ",tb1.J200206 as tb1_J200206"
        strsel1 &= ",tb1.J200207 as tb1_J200207"
        strsel1 &= ",tb1.J200208 as tb1_J200208"
        strsel1 &= ",tb1.J200209 as tb1_J200209"
        strsel1 &= ",tb1.J200301 as tb1_J200301"
        strsel1 &= ",tb1.J200302 as tb1_J200302"
        strsel1 &= ",tb1.J200303 as tb1_J200303"
        strsel1 &= ",tb1.J200304 as tb1_J200304"
        strsel1 &= ",tb1.J200305 as tb1_J200305"
        strsel1 &= ",tb1.J200306 as tb1_J200306"
        strsel1 &= ",tb1.J200307 as tb1_J200307"
        strsel1 &= ",tb1.J200308 as tb1_J200308"
        strsel1 &= ",tb1.J200309 as tb1_J200309"
        strsel1 &= ",tb1.J200401 as tb1_J200401"
        strsel1 &= ",tb1.J200402 as tb1_J200402"
        strsel1 &= ",tb1.J200403 as tb1_J200403"
        strsel1 &= ",tb1.J200404 as tb1_J200404"
        strsel1 &= ",tb1.J200405 as tb1_J200405"
        strsel1 &= ",tb1.J200406 as tb1_J200406"
        strsel1 &= ",tb1.J200407 as tb1_J200407"
        strsel1 &= ",tb1.J200408 as tb1_J200408"
        strsel1 &= ",tb1.J200409 as tb1_J200409"
        strsel1 &= ",tb1.J204001 as tb1_J204001"
        strsel1 &= ",tb1.J204002 as tb1_J204002"
        strsel1 &= ",tb1.J204003 as tb1_J204003"
        strsel1 &= ",tb1.J204004 as tb1_J204004"
        strsel1 &= ",tb1.J204005 as tb1_J204005"
        strsel1 &= ",tb1.J204006 as tb1_J204006"
        strsel1 &= ",tb1.J204007 as tb1_J204007"
        strsel1 &= ",tb1.J204008 as tb1_J204008"
        strsel1 &= ",tb1.J204009 as tb1_J204009"
        strsel1 &= ",tb1.J204101 as tb1_J204101"
        strsel1 &= ",tb1.J204102 as tb1_J204102"
        strsel1 &= ",tb1.J204103 as tb1_J204103"
        strsel1 &= ",tb1.J204104 as tb1_J204104"
        strsel1 &= ",tb1.J204105 as tb1_J204105"
        strsel1 &= ",tb1.J204106 as tb1_J204106"
        strsel1 &= ",tb1.J204107 as tb1_J204107"
        strsel1 &= ",tb1.J204108 as tb1_J204108"
        strsel1 &= ",tb1.J204109 as tb1_J204109"

        strsel1 &= ",tb1.J204401 as tb1_J204401"
        strsel1 &= ",tb1.J204402 as tb1_J204402"
        strsel1 &= ",tb1.J204403 as tb1_J204403"
        strsel1 &= ",tb1.J204404 as tb1_J204404"
        strsel1 &= ",tb1.J204405 as tb1_J204405"
        strsel1 &= ",tb1.J204406 as tb1_J204406"
        strsel1 &= ",tb1.J204407 as tb1_J204407"
        strsel1 &= ",tb1.J204408 as tb1_J204408"
        strsel1 &= ",tb1.J204409 as tb1_J204409"

        strsel1 &= ",tb1.J204501 as tb1_J204501"
        strsel1 &= ",tb1.J204502 as tb1_J204502"
        strsel1 &= ",tb1.J204503 as tb1_J204503"
        strsel1 &= ",tb1.J204504 as tb1_J204504"
        strsel1 &= ",tb1.J204505 as tb1_J204505"
        strsel1 &= ",tb1.J204506 as tb1_J204506"
        strsel1 &= ",tb1.J204507 as tb1_J204507"
        strsel1 &= ",tb1.J204508 as tb1_J204508"
        strsel1 &= ",tb1.J204509 as tb1_J204509"

        strsel1 &= ",tb1.J234101 as tb1_J234101"
        strsel1 &= ",tb1.J234102 as tb1_J234102"
        strsel1 &= ",tb1.J234103 as tb1_J234103"
        strsel1 &= ",tb1.J234104 as tb1_J234104"
        strsel1 &= ",tb1.J234105 as tb1_J234105"
        strsel1 &= ",tb1.J234106 as tb1_J234106"
        strsel1 &= ",tb1.J234107 as tb1_J234107"
        strsel1 &= ",tb1.J234108 as tb1_J234108"
        strsel1 &= ",tb1.J234109 as tb1_J234109"

        strsel1 &= ",tb1.J234501 as tb1_J234501"
        strsel1 &= ",tb1.J234502 as tb1_J234502"
        strsel1 &= ",tb1.J234503 as tb1_J234503"
        strsel1 &= ",tb1.J234504 as tb1_J234504"
        strsel1 &= ",tb1.J234505 as tb1_J234505"
        strsel1 &= ",tb1.J234506 as tb1_J234506"
        strsel1 &= ",tb1.J234507 as tb1_J234507"
        strsel1 &= ",tb1.J234508 as tb1_J234508"
        strsel1 &= ",tb1.J234509 as tb1_J234509"

        strsel1 &= ",tb1.J264101 as tb1_J264101"
        strsel1 &= ",tb1.J264102 as tb1_J264102"
        strsel1 &= ",tb1.J264103 as tb1_J264103"
        strsel1 &= ",tb1.J264104 as tb1_J264104"
        strsel1 &= ",tb1.J264105 as tb1_J264105"
        strsel1 &= ",tb1.J264106 as tb1_J264106"
        strsel1 &= ",tb1.J264107 as tb1_J264107"
        strsel1 &= ",tb1.J264108 as tb1_J264108"
        strsel1 &= ",tb1.J264109 as tb1_J264109"


        strsel1 &= ",tb1.J264501 as tb1_J264501"
        strsel1 &= ",tb1.J264502 as tb1_J264502"
        strsel1 &= ",tb1.J264503 as tb1_J264503"
        strsel1 &= ",tb1.J264504 as tb1_J264504"
        strsel1 &= ",tb1.J264505 as tb1_J264505"
        strsel1 &= ",tb1.J264506 as tb1_J264506"
        strsel1 &= ",tb1.J264507 as tb1_J264507"
        strsel1 &= ",tb1.J264508 as tb1_J264508"
        strsel1 &= ",tb1.J264509 as tb1_J264509"


        ' The alias tb1 lets the correlated subquery in the insurer filter refer to the outer
        ' row's TCD and HCD.
        strsel1 &= " from JISY07011 as tb1"
        ' NENDO is compared as a quoted string and TCD as an unquoted number, so FiscalYear goes
        ' inside single quotes and PrefectureNumber goes in as plain digits.
        strsel1 &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strsel1 &= " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' Both scopes are encoded in SQL rather than in VB branches, with the argument written as
        ' a literal into each side of the OR. With InsurerNumber 12 and gikbn1 = 0, the text reads
        ' "(tb1.HCD = 12 and 0 = 0) or (... and 0= 1)", which keeps only HCD 12 rows. With gikbn1
        ' = 1 the first side becomes "1 = 0", so the subquery must return SEL = 1 for the row's
        ' TCD and HCD. If no master row exists, the comparison is not true and the row is skipped.
        strsel1 &= " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) "
        ' 03 is a numeric literal here, so it matches DIV = 3.
        strsel1 &= " and  tb1.DIV = 03 "

        Try
            ' ExecuteSql2 returns an open ODBC reader over the selected rows. Each UPDATE below
            ' runs through ExecuteSql while that reader is still being read.
            dr11 = _database.ExecuteSql2(strsel1)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dr11.HasRows = True Then
                Do While dr11.Read
                    ' The UPDATE text is rebuilt from scratch for every row, so nothing carries
                    ' over from the previous row.
                    strUpdate = "UPDATE JISY07011 SET "
                    ' Key columns are written back with their current values, so only the J
                    ' columns actually change. Appending "" turns a database null into an empty
                    ' string. Doubling each single quote keeps the quoted literal intact, so a
                    ' stored a'b is written as 'a''b'.
                    strUpdate += " NENDO =  '" & Replace(dr11("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV are concatenated without quotes, so they go back as numbers
                    ' exactly as read.
                    strUpdate += ",TCD =  " & dr11("tb1_TCD")
                    strUpdate += ",HCD =  " & dr11("tb1_HCD")
                    strUpdate += ",DIV =  " & dr11("tb1_DIV")
                    strUpdate += ",CHKKEY =  '" & Replace(dr11("tb1_CHKKEY") & "", "'", "''") & "'"

                    ' The J200101 to J200409 groups and the J204001 to J204009 group are cleared
                    ' to empty strings, written as two single quotes inside the SQL text.
                    strUpdate += ",J200101 =  ''"
                    strUpdate += ",J200102 =  ''"
                    strUpdate += ",J200103 =  ''"
                    strUpdate += ",J200104 =  ''"
                    strUpdate += ",J200105 =  ''"
                    strUpdate += ",J200106 =  ''"
                    strUpdate += ",J200107 =  ''"
                    strUpdate += ",J200108 =  ''"
                    strUpdate += ",J200109 =  ''"

                    strUpdate += ",J200201 =  ''"
                    strUpdate += ",J200202 =  ''"
                    strUpdate += ",J200203 =  ''"
                    strUpdate += ",J200204 =  ''"
                    strUpdate += ",J200205 =  ''"
                    strUpdate += ",J200206 =  ''"
                    strUpdate += ",J200207 =  ''"
                    strUpdate += ",J200208 =  ''"
                    strUpdate += ",J200209 =  ''"

                    strUpdate += ",J200301 =  ''"
                    strUpdate += ",J200302 =  ''"
                    strUpdate += ",J200303 =  ''"
                    strUpdate += ",J200304 =  ''"
                    strUpdate += ",J200305 =  ''"
                    strUpdate += ",J200306 =  ''"
                    strUpdate += ",J200307 =  ''"
                    strUpdate += ",J200308 =  ''"
                    strUpdate += ",J200309 =  ''"

                    strUpdate += ",J200401 =  ''"
                    strUpdate += ",J200402 =  ''"
                    strUpdate += ",J200403 =  ''"
                    strUpdate += ",J200404 =  ''"
                    strUpdate += ",J200405 =  ''"
                    strUpdate += ",J200406 =  ''"
                    strUpdate += ",J200407 =  ''"
                    strUpdate += ",J200408 =  ''"
                    strUpdate += ",J200409 =  ''"


                    strUpdate += ",J204001 =  ''"
                    strUpdate += ",J204002 =  ''"
                    strUpdate += ",J204003 =  ''"
                    strUpdate += ",J204004 =  ''"
                    strUpdate += ",J204005 =  ''"
                    strUpdate += ",J204006 =  ''"
                    strUpdate += ",J204007 =  ''"
                    strUpdate += ",J204008 =  ''"
                    strUpdate += ",J204009 =  ''"

                    ' From J204101 through J264509 every column is set to numeric zero. The VB
                    ' integer 0 is concatenated as the digit 0.
                    strUpdate += ",J204101 =  " & 0
                    strUpdate += ",J204102 =  " & 0
                    strUpdate += ",J204103 =  " & 0
                    strUpdate += ",J204104 =  " & 0
                    strUpdate += ",J204105 =  " & 0
                    strUpdate += ",J204106 =  " & 0
                    strUpdate += ",J204107 =  " & 0
                    strUpdate += ",J204108 =  " & 0
                    strUpdate += ",J204109 =  " & 0

                    strUpdate += ",J204401 =  " & 0
                    strUpdate += ",J204402 =  " & 0
                    strUpdate += ",J204403 =  " & 0
                    strUpdate += ",J204404 =  " & 0
                    strUpdate += ",J204405 =  " & 0
                    strUpdate += ",J204406 =  " & 0
                    strUpdate += ",J204407 =  " & 0
                    strUpdate += ",J204408 =  " & 0
                    strUpdate += ",J204409 =  " & 0

                    strUpdate += ",J204501 =  " & 0
                    strUpdate += ",J204502 =  " & 0
                    strUpdate += ",J204503 =  " & 0
                    strUpdate += ",J204504 =  " & 0
                    strUpdate += ",J204505 =  " & 0
                    strUpdate += ",J204506 =  " & 0
                    strUpdate += ",J204507 =  " & 0
                    strUpdate += ",J204508 =  " & 0
                    strUpdate += ",J204509 =  " & 0

                    strUpdate += ",J234101 =  " & 0
                    strUpdate += ",J234102 =  " & 0
                    strUpdate += ",J234103 =  " & 0
                    strUpdate += ",J234104 =  " & 0
                    strUpdate += ",J234105 =  " & 0
                    strUpdate += ",J234106 =  " & 0
                    strUpdate += ",J234107 =  " & 0
                    strUpdate += ",J234108 =  " & 0
                    strUpdate += ",J234109 =  " & 0

                    strUpdate += ",J234501 =  " & 0
                    strUpdate += ",J234502 =  " & 0
                    strUpdate += ",J234503 =  " & 0
                    strUpdate += ",J234504 =  " & 0
                    strUpdate += ",J234505 =  " & 0
                    strUpdate += ",J234506 =  " & 0
                    strUpdate += ",J234507 =  " & 0
                    strUpdate += ",J234508 =  " & 0
                    strUpdate += ",J234509 =  " & 0

                    strUpdate += ",J264101 =  " & 0
                    strUpdate += ",J264102 =  " & 0
                    strUpdate += ",J264103 =  " & 0
                    strUpdate += ",J264104 =  " & 0
                    strUpdate += ",J264105 =  " & 0
                    strUpdate += ",J264106 =  " & 0
                    strUpdate += ",J264107 =  " & 0
                    strUpdate += ",J264108 =  " & 0
                    strUpdate += ",J264109 =  " & 0

                    strUpdate += ",J264501 =  " & 0
                    strUpdate += ",J264502 =  " & 0
                    strUpdate += ",J264503 =  " & 0
                    strUpdate += ",J264504 =  " & 0
                    strUpdate += ",J264505 =  " & 0
                    strUpdate += ",J264506 =  " & 0
                    strUpdate += ",J264507 =  " & 0
                    strUpdate += ",J264508 =  " & 0
                    strUpdate += ",J264509 =  " & 0

                    ' Each statement targets the row it was read from by its PKSEQ, written
                    ' unquoted as a number. The trailing semicolon ends the single statement.
                    strUpdate += " where PKSEQ = " & dr11("tb1_PKSEQ") & ";"
                    ' Updates run one at a time with no transaction in this method. If one fails,
                    ' rows already updated stay changed and the exception ends the loop.
                    _database.ExecuteSql(strUpdate)
                Loop
            End If
            ' Reached only after every matched row has been updated, or when no row matched.
            J060111更22 = True
        Catch ex As System.Exception
            ' Prepends the method name to the message and keeps the original as the inner
            ' exception, so callers can see which step failed.
            Throw New System.Exception("J060111更22 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike. The Nothing check covers a failure inside
            ' ExecuteSql2 before the reader was assigned.
            If dr11 IsNot Nothing Then
                dr11.Dispose()
            End If
        End Try
    End Function

End Class
