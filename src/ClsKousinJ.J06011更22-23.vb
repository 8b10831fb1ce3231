Partial Public Class ClsKousinJ


    '特定健診法定報告
    Public Function J06011更22(ByVal gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned one before disposing it.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        ' Assigning to the function name sets the return value. Every failure either rethrows from
        ' the Catch or happens before the Try and propagates, so callers only ever receive True,
        ' from the assignment after the loop.
        J06011更22 = False
        'SQL文の設定
        Dim strSQL As String
        ' The select statement is assembled piece by piece. Each column gets a tb1_ alias, and the
        ' reader lookups below use those aliases rather than the bare column names.
        strSQL = "select "

        'TUKI単位なしは全項目クリア
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' The key columns are read so that the UPDATE can write them back with their current
        ' values.
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"

        ' Each of these column names ends in a two-digit suffix from 01 to 09. J06011更23 addresses
        ' the same columns by building that suffix from a work row's DIV.
        strSQL = strSQL & ",tb1.J200101 as tb1_J200101"
        strSQL = strSQL & ",tb1.J200102 as tb1_J200102"
        strSQL = strSQL & ",tb1.J200103 as tb1_J200103"
        strSQL = strSQL & ",tb1.J200104 as tb1_J200104"
        strSQL = strSQL & ",tb1.J200105 as tb1_J200105"
        strSQL = strSQL & ",tb1.J200106 as tb1_J200106"
        strSQL = strSQL & ",tb1.J200107 as tb1_J200107"
        strSQL = strSQL & ",tb1.J200108 as tb1_J200108"
        strSQL = strSQL & ",tb1.J200109 as tb1_J200109"
        strSQL = strSQL & ",tb1.J200201 as tb1_J200201"
        strSQL = strSQL & ",tb1.J200202 as tb1_J200202"
        strSQL = strSQL & ",tb1.J200203 as tb1_J200203"
        strSQL = strSQL & ",tb1.J200204 as tb1_J200204"
        strSQL = strSQL & ",tb1.J200205 as tb1_J200205"
        strSQL = strSQL & ",tb1.J200206 as tb1_J200206"
        strSQL = strSQL & ",tb1.J200207 as tb1_J200207"
        strSQL = strSQL & ",tb1.J200208 as tb1_J200208"
        strSQL = strSQL & ",tb1.J200209 as tb1_J200209"
        strSQL = strSQL & ",tb1.J200301 as tb1_J200301"
        strSQL = strSQL & ",tb1.J200302 as tb1_J200302"
        strSQL = strSQL & ",tb1.J200303 as tb1_J200303"
        strSQL = strSQL & ",tb1.J200304 as tb1_J200304"
        strSQL = strSQL & ",tb1.J200305 as tb1_J200305"
        strSQL = strSQL & ",tb1.J200306 as tb1_J200306"
        strSQL = strSQL & ",tb1.J200307 as tb1_J200307"
        strSQL = strSQL & ",tb1.J200308 as tb1_J200308"
        strSQL = strSQL & ",tb1.J200309 as tb1_J200309"
        strSQL = strSQL & ",tb1.J200401 as tb1_J200401"
        strSQL = strSQL & ",tb1.J200402 as tb1_J200402"
        strSQL = strSQL & ",tb1.J200403 as tb1_J200403"
        strSQL = strSQL & ",tb1.J200404 as tb1_J200404"
        strSQL = strSQL & ",tb1.J200405 as tb1_J200405"
        strSQL = strSQL & ",tb1.J200406 as tb1_J200406"
        strSQL = strSQL & ",tb1.J200407 as tb1_J200407"
        strSQL = strSQL & ",tb1.J200408 as tb1_J200408"
        strSQL = strSQL & ",tb1.J200409 as tb1_J200409"
        strSQL = strSQL & ",tb1.J204001 as tb1_J204001"
        strSQL = strSQL & ",tb1.J204002 as tb1_J204002"
        strSQL = strSQL & ",tb1.J204003 as tb1_J204003"
        strSQL = strSQL & ",tb1.J204004 as tb1_J204004"
        strSQL = strSQL & ",tb1.J204005 as tb1_J204005"
        strSQL = strSQL & ",tb1.J204006 as tb1_J204006"
        strSQL = strSQL & ",tb1.J204007 as tb1_J204007"
        strSQL = strSQL & ",tb1.J204008 as tb1_J204008"
        strSQL = strSQL & ",tb1.J204009 as tb1_J204009"
        strSQL = strSQL & ",tb1.J204101 as tb1_J204101"
        strSQL = strSQL & ",tb1.J204102 as tb1_J204102"
        strSQL = strSQL & ",tb1.J204103 as tb1_J204103"
        strSQL = strSQL & ",tb1.J204104 as tb1_J204104"
        strSQL = strSQL & ",tb1.J204105 as tb1_J204105"
        strSQL = strSQL & ",tb1.J204106 as tb1_J204106"
        strSQL = strSQL & ",tb1.J204107 as tb1_J204107"
        strSQL = strSQL & ",tb1.J204108 as tb1_J204108"
        strSQL = strSQL & ",tb1.J204109 as tb1_J204109"
        strSQL = strSQL & ",tb1.J204401 as tb1_J204401"
        strSQL = strSQL & ",tb1.J204402 as tb1_J204402"
        strSQL = strSQL & ",tb1.J204403 as tb1_J204403"
        strSQL = strSQL & ",tb1.J204404 as tb1_J204404"
        strSQL = strSQL & ",tb1.J204405 as tb1_J204405"
        strSQL = strSQL & ",tb1.J204406 as tb1_J204406"
        strSQL = strSQL & ",tb1.J204407 as tb1_J204407"
        strSQL = strSQL & ",tb1.J204408 as tb1_J204408"
        strSQL = strSQL & ",tb1.J204409 as tb1_J204409"
        strSQL = strSQL & ",tb1.J204501 as tb1_J204501"
        strSQL = strSQL & ",tb1.J204502 as tb1_J204502"
        strSQL = strSQL & ",tb1.J204503 as tb1_J204503"
        strSQL = strSQL & ",tb1.J204504 as tb1_J204504"
        strSQL = strSQL & ",tb1.J204505 as tb1_J204505"
        strSQL = strSQL & ",tb1.J204506 as tb1_J204506"
        strSQL = strSQL & ",tb1.J204507 as tb1_J204507"
        strSQL = strSQL & ",tb1.J204508 as tb1_J204508"
        strSQL = strSQL & ",tb1.J204509 as tb1_J204509"

        ' The table read here is the same table the loop updates, and each row is matched back by
        ' PKSEQ.
        strSQL = strSQL & " from JISY07011 as tb1"

        '対象データ
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        ' NENDO is compared as quoted text, while TCD goes in unquoted as a number.
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is pasted in as a literal, so each test folds to a constant. For example, gikbn1
        ' = 2 makes both "= 0" and "= 1" false, and the query returns no rows and nothing is
        ' cleared.
        strSQL = strSQL & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' The subquery is compared as a single value, so 保険者マスタ must hold at most one row per TCD
        ' and HCD or the statement fails.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only rows with DIV 0 are cleared; 00 is the number zero, not text.
        strSQL = strSQL & "  and  tb1.DIV = 00 "

        ' Only the execution and the loop sit inside the Try. Errors while building the select
        ' text above are not given the method-name prefix.
        Try

            'SQL実行
            dbReader = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is cleared and the method still reports success.
            If dbReader.HasRows() Then
                ' Each Read advances one row, and that row's UPDATE is built and run before the
                ' next Read.
                Do While dbReader.Read()
                    ' The statement text is rebuilt from scratch on every pass, so no values carry
                    ' over from the previous row.
                    Dim bUpdate As String = "UPDATE JISY07011 SET "

                    ' The key columns are written back with the values just read, so they keep
                    ' their current values.
                    bUpdate = bUpdate & " NENDO =  '" & EscapeSqlText(dbReader("tb1_NENDO")) & "'"
                    ' TCD, HCD and DIV are concatenated without quotes, so they rely on the values
                    ' read being numeric.
                    bUpdate = bUpdate & ",TCD =  " & dbReader("tb1_TCD")
                    bUpdate = bUpdate & ",HCD =  " & dbReader("tb1_HCD")
                    bUpdate = bUpdate & ",DIV =  " & dbReader("tb1_DIV")
                    bUpdate = bUpdate & ",CHKKEY =  '" & EscapeSqlText(dbReader("tb1_CHKKEY")) & "'"

                    ' J2001xx to J2004xx and J2040xx are cleared as text. J2041xx, J2044xx and
                    ' J2045xx get numeric zero below. Keep this split in step with the quoting in
                    ' J06011更23.
                    bUpdate = bUpdate & ",J200101 =  ''"
                    bUpdate = bUpdate & ",J200102 =  ''"
                    bUpdate = bUpdate & ",J200103 =  ''"
                    bUpdate = bUpdate & ",J200104 =  ''"
                    bUpdate = bUpdate & ",J200105 =  ''"
                    bUpdate = bUpdate & ",J200106 =  ''"
                    bUpdate = bUpdate & ",J200107 =  ''"
                    bUpdate = bUpdate & ",J200108 =  ''"
                    bUpdate = bUpdate & ",J200109 =  ''"
                    bUpdate = bUpdate & ",J200201 =  ''"
                    bUpdate = bUpdate & ",J200202 =  ''"
                    bUpdate = bUpdate & ",J200203 =  ''"
                    bUpdate = bUpdate & ",J200204 =  ''"
                    bUpdate = bUpdate & ",J200205 =  ''"
                    bUpdate = bUpdate & ",J200206 =  ''"
                    bUpdate = bUpdate & ",J200207 =  ''"
                    bUpdate = bUpdate & ",J200208 =  ''"
                    bUpdate = bUpdate & ",J200209 =  ''"
                    bUpdate = bUpdate & ",J200301 =  ''"
                    bUpdate = bUpdate & ",J200302 =  ''"
                    bUpdate = bUpdate & ",J200303 =  ''"
                    bUpdate = bUpdate & ",J200304 =  ''"
                    bUpdate = bUpdate & ",J200305 =  ''"
                    bUpdate = bUpdate & ",J200306 =  ''"
                    bUpdate = bUpdate & ",J200307 =  ''"
                    bUpdate = bUpdate & ",J200308 =  ''"
                    bUpdate = bUpdate & ",J200309 =  ''"
                    bUpdate = bUpdate & ",J200401 =  ''"
                    bUpdate = bUpdate & ",J200402 =  ''"
                    bUpdate = bUpdate & ",J200403 =  ''"
                    bUpdate = bUpdate & ",J200404 =  ''"
                    bUpdate = bUpdate & ",J200405 =  ''"
                    bUpdate = bUpdate & ",J200406 =  ''"
                    bUpdate = bUpdate & ",J200407 =  ''"
                    bUpdate = bUpdate & ",J200408 =  ''"
                    bUpdate = bUpdate & ",J200409 =  ''"
                    bUpdate = bUpdate & ",J204001 =  ''"
                    bUpdate = bUpdate & ",J204002 =  ''"
                    bUpdate = bUpdate & ",J204003 =  ''"
                    bUpdate = bUpdate & ",J204004 =  ''"
                    bUpdate = bUpdate & ",J204005 =  ''"
                    bUpdate = bUpdate & ",J204006 =  ''"
                    bUpdate = bUpdate & ",J204007 =  ''"
                    bUpdate = bUpdate & ",J204008 =  ''"
                    bUpdate = bUpdate & ",J204009 =  ''"
                    ' Concatenating the integer 0 gives the text "=  0", a bare numeric literal
                    ' rather than a quoted string.
                    bUpdate = bUpdate & ",J204101 =  " & 0
                    bUpdate = bUpdate & ",J204102 =  " & 0
                    bUpdate = bUpdate & ",J204103 =  " & 0
                    bUpdate = bUpdate & ",J204104 =  " & 0
                    bUpdate = bUpdate & ",J204105 =  " & 0
                    bUpdate = bUpdate & ",J204106 =  " & 0
                    bUpdate = bUpdate & ",J204107 =  " & 0
                    bUpdate = bUpdate & ",J204108 =  " & 0
                    bUpdate = bUpdate & ",J204109 =  " & 0
                    bUpdate = bUpdate & ",J204401 =  " & 0
                    bUpdate = bUpdate & ",J204402 =  " & 0
                    bUpdate = bUpdate & ",J204403 =  " & 0
                    bUpdate = bUpdate & ",J204404 =  " & 0
                    bUpdate = bUpdate & ",J204405 =  " & 0
                    bUpdate = bUpdate & ",J204406 =  " & 0
                    bUpdate = bUpdate & ",J204407 =  " & 0
                    bUpdate = bUpdate & ",J204408 =  " & 0
                    bUpdate = bUpdate & ",J204409 =  " & 0
                    bUpdate = bUpdate & ",J204501 =  " & 0
                    bUpdate = bUpdate & ",J204502 =  " & 0
                    bUpdate = bUpdate & ",J204503 =  " & 0
                    bUpdate = bUpdate & ",J204504 =  " & 0
                    bUpdate = bUpdate & ",J204505 =  " & 0
                    bUpdate = bUpdate & ",J204506 =  " & 0
                    bUpdate = bUpdate & ",J204507 =  " & 0
                    bUpdate = bUpdate & ",J204508 =  " & 0
                    ' This is the last SET item, so it has no trailing comma before the WHERE
                    ' clause that follows.
                    bUpdate = bUpdate & ",J204509 =  " & 0

                    ' Each row is updated by its own PKSEQ, one statement per row read.
                    bUpdate = bUpdate & " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs on its own as soon as it is built. If one throws, the loop
                    ' stops there and the remaining rows are not processed.
                    _database.ExecuteSql(bUpdate)

                Loop
            End If

            ' This line is reached only after the reader is exhausted and every UPDATE in the loop
            ' has run without an exception.
            J06011更22 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J06011更22 " & ex.Message, ex)

        Finally
            ' The reader is disposed even when an update in the loop throws.
            If dbReader IsNot Nothing Then
                ' Disposing the reader releases it whether the loop finished or an update threw.
                dbReader.Dispose()
            End If
        End Try

    End Function
    '------------------------------------------------------------------------------------------------------
    '特定健診法定報告
    Public Function J06011更23(ByVal gikbn1 As Integer) As Boolean
        ' As in J06011更22, the reader starts as Nothing so the Finally block can check it before
        ' disposing.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        ' This False is replaced by True on success, and failures rethrow, so False is not what a
        ' caller receives.
        J06011更23 = False
        'SQL文の設定
        Dim strSQL As String
        ' The select joins each DIV 0 report row to work-table rows from JISY07WK, which J06011更21
        ' and J06011Z更21 fill. Those must run first, or the join finds nothing.
        strSQL = "select "

        ' PKSEQ of the report row is the UPDATE target. The tb2 columns below only supply the new
        ' values.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"

        ' These tb1 columns are selected but the UPDATE writes tb2 values into them. Columns whose
        ' suffix has no work row keep what they held, which is why clearing them beforehand with
        ' J06011更22 matters.
        strSQL = strSQL & ",tb1.J200101 as tb1_J200101"
        strSQL = strSQL & ",tb1.J200102 as tb1_J200102"
        strSQL = strSQL & ",tb1.J200103 as tb1_J200103"
        strSQL = strSQL & ",tb1.J200104 as tb1_J200104"
        strSQL = strSQL & ",tb1.J200105 as tb1_J200105"
        strSQL = strSQL & ",tb1.J200106 as tb1_J200106"
        strSQL = strSQL & ",tb1.J200107 as tb1_J200107"
        strSQL = strSQL & ",tb1.J200108 as tb1_J200108"
        strSQL = strSQL & ",tb1.J200109 as tb1_J200109"
        strSQL = strSQL & ",tb1.J200201 as tb1_J200201"
        strSQL = strSQL & ",tb1.J200202 as tb1_J200202"
        strSQL = strSQL & ",tb1.J200203 as tb1_J200203"
        strSQL = strSQL & ",tb1.J200204 as tb1_J200204"
        strSQL = strSQL & ",tb1.J200205 as tb1_J200205"
        strSQL = strSQL & ",tb1.J200206 as tb1_J200206"
        strSQL = strSQL & ",tb1.J200207 as tb1_J200207"
        strSQL = strSQL & ",tb1.J200208 as tb1_J200208"
        strSQL = strSQL & ",tb1.J200209 as tb1_J200209"
        strSQL = strSQL & ",tb1.J200301 as tb1_J200301"
        strSQL = strSQL & ",tb1.J200302 as tb1_J200302"
        strSQL = strSQL & ",tb1.J200303 as tb1_J200303"
        strSQL = strSQL & ",tb1.J200304 as tb1_J200304"
        strSQL = strSQL & ",tb1.J200305 as tb1_J200305"
        strSQL = strSQL & ",tb1.J200306 as tb1_J200306"
        strSQL = strSQL & ",tb1.J200307 as tb1_J200307"
        strSQL = strSQL & ",tb1.J200308 as tb1_J200308"
        strSQL = strSQL & ",tb1.J200309 as tb1_J200309"
        strSQL = strSQL & ",tb1.J200401 as tb1_J200401"
        strSQL = strSQL & ",tb1.J200402 as tb1_J200402"
        strSQL = strSQL & ",tb1.J200403 as tb1_J200403"
        strSQL = strSQL & ",tb1.J200404 as tb1_J200404"
        strSQL = strSQL & ",tb1.J200405 as tb1_J200405"
        strSQL = strSQL & ",tb1.J200406 as tb1_J200406"
        strSQL = strSQL & ",tb1.J200407 as tb1_J200407"
        strSQL = strSQL & ",tb1.J200408 as tb1_J200408"
        strSQL = strSQL & ",tb1.J200409 as tb1_J200409"
        strSQL = strSQL & ",tb1.J204001 as tb1_J204001"
        strSQL = strSQL & ",tb1.J204002 as tb1_J204002"
        strSQL = strSQL & ",tb1.J204003 as tb1_J204003"
        strSQL = strSQL & ",tb1.J204004 as tb1_J204004"
        strSQL = strSQL & ",tb1.J204005 as tb1_J204005"
        strSQL = strSQL & ",tb1.J204006 as tb1_J204006"
        strSQL = strSQL & ",tb1.J204007 as tb1_J204007"
        strSQL = strSQL & ",tb1.J204008 as tb1_J204008"
        strSQL = strSQL & ",tb1.J204009 as tb1_J204009"
        strSQL = strSQL & ",tb1.J204101 as tb1_J204101"
        strSQL = strSQL & ",tb1.J204102 as tb1_J204102"
        strSQL = strSQL & ",tb1.J204103 as tb1_J204103"
        strSQL = strSQL & ",tb1.J204104 as tb1_J204104"
        strSQL = strSQL & ",tb1.J204105 as tb1_J204105"
        strSQL = strSQL & ",tb1.J204106 as tb1_J204106"
        strSQL = strSQL & ",tb1.J204107 as tb1_J204107"
        strSQL = strSQL & ",tb1.J204108 as tb1_J204108"
        strSQL = strSQL & ",tb1.J204109 as tb1_J204109"
        strSQL = strSQL & ",tb1.J204401 as tb1_J204401"
        strSQL = strSQL & ",tb1.J204402 as tb1_J204402"
        strSQL = strSQL & ",tb1.J204403 as tb1_J204403"
        strSQL = strSQL & ",tb1.J204404 as tb1_J204404"
        strSQL = strSQL & ",tb1.J204405 as tb1_J204405"
        strSQL = strSQL & ",tb1.J204406 as tb1_J204406"
        strSQL = strSQL & ",tb1.J204407 as tb1_J204407"
        strSQL = strSQL & ",tb1.J204408 as tb1_J204408"
        strSQL = strSQL & ",tb1.J204409 as tb1_J204409"
        strSQL = strSQL & ",tb1.J204501 as tb1_J204501"
        strSQL = strSQL & ",tb1.J204502 as tb1_J204502"
        strSQL = strSQL & ",tb1.J204503 as tb1_J204503"
        strSQL = strSQL & ",tb1.J204504 as tb1_J204504"
        strSQL = strSQL & ",tb1.J204505 as tb1_J204505"
        strSQL = strSQL & ",tb1.J204506 as tb1_J204506"
        strSQL = strSQL & ",tb1.J204507 as tb1_J204507"
        strSQL = strSQL & ",tb1.J204508 as tb1_J204508"
        strSQL = strSQL & ",tb1.J204509 as tb1_J204509"

        ' In JISY07WK, J0040 was filled from the source J0010, J0041 from the summed J0011 minus
        ' J0014, and J0044 from J0017 as quoted text. J0042 and J0045 hold 0 and are not read
        ' here.
        strSQL = strSQL & ",tb2.DIV as tb2_DIV"
        strSQL = strSQL & ",tb2.J0001 as tb2_J0001"
        strSQL = strSQL & ",tb2.J0002 as tb2_J0002"
        strSQL = strSQL & ",tb2.J0003 as tb2_J0003"
        strSQL = strSQL & ",tb2.J0004 as tb2_J0004"
        strSQL = strSQL & ",tb2.J0040 as tb2_J0040"
        strSQL = strSQL & ",tb2.J0041 as tb2_J0041"
        strSQL = strSQL & ",tb2.J0044 as tb2_J0044"

        ' Only the DIV 0 row of JISY07011 for each NENDO, TCD and HCD is targeted, so all matching
        ' work rows write into that one row.
        strSQL = strSQL & " from JISY07011 as tb1"

        ' The inner join drops report rows with no work rows. A report row matched by several work
        ' rows is read once per match, and each pass updates the same PKSEQ.
        strSQL = strSQL & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        '対象データ
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        ' The fiscal year, prefecture and insurer filters are the same as in J06011更22, so both
        ' methods act on the same set of report rows.
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString
        strSQL = strSQL & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' This is the same SEL subquery as in J06011更22. With gikbn1 = 1, only insurers whose SEL
        ' is 1 take part.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"

        ' The bound keeps the two-digit column suffix at or below 09, the highest suffix in the
        ' select list.
        strSQL = strSQL & " and  tb1.NENDO = tb2.NENDO " & _
                          " and  tb1.TCD = tb2.TCD " & _
                          " and  tb1.HCD = tb2.HCD " & _
                          " and  tb2.DIV <= 9  " & _
                          " and  tb1.DIV = 00"


        ' As in J06011更22, building the query happens outside the Try, so only execution and
        ' update failures get the method-name prefix.
        Try

            'SQL実行
            dbReader = _database.ExecuteSql2(strSQL)

            ' With no joined rows the report row is left untouched, and the method still returns
            ' True.
            If dbReader.HasRows() Then
                ' Every joined row produces exactly one UPDATE, even when an earlier row has
                ' already written the same report row.
                Do While dbReader.Read()
                    ' CDec raises an error on a null column value. The error leaves the loop, and
                    ' the rows already updated stay updated.
                    Dim s_J0041 As Decimal = CDec(dbReader("tb2_J0041"))
                    ' The unit amount is rounded once, here, and used both for J2044xx and the
                    ' product. J2045xx therefore always equals the stored count times the stored
                    ' unit amount, rounded again.
                    Dim s_J0044 As Decimal = _common.Round(CDec(dbReader("tb2_J0044")), 4, enmRoundType.ROUND_OFF)

                    ' Several work rows with the same DIV for one report row each write the same
                    ' columns, so the last one read wins.
                    Dim bUpdate As String = "UPDATE JISY07011 SET "

                    ' The key columns are written back from tb1, not tb2, so the report row keeps
                    ' its own key whichever work row is applied.
                    bUpdate = bUpdate & " NENDO =  '" & EscapeSqlText(dbReader("tb1_NENDO")) & "'"
                    bUpdate = bUpdate & ",TCD =  " & dbReader("tb1_TCD")
                    bUpdate = bUpdate & ",HCD =  " & dbReader("tb1_HCD")
                    bUpdate = bUpdate & ",DIV =  " & dbReader("tb1_DIV")
                    bUpdate = bUpdate & ",CHKKEY =  '" & EscapeSqlText(dbReader("tb1_CHKKEY")) & "'"

                    ' DIV picks the target category. "d2" pads it to two digits: DIV 3 gives "03",
                    ' so ",J2001" becomes J200103.
                    Dim iDIV As Integer = CInt(dbReader("tb2_DIV"))
                    ' Because of the query's bound, iDIV is at most 9 here. Of the rows the two
                    ' builders put in JISY07WK, J06011Z更21 writes DIV 31 to 60, so only DIV 1 to 9
                    ' rows from J06011更21 arrive.
                    bUpdate = bUpdate & ",J2001" & iDIV.ToString("d2") & "='" & EscapeSqlText(dbReader("tb2_J0001")) & "'"
                    bUpdate = bUpdate & ",J2002" & iDIV.ToString("d2") & "='" & EscapeSqlText(dbReader("tb2_J0002")) & "'"
                    bUpdate = bUpdate & ",J2003" & iDIV.ToString("d2") & "='" & EscapeSqlText(dbReader("tb2_J0003")) & "'"
                    bUpdate = bUpdate & ",J2004" & iDIV.ToString("d2") & "='" & EscapeSqlText(dbReader("tb2_J0004")) & "'"

                    ' J2040xx is written as text, while J2041xx, J2044xx and J2045xx are written
                    ' as bare numbers. This matches how J06011更22 clears them.
                    bUpdate = bUpdate & ",J2040" & iDIV.ToString("d2") & "='" & EscapeSqlText(dbReader("tb2_J0040")) & "'"
                    ' s_J0041 is a Decimal and is concatenated as its string form, unquoted,
                    ' matching the numeric zero that J06011更22 writes here.
                    bUpdate = bUpdate & ",J2041" & iDIV.ToString("d2") & "=" & s_J0041
                    ' The stored unit amount is the already rounded s_J0044, the same value that
                    ' feeds the product on the next line.
                    bUpdate = bUpdate & ",J2044" & iDIV.ToString("d2") & "=" & s_J0044
                    ' The product is taken from the rounded unit amount, then rounded by
                    ' _common.Round with its own arguments. For example, 3 × 1500.25 = 4500.75
                    ' before this rounding.
                    bUpdate = bUpdate & ",J2045" & iDIV.ToString("d2") & "=" & _common.Round(s_J0041 * s_J0044, 0, enmRoundType.ROUND_DOWN)

                    ' The WHERE clause uses the report row's PKSEQ, so one statement updates one
                    ' JISY07011 row regardless of how many work rows joined to it.
                    bUpdate = bUpdate & " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    ' Each statement runs immediately. Updates from earlier joined rows are
                    ' already applied when a later one executes.
                    _database.ExecuteSql(bUpdate)
                Loop
            End If

            ' This is reached only when every joined row has been read and its UPDATE has run
            ' without throwing.
            J06011更23 = True

        Catch ex As Exception
            ' The wrapped message names this method, and the original error is kept as the inner
            ' exception.
            Throw New Exception("J06011更23 " & ex.Message, ex)

        Finally
            ' The check covers the case where ExecuteSql2 threw before dbReader was assigned.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try

    End Function

End Class
