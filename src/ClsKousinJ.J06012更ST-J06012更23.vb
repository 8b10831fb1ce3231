' These three methods fill a per-insurer summary table (JISY07011) from a working table
' (JISY07WK), using the class's _database helper. ExecuteSql2 returns a reader over the selected
' rows, and ExecuteSql runs one UPDATE per row read. J06012更ST numbers the working rows within
' each TCD/HCD group (DIV = 1, 2, …) by descending J0041. J06012更22 blanks the slot columns 01–07
' of the matching summary rows. J06012更23 then copies each working row into the slot named by its
' DIV. Because 23 picks its columns from the DIV values that ST writes, and fills only slots that
' have a working row, running ST and 22 first gives every slot either fresh data or the blanks
' from 22.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' 自己負担額集計表更新
    ''' </summary>
    Public Function J06012更ST() As Boolean
        Dim dbDR As OdbcDataReader = Nothing
        Dim bolRtn As Boolean = False
        Dim strSQL As String
        Dim strUpd As String
        ' intT and intH hold the TCD and HCD of the previous row, and intDIV holds the running
        ' position within the current group. Because intDIV starts at 0, the first row still gets
        ' DIV 1 even if its TCD and HCD are both 0 and the Else branch is taken.
        Dim intT As Integer = 0
        Dim intH As Integer = 0
        Dim intDIV As Integer = 0

        '-----------------------------------------------------------------------------
        '        レコード選択
        '-----------------------------------------------------------------------------
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0002 as tb1_J0002"
        strSQL &= ",tb1.J0003 as tb1_J0003"
        strSQL &= ",tb1.J0004 as tb1_J0004"
        strSQL &= ",tb1.J0040 as tb1_J0040"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0044 as tb1_J0044"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= " from JISY07WK as tb1"
        ' The sort order decides the numbering. For example, three rows with the same HCD and
        ' J0041 values of 300, 200 and 100 receive DIV 1, 2 and 3. Rows with equal J0041 are
        ' ordered by J0001.
        strSQL &= " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"
        Try
            ' The reader stays open while the per-row UPDATEs run, and it is released only in the
            ' Finally block.
            dbDR = _database.ExecuteSql2(strSQL)
            If dbDR.HasRows Then
                While dbDR.Read()
                    ' A change in either TCD or HCD restarts the count. For example, after (13,
                    ' 100) a row with (13, 101) gets DIV 1, while a second (13, 101) row gets DIV
                    ' 2. Or evaluates both comparisons, and the reader values are compared with
                    ' the integers through late binding.
                    If intT <> dbDR("tb1_TCD") Or intH <> dbDR("tb1_HCD") Then
                        intT = dbDR("tb1_TCD")
                        intH = dbDR("tb1_HCD")
                        intDIV = 1
                    Else
                        intDIV += 1
                    End If

                    '-----------------------------------------------------------------------------
                    '        自己負担額集計表更新
                    '-----------------------------------------------------------------------------
                    strUpd = "UPDATE JISY07WK SET "
                    strUpd &= " DIV =  " & intDIV
                    ' The row is matched by CHKKEY, not by a unique sequence. If several rows
                    ' share a CHKKEY, every one of them is set to the DIV of the last row read.
                    ' Single quotes are doubled so the key stays a valid SQL literal.
                    strUpd &= " where CHKKEY ='" & Replace(dbDR("tb1_CHKKEY") & "", "'", "''") & "';"
                    _database.ExecuteSql(strUpd)
                End While
            End If
            ' This is reached only when no exception occurs, including when the table is empty.
            ' Because the Catch block rethrows, the method either returns True or throws and never
            ' returns False.
            bolRtn = True
        Catch ex As Exception
            ' The inner exception is kept, and the message is prefixed with the method name so the
            ' caller can see which step failed.
            Throw New Exception("J06012更ST " & ex.Message, ex)
        Finally
            If dbDR IsNot Nothing Then
                dbDR.Dispose()
            End If
        End Try

        Return bolRtn
    End Function
    ''' <summary>
    ''' 自己負担額集計表からレコードを削除[J0612更]
    ''' </summary>
    Public Function J06012更22(ByVal gikbn1 As Integer) As Boolean
        ' Resets the summary rows for the current fiscal year, prefecture and insurer filter. Text
        ' slot columns become empty strings and numeric slot columns become 0, so J06012更23 can
        ' then fill only the slots that have data.
        Dim dbDR As OdbcDataReader = Nothing
        Dim bolRtn As Boolean = False
        Dim strSQL As String
        Dim strUpd As String

        '-----------------------------------------------------------------------------
        '        レコード選択
        '-----------------------------------------------------------------------------
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J200101 as tb1_J200101"
        strSQL &= ",tb1.J200102 as tb1_J200102"
        strSQL &= ",tb1.J200103 as tb1_J200103"
        strSQL &= ",tb1.J200104 as tb1_J200104"
        strSQL &= ",tb1.J200105 as tb1_J200105"
        strSQL &= ",tb1.J200106 as tb1_J200106"
        strSQL &= ",tb1.J200107 as tb1_J200107"
        strSQL &= ",tb1.J200201 as tb1_J200201"
        strSQL &= ",tb1.J200202 as tb1_J200202"
        strSQL &= ",tb1.J200203 as tb1_J200203"
        strSQL &= ",tb1.J200204 as tb1_J200204"
        strSQL &= ",tb1.J200205 as tb1_J200205"
        strSQL &= ",tb1.J200206 as tb1_J200206"
        strSQL &= ",tb1.J200207 as tb1_J200207"
        strSQL &= ",tb1.J200301 as tb1_J200301"
        strSQL &= ",tb1.J200302 as tb1_J200302"
        strSQL &= ",tb1.J200303 as tb1_J200303"
        strSQL &= ",tb1.J200304 as tb1_J200304"
        strSQL &= ",tb1.J200305 as tb1_J200305"
        strSQL &= ",tb1.J200306 as tb1_J200306"
        strSQL &= ",tb1.J200307 as tb1_J200307"
        strSQL &= ",tb1.J200401 as tb1_J200401"
        strSQL &= ",tb1.J200402 as tb1_J200402"
        strSQL &= ",tb1.J200403 as tb1_J200403"
        strSQL &= ",tb1.J200404 as tb1_J200404"
        strSQL &= ",tb1.J200405 as tb1_J200405"
        strSQL &= ",tb1.J200406 as tb1_J200406"
        strSQL &= ",tb1.J200407 as tb1_J200407"
        strSQL &= ",tb1.J204001 as tb1_J204001"
        strSQL &= ",tb1.J204002 as tb1_J204002"
        strSQL &= ",tb1.J204003 as tb1_J204003"
        strSQL &= ",tb1.J204004 as tb1_J204004"
        strSQL &= ",tb1.J204005 as tb1_J204005"
        strSQL &= ",tb1.J204006 as tb1_J204006"
        strSQL &= ",tb1.J204007 as tb1_J204007"
        strSQL &= ",tb1.J204101 as tb1_J204101"
        strSQL &= ",tb1.J204102 as tb1_J204102"
        strSQL &= ",tb1.J204103 as tb1_J204103"
        strSQL &= ",tb1.J204104 as tb1_J204104"
        strSQL &= ",tb1.J204105 as tb1_J204105"
        strSQL &= ",tb1.J204106 as tb1_J204106"
        strSQL &= ",tb1.J204107 as tb1_J204107"
        strSQL &= ",tb1.J204401 as tb1_J204401"
        strSQL &= ",tb1.J204402 as tb1_J204402"
        strSQL &= ",tb1.J204403 as tb1_J204403"
        strSQL &= ",tb1.J204404 as tb1_J204404"
        strSQL &= ",tb1.J204405 as tb1_J204405"
        strSQL &= ",tb1.J204406 as tb1_J204406"
        strSQL &= ",tb1.J204407 as tb1_J204407"
        strSQL &= ",tb1.J204501 as tb1_J204501"
        strSQL &= ",tb1.J204502 as tb1_J204502"
        strSQL &= ",tb1.J204503 as tb1_J204503"
        strSQL &= ",tb1.J204504 as tb1_J204504"
        strSQL &= ",tb1.J204505 as tb1_J204505"
        strSQL &= ",tb1.J204506 as tb1_J204506"
        strSQL &= ",tb1.J204507 as tb1_J204507"
        strSQL &= " from JISY07011 as tb1"
        ' With gikbn1 = 0 only the row for InsurerNumber matches. With gikbn1 = 1 every HCD of the
        ' prefecture whose 保険者マスタ SEL is 1 matches. Any other gikbn1 value matches no row. DIV =
        ' 01 is a numeric comparison with 1, so only the first-division summary row of each
        ' insurer is touched.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
                & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.DIV = 01 "
        Try
            dbDR = _database.ExecuteSql2(strSQL)
            If dbDR.HasRows Then
                While dbDR.Read()
                    '-----------------------------------------------------------------------------
                    '        自己負担額集計表-２削除
                    '-----------------------------------------------------------------------------
                    strUpd = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are assigned the values just read, so these
                    ' key columns keep their contents and only the slot columns change.
                    strUpd &= " NENDO =  '" & Replace(dbDR("tb1_NENDO") & "", "'", "''") & "'"
                    strUpd &= ",TCD =  " & dbDR("tb1_TCD")
                    strUpd &= ",HCD =  " & dbDR("tb1_HCD")
                    strUpd &= ",DIV =  " & dbDR("tb1_DIV")
                    strUpd &= ",CHKKEY =  '" & Replace(dbDR("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The seven text columns in each of the J2001, J2002, J2003, J2004 and J2040
                    ' families (suffixes 01–07) are cleared to empty strings.
                    strUpd &= ",J200101 =  ''"
                    strUpd &= ",J200102 =  ''"
                    strUpd &= ",J200103 =  ''"
                    strUpd &= ",J200104 =  ''"
                    strUpd &= ",J200105 =  ''"
                    strUpd &= ",J200106 =  ''"
                    strUpd &= ",J200107 =  ''"
                    strUpd &= ",J200201 =  ''"
                    strUpd &= ",J200202 =  ''"
                    strUpd &= ",J200203 =  ''"
                    strUpd &= ",J200204 =  ''"
                    strUpd &= ",J200205 =  ''"
                    strUpd &= ",J200206 =  ''"
                    strUpd &= ",J200207 =  ''"
                    strUpd &= ",J200301 =  ''"
                    strUpd &= ",J200302 =  ''"
                    strUpd &= ",J200303 =  ''"
                    strUpd &= ",J200304 =  ''"
                    strUpd &= ",J200305 =  ''"
                    strUpd &= ",J200306 =  ''"
                    strUpd &= ",J200307 =  ''"
                    strUpd &= ",J200401 =  ''"
                    strUpd &= ",J200402 =  ''"
                    strUpd &= ",J200403 =  ''"
                    strUpd &= ",J200404 =  ''"
                    strUpd &= ",J200405 =  ''"
                    strUpd &= ",J200406 =  ''"
                    strUpd &= ",J200407 =  ''"
                    strUpd &= ",J204001 =  ''"
                    strUpd &= ",J204002 =  ''"
                    strUpd &= ",J204003 =  ''"
                    strUpd &= ",J204004 =  ''"
                    strUpd &= ",J204005 =  ''"
                    strUpd &= ",J204006 =  ''"
                    strUpd &= ",J204007 =  ''"
                    ' The numeric families J2041, J2044 and J2045 (suffixes 01–07) are set to 0
                    ' rather than to empty strings, matching the numbers that J06012更23 writes
                    ' there.
                    strUpd &= ",J204101 =  " & 0
                    strUpd &= ",J204102 =  " & 0
                    strUpd &= ",J204103 =  " & 0
                    strUpd &= ",J204104 =  " & 0
                    strUpd &= ",J204105 =  " & 0
                    strUpd &= ",J204106 =  " & 0
                    strUpd &= ",J204107 =  " & 0
                    strUpd &= ",J204401 =  " & 0
                    strUpd &= ",J204402 =  " & 0
                    strUpd &= ",J204403 =  " & 0
                    strUpd &= ",J204404 =  " & 0
                    strUpd &= ",J204405 =  " & 0
                    strUpd &= ",J204406 =  " & 0
                    strUpd &= ",J204407 =  " & 0
                    strUpd &= ",J204501 =  " & 0
                    strUpd &= ",J204502 =  " & 0
                    strUpd &= ",J204503 =  " & 0
                    strUpd &= ",J204504 =  " & 0
                    strUpd &= ",J204505 =  " & 0
                    strUpd &= ",J204506 =  " & 0
                    strUpd &= ",J204507 =  " & 0

                    ' PKSEQ identifies the exact row read, so each UPDATE affects only that
                    ' summary row.
                    strUpd &= " where PKSEQ = " & dbDR("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strUpd)
                End While
            End If
            bolRtn = True
        Catch ex As Exception
            Throw New Exception("J06012更22 " & ex.Message, ex)
        Finally
            If dbDR IsNot Nothing Then
                dbDR.Dispose()
            End If
        End Try

        Return bolRtn
    End Function
    ''' <summary>
    ''' 自己負担額集計表からレコードを更新[J0612更]
    ''' </summary>
    ''' <param name="gikbn1">国保組合区分</param>
    Public Function J06012更23(ByVal gikbn1 As Integer) As Boolean
        ' Copies each numbered working row into one slot of its insurer's summary row. It also
        ' computes the rounded ratio and the amount derived from it. It uses the same fiscal-year,
        ' prefecture and gikbn1 filter as J06012更22.
        Dim dbDR As OdbcDataReader = Nothing
        Dim bolRtn As Boolean = False
        Dim strSQL As String
        Dim strUpd As String
        ' Although its name begins with int, intRYO is a Decimal, so the multiplication below
        ' keeps its fractional digits until it is explicitly rounded.
        Dim intRYO As Decimal = 0   '療養額
        Dim dcmRYOKNTP As Decimal = 0   '療養額×一部負担金按分割合


        '-----------------------------------------------------------------------------
        '        レコード選択
        '-----------------------------------------------------------------------------
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J200101 as tb1_J200101"
        strSQL &= ",tb1.J200102 as tb1_J200102"
        strSQL &= ",tb1.J200103 as tb1_J200103"
        strSQL &= ",tb1.J200104 as tb1_J200104"
        strSQL &= ",tb1.J200105 as tb1_J200105"
        strSQL &= ",tb1.J200106 as tb1_J200106"
        strSQL &= ",tb1.J200107 as tb1_J200107"
        strSQL &= ",tb1.J200201 as tb1_J200201"
        strSQL &= ",tb1.J200202 as tb1_J200202"
        strSQL &= ",tb1.J200203 as tb1_J200203"
        strSQL &= ",tb1.J200204 as tb1_J200204"
        strSQL &= ",tb1.J200205 as tb1_J200205"
        strSQL &= ",tb1.J200206 as tb1_J200206"
        strSQL &= ",tb1.J200207 as tb1_J200207"
        strSQL &= ",tb1.J200301 as tb1_J200301"
        strSQL &= ",tb1.J200302 as tb1_J200302"
        strSQL &= ",tb1.J200303 as tb1_J200303"
        strSQL &= ",tb1.J200304 as tb1_J200304"
        strSQL &= ",tb1.J200305 as tb1_J200305"
        strSQL &= ",tb1.J200306 as tb1_J200306"
        strSQL &= ",tb1.J200307 as tb1_J200307"
        strSQL &= ",tb1.J200401 as tb1_J200401"
        strSQL &= ",tb1.J200402 as tb1_J200402"
        strSQL &= ",tb1.J200403 as tb1_J200403"
        strSQL &= ",tb1.J200404 as tb1_J200404"
        strSQL &= ",tb1.J200405 as tb1_J200405"
        strSQL &= ",tb1.J200406 as tb1_J200406"
        strSQL &= ",tb1.J200407 as tb1_J200407"
        strSQL &= ",tb1.J204001 as tb1_J204001"
        strSQL &= ",tb1.J204002 as tb1_J204002"
        strSQL &= ",tb1.J204003 as tb1_J204003"
        strSQL &= ",tb1.J204004 as tb1_J204004"
        strSQL &= ",tb1.J204005 as tb1_J204005"
        strSQL &= ",tb1.J204006 as tb1_J204006"
        strSQL &= ",tb1.J204007 as tb1_J204007"
        strSQL &= ",tb1.J204101 as tb1_J204101"
        strSQL &= ",tb1.J204102 as tb1_J204102"
        strSQL &= ",tb1.J204103 as tb1_J204103"
        strSQL &= ",tb1.J204104 as tb1_J204104"
        strSQL &= ",tb1.J204105 as tb1_J204105"
        strSQL &= ",tb1.J204106 as tb1_J204106"
        strSQL &= ",tb1.J204107 as tb1_J204107"
        strSQL &= ",tb1.J204401 as tb1_J204401"
        strSQL &= ",tb1.J204402 as tb1_J204402"
        strSQL &= ",tb1.J204403 as tb1_J204403"
        strSQL &= ",tb1.J204404 as tb1_J204404"
        strSQL &= ",tb1.J204405 as tb1_J204405"
        strSQL &= ",tb1.J204406 as tb1_J204406"
        strSQL &= ",tb1.J204407 as tb1_J204407"
        strSQL &= ",tb1.J204501 as tb1_J204501"
        strSQL &= ",tb1.J204502 as tb1_J204502"
        strSQL &= ",tb1.J204503 as tb1_J204503"
        strSQL &= ",tb1.J204504 as tb1_J204504"
        strSQL &= ",tb1.J204505 as tb1_J204505"
        strSQL &= ",tb1.J204506 as tb1_J204506"
        strSQL &= ",tb1.J204507 as tb1_J204507"
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.J0001 as tb2_J0001"
        strSQL &= ",tb2.J0002 as tb2_J0002"
        strSQL &= ",tb2.J0003 as tb2_J0003"
        strSQL &= ",tb2.J0004 as tb2_J0004"
        strSQL &= ",tb2.J0040 as tb2_J0040"
        strSQL &= ",tb2.J0041 as tb2_J0041"
        strSQL &= ",tb2.J0044 as tb2_J0044"

        strSQL &= " from JISY07011 as tb1"
        ' Each summary row is paired with every working row of the same NENDO, TCD and HCD. A
        ' summary row is therefore updated once per matching working row, and each update writes a
        ' different slot.
        strSQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
                & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & " and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD " _
                & " and  tb2.DIV <= 7  " _
                & " and  tb1.DIV = 01"
        Try
            dbDR = _database.ExecuteSql2(strSQL)
            If dbDR.HasRows Then
                While dbDR.Read()


                    ' The assignment goes through late binding from the reader value. A NULL J0041
                    ' would raise an exception here, and the Catch block below would wrap it.
                    intRYO = dbDR("tb2_J0041")
                    ' The ratio is rounded to 4 decimal places with the ROUND_OFF mode of
                    ' _common.Round before it is both stored and used in the product below. The
                    ' stored ratio and the derived amount are therefore computed from the same
                    ' value.
                    dcmRYOKNTP = _common.Round(dbDR("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    '-----------------------------------------------------------------------------
                    '        自己負担額集計表-２更新
                    '-----------------------------------------------------------------------------
                    strUpd = "UPDATE JISY07011 SET "
                    ' As in J06012更22, the key columns are rewritten with their own values and
                    ' stay unchanged.
                    strUpd &= " NENDO =  '" & Replace(dbDR("tb1_NENDO") & "", "'", "''") & "'"
                    strUpd &= ",TCD =  " & dbDR("tb1_TCD")
                    strUpd &= ",HCD =  " & dbDR("tb1_HCD")
                    strUpd &= ",DIV =  " & dbDR("tb1_DIV")
                    strUpd &= ",CHKKEY =  '" & Replace(dbDR("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' After J06012更ST has run, tb2 DIV is 1 or more, so together with the <= 7
                    ' filter it selects a suffix from 01 to 07.
                    Dim intDIV As Integer
                    intDIV = dbDR("tb2_DIV")
                    ' The "d2" format pads the division to two digits. For example, DIV 3 becomes
                    ' "03", so this line targets column J200103 and the following lines target
                    ' J200203, J200303 and so on.
                    strUpd &= ",J2001" & intDIV.ToString("d2") & "='" & Replace(dbDR("tb2_J0001") & "", "'", "''") & "'"
                    strUpd &= ",J2002" & intDIV.ToString("d2") & "='" & Replace(dbDR("tb2_J0002") & "", "'", "''") & "'"
                    strUpd &= ",J2003" & intDIV.ToString("d2") & "='" & Replace(dbDR("tb2_J0003") & "", "'", "''") & "'"
                    strUpd &= ",J2004" & intDIV.ToString("d2") & "='" & Replace(dbDR("tb2_J0004") & "", "'", "''") & "'"
                    strUpd &= ",J2040" & intDIV.ToString("d2") & "='" & Replace(dbDR("tb2_J0040") & "", "'", "''") & "'"
                    ' The numeric columns are written unquoted, and the Decimal values are turned
                    ' into text by string concatenation.
                    strUpd &= ",J2041" & intDIV.ToString("d2") & "=" & intRYO
                    strUpd &= ",J2044" & intDIV.ToString("d2") & "=" & dcmRYOKNTP
                    ' The amount is the product of the rounded ratio and the amount from J0041,
                    ' rounded to a whole number with ROUND_DOWN. For example, 12345 × 0.3000 =
                    ' 3703.5, which is stored as 3703.
                    strUpd &= ",J2045" & intDIV.ToString("d2") & "=" & _common.Round(intRYO * dcmRYOKNTP, 0, enmRoundType.ROUND_DOWN)
                    ' Each pass updates only the summary row read. Other slots of that row that
                    ' were written by earlier passes are left untouched, because this UPDATE lists
                    ' only the columns for the current DIV.
                    strUpd &= " where PKSEQ = " & dbDR("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strUpd)
                End While
            End If
            bolRtn = True
        Catch ex As Exception
            ' The failure is wrapped with the method name and rethrown, so bolRtn is returned only
            ' on success.
            Throw New Exception("J06012更23 " & ex.Message, ex)
        Finally
            If dbDR IsNot Nothing Then
                dbDR.Dispose()
            End If
        End Try

        Return bolRtn
    End Function
End Class
