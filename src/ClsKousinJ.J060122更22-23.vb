' Prepares JISY07011 rows with DIV 8 for one fiscal year and prefecture, for either the current
' insurer or every insurer flagged in 保険者マスタ, depending on gikbn1. J060122更22 resets seven
' numbered slots (suffixes 01 to 07) in each row to empty text or zero. J060122更23 then fills one
' slot per matching JISY07WK row, using that row's DIV as the slot number. Both methods read
' matching rows through _database.ExecuteSql2 and issue one UPDATE per row by PKSEQ through
' _database.ExecuteSql. If 更23 runs without 更22 first, slots with no work-table row keep whatever
' values they held before.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every matching row is reset, or throws; it never returns False to a
    ''' caller. gikbn1 selects the row set: 0 means only InsurerNumber's rows, 1 means all insurers
    ''' whose master SEL is 1, and any other value matches no rows.
    ''' </summary>
    Public Function J060122更22(ByVal gikbn1 As Integer) As Boolean

        ' Stays False only until the Try block finishes; a failure rethrows before the function
        ' can return.
        J060122更22 = False

        ' Starts as Nothing so the Finally block can tell whether the query ever produced a
        ' reader.
        Dim myset1 As Odbc.OdbcDataReader = Nothing

        ' Only PKSEQ, NENDO, TCD, HCD, DIV and CHKKEY are used below; the J-column aliases are
        ' selected but never read in this method.
        Dim strSql As String = "select "
        strSql += " tb1.PKSEQ as tb1_PKSEQ"
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TUKI as tb1_TUKI"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.DIV as tb1_DIV"
        strSql += ",tb1.CHKKEY as tb1_CHKKEY"

        strSql += ",tb1.J200101 as tb1_J200101"
        strSql += ",tb1.J200102 as tb1_J200102"
        strSql += ",tb1.J200103 as tb1_J200103"
        strSql += ",tb1.J200104 as tb1_J200104"
        strSql += ",tb1.J200105 as tb1_J200105"
        strSql += ",tb1.J200106 as tb1_J200106"
        strSql += ",tb1.J200107 as tb1_J200107"
        strSql += ",tb1.J200201 as tb1_J200201"
        strSql += ",tb1.J200202 as tb1_J200202"
        strSql += ",tb1.J200203 as tb1_J200203"
        strSql += ",tb1.J200204 as tb1_J200204"
        strSql += ",tb1.J200205 as tb1_J200205"
        strSql += ",tb1.J200206 as tb1_J200206"
        strSql += ",tb1.J200207 as tb1_J200207"
        strSql += ",tb1.J200301 as tb1_J200301"
        strSql += ",tb1.J200302 as tb1_J200302"
        strSql += ",tb1.J200303 as tb1_J200303"
        strSql += ",tb1.J200304 as tb1_J200304"
        strSql += ",tb1.J200305 as tb1_J200305"
        strSql += ",tb1.J200306 as tb1_J200306"
        strSql += ",tb1.J200307 as tb1_J200307"
        strSql += ",tb1.J200401 as tb1_J200401"
        strSql += ",tb1.J200402 as tb1_J200402"
        strSql += ",tb1.J200403 as tb1_J200403"
        strSql += ",tb1.J200404 as tb1_J200404"
        strSql += ",tb1.J200405 as tb1_J200405"
        strSql += ",tb1.J200406 as tb1_J200406"
        strSql += ",tb1.J200407 as tb1_J200407"

        strSql += ",tb1.J204001 as tb1_J204001"
        strSql += ",tb1.J204002 as tb1_J204002"
        strSql += ",tb1.J204003 as tb1_J204003"
        strSql += ",tb1.J204004 as tb1_J204004"
        strSql += ",tb1.J204005 as tb1_J204005"
        strSql += ",tb1.J204006 as tb1_J204006"
        strSql += ",tb1.J204007 as tb1_J204007"
        strSql += ",tb1.J204101 as tb1_J204101"
        strSql += ",tb1.J204102 as tb1_J204102"
        strSql += ",tb1.J204103 as tb1_J204103"
        strSql += ",tb1.J204104 as tb1_J204104"
        strSql += ",tb1.J204105 as tb1_J204105"
        strSql += ",tb1.J204106 as tb1_J204106"
        strSql += ",tb1.J204107 as tb1_J204107"
        strSql += ",tb1.J204401 as tb1_J204401"
        strSql += ",tb1.J204402 as tb1_J204402"
        strSql += ",tb1.J204403 as tb1_J204403"
        strSql += ",tb1.J204404 as tb1_J204404"
        strSql += ",tb1.J204405 as tb1_J204405"
        strSql += ",tb1.J204406 as tb1_J204406"
        strSql += ",tb1.J204407 as tb1_J204407"
        strSql += ",tb1.J204501 as tb1_J204501"
        strSql += ",tb1.J204502 as tb1_J204502"
        strSql += ",tb1.J204503 as tb1_J204503"
        strSql += ",tb1.J204504 as tb1_J204504"
        strSql += ",tb1.J204505 as tb1_J204505"
        strSql += ",tb1.J204506 as tb1_J204506"
        strSql += ",tb1.J204507 as tb1_J204507"

        strSql += ",tb1.J234101 as tb1_J234101"
        strSql += ",tb1.J234102 as tb1_J234102"
        strSql += ",tb1.J234103 as tb1_J234103"
        strSql += ",tb1.J234104 as tb1_J234104"
        strSql += ",tb1.J234105 as tb1_J234105"
        strSql += ",tb1.J234106 as tb1_J234106"
        strSql += ",tb1.J234107 as tb1_J234107"
        strSql += ",tb1.J234501 as tb1_J234501"
        strSql += ",tb1.J234502 as tb1_J234502"
        strSql += ",tb1.J234503 as tb1_J234503"
        strSql += ",tb1.J234504 as tb1_J234504"
        strSql += ",tb1.J234505 as tb1_J234505"
        strSql += ",tb1.J234506 as tb1_J234506"
        strSql += ",tb1.J234507 as tb1_J234507"

        strSql += ",tb1.J264101 as tb1_J264101"
        strSql += ",tb1.J264102 as tb1_J264102"
        strSql += ",tb1.J264103 as tb1_J264103"
        strSql += ",tb1.J264104 as tb1_J264104"
        strSql += ",tb1.J264105 as tb1_J264105"
        strSql += ",tb1.J264106 as tb1_J264106"
        strSql += ",tb1.J264107 as tb1_J264107"
        strSql += ",tb1.J264501 as tb1_J264501"
        strSql += ",tb1.J264502 as tb1_J264502"
        strSql += ",tb1.J264503 as tb1_J264503"
        strSql += ",tb1.J264504 as tb1_J264504"
        strSql += ",tb1.J264505 as tb1_J264505"
        strSql += ",tb1.J264506 as tb1_J264506"
        strSql += ",tb1.J264507 as tb1_J264507"
        strSql += " from JISY07011 as tb1"
        ' gikbn1 is pasted in as a literal, so one side of the OR collapses. With gikbn1 = 0 the
        ' SQL holds "0 = 0" and "0 = 1", which keeps just tb1.HCD = InsurerNumber. With 1 only the
        ' subquery branch stays, keeping rows whose insurer has SEL = 1 in 保険者マスタ for the same TCD
        ' and HCD.
        strSql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " _
                & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.DIV = 08 "

        Try

            ' The reader stays open while each row's UPDATE is sent through _database.ExecuteSql
            ' inside the loop.
            myset1 = _database.ExecuteSql2(strSql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If myset1.HasRows Then
                Do While myset1.Read

                    Dim strSql2 As String
                    strSql2 = "UPDATE JISY07011 SET "
                    ' Concatenating with "" turns a DBNull field into an empty string in VB, and
                    ' doubling single quotes keeps the value a valid SQL literal. NENDO, TCD, HCD,
                    ' DIV and CHKKEY are written back with their own values, so these columns do
                    ' not change.
                    strSql2 += " NENDO =  '" & Replace(myset1!tb1_NENDO & "", "'", "''") & "'"
                    strSql2 += ",TCD =  " & myset1!tb1_TCD
                    strSql2 += ",HCD =  " & myset1!tb1_HCD
                    strSql2 += ",DIV =  " & myset1!tb1_DIV
                    strSql2 += ",CHKKEY =  '" & Replace(myset1!tb1_CHKKEY & "", "'", "''") & "'"

                    ' The J2001 to J2004 and J2040 groups are text columns and are emptied. Each
                    ' group has slots 01 to 07, matching the DIV values 更23 may write.
                    strSql2 += ",J200101 =  ''"
                    strSql2 += ",J200102 =  ''"
                    strSql2 += ",J200103 =  ''"
                    strSql2 += ",J200104 =  ''"
                    strSql2 += ",J200105 =  ''"
                    strSql2 += ",J200106 =  ''"
                    strSql2 += ",J200107 =  ''"
                    strSql2 += ",J200201 =  ''"
                    strSql2 += ",J200202 =  ''"
                    strSql2 += ",J200203 =  ''"
                    strSql2 += ",J200204 =  ''"
                    strSql2 += ",J200205 =  ''"
                    strSql2 += ",J200206 =  ''"
                    strSql2 += ",J200207 =  ''"
                    strSql2 += ",J200301 =  ''"
                    strSql2 += ",J200302 =  ''"
                    strSql2 += ",J200303 =  ''"
                    strSql2 += ",J200304 =  ''"
                    strSql2 += ",J200305 =  ''"
                    strSql2 += ",J200306 =  ''"
                    strSql2 += ",J200307 =  ''"
                    strSql2 += ",J200401 =  ''"
                    strSql2 += ",J200402 =  ''"
                    strSql2 += ",J200403 =  ''"
                    strSql2 += ",J200404 =  ''"
                    strSql2 += ",J200405 =  ''"
                    strSql2 += ",J200406 =  ''"
                    strSql2 += ",J200407 =  ''"

                    strSql2 += ",J204001 =  ''"
                    strSql2 += ",J204002 =  ''"
                    strSql2 += ",J204003 =  ''"
                    strSql2 += ",J204004 =  ''"
                    strSql2 += ",J204005 =  ''"
                    strSql2 += ",J204006 =  ''"
                    strSql2 += ",J204007 =  ''"
                    ' The J2041, J2044 and J2045 groups are numeric and are set to zero, as are
                    ' the J234x and J264x groups below. Together with the text groups, this clears
                    ' every slot 更23 can fill.
                    strSql2 += ",J204101 =  " & 0
                    strSql2 += ",J204102 =  " & 0
                    strSql2 += ",J204103 =  " & 0
                    strSql2 += ",J204104 =  " & 0
                    strSql2 += ",J204105 =  " & 0
                    strSql2 += ",J204106 =  " & 0
                    strSql2 += ",J204107 =  " & 0
                    strSql2 += ",J204401 =  " & 0
                    strSql2 += ",J204402 =  " & 0
                    strSql2 += ",J204403 =  " & 0
                    strSql2 += ",J204404 =  " & 0
                    strSql2 += ",J204405 =  " & 0
                    strSql2 += ",J204406 =  " & 0
                    strSql2 += ",J204407 =  " & 0
                    strSql2 += ",J204501 =  " & 0
                    strSql2 += ",J204502 =  " & 0
                    strSql2 += ",J204503 =  " & 0
                    strSql2 += ",J204504 =  " & 0
                    strSql2 += ",J204505 =  " & 0
                    strSql2 += ",J204506 =  " & 0
                    strSql2 += ",J204507 =  " & 0

                    strSql2 += ",J234101 =  " & 0
                    strSql2 += ",J234102 =  " & 0
                    strSql2 += ",J234103 =  " & 0
                    strSql2 += ",J234104 =  " & 0
                    strSql2 += ",J234105 =  " & 0
                    strSql2 += ",J234106 =  " & 0
                    strSql2 += ",J234107 =  " & 0
                    strSql2 += ",J234501 =  " & 0
                    strSql2 += ",J234502 =  " & 0
                    strSql2 += ",J234503 =  " & 0
                    strSql2 += ",J234504 =  " & 0
                    strSql2 += ",J234505 =  " & 0
                    strSql2 += ",J234506 =  " & 0
                    strSql2 += ",J234507 =  " & 0

                    strSql2 += ",J264101 =  " & 0
                    strSql2 += ",J264102 =  " & 0
                    strSql2 += ",J264103 =  " & 0
                    strSql2 += ",J264104 =  " & 0
                    strSql2 += ",J264105 =  " & 0
                    strSql2 += ",J264106 =  " & 0
                    strSql2 += ",J264107 =  " & 0
                    strSql2 += ",J264501 =  " & 0
                    strSql2 += ",J264502 =  " & 0
                    strSql2 += ",J264503 =  " & 0
                    strSql2 += ",J264504 =  " & 0
                    strSql2 += ",J264505 =  " & 0
                    strSql2 += ",J264506 =  " & 0
                    strSql2 += ",J264507 =  " & 0
                    ' PKSEQ alone picks the row, so each reader row updates exactly the record it
                    ' came from.
                    strSql2 += " where PKSEQ = " & myset1!tb1_PKSEQ & ";"

                    ' Each UPDATE runs on its own; if a later row fails, earlier rows stay
                    ' updated, because nothing here undoes them.
                    Call _database.ExecuteSql(strSql2)

                Loop
            End If

            ' Reached only after every reader row has been updated without an exception.
            J060122更22 = True

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException for the caller.
            Throw New Exception("J060122更22 " + ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released even when a query or
            ' update throws.
            If myset1 IsNot Nothing Then myset1.Dispose()

        End Try

    End Function


    ''' <summary>
    ''' Uses the same gikbn1 rules as 更22 to choose rows. Each JISY07WK row for the same NENDO, TCD
    ''' and HCD writes its values into the slot whose two-digit suffix equals that work row's DIV.
    ''' </summary>
    Public Function J060122更23(ByVal gikbn1 As Integer) As Boolean

        ' As in 更22, the result is either True or a thrown exception.
        J060122更23 = False

        Dim myset1 As Odbc.OdbcDataReader = Nothing

        Dim strSql As String = "select "
        strSql += " tb1.PKSEQ as tb1_PKSEQ"
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TUKI as tb1_TUKI"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.DIV as tb1_DIV"
        strSql += ",tb1.CHKKEY as tb1_CHKKEY"

        strSql += ",tb1.J200101 as tb1_J200101"
        strSql += ",tb1.J200102 as tb1_J200102"
        strSql += ",tb1.J200103 as tb1_J200103"
        strSql += ",tb1.J200104 as tb1_J200104"
        strSql += ",tb1.J200105 as tb1_J200105"
        strSql += ",tb1.J200106 as tb1_J200106"
        strSql += ",tb1.J200107 as tb1_J200107"
        strSql += ",tb1.J200201 as tb1_J200201"
        strSql += ",tb1.J200202 as tb1_J200202"
        strSql += ",tb1.J200203 as tb1_J200203"
        strSql += ",tb1.J200204 as tb1_J200204"
        strSql += ",tb1.J200205 as tb1_J200205"
        strSql += ",tb1.J200206 as tb1_J200206"
        strSql += ",tb1.J200207 as tb1_J200207"
        strSql += ",tb1.J200301 as tb1_J200301"
        strSql += ",tb1.J200302 as tb1_J200302"
        strSql += ",tb1.J200303 as tb1_J200303"
        strSql += ",tb1.J200304 as tb1_J200304"
        strSql += ",tb1.J200305 as tb1_J200305"
        strSql += ",tb1.J200306 as tb1_J200306"
        strSql += ",tb1.J200307 as tb1_J200307"
        strSql += ",tb1.J200401 as tb1_J200401"
        strSql += ",tb1.J200402 as tb1_J200402"
        strSql += ",tb1.J200403 as tb1_J200403"
        strSql += ",tb1.J200404 as tb1_J200404"
        strSql += ",tb1.J200405 as tb1_J200405"
        strSql += ",tb1.J200406 as tb1_J200406"
        strSql += ",tb1.J200407 as tb1_J200407"

        strSql += ",tb1.J204001 as tb1_J204001"
        strSql += ",tb1.J204002 as tb1_J204002"
        strSql += ",tb1.J204003 as tb1_J204003"
        strSql += ",tb1.J204004 as tb1_J204004"
        strSql += ",tb1.J204005 as tb1_J204005"
        strSql += ",tb1.J204006 as tb1_J204006"
        strSql += ",tb1.J204007 as tb1_J204007"
        strSql += ",tb1.J204101 as tb1_J204101"
        strSql += ",tb1.J204102 as tb1_J204102"
        strSql += ",tb1.J204103 as tb1_J204103"
        strSql += ",tb1.J204104 as tb1_J204104"
        strSql += ",tb1.J204105 as tb1_J204105"
        strSql += ",tb1.J204106 as tb1_J204106"
        strSql += ",tb1.J204107 as tb1_J204107"
        strSql += ",tb1.J204401 as tb1_J204401"
        strSql += ",tb1.J204402 as tb1_J204402"
        strSql += ",tb1.J204403 as tb1_J204403"
        strSql += ",tb1.J204404 as tb1_J204404"
        strSql += ",tb1.J204405 as tb1_J204405"
        strSql += ",tb1.J204406 as tb1_J204406"
        strSql += ",tb1.J204407 as tb1_J204407"
        strSql += ",tb1.J204501 as tb1_J204501"
        strSql += ",tb1.J204502 as tb1_J204502"
        strSql += ",tb1.J204503 as tb1_J204503"
        strSql += ",tb1.J204504 as tb1_J204504"
        strSql += ",tb1.J204505 as tb1_J204505"
        strSql += ",tb1.J204506 as tb1_J204506"
        strSql += ",tb1.J204507 as tb1_J204507"

        strSql += ",tb1.J234101 as tb1_J234101"
        strSql += ",tb1.J234102 as tb1_J234102"
        strSql += ",tb1.J234103 as tb1_J234103"
        strSql += ",tb1.J234104 as tb1_J234104"
        strSql += ",tb1.J234105 as tb1_J234105"
        strSql += ",tb1.J234106 as tb1_J234106"
        strSql += ",tb1.J234107 as tb1_J234107"
        strSql += ",tb1.J234501 as tb1_J234501"
        strSql += ",tb1.J234502 as tb1_J234502"
        strSql += ",tb1.J234503 as tb1_J234503"
        strSql += ",tb1.J234504 as tb1_J234504"
        strSql += ",tb1.J234505 as tb1_J234505"
        strSql += ",tb1.J234506 as tb1_J234506"
        strSql += ",tb1.J234507 as tb1_J234507"

        strSql += ",tb1.J264101 as tb1_J264101"
        strSql += ",tb1.J264102 as tb1_J264102"
        strSql += ",tb1.J264103 as tb1_J264103"
        strSql += ",tb1.J264104 as tb1_J264104"
        strSql += ",tb1.J264105 as tb1_J264105"
        strSql += ",tb1.J264106 as tb1_J264106"
        strSql += ",tb1.J264107 as tb1_J264107"
        strSql += ",tb1.J264501 as tb1_J264501"
        strSql += ",tb1.J264502 as tb1_J264502"
        strSql += ",tb1.J264503 as tb1_J264503"
        strSql += ",tb1.J264504 as tb1_J264504"
        strSql += ",tb1.J264505 as tb1_J264505"
        strSql += ",tb1.J264506 as tb1_J264506"
        strSql += ",tb1.J264507 as tb1_J264507"

        ' The tb2 columns carry the values that are copied, or multiplied into results, in the
        ' slot chosen by tb2.DIV.
        strSql += ",tb2.DIV as tb2_DIV"
        strSql += ",tb2.J0001 as tb2_J0001"
        strSql += ",tb2.J0002 as tb2_J0002"
        strSql += ",tb2.J0003 as tb2_J0003"
        strSql += ",tb2.J0004 as tb2_J0004"
        strSql += ",tb2.J0040 as tb2_J0040"
        strSql += ",tb2.J0041 as tb2_J0041"
        strSql += ",tb2.J0044 as tb2_J0044"
        strSql += ",tb2.J0341 as tb2_J0341"
        strSql += ",tb2.J0641 as tb2_J0641"
        strSql += " from JISY07011 as tb1"
        ' A JISY07011 row with no JISY07WK counterpart is dropped by the inner join, so its slots
        ' keep whatever 更22 or earlier runs left there.
        strSql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO" _
                & " and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' The gikbn1 filter works as in 更22. tb2.DIV <= 7 keeps the slot suffix within the 01 to
        ' 07 columns, and the repeated NENDO, TCD and HCD tests match the join condition.
        strSql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " _
                & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1))" _
                & " and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD " _
                & " and  tb2.DIV <= 7 " _
                & " and  tb1.DIV = 08"

        Try

            ' A JISY07011 row joined to several work rows appears several times here, once per
            ' DIV. Each appearance sends its own UPDATE, each filling a different slot of the same
            ' PKSEQ.
            myset1 = _database.ExecuteSql2(strSql)

            If myset1.HasRows Then
                Do While myset1.Read

                    ' These implicit conversions to Decimal throw if a field cannot be converted,
                    ' and the Catch below then wraps the error.
                    Dim J0041 As Decimal = myset1!tb2_J0041
                    ' J0044 is rounded to four decimals with _common.Round in ROUND_OFF mode
                    ' before it is stored or used as a multiplier. All three products below
                    ' therefore use the same rounded factor.
                    Dim J0044 As Decimal = _common.Round(myset1!tb2_J0044, 4, enmRoundType.ROUND_OFF)
                    Dim J0341 As Decimal = myset1!tb2_J0341
                    Dim J0641 As Decimal = myset1!tb2_J0641

                    Dim strSql2 As String
                    strSql2 = "UPDATE JISY07011 SET "
                    ' The key columns are written back unchanged, as in 更22.
                    strSql2 += " NENDO =  '" & Replace(myset1!tb1_NENDO & "", "'", "''") & "'"
                    strSql2 += ",TCD =  " & myset1!tb1_TCD
                    strSql2 += ",HCD =  " & myset1!tb1_HCD
                    strSql2 += ",DIV =  " & myset1!tb1_DIV
                    strSql2 += ",CHKKEY =  '" & Replace(myset1!tb1_CHKKEY & "", "'", "''") & "'"

                    ' The work row's DIV becomes the column suffix. For example, DIV 3 formatted
                    ' with "d2" gives "03", so the text values land in J200103, J200203 and the
                    ' other 03 columns.
                    Dim idx As Integer = myset1!tb2_DIV

                    ' Text values are copied as quoted literals, with DBNull becoming an empty
                    ' string and single quotes doubled.
                    strSql2 += ",J2001" & idx.ToString("d2") & "='" & Replace(myset1!tb2_J0001 & "", "'", "''") & "'"
                    strSql2 += ",J2002" & idx.ToString("d2") & "='" & Replace(myset1!tb2_J0002 & "", "'", "''") & "'"
                    strSql2 += ",J2003" & idx.ToString("d2") & "='" & Replace(myset1!tb2_J0003 & "", "'", "''") & "'"
                    strSql2 += ",J2004" & idx.ToString("d2") & "='" & Replace(myset1!tb2_J0004 & "", "'", "''") & "'"
                    strSql2 += ",J2040" & idx.ToString("d2") & "='" & Replace(myset1!tb2_J0040 & "", "'", "''") & "'"
                    ' The raw J0041 and the rounded J0044 are stored next to their product in the
                    ' same slot.
                    strSql2 += ",J2041" & idx.ToString("d2") & "=" & J0041
                    ' Decimal values are appended with the current culture's default formatting.
                    strSql2 += ",J2044" & idx.ToString("d2") & "=" & J0044
                    ' J2045xx gets J0041 times the rounded J0044, passed to _common.Round at zero
                    ' places in ROUND_DOWN mode. For example, 1234 × 0.1235 = 152.399 goes into
                    ' that call.
                    strSql2 += ",J2045" & idx.ToString("d2") & "=" & _common.Round(J0041 * J0044, 0, enmRoundType.ROUND_DOWN)
                    strSql2 += ",J2341" & idx.ToString("d2") & "=" & J0341
                    ' The J2345xx and J2645xx slots use the same pattern: each base amount times
                    ' the rounded J0044, rounded to zero places in ROUND_DOWN mode.
                    strSql2 += ",J2345" & idx.ToString("d2") & "=" & _common.Round(J0341 * J0044, 0, enmRoundType.ROUND_DOWN)
                    strSql2 += ",J2641" & idx.ToString("d2") & "=" & J0641
                    strSql2 += ",J2645" & idx.ToString("d2") & "=" & _common.Round(J0641 * J0044, 0, enmRoundType.ROUND_DOWN)

                    ' The UPDATE targets only the JISY07011 row from this join result, by PKSEQ.
                    strSql2 += " where PKSEQ = " & myset1!tb1_PKSEQ & ";"

                    ' Executed once per joined row; failures propagate to the Catch, and earlier
                    ' updates stay in place.
                    Call _database.ExecuteSql(strSql2)

                Loop
            End If

            ' Set only after every joined row has been written.
            J060122更23 = True

        Catch ex As Exception
            ' Keeps the original exception as InnerException and puts the method name first in the
            ' message.
            Throw New Exception("J060122更23 " + ex.Message, ex)

        Finally
            ' Disposes the reader whether the loop completed or threw.
            If myset1 IsNot Nothing Then myset1.Dispose()

        End Try

    End Function

End Class
