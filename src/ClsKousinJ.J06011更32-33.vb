' Rebuilds the per-division summary columns of JISY07012 for the current fiscal year and
' prefecture in two passes. J06011更32 selects the DIV 00 rows in scope and rewrites each one with
' every division slot, suffixes 01 through 07, set to empty text or zero. J06011更33 joins the same
' rows to JISY07WK and, for each work row with DIV up to 7, copies its text fields and two numbers
' into the slot whose suffix is that DIV. Both methods read their scope from the FiscalYear,
' PrefectureNumber and InsurerNumber members, use gikbn1 to choose between one insurer and the
' selected insurers, and run their SQL through _database. Running 更32 before 更33 leaves any slot
' without a work row blank, instead of holding values from an earlier run.
Partial Public Class ClsKousinJ

    '事業別集計更新(1)
    Public Function J06011更32(ByVal gikbn1 As Integer) As Boolean

        ' The reader stays Nothing until the query has run, so the Finally block checks it before
        ' disposing.
        Dim cmd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wRtn As Boolean = False

        ' Of the columns selected here, the loop reads back PKSEQ, NENDO, TCD, HCD, DIV and
        ' CHKKEY.
        Dim wSqlStr As String = "select "
        wSqlStr &= " tb1.PKSEQ as tb1_PKSEQ"
        wSqlStr &= ",tb1.NENDO as tb1_NENDO"
        wSqlStr &= ",tb1.TUKI as tb1_TUKI"
        wSqlStr &= ",tb1.TCD as tb1_TCD"
        wSqlStr &= ",tb1.HCD as tb1_HCD"
        wSqlStr &= ",tb1.DIV as tb1_DIV"
        wSqlStr &= ",tb1.CHKKEY as tb1_CHKKEY"
        wSqlStr &= ",tb1.J300101 as tb1_J300101"
        wSqlStr &= ",tb1.J300102 as tb1_J300102"
        wSqlStr &= ",tb1.J300103 as tb1_J300103"
        wSqlStr &= ",tb1.J300104 as tb1_J300104"
        wSqlStr &= ",tb1.J300105 as tb1_J300105"
        wSqlStr &= ",tb1.J300106 as tb1_J300106"
        wSqlStr &= ",tb1.J300107 as tb1_J300107"
        wSqlStr &= ",tb1.J300201 as tb1_J300201"
        wSqlStr &= ",tb1.J300202 as tb1_J300202"
        wSqlStr &= ",tb1.J300203 as tb1_J300203"
        wSqlStr &= ",tb1.J300204 as tb1_J300204"
        wSqlStr &= ",tb1.J300205 as tb1_J300205"
        wSqlStr &= ",tb1.J300206 as tb1_J300206"
        wSqlStr &= ",tb1.J300207 as tb1_J300207"
        wSqlStr &= ",tb1.J300301 as tb1_J300301"
        wSqlStr &= ",tb1.J300302 as tb1_J300302"
        wSqlStr &= ",tb1.J300303 as tb1_J300303"
        wSqlStr &= ",tb1.J300304 as tb1_J300304"
        wSqlStr &= ",tb1.J300305 as tb1_J300305"
        wSqlStr &= ",tb1.J300306 as tb1_J300306"
        wSqlStr &= ",tb1.J300307 as tb1_J300307"
        wSqlStr &= ",tb1.J300401 as tb1_J300401"
        wSqlStr &= ",tb1.J300402 as tb1_J300402"
        wSqlStr &= ",tb1.J300403 as tb1_J300403"
        wSqlStr &= ",tb1.J300404 as tb1_J300404"
        wSqlStr &= ",tb1.J300405 as tb1_J300405"
        wSqlStr &= ",tb1.J300406 as tb1_J300406"
        wSqlStr &= ",tb1.J300407 as tb1_J300407"
        wSqlStr &= ",tb1.J304001 as tb1_J304001"
        wSqlStr &= ",tb1.J304002 as tb1_J304002"
        wSqlStr &= ",tb1.J304003 as tb1_J304003"
        wSqlStr &= ",tb1.J304004 as tb1_J304004"
        wSqlStr &= ",tb1.J304005 as tb1_J304005"
        wSqlStr &= ",tb1.J304006 as tb1_J304006"
        wSqlStr &= ",tb1.J304007 as tb1_J304007"
        wSqlStr &= ",tb1.J304101 as tb1_J304101"
        wSqlStr &= ",tb1.J304102 as tb1_J304102"
        wSqlStr &= ",tb1.J304103 as tb1_J304103"
        wSqlStr &= ",tb1.J304104 as tb1_J304104"
        wSqlStr &= ",tb1.J304105 as tb1_J304105"
        wSqlStr &= ",tb1.J304106 as tb1_J304106"
        wSqlStr &= ",tb1.J304107 as tb1_J304107"
        wSqlStr &= ",tb1.J304401 as tb1_J304401"
        wSqlStr &= ",tb1.J304402 as tb1_J304402"
        wSqlStr &= ",tb1.J304403 as tb1_J304403"
        wSqlStr &= ",tb1.J304404 as tb1_J304404"
        wSqlStr &= ",tb1.J304405 as tb1_J304405"
        wSqlStr &= ",tb1.J304406 as tb1_J304406"
        wSqlStr &= ",tb1.J304407 as tb1_J304407"
        wSqlStr &= ",tb1.J304501 as tb1_J304501"
        wSqlStr &= ",tb1.J304502 as tb1_J304502"
        wSqlStr &= ",tb1.J304503 as tb1_J304503"
        wSqlStr &= ",tb1.J304504 as tb1_J304504"
        wSqlStr &= ",tb1.J304505 as tb1_J304505"
        wSqlStr &= ",tb1.J304506 as tb1_J304506"
        wSqlStr &= ",tb1.J304507 as tb1_J304507"

        wSqlStr &= " from JISY07012 as tb1"
        ' FiscalYear is inserted as a quoted string literal, while PrefectureNumber and
        ' InsurerNumber go in as bare numbers.
        wSqlStr &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & " "
        wSqlStr &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so the database picks the branch. With 0
        ' the test becomes "0 = 0" and only the row for InsurerNumber qualifies. With 1 the first
        ' branch contains "1 = 0" and is false, so every insurer in the prefecture whose 保険者マスタ
        ' SEL is 1 qualifies. Any other value makes both branches false and selects nothing.
        wSqlStr &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        wSqlStr &= " and   " & gikbn1.ToString & " = 0)"

        ' The scalar subquery looks up the master row with the same TCD and HCD as the current tb1
        ' row. If there is none, the subquery yields NULL, the comparison with 1 is not true, and
        ' the row is left out.
        wSqlStr &= " or ( (select SEL from 保険者マスタ"
        wSqlStr &= " where  TCD = tb1.TCD "
        wSqlStr &= " and  HCD = tb1.HCD)  = 1 "

        wSqlStr &= " and   " & gikbn1.ToString & "= 1)) "
        ' Only the DIV 00 row is touched; the per-division figures are kept as suffixed columns on
        ' that row, which is where 更33 writes them.
        wSqlStr &= " and  tb1.DIV = 00 "

        Try

            '実行
            cmd = _database.ExecuteSql2(wSqlStr)

            ' With no matching rows the loop is skipped and the method still returns True.
            If cmd.HasRows Then

                ' Each row read produces one UPDATE, executed immediately and keyed on that row's
                ' PKSEQ, so rows are changed one at a time rather than by a single statement.
                Do Until cmd.Read = False

                    Dim wSet As String

                    ' These String locals are never assigned, so each concatenates as empty text
                    ' and every text slot below is written as ''.
                    Dim wHENKOUGO_J300101 As String = Nothing
                    Dim wHENKOUGO_J300102 As String = Nothing
                    Dim wHENKOUGO_J300103 As String = Nothing
                    Dim wHENKOUGO_J300104 As String = Nothing
                    Dim wHENKOUGO_J300105 As String = Nothing
                    Dim wHENKOUGO_J300106 As String = Nothing
                    Dim wHENKOUGO_J300107 As String = Nothing
                    Dim wHENKOUGO_J300201 As String = Nothing
                    Dim wHENKOUGO_J300202 As String = Nothing
                    Dim wHENKOUGO_J300203 As String = Nothing
                    Dim wHENKOUGO_J300204 As String = Nothing
                    Dim wHENKOUGO_J300205 As String = Nothing
                    Dim wHENKOUGO_J300206 As String = Nothing
                    Dim wHENKOUGO_J300207 As String = Nothing
                    Dim wHENKOUGO_J300301 As String = Nothing
                    Dim wHENKOUGO_J300302 As String = Nothing
                    Dim wHENKOUGO_J300303 As String = Nothing
                    Dim wHENKOUGO_J300304 As String = Nothing
                    Dim wHENKOUGO_J300305 As String = Nothing
                    Dim wHENKOUGO_J300306 As String = Nothing
                    Dim wHENKOUGO_J300307 As String = Nothing
                    Dim wHENKOUGO_J300401 As String = Nothing
                    Dim wHENKOUGO_J300402 As String = Nothing
                    Dim wHENKOUGO_J300403 As String = Nothing
                    Dim wHENKOUGO_J300404 As String = Nothing
                    Dim wHENKOUGO_J300405 As String = Nothing
                    Dim wHENKOUGO_J300406 As String = Nothing
                    Dim wHENKOUGO_J300407 As String = Nothing
                    Dim wHENKOUGO_J304001 As String = Nothing
                    Dim wHENKOUGO_J304002 As String = Nothing
                    Dim wHENKOUGO_J304003 As String = Nothing
                    Dim wHENKOUGO_J304004 As String = Nothing
                    Dim wHENKOUGO_J304005 As String = Nothing
                    Dim wHENKOUGO_J304006 As String = Nothing
                    Dim wHENKOUGO_J304007 As String = Nothing
                    ' Integer locals set to Nothing hold 0, so every slot in the J3041, J3044 and
                    ' J3045 families is written as 0.
                    Dim wHENKOUGO_J304101 As Integer = Nothing
                    Dim wHENKOUGO_J304102 As Integer = Nothing
                    Dim wHENKOUGO_J304103 As Integer = Nothing
                    Dim wHENKOUGO_J304104 As Integer = Nothing
                    Dim wHENKOUGO_J304105 As Integer = Nothing
                    Dim wHENKOUGO_J304106 As Integer = Nothing
                    Dim wHENKOUGO_J304107 As Integer = Nothing
                    Dim wHENKOUGO_J304401 As Integer = Nothing
                    Dim wHENKOUGO_J304402 As Integer = Nothing
                    Dim wHENKOUGO_J304403 As Integer = Nothing
                    Dim wHENKOUGO_J304404 As Integer = Nothing
                    Dim wHENKOUGO_J304405 As Integer = Nothing
                    Dim wHENKOUGO_J304406 As Integer = Nothing
                    Dim wHENKOUGO_J304407 As Integer = Nothing
                    Dim wHENKOUGO_J304501 As Integer = Nothing
                    Dim wHENKOUGO_J304502 As Integer = Nothing
                    Dim wHENKOUGO_J304503 As Integer = Nothing
                    Dim wHENKOUGO_J304504 As Integer = Nothing
                    Dim wHENKOUGO_J304505 As Integer = Nothing
                    Dim wHENKOUGO_J304506 As Integer = Nothing
                    Dim wHENKOUGO_J304507 As Integer = Nothing

                    ' NENDO, TCD, HCD, DIV and CHKKEY are set back to the values just read, so the
                    ' statement changes only the slot columns.
                    wSet = "UPDATE JISY07012 SET "
                    wSet &= " NENDO =  " & "'" & cmd("tb1_NENDO") & "'"
                    wSet &= ",TCD =  " & cmd("tb1_TCD")
                    wSet &= ",HCD =  " & cmd("tb1_HCD")
                    wSet &= ",DIV =  " & cmd("tb1_DIV")
                    ' CHKKEY has its single quotes doubled so it remains a valid SQL string
                    ' literal.
                    wSet &= ",CHKKEY =  " & "'" & cmd("tb1_CHKKEY").ToString().Replace("'", "''") & "'"

                    ' Suffixes 01 to 07 are the seven division slots that 更33 fills, one for each
                    ' DIV value up to 7.
                    wSet &= ",J300101 =  '" & wHENKOUGO_J300101 & "'"
                    wSet &= ",J300102 =  '" & wHENKOUGO_J300102 & "'"
                    wSet &= ",J300103 =  '" & wHENKOUGO_J300103 & "'"
                    wSet &= ",J300104 =  '" & wHENKOUGO_J300104 & "'"
                    wSet &= ",J300105 =  '" & wHENKOUGO_J300105 & "'"
                    wSet &= ",J300106 =  '" & wHENKOUGO_J300106 & "'"
                    wSet &= ",J300107 =  '" & wHENKOUGO_J300107 & "'"
                    wSet &= ",J300201 =  '" & wHENKOUGO_J300201 & "'"
                    wSet &= ",J300202 =  '" & wHENKOUGO_J300202 & "'"
                    wSet &= ",J300203 =  '" & wHENKOUGO_J300203 & "'"
                    wSet &= ",J300204 =  '" & wHENKOUGO_J300204 & "'"
                    wSet &= ",J300205 =  '" & wHENKOUGO_J300205 & "'"
                    wSet &= ",J300206 =  '" & wHENKOUGO_J300206 & "'"
                    wSet &= ",J300207 =  '" & wHENKOUGO_J300207 & "'"
                    wSet &= ",J300301 =  '" & wHENKOUGO_J300301 & "'"
                    wSet &= ",J300302 =  '" & wHENKOUGO_J300302 & "'"
                    wSet &= ",J300303 =  '" & wHENKOUGO_J300303 & "'"
                    wSet &= ",J300304 =  '" & wHENKOUGO_J300304 & "'"
                    wSet &= ",J300305 =  '" & wHENKOUGO_J300305 & "'"
                    wSet &= ",J300306 =  '" & wHENKOUGO_J300306 & "'"
                    wSet &= ",J300307 =  '" & wHENKOUGO_J300307 & "'"
                    wSet &= ",J300401 =  '" & wHENKOUGO_J300401 & "'"
                    wSet &= ",J300402 =  '" & wHENKOUGO_J300402 & "'"
                    wSet &= ",J300403 =  '" & wHENKOUGO_J300403 & "'"
                    wSet &= ",J300404 =  '" & wHENKOUGO_J300404 & "'"
                    wSet &= ",J300405 =  '" & wHENKOUGO_J300405 & "'"
                    wSet &= ",J300406 =  '" & wHENKOUGO_J300406 & "'"
                    wSet &= ",J300407 =  '" & wHENKOUGO_J300407 & "'"
                    wSet &= ",J304001 =  '" & wHENKOUGO_J304001 & "'"
                    wSet &= ",J304002 =  '" & wHENKOUGO_J304002 & "'"
                    wSet &= ",J304003 =  '" & wHENKOUGO_J304003 & "'"
                    wSet &= ",J304004 =  '" & wHENKOUGO_J304004 & "'"
                    wSet &= ",J304005 =  '" & wHENKOUGO_J304005 & "'"
                    wSet &= ",J304006 =  '" & wHENKOUGO_J304006 & "'"
                    wSet &= ",J304007 =  '" & wHENKOUGO_J304007 & "'"
                    ' Numeric slots are written unquoted, so each one reads like ",J304101 =  0".
                    wSet &= ",J304101 =  " & wHENKOUGO_J304101
                    wSet &= ",J304102 =  " & wHENKOUGO_J304102
                    wSet &= ",J304103 =  " & wHENKOUGO_J304103
                    wSet &= ",J304104 =  " & wHENKOUGO_J304104
                    wSet &= ",J304105 =  " & wHENKOUGO_J304105
                    wSet &= ",J304106 =  " & wHENKOUGO_J304106
                    wSet &= ",J304107 =  " & wHENKOUGO_J304107
                    wSet &= ",J304401 =  " & wHENKOUGO_J304401
                    wSet &= ",J304402 =  " & wHENKOUGO_J304402
                    wSet &= ",J304403 =  " & wHENKOUGO_J304403
                    wSet &= ",J304404 =  " & wHENKOUGO_J304404
                    wSet &= ",J304405 =  " & wHENKOUGO_J304405
                    wSet &= ",J304406 =  " & wHENKOUGO_J304406
                    wSet &= ",J304407 =  " & wHENKOUGO_J304407
                    wSet &= ",J304501 =  " & wHENKOUGO_J304501
                    wSet &= ",J304502 =  " & wHENKOUGO_J304502
                    wSet &= ",J304503 =  " & wHENKOUGO_J304503
                    wSet &= ",J304504 =  " & wHENKOUGO_J304504
                    wSet &= ",J304505 =  " & wHENKOUGO_J304505
                    wSet &= ",J304506 =  " & wHENKOUGO_J304506
                    wSet &= ",J304507 =  " & wHENKOUGO_J304507

                    ' PKSEQ ties the statement to the row just read; the semicolon ends the
                    ' statement.
                    wSet &= " where PKSEQ = " & cmd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wSet)

                Loop

            End If

            ' Because failures are rethrown below, the method returns True whenever it returns at
            ' all.
            wRtn = True

        Catch ex As Exception
            ' Any failure, in the query or in any single UPDATE, is rethrown with the method name
            ' in front of the message and the original as InnerException. This method does nothing
            ' to undo updates already run for earlier rows.
            Throw New Exception("J06011更32 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader on both success and failure.
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

        Return wRtn

    End Function

    '事業別集計更新(2)
    Public Function J06011更33(ByVal gikbn1 As Integer) As Boolean

        ' The reader is handled as in 更32: Nothing until the query runs, and disposed in Finally.
        Dim cmd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wRtn As Boolean = False

        ' The tb1 select list and the scope filter match 更32; the tb2 columns added below carry
        ' the values copied into the slots.
        Dim wSqlStr As String = "select "
        wSqlStr &= " tb1.PKSEQ as tb1_PKSEQ"
        wSqlStr &= ",tb1.NENDO as tb1_NENDO"
        wSqlStr &= ",tb1.TUKI as tb1_TUKI"
        wSqlStr &= ",tb1.TCD as tb1_TCD"
        wSqlStr &= ",tb1.HCD as tb1_HCD"
        wSqlStr &= ",tb1.DIV as tb1_DIV"
        wSqlStr &= ",tb1.CHKKEY as tb1_CHKKEY"
        wSqlStr &= ",tb1.J300101 as tb1_J300101"
        wSqlStr &= ",tb1.J300102 as tb1_J300102"
        wSqlStr &= ",tb1.J300103 as tb1_J300103"
        wSqlStr &= ",tb1.J300104 as tb1_J300104"
        wSqlStr &= ",tb1.J300105 as tb1_J300105"
        wSqlStr &= ",tb1.J300106 as tb1_J300106"
        wSqlStr &= ",tb1.J300107 as tb1_J300107"
        wSqlStr &= ",tb1.J300201 as tb1_J300201"
        wSqlStr &= ",tb1.J300202 as tb1_J300202"
        wSqlStr &= ",tb1.J300203 as tb1_J300203"
        wSqlStr &= ",tb1.J300204 as tb1_J300204"
        wSqlStr &= ",tb1.J300205 as tb1_J300205"
        wSqlStr &= ",tb1.J300206 as tb1_J300206"
        wSqlStr &= ",tb1.J300207 as tb1_J300207"
        wSqlStr &= ",tb1.J300301 as tb1_J300301"
        wSqlStr &= ",tb1.J300302 as tb1_J300302"
        wSqlStr &= ",tb1.J300303 as tb1_J300303"
        wSqlStr &= ",tb1.J300304 as tb1_J300304"
        wSqlStr &= ",tb1.J300305 as tb1_J300305"
        wSqlStr &= ",tb1.J300306 as tb1_J300306"
        wSqlStr &= ",tb1.J300307 as tb1_J300307"
        wSqlStr &= ",tb1.J300401 as tb1_J300401"
        wSqlStr &= ",tb1.J300402 as tb1_J300402"
        wSqlStr &= ",tb1.J300403 as tb1_J300403"
        wSqlStr &= ",tb1.J300404 as tb1_J300404"
        wSqlStr &= ",tb1.J300405 as tb1_J300405"
        wSqlStr &= ",tb1.J300406 as tb1_J300406"
        wSqlStr &= ",tb1.J300407 as tb1_J300407"
        wSqlStr &= ",tb1.J304001 as tb1_J304001"
        wSqlStr &= ",tb1.J304002 as tb1_J304002"
        wSqlStr &= ",tb1.J304003 as tb1_J304003"
        wSqlStr &= ",tb1.J304004 as tb1_J304004"
        wSqlStr &= ",tb1.J304005 as tb1_J304005"
        wSqlStr &= ",tb1.J304006 as tb1_J304006"
        wSqlStr &= ",tb1.J304007 as tb1_J304007"
        wSqlStr &= ",tb1.J304101 as tb1_J304101"
        wSqlStr &= ",tb1.J304102 as tb1_J304102"
        wSqlStr &= ",tb1.J304103 as tb1_J304103"
        wSqlStr &= ",tb1.J304104 as tb1_J304104"
        wSqlStr &= ",tb1.J304105 as tb1_J304105"
        wSqlStr &= ",tb1.J304106 as tb1_J304106"
        wSqlStr &= ",tb1.J304107 as tb1_J304107"
        wSqlStr &= ",tb1.J304401 as tb1_J304401"
        wSqlStr &= ",tb1.J304402 as tb1_J304402"
        wSqlStr &= ",tb1.J304403 as tb1_J304403"
        wSqlStr &= ",tb1.J304404 as tb1_J304404"
        wSqlStr &= ",tb1.J304405 as tb1_J304405"
        wSqlStr &= ",tb1.J304406 as tb1_J304406"
        wSqlStr &= ",tb1.J304407 as tb1_J304407"
        wSqlStr &= ",tb1.J304501 as tb1_J304501"
        wSqlStr &= ",tb1.J304502 as tb1_J304502"
        wSqlStr &= ",tb1.J304503 as tb1_J304503"
        wSqlStr &= ",tb1.J304504 as tb1_J304504"
        wSqlStr &= ",tb1.J304505 as tb1_J304505"
        wSqlStr &= ",tb1.J304506 as tb1_J304506"
        wSqlStr &= ",tb1.J304507 as tb1_J304507"

        ' tb2.DIV chooses which slot is written. J0001 to J0004 and J0040 are copied as text, and
        ' J0041 and J0044 are the two numbers multiplied for the J3045 slot.
        wSqlStr &= ",tb2.DIV as tb2_DIV"
        wSqlStr &= ",tb2.J0001 as tb2_J0001"
        wSqlStr &= ",tb2.J0002 as tb2_J0002"
        wSqlStr &= ",tb2.J0003 as tb2_J0003"
        wSqlStr &= ",tb2.J0004 as tb2_J0004"
        wSqlStr &= ",tb2.J0040 as tb2_J0040"
        wSqlStr &= ",tb2.J0041 as tb2_J0041"
        wSqlStr &= ",tb2.J0044 as tb2_J0044"

        wSqlStr &= " from JISY07012 as tb1"

        ' The inner join keeps only JISY07012 rows that have at least one JISY07WK row for the
        ' same year, prefecture and insurer. A DIV 00 row with work rows for DIV 1, 2 and 5 comes
        ' back three times, once per work row.
        wSqlStr &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        wSqlStr &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & " "
        wSqlStr &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        wSqlStr &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        wSqlStr &= " and   " & gikbn1.ToString & " = 0)"

        wSqlStr &= " or ( (select SEL from 保険者マスタ"
        wSqlStr &= " where  TCD = tb1.TCD "
        wSqlStr &= " and  HCD = tb1.HCD)  = 1 "

        wSqlStr &= " and   " & gikbn1.ToString & "= 1))"
        wSqlStr &= " and  tb1.NENDO = tb2.NENDO "
        wSqlStr &= " and  tb1.TCD = tb2.TCD "
        wSqlStr &= " and  tb1.HCD = tb2.HCD "
        wSqlStr &= " and  tb1.DIV = 00"

        ' Capping tb2.DIV at 7 keeps the suffix within the slots 01 to 07 that 更32 clears.
        wSqlStr &= " and tb2.DIV <= 7"

        Try

            '実行
            cmd = _database.ExecuteSql2(wSqlStr)

            If cmd.HasRows Then

                Do Until cmd.Read = False

                    Dim wSet As String
                    ' The reader value is converted to Decimal here; a value that cannot be
                    ' converted throws, which aborts the method through the Catch.
                    Dim wsu As Decimal = cmd("tb2_J0041")
                    ' The multiplier is rounded to 4 decimal places with the ROUND_OFF mode before
                    ' it is stored and before the product is taken, so J3044 and J3045 use the
                    ' same rounded value.
                    Dim wbairitu As Decimal = _common.Round(cmd("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    ' wDIV becomes a two-digit suffix through ToString("d2"). For example, DIV 3
                    ' gives "03", so this row writes J300103, J300203, J300303, J300403, J304003,
                    ' J304103, J304403 and J304503.
                    Dim wDIV As Integer = cmd("tb2_DIV")

                    ' As in 更32, the key columns are set back to their own values and only the
                    ' eight columns for this DIV change. Several work rows for one insurer
                    ' therefore update the same PKSEQ in turn, each one filling its own slot.
                    wSet = "UPDATE JISY07012 SET "
                    wSet &= " NENDO =  " & "'" & cmd("tb1_NENDO") & "'"
                    wSet &= ",TCD =  " & cmd("tb1_TCD")
                    wSet &= ",HCD =  " & cmd("tb1_HCD")
                    wSet &= ",DIV =  " & cmd("tb1_DIV")
                    wSet &= ",CHKKEY =  " & "'" & cmd("tb1_CHKKEY").ToString().Replace("'", "''") & "'"

                    'ヘッダー 事業の種類
                    wSet &= ",J3001" & wDIV.ToString("d2") & "=" & "'" & cmd("tb2_J0001").ToString().Replace("'", "''") & "'"
                    ' Text from the work table has its single quotes doubled before it is placed
                    ' between quotes.
                    wSet &= ",J3002" & wDIV.ToString("d2") & "=" & "'" & cmd("tb2_J0002").ToString().Replace("'", "''") & "'"
                    wSet &= ",J3003" & wDIV.ToString("d2") & "=" & "'" & cmd("tb2_J0003").ToString().Replace("'", "''") & "'"
                    wSet &= ",J3004" & wDIV.ToString("d2") & "=" & "'" & cmd("tb2_J0004").ToString().Replace("'", "''") & "'"

                    wSet &= ",J3040" & wDIV.ToString("d2") & "=" & "'" & cmd("tb2_J0040").ToString().Replace("'", "''") & "'"
                    ' wsu and wbairitu go in unquoted, as numeric literals.
                    wSet &= ",J3041" & wDIV.ToString("d2") & "=" & wsu
                    wSet &= ",J3044" & wDIV.ToString("d2") & "=" & wbairitu
                    ' J3045 is wsu times the rounded multiplier, rounded to 0 places with
                    ' ROUND_DOWN. For example, wsu 120 and wbairitu 1.2345 give 148.14 before that
                    ' rounding.
                    wSet &= ",J3045" & wDIV.ToString("d2") & "=" & _common.Round(wsu * wbairitu, 0, enmRoundType.ROUND_DOWN)

                    ' Each joined row ends in its own UPDATE of the tb1 row, run while the reader
                    ' is still open on the select.
                    wSet &= " where PKSEQ = " & cmd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wSet)

                Loop

            End If

            ' As in 更32, the method returns True whenever it returns normally, including when no
            ' rows matched.
            wRtn = True

        Catch ex As Exception
            ' The method name in the message tells callers which pass failed; this method does
            ' nothing to undo the per-row updates already applied.
            Throw New Exception("J06011更33 " & ex.Message, ex)
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

        Return wRtn

    End Function

End Class
