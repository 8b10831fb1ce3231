' Two update passes over the JISY07011 rows with DIV 05 for the current FiscalYear and
' PrefectureNumber, chosen by gikbn1 either for InsurerNumber alone or for every insurer whose
' 保険者マスタ entry has SEL = 1. J060121更22 blanks the text columns and zeroes the numeric columns of
' all seven suffix slots, 01 to 07, in each matched row. J060121更23 joins each matched row to
' JISY07WK on NENDO, TCD and HCD, and writes each work row into the slot named by that work row's
' DIV, deriving three amounts from one rounded rate. When J060121更22 runs before J060121更23, slots
' with no work row end up blank or zero instead of keeping earlier values. Both methods read with
' _database.ExecuteSql2, send one UPDATE per row through _database.ExecuteSql keyed by PKSEQ,
' return True when done, and rethrow any failure prefixed with the method name.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Resets every slot column of the selected rows to constants. From the select it reads back
    ''' only PKSEQ, NENDO, TCD, HCD, DIV and CHKKEY, so running it again leaves the rows in the same
    ''' state.
    ''' </summary>
    Public Function J060121更22(gikbn1 As Integer) As Boolean
        'J06012更新22検索用データ取得　①
        Dim データリーダーNANDEY As OdbcDataReader = Nothing
        ' Set to True only after the loop completes; every failure leaves through the rethrow in
        ' Catch, so a caller sees either True or an exception, never False.
        Dim rt As Boolean = False
        Dim strSQL As String
        ' Each column is aliased with a tb1_ prefix, and the loop looks fields up by those
        ' aliases, so renaming an alias means changing the matching reader lookup too.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J234101 as tb1_J234101"
        strSQL += ",tb1.J234102 as tb1_J234102"
        strSQL += ",tb1.J234103 as tb1_J234103"
        strSQL += ",tb1.J234104 as tb1_J234104"
        strSQL += ",tb1.J234105 as tb1_J234105"
        strSQL += ",tb1.J234106 as tb1_J234106"
        strSQL += ",tb1.J234107 as tb1_J234107"
        strSQL += ",tb1.J234501 as tb1_J234501"
        strSQL += ",tb1.J234502 as tb1_J234502"
        strSQL += ",tb1.J234503 as tb1_J234503"
        strSQL += ",tb1.J234504 as tb1_J234504"
        strSQL += ",tb1.J234505 as tb1_J234505"
        strSQL += ",tb1.J234506 as tb1_J234506"
        strSQL += ",tb1.J234507 as tb1_J234507"
        strSQL += ",tb1.J264101 as tb1_J264101"
        strSQL += ",tb1.J264102 as tb1_J264102"
        strSQL += ",tb1.J264103 as tb1_J264103"
        strSQL += ",tb1.J264104 as tb1_J264104"
        strSQL += ",tb1.J264105 as tb1_J264105"
        strSQL += ",tb1.J264106 as tb1_J264106"
        strSQL += ",tb1.J264107 as tb1_J264107"
        strSQL += ",tb1.J264501 as tb1_J264501"
        strSQL += ",tb1.J264502 as tb1_J264502"
        strSQL += ",tb1.J264503 as tb1_J264503"
        strSQL += ",tb1.J264504 as tb1_J264504"
        strSQL += ",tb1.J264505 as tb1_J264505"
        strSQL += ",tb1.J264506 as tb1_J264506"
        strSQL += ",tb1.J264507 as tb1_J264507"
        strSQL += " from JISY07011 as tb1"
        ' gikbn1 is spliced in as a literal, so the database compares a constant. With 0, " and 0
        ' = 0" holds and only InsurerNumber's row matches; with 1, every HCD whose 保険者マスタ SEL is 1
        ' matches. Any other value matches nothing, so no row is updated and True is still
        ' returned. FiscalYear goes in quoted as text, while PrefectureNumber and InsurerNumber go
        ' in unquoted.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  " &
                "((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0) or ( " &
                "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " &
                " " & gikbn1.ToString() & "= 1)) " &
                " and  tb1.DIV = 05 "
        Try
            データリーダーNANDEY = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still reports True.
            If データリーダーNANDEY.HasRows = True Then
                Do While データリーダーNANDEY.Read = True
                    '更新データ作成
                    Dim strUpd As String = "UPDATE JISY07011 SET "
                    ' NENDO and CHKKEY are written as quoted text with single quotes doubled, and
                    ' TCD, HCD and DIV go in unquoted. All five are written back with the values
                    ' just read, so the row's identifying columns keep their values.
                    strUpd += " NENDO =  '" & Replace(データリーダーNANDEY("tb1_NENDO") & "", "'", "''") & "'"
                    strUpd += ",TCD =  " & データリーダーNANDEY("tb1_TCD") & ""
                    strUpd += ",HCD =  " & データリーダーNANDEY("tb1_HCD") & ""
                    strUpd += ",DIV =  " & データリーダーNANDEY("tb1_DIV") & ""
                    strUpd += ",CHKKEY =  '" & Replace(データリーダーNANDEY("tb1_CHKKEY") & "", "'", "''") & "'"

                    ' The five text groups J2001, J2002, J2003, J2004 and J2040 are emptied for
                    ' each of the suffixes 01 to 07.
                    strUpd += ",J200101 =  ''"
                    strUpd += ",J200102 =  ''"
                    strUpd += ",J200103 =  ''"
                    strUpd += ",J200104 =  ''"
                    strUpd += ",J200105 =  ''"
                    strUpd += ",J200106 =  ''"
                    strUpd += ",J200107 =  ''"
                    strUpd += ",J200201 =  ''"
                    strUpd += ",J200202 =  ''"
                    strUpd += ",J200203 =  ''"
                    strUpd += ",J200204 =  ''"
                    strUpd += ",J200205 =  ''"
                    strUpd += ",J200206 =  ''"
                    strUpd += ",J200207 =  ''"
                    strUpd += ",J200301 =  ''"
                    strUpd += ",J200302 =  ''"
                    strUpd += ",J200303 =  ''"
                    strUpd += ",J200304 =  ''"
                    strUpd += ",J200305 =  ''"
                    strUpd += ",J200306 =  ''"
                    strUpd += ",J200307 =  ''"
                    strUpd += ",J200401 =  ''"
                    strUpd += ",J200402 =  ''"
                    strUpd += ",J200403 =  ''"
                    strUpd += ",J200404 =  ''"
                    strUpd += ",J200405 =  ''"
                    strUpd += ",J200406 =  ''"
                    strUpd += ",J200407 =  ''"
                    strUpd += ",J204001 =  ''"
                    strUpd += ",J204002 =  ''"
                    strUpd += ",J204003 =  ''"
                    strUpd += ",J204004 =  ''"
                    strUpd += ",J204005 =  ''"
                    strUpd += ",J204006 =  ''"
                    strUpd += ",J204007 =  ''"

                    ' The numeric groups J2041, J2044, J2045, J2341, J2345, J2641 and J2645 are
                    ' zeroed for suffixes 01 to 07. These are the same columns J060121更23 fills,
                    ' one suffix per work row.
                    strUpd += ",J204101 =  " & 0
                    strUpd += ",J204102 =  " & 0
                    strUpd += ",J204103 =  " & 0
                    strUpd += ",J204104 =  " & 0
                    strUpd += ",J204105 =  " & 0
                    strUpd += ",J204106 =  " & 0
                    strUpd += ",J204107 =  " & 0
                    strUpd += ",J204401 =  " & 0
                    strUpd += ",J204402 =  " & 0
                    strUpd += ",J204403 =  " & 0
                    strUpd += ",J204404 =  " & 0
                    strUpd += ",J204405 =  " & 0
                    strUpd += ",J204406 =  " & 0
                    strUpd += ",J204407 =  " & 0
                    strUpd += ",J204501 =  " & 0
                    strUpd += ",J204502 =  " & 0
                    strUpd += ",J204503 =  " & 0
                    strUpd += ",J204504 =  " & 0
                    strUpd += ",J204505 =  " & 0
                    strUpd += ",J204506 =  " & 0
                    strUpd += ",J204507 =  " & 0
                    strUpd += ",J234101 =  " & 0
                    strUpd += ",J234102 =  " & 0
                    strUpd += ",J234103 =  " & 0
                    strUpd += ",J234104 =  " & 0
                    strUpd += ",J234105 =  " & 0
                    strUpd += ",J234106 =  " & 0
                    strUpd += ",J234107 =  " & 0
                    strUpd += ",J234501 =  " & 0
                    strUpd += ",J234502 =  " & 0
                    strUpd += ",J234503 =  " & 0
                    strUpd += ",J234504 =  " & 0
                    strUpd += ",J234505 =  " & 0
                    strUpd += ",J234506 =  " & 0
                    strUpd += ",J234507 =  " & 0
                    strUpd += ",J264101 =  " & 0
                    strUpd += ",J264102 =  " & 0
                    strUpd += ",J264103 =  " & 0
                    strUpd += ",J264104 =  " & 0
                    strUpd += ",J264105 =  " & 0
                    strUpd += ",J264106 =  " & 0
                    strUpd += ",J264107 =  " & 0
                    strUpd += ",J264501 =  " & 0
                    strUpd += ",J264502 =  " & 0
                    strUpd += ",J264503 =  " & 0
                    strUpd += ",J264504 =  " & 0
                    strUpd += ",J264505 =  " & 0
                    strUpd += ",J264506 =  " & 0
                    strUpd += ",J264507 =  " & 0

                    'Where条件PKEY
                    strUpd += " where PKSEQ = " & データリーダーNANDEY("tb1_PKSEQ") & ";"
                    ' Each statement runs as soon as it is built, while the reader is still
                    ' positioned on the row it came from.
                    _database.ExecuteSql(strUpd)
                Loop
            End If
            '更新終了
            rt = True
        Catch ex As Exception
            ' The method name goes in front of the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J060121更22 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader on success and on failure alike.
            If データリーダーNANDEY IsNot Nothing Then
                データリーダーNANDEY.Dispose()
            End If
        End Try
        Return rt
    End Function

    ''' <summary>
    ''' Writes, for each joined pair, one suffix slot of the tb1 row chosen by the work row's DIV. A
    ''' tb1 row with several work rows of different DIV gets one UPDATE per work row, each touching
    ''' only its own suffix columns.
    ''' </summary>
    Public Function J060121更23(gikbn1 As Integer) As Boolean
        'J06012更新23検索用データ取得　②
        Dim データリーダーNANDEY As OdbcDataReader = Nothing
        Dim rt As Boolean = False
        Dim strSQL As String
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J234101 as tb1_J234101"
        strSQL += ",tb1.J234102 as tb1_J234102"
        strSQL += ",tb1.J234103 as tb1_J234103"
        strSQL += ",tb1.J234104 as tb1_J234104"
        strSQL += ",tb1.J234105 as tb1_J234105"
        strSQL += ",tb1.J234106 as tb1_J234106"
        strSQL += ",tb1.J234107 as tb1_J234107"
        strSQL += ",tb1.J234501 as tb1_J234501"
        strSQL += ",tb1.J234502 as tb1_J234502"
        strSQL += ",tb1.J234503 as tb1_J234503"
        strSQL += ",tb1.J234504 as tb1_J234504"
        strSQL += ",tb1.J234505 as tb1_J234505"
        strSQL += ",tb1.J234506 as tb1_J234506"
        strSQL += ",tb1.J234507 as tb1_J234507"
        strSQL += ",tb1.J264101 as tb1_J264101"
        strSQL += ",tb1.J264102 as tb1_J264102"
        strSQL += ",tb1.J264103 as tb1_J264103"
        strSQL += ",tb1.J264104 as tb1_J264104"
        strSQL += ",tb1.J264105 as tb1_J264105"
        strSQL += ",tb1.J264106 as tb1_J264106"
        strSQL += ",tb1.J264107 as tb1_J264107"
        strSQL += ",tb1.J264501 as tb1_J264501"
        strSQL += ",tb1.J264502 as tb1_J264502"
        strSQL += ",tb1.J264503 as tb1_J264503"
        strSQL += ",tb1.J264504 as tb1_J264504"
        strSQL += ",tb1.J264505 as tb1_J264505"
        strSQL += ",tb1.J264506 as tb1_J264506"
        strSQL += ",tb1.J264507 as tb1_J264507"
        ' Only these tb2 fields feed the update; tb2_DIV selects the column suffix.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += ",tb2.J0341 as tb2_J0341"
        strSQL += ",tb2.J0641 as tb2_J0641"
        strSQL += " from JISY07011 as tb1"
        ' The inner join drops tb1 rows that have no JISY07WK row with the same NENDO, TCD and
        ' HCD, so those rows are left unchanged by this method.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' Same insurer filter as J060121更22, so gikbn1 behaves the same way here. tb2.DIV <= 7
        ' caps the suffix at 07, the highest slot the table has; the join keys are repeated here
        ' as well.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  " &
                "((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0) or ( " &
                "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " &
                " " & gikbn1.ToString() & "= 1)) " &
                "and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb2.DIV <= 7  and  tb1.DIV = 05"
        Try
            データリーダーNANDEY = _database.ExecuteSql2(strSQL)
            If データリーダーNANDEY.HasRows = True Then
                Do While データリーダーNANDEY.Read = True
                    ' Option Strict Off lets these Object fields convert implicitly to Decimal. A
                    ' field that cannot convert raises an error, which the Catch rewraps with this
                    ' method's name.
                    Dim dec1 As Decimal = データリーダーNANDEY("tb2_J0041")
                    ' The rate is rounded to 4 decimal places once. That same rounded value is
                    ' stored in J2044 and used in all three products, so the stored rate and the
                    ' stored amounts agree.
                    Dim dec2 As Decimal = _common.Round(CType(データリーダーNANDEY("tb2_J0044"), Decimal), 4, enmRoundType.ROUND_OFF)
                    Dim dec3 As Decimal = データリーダーNANDEY("tb2_J0341")
                    Dim dec4 As Decimal = データリーダーNANDEY("tb2_J0641")

                    '更新データ作成
                    Dim strUpd As String = "UPDATE JISY07011 SET "
                    strUpd += " NENDO =  '" & Replace(データリーダーNANDEY("tb1_NENDO") & "", "'", "''") & "'"
                    strUpd += ",TCD =  " & データリーダーNANDEY("tb1_TCD") & ""
                    strUpd += ",HCD =  " & データリーダーNANDEY("tb1_HCD") & ""
                    strUpd += ",DIV =  " & データリーダーNANDEY("tb1_DIV") & ""
                    strUpd += ",CHKKEY =  '" & Replace(データリーダーNANDEY("tb1_CHKKEY") & "", "'", "''") & "'"

                    ' ToString("d2") pads to two digits. For example, tb2_DIV = 3 gives suffix 03,
                    ' so J0001 goes to J200103 and J0041 goes to J204103.
                    Dim div As Integer = データリーダーNANDEY("tb2_DIV")
                    ' Text values are quoted with single quotes doubled, so a value O'K is written
                    ' as 'O''K'.
                    strUpd += ",J2001" & div.ToString("d2") & "='" & Replace(データリーダーNANDEY("tb2_J0001") & "", "'", "''") & "'"
                    strUpd += ",J2002" & div.ToString("d2") & "='" & Replace(データリーダーNANDEY("tb2_J0002") & "", "'", "''") & "'"
                    strUpd += ",J2003" & div.ToString("d2") & "='" & Replace(データリーダーNANDEY("tb2_J0003") & "", "'", "''") & "'"
                    strUpd += ",J2004" & div.ToString("d2") & "='" & Replace(データリーダーNANDEY("tb2_J0004") & "", "'", "''") & "'"
                    strUpd += ",J2040" & div.ToString("d2") & "='" & Replace(データリーダーNANDEY("tb2_J0040") & "", "'", "''") & "'"
                    ' Decimal values are concatenated unquoted, as their string form.
                    strUpd += ",J2041" & div.ToString("d2") & "=" & dec1
                    strUpd += ",J2044" & div.ToString("d2") & "=" & dec2
                    ' Each J2x45 amount is its base amount times the rounded rate dec2, passed
                    ' through _common.Round(…, 0, enmRoundType.ROUND_DOWN). For example, dec1 = 1200 and dec2 = 0.0525
                    ' give a product of 63 before that call.
                    strUpd += ",J2045" & div.ToString("d2") & "=" & _common.Round(dec1 * dec2, 0, enmRoundType.ROUND_DOWN)
                    ' J2345 and J2645 follow the same pattern as J2045, using dec3 and dec4 with
                    ' the same rate dec2.
                    strUpd += ",J2341" & div.ToString("d2") & "=" & dec3
                    strUpd += ",J2345" & div.ToString("d2") & "=" & _common.Round(dec3 * dec2, 0, enmRoundType.ROUND_DOWN)
                    strUpd += ",J2641" & div.ToString("d2") & "=" & dec4
                    strUpd += ",J2645" & div.ToString("d2") & "=" & _common.Round(dec4 * dec2, 0, enmRoundType.ROUND_DOWN)

                    'Where条件PKEY
                    strUpd += " where PKSEQ = " & データリーダーNANDEY("tb1_PKSEQ") & ";"
                    ' One UPDATE is sent per joined row, so a tb1 row matched by several work rows
                    ' is updated several times, once per slot.
                    _database.ExecuteSql(strUpd)
                Loop

            End If
            '更新終了
            rt = True
        Catch ex As Exception
            ' Wraps the failure the same way as J060121更22, but with this method's name.
            Throw New Exception("J060121更23 " & ex.Message, ex)
        Finally
            If データリーダーNANDEY IsNot Nothing Then
                データリーダーNANDEY.Dispose()
            End If
        End Try
        Return rt
    End Function

End Class
