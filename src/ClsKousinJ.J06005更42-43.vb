Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "	 編集前state16 "
    ''' <summary>
    ''' Clears slots 01 to 09 of every selected JISY07002A row. Text columns J4001 to J4004 and
    ''' J4040 become empty strings. Amount columns J4041, J4044 and J4045 become 0.
    ''' </summary>
    Public Function J06005更42(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before anything failed.
        Dim reader As OdbcDataReader = Nothing
        ' Becomes True only once the loop has finished and every selected row has had its update
        ' sent.
        Dim result As Boolean = False
        Dim strSQL As String
        ' Holds the UPDATE text for the current row only.
        Dim strSQL2 As String

        ' Each column gets a tb1_ alias, and reader.Item looks values up by that alias, so the
        ' PKSEQ alias must stay tb1_PKSEQ for the where clause of each update to find it.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The slot columns follow one pattern: a group code (J4001 to J4004, J4040, J4041, J4044
        ' or J4045) followed by a two-digit slot from 01 to 09.
        strSQL = strSQL & ",tb1.J400101 as tb1_J400101"
        strSQL = strSQL & ",tb1.J400102 as tb1_J400102"
        strSQL = strSQL & ",tb1.J400103 as tb1_J400103"
        strSQL = strSQL & ",tb1.J400104 as tb1_J400104"
        strSQL = strSQL & ",tb1.J400105 as tb1_J400105"
        strSQL = strSQL & ",tb1.J400106 as tb1_J400106"
        strSQL = strSQL & ",tb1.J400107 as tb1_J400107"
        strSQL = strSQL & ",tb1.J400108 as tb1_J400108"
        strSQL = strSQL & ",tb1.J400109 as tb1_J400109"
        strSQL = strSQL & ",tb1.J400201 as tb1_J400201"
        strSQL = strSQL & ",tb1.J400202 as tb1_J400202"
        strSQL = strSQL & ",tb1.J400203 as tb1_J400203"
        strSQL = strSQL & ",tb1.J400204 as tb1_J400204"
        strSQL = strSQL & ",tb1.J400205 as tb1_J400205"
        strSQL = strSQL & ",tb1.J400206 as tb1_J400206"
        strSQL = strSQL & ",tb1.J400207 as tb1_J400207"
        strSQL = strSQL & ",tb1.J400208 as tb1_J400208"
        strSQL = strSQL & ",tb1.J400209 as tb1_J400209"
        strSQL = strSQL & ",tb1.J400301 as tb1_J400301"
        strSQL = strSQL & ",tb1.J400302 as tb1_J400302"
        strSQL = strSQL & ",tb1.J400303 as tb1_J400303"
        strSQL = strSQL & ",tb1.J400304 as tb1_J400304"
        strSQL = strSQL & ",tb1.J400305 as tb1_J400305"
        strSQL = strSQL & ",tb1.J400306 as tb1_J400306"
        strSQL = strSQL & ",tb1.J400307 as tb1_J400307"
        strSQL = strSQL & ",tb1.J400308 as tb1_J400308"
        strSQL = strSQL & ",tb1.J400309 as tb1_J400309"
        strSQL = strSQL & ",tb1.J400401 as tb1_J400401"
        strSQL = strSQL & ",tb1.J400402 as tb1_J400402"
        strSQL = strSQL & ",tb1.J400403 as tb1_J400403"
        strSQL = strSQL & ",tb1.J400404 as tb1_J400404"
        strSQL = strSQL & ",tb1.J400405 as tb1_J400405"
        strSQL = strSQL & ",tb1.J400406 as tb1_J400406"
        strSQL = strSQL & ",tb1.J400407 as tb1_J400407"
        strSQL = strSQL & ",tb1.J400408 as tb1_J400408"
        strSQL = strSQL & ",tb1.J400409 as tb1_J400409"
        strSQL = strSQL & ",tb1.J404001 as tb1_J404001"
        strSQL = strSQL & ",tb1.J404002 as tb1_J404002"
        strSQL = strSQL & ",tb1.J404003 as tb1_J404003"
        strSQL = strSQL & ",tb1.J404004 as tb1_J404004"
        strSQL = strSQL & ",tb1.J404005 as tb1_J404005"
        strSQL = strSQL & ",tb1.J404006 as tb1_J404006"
        strSQL = strSQL & ",tb1.J404007 as tb1_J404007"
        strSQL = strSQL & ",tb1.J404008 as tb1_J404008"
        strSQL = strSQL & ",tb1.J404009 as tb1_J404009"
        strSQL = strSQL & ",tb1.J404101 as tb1_J404101"
        strSQL = strSQL & ",tb1.J404102 as tb1_J404102"
        strSQL = strSQL & ",tb1.J404103 as tb1_J404103"
        strSQL = strSQL & ",tb1.J404104 as tb1_J404104"
        strSQL = strSQL & ",tb1.J404105 as tb1_J404105"
        strSQL = strSQL & ",tb1.J404106 as tb1_J404106"
        strSQL = strSQL & ",tb1.J404107 as tb1_J404107"
        strSQL = strSQL & ",tb1.J404108 as tb1_J404108"
        strSQL = strSQL & ",tb1.J404109 as tb1_J404109"
        strSQL = strSQL & ",tb1.J404401 as tb1_J404401"
        strSQL = strSQL & ",tb1.J404402 as tb1_J404402"
        strSQL = strSQL & ",tb1.J404403 as tb1_J404403"
        strSQL = strSQL & ",tb1.J404404 as tb1_J404404"
        strSQL = strSQL & ",tb1.J404405 as tb1_J404405"
        strSQL = strSQL & ",tb1.J404406 as tb1_J404406"
        strSQL = strSQL & ",tb1.J404407 as tb1_J404407"
        strSQL = strSQL & ",tb1.J404408 as tb1_J404408"
        strSQL = strSQL & ",tb1.J404409 as tb1_J404409"
        strSQL = strSQL & ",tb1.J404501 as tb1_J404501"
        strSQL = strSQL & ",tb1.J404502 as tb1_J404502"
        strSQL = strSQL & ",tb1.J404503 as tb1_J404503"
        strSQL = strSQL & ",tb1.J404504 as tb1_J404504"
        strSQL = strSQL & ",tb1.J404505 as tb1_J404505"
        strSQL = strSQL & ",tb1.J404506 as tb1_J404506"
        strSQL = strSQL & ",tb1.J404507 as tb1_J404507"
        strSQL = strSQL & ",tb1.J404508 as tb1_J404508"
        strSQL = strSQL & ",tb1.J404509 as tb1_J404509"
        ' Rows come straight from JISY07002A with no join, so each selected row yields one UPDATE.
        ' In J06005更43 the join can instead repeat a row.
        strSQL = strSQL & " from JISY07002A as tb1"
        ' With gikbn1 = 0, only InsurerNumber is selected. With gikbn1 = 1, every insurer of the
        ' prefecture whose SEL in 保険者マスタ is 1 is selected, and InsurerNumber is ignored. Any other
        ' value matches no rows. An insurer missing from 保険者マスタ gives a null SEL and is skipped.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ" _
            & " where  TCD = tb1.TCD" _
            & "  and  HCD = tb1.HCD)  = 1" _
            & "  and   " & gikbn1.ToString & "= 1)) "

        ' The select text is built before the Try, so an exception while building it would not get
        ' the method-name prefix.
        Try
            ' The reader stays open for the whole loop, so each UPDATE below runs while the select
            ' result is still being read.
            reader = _database.ExecuteSql2(strSQL)

            ' If no rows match, nothing is written and the method still returns True.
            If reader.HasRows = True Then
                ' Read moves to the next row and returns False after the last one, which ends the
                ' loop.
                While reader.Read = True
                    ' A fresh statement is started for every row, so nothing from the previous
                    ' row's text carries over. It clears 45 text columns and 27 amount columns,
                    ' nine slots per group.
                    strSQL2 = "UPDATE JISY07002A SET "
                    ' J06005更43 fills J4001xx to J4004xx with the staging J0001 to J0004, so
                    ' clearing them to '' leaves any slot that gets no staging row blank.
                    strSQL2 = strSQL2 + " J400101 = ''"
                    strSQL2 = strSQL2 + ",J400102 = ''"
                    strSQL2 = strSQL2 + ",J400103 = ''"
                    strSQL2 = strSQL2 + ",J400104 = ''"
                    strSQL2 = strSQL2 + ",J400105 = ''"
                    strSQL2 = strSQL2 + ",J400106 = ''"
                    strSQL2 = strSQL2 + ",J400107 = ''"
                    strSQL2 = strSQL2 + ",J400108 = ''"
                    strSQL2 = strSQL2 + ",J400109 = ''"
                    strSQL2 = strSQL2 + ",J400201 = ''"
                    strSQL2 = strSQL2 + ",J400202 = ''"
                    strSQL2 = strSQL2 + ",J400203 = ''"
                    strSQL2 = strSQL2 + ",J400204 = ''"
                    strSQL2 = strSQL2 + ",J400205 = ''"
                    strSQL2 = strSQL2 + ",J400206 = ''"
                    strSQL2 = strSQL2 + ",J400207 = ''"
                    strSQL2 = strSQL2 + ",J400208 = ''"
                    strSQL2 = strSQL2 + ",J400209 = ''"
                    strSQL2 = strSQL2 + ",J400301 = ''"
                    strSQL2 = strSQL2 + ",J400302 = ''"
                    strSQL2 = strSQL2 + ",J400303 = ''"
                    strSQL2 = strSQL2 + ",J400304 = ''"
                    strSQL2 = strSQL2 + ",J400305 = ''"
                    strSQL2 = strSQL2 + ",J400306 = ''"
                    strSQL2 = strSQL2 + ",J400307 = ''"
                    strSQL2 = strSQL2 + ",J400308 = ''"
                    strSQL2 = strSQL2 + ",J400309 = ''"
                    strSQL2 = strSQL2 + ",J400401 = ''"
                    strSQL2 = strSQL2 + ",J400402 = ''"
                    strSQL2 = strSQL2 + ",J400403 = ''"
                    strSQL2 = strSQL2 + ",J400404 = ''"
                    strSQL2 = strSQL2 + ",J400405 = ''"
                    strSQL2 = strSQL2 + ",J400406 = ''"
                    strSQL2 = strSQL2 + ",J400407 = ''"
                    strSQL2 = strSQL2 + ",J400408 = ''"
                    strSQL2 = strSQL2 + ",J400409 = ''"

                    ' J4040xx is written as quoted text by J06005更43 from the staging J0040, so it
                    ' is cleared to '' rather than to 0.
                    strSQL2 = strSQL2 + ",J404001 = ''"
                    strSQL2 = strSQL2 + ",J404002 = ''"
                    strSQL2 = strSQL2 + ",J404003 = ''"
                    strSQL2 = strSQL2 + ",J404004 = ''"
                    strSQL2 = strSQL2 + ",J404005 = ''"
                    strSQL2 = strSQL2 + ",J404006 = ''"
                    strSQL2 = strSQL2 + ",J404007 = ''"
                    strSQL2 = strSQL2 + ",J404008 = ''"
                    strSQL2 = strSQL2 + ",J404009 = ''"

                    ' The amount columns take a numeric 0 rather than an empty string. This
                    ' matches J06005更43, which writes them as unquoted numbers.
                    strSQL2 = strSQL2 + ",J404101 =  " & 0
                    strSQL2 = strSQL2 + ",J404102 =  " & 0
                    strSQL2 = strSQL2 + ",J404103 =  " & 0
                    strSQL2 = strSQL2 + ",J404104 =  " & 0
                    strSQL2 = strSQL2 + ",J404105 =  " & 0
                    strSQL2 = strSQL2 + ",J404106 =  " & 0
                    strSQL2 = strSQL2 + ",J404107 =  " & 0
                    strSQL2 = strSQL2 + ",J404108 =  " & 0
                    strSQL2 = strSQL2 + ",J404109 =  " & 0

                    ' J4044xx receives the staging J0044 in J06005更43. J06005更31 and J06005更41
                    ' fill that value from the source J0017.
                    strSQL2 = strSQL2 + ",J404401 =  " & 0
                    strSQL2 = strSQL2 + ",J404402 =  " & 0
                    strSQL2 = strSQL2 + ",J404403 =  " & 0
                    strSQL2 = strSQL2 + ",J404404 =  " & 0
                    strSQL2 = strSQL2 + ",J404405 =  " & 0
                    strSQL2 = strSQL2 + ",J404406 =  " & 0
                    strSQL2 = strSQL2 + ",J404407 =  " & 0
                    strSQL2 = strSQL2 + ",J404408 =  " & 0
                    strSQL2 = strSQL2 + ",J404409 =  " & 0


                    ' J4045xx holds the product that J06005更43 computes for each slot. Resetting
                    ' it to 0 keeps a slot without a staging row from showing an older total.
                    strSQL2 = strSQL2 + ",J404501 =  " & 0
                    strSQL2 = strSQL2 + ",J404502 =  " & 0
                    strSQL2 = strSQL2 + ",J404503 =  " & 0
                    strSQL2 = strSQL2 + ",J404504 =  " & 0
                    strSQL2 = strSQL2 + ",J404505 =  " & 0
                    strSQL2 = strSQL2 + ",J404506 =  " & 0
                    strSQL2 = strSQL2 + ",J404507 =  " & 0
                    strSQL2 = strSQL2 + ",J404508 =  " & 0
                    strSQL2 = strSQL2 + ",J404509 =  " & 0


                    ' Each selected row is updated individually by its PKSEQ.
                    strSQL2 = strSQL2 & " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    ' Each update is sent as soon as it is built. If one fails, rows already
                    ' updated earlier in this loop stay changed, because nothing here rolls them
                    ' back.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' Reached only after the loop, so True means every selected row received its clearing
            ' update.
            result = True
        Catch oExcept As Exception
            ' The method never returns False. Any failure is rethrown with the method name
            ' prefixed to the message, and the original exception is kept as InnerException.
            Throw New Exception("J06005更42 " & oExcept.Message, oExcept)
        Finally
            ' Runs on both the normal path and the rethrow path, so the reader is closed even when
            ' an update fails.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            reader = Nothing
        End Try

        Return result

    End Function
#End Region

#Region "	 編集後フォーマット "
    ''' <summary>
    ''' Copies staging values from JISY07WK into the numbered slot given by each staging row's DIV,
    ''' for the same selection as J06005更42. Only the slot named by DIV is touched. Slots with no
    ''' staging row keep their earlier values, so running J06005更42 first leaves them blank.
    ''' </summary>
    Public Function J06005更43(gikbn1 As Integer) As Boolean
        ' Uses the same reader and result pattern as J06005更42: the Finally block disposes the
        ' reader, and result turns True only after the loop.
        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String
        Dim strSQL2 As String

        ' As in J06005更42, reader.Item finds values by the tb1_ and tb2_ aliases. The update uses
        ' tb1_PKSEQ together with the tb2_ columns.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J400101 as tb1_J400101"
        strSQL = strSQL & ",tb1.J400102 as tb1_J400102"
        strSQL = strSQL & ",tb1.J400103 as tb1_J400103"
        strSQL = strSQL & ",tb1.J400104 as tb1_J400104"
        strSQL = strSQL & ",tb1.J400105 as tb1_J400105"
        strSQL = strSQL & ",tb1.J400106 as tb1_J400106"
        strSQL = strSQL & ",tb1.J400107 as tb1_J400107"
        strSQL = strSQL & ",tb1.J400108 as tb1_J400108"
        strSQL = strSQL & ",tb1.J400109 as tb1_J400109"
        strSQL = strSQL & ",tb1.J400201 as tb1_J400201"
        strSQL = strSQL & ",tb1.J400202 as tb1_J400202"
        strSQL = strSQL & ",tb1.J400203 as tb1_J400203"
        strSQL = strSQL & ",tb1.J400204 as tb1_J400204"
        strSQL = strSQL & ",tb1.J400205 as tb1_J400205"
        strSQL = strSQL & ",tb1.J400206 as tb1_J400206"
        strSQL = strSQL & ",tb1.J400207 as tb1_J400207"
        strSQL = strSQL & ",tb1.J400208 as tb1_J400208"
        strSQL = strSQL & ",tb1.J400209 as tb1_J400209"
        strSQL = strSQL & ",tb1.J400301 as tb1_J400301"
        strSQL = strSQL & ",tb1.J400302 as tb1_J400302"
        strSQL = strSQL & ",tb1.J400303 as tb1_J400303"
        strSQL = strSQL & ",tb1.J400304 as tb1_J400304"
        strSQL = strSQL & ",tb1.J400305 as tb1_J400305"
        strSQL = strSQL & ",tb1.J400306 as tb1_J400306"
        strSQL = strSQL & ",tb1.J400307 as tb1_J400307"
        strSQL = strSQL & ",tb1.J400308 as tb1_J400308"
        strSQL = strSQL & ",tb1.J400309 as tb1_J400309"
        strSQL = strSQL & ",tb1.J400401 as tb1_J400401"
        strSQL = strSQL & ",tb1.J400402 as tb1_J400402"
        strSQL = strSQL & ",tb1.J400403 as tb1_J400403"
        strSQL = strSQL & ",tb1.J400404 as tb1_J400404"
        strSQL = strSQL & ",tb1.J400405 as tb1_J400405"
        strSQL = strSQL & ",tb1.J400406 as tb1_J400406"
        strSQL = strSQL & ",tb1.J400407 as tb1_J400407"
        strSQL = strSQL & ",tb1.J400408 as tb1_J400408"
        strSQL = strSQL & ",tb1.J400409 as tb1_J400409"
        strSQL = strSQL & ",tb1.J404001 as tb1_J404001"
        strSQL = strSQL & ",tb1.J404002 as tb1_J404002"
        strSQL = strSQL & ",tb1.J404003 as tb1_J404003"
        strSQL = strSQL & ",tb1.J404004 as tb1_J404004"
        strSQL = strSQL & ",tb1.J404005 as tb1_J404005"
        strSQL = strSQL & ",tb1.J404006 as tb1_J404006"
        strSQL = strSQL & ",tb1.J404007 as tb1_J404007"
        strSQL = strSQL & ",tb1.J404008 as tb1_J404008"
        strSQL = strSQL & ",tb1.J404009 as tb1_J404009"
        strSQL = strSQL & ",tb1.J404101 as tb1_J404101"
        strSQL = strSQL & ",tb1.J404102 as tb1_J404102"
        strSQL = strSQL & ",tb1.J404103 as tb1_J404103"
        strSQL = strSQL & ",tb1.J404104 as tb1_J404104"
        strSQL = strSQL & ",tb1.J404105 as tb1_J404105"
        strSQL = strSQL & ",tb1.J404106 as tb1_J404106"
        strSQL = strSQL & ",tb1.J404107 as tb1_J404107"
        strSQL = strSQL & ",tb1.J404108 as tb1_J404108"
        strSQL = strSQL & ",tb1.J404109 as tb1_J404109"
        strSQL = strSQL & ",tb1.J404401 as tb1_J404401"
        strSQL = strSQL & ",tb1.J404402 as tb1_J404402"
        strSQL = strSQL & ",tb1.J404403 as tb1_J404403"
        strSQL = strSQL & ",tb1.J404404 as tb1_J404404"
        strSQL = strSQL & ",tb1.J404405 as tb1_J404405"
        strSQL = strSQL & ",tb1.J404406 as tb1_J404406"
        strSQL = strSQL & ",tb1.J404407 as tb1_J404407"
        strSQL = strSQL & ",tb1.J404408 as tb1_J404408"
        strSQL = strSQL & ",tb1.J404409 as tb1_J404409"
        strSQL = strSQL & ",tb1.J404501 as tb1_J404501"
        strSQL = strSQL & ",tb1.J404502 as tb1_J404502"
        strSQL = strSQL & ",tb1.J404503 as tb1_J404503"
        strSQL = strSQL & ",tb1.J404504 as tb1_J404504"
        strSQL = strSQL & ",tb1.J404505 as tb1_J404505"
        strSQL = strSQL & ",tb1.J404506 as tb1_J404506"
        strSQL = strSQL & ",tb1.J404507 as tb1_J404507"
        strSQL = strSQL & ",tb1.J404508 as tb1_J404508"
        strSQL = strSQL & ",tb1.J404509 as tb1_J404509"

        ' tb2 is the staging table JISY07WK. J06005更31 and J06005更41 each empty and refill it, and
        ' this method writes whatever rows the last of them left there.
        strSQL = strSQL & ",tb2.DIV as tb2_DIV"
        strSQL = strSQL & ",tb2.J0001 as tb2_J0001"
        strSQL = strSQL & ",tb2.J0002 as tb2_J0002"
        strSQL = strSQL & ",tb2.J0003 as tb2_J0003"
        strSQL = strSQL & ",tb2.J0004 as tb2_J0004"
        ' As written by J06005更31 and J06005更41, J0040 carries the source J0010 text, J0041 the
        ' combined net of a row and its DIV + 18 partner, and J0044 the source J0017.
        strSQL = strSQL & ",tb2.J0040 as tb2_J0040"
        strSQL = strSQL & ",tb2.J0041 as tb2_J0041"
        strSQL = strSQL & ",tb2.J0044 as tb2_J0044"

        strSQL = strSQL & " from JISY07002A as tb1"
        ' The join matches on NENDO, TCD and HCD only, not on TUKI or DIV. So each staging row
        ' reaches every JISY07002A row for that year, prefecture and insurer. Several staging rows
        ' for one insurer each fill their own slot on the same target rows.
        strSQL = strSQL & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 1 the text reads "1 = 0" in the first branch and "1= 1" in the second, so
        ' only the SEL test decides. The staging rows carry DIV 1 to 18, and tb2.DIV <= 9 keeps
        ' only 1 to 9, the slots that exist as columns here.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ" _
            & " where  TCD = tb1.TCD" _
            & "  and  HCD = tb1.HCD)  = 1" _
            & "  and   " & gikbn1.ToString & "= 1))" _
            & " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb2.DIV <= 9"

        Try
            ' The result has one row per pair of target row and staging row. For example, an
            ' insurer with staging rows for DIV 1, 2 and 5 yields three rows for each of its
            ' JISY07002A rows.
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                ' Each pass writes one slot of one target row, and the statement leaves every
                ' other slot of that row untouched.
                While reader.Read = True
                    ' DIV picks the column slot. It is formatted as two digits, so DIV 3 writes
                    ' J400103, J400203 and so on. The slots in this table run from 01 to 09, and
                    ' the filter keeps DIV at or below 9.
                    Dim div As Integer = CInt(reader.Item("tb2_DIV"))

                    ' Started afresh for every joined row, so only the slot named by this row's
                    ' DIV appears in the statement.
                    strSQL2 = "UPDATE JISY07002A SET "

                    ' Single quotes in staging text are doubled, so O'Neil is written as
                    ' 'O''Neil'. A null staging value becomes an empty string through
                    ' Convert.ToString.
                    strSQL2 = strSQL2 + " J4001" + div.ToString("d2") + "=" & "'" & Convert.ToString(reader.Item("tb2_J0001")).Replace("'", "''") & "'"
                    strSQL2 = strSQL2 + ",J4002" + div.ToString("d2") + "=" & "'" & Convert.ToString(reader.Item("tb2_J0002")).Replace("'", "''") & "'"
                    strSQL2 = strSQL2 + ",J4003" + div.ToString("d2") + "=" & "'" & Convert.ToString(reader.Item("tb2_J0003")).Replace("'", "''") & "'"
                    strSQL2 = strSQL2 + ",J4004" + div.ToString("d2") + "=" & "'" & Convert.ToString(reader.Item("tb2_J0004")).Replace("'", "''") & "'"

                    ' J4040 gets the staging J0040, which is the source J0010 text. Rows copied by
                    ' J06005更31 or J06005更41 had a non-empty J0010 at the source because of their
                    ' filter.
                    strSQL2 = strSQL2 + ",J4040" + div.ToString("d2") + "=" & "'" & Convert.ToString(reader.Item("tb2_J0040")).Replace("'", "''") & "'"

                    ' J0041 and J0044 are written without quotes. They must therefore hold numeric
                    ' values that form valid SQL literals.
                    strSQL2 = strSQL2 + ",J4041" + div.ToString("d2") + "=" & reader.Item("tb2_J0041")
                    ' J0044 is the source J0017 as copied by J06005更31 or J06005更41. It is also
                    ' the second factor of the J4045 product below.
                    strSQL2 = strSQL2 + ",J4044" + div.ToString("d2") + "=" & reader.Item("tb2_J0044")

                    ' J4045 is the product of J0041 and J0044, rounded by _common.Round to 0
                    ' decimal places. The format prints it with no grouping and no decimals, and
                    ' always at least one digit. For example, 120 times 1.5 is written as 180, and
                    ' a zero product as 0.
                    strSQL2 = strSQL2 + ",J4045" + div.ToString("d2") + "=" & String.Format("{0:###########0}", _common.Round(CDec(reader.Item("tb2_J0041") * reader.Item("tb2_J0044")), 0, enmRoundType.ROUND_DOWN))

                    ' Each joined row issues its own UPDATE keyed by PKSEQ. A target row matched
                    ' by several staging rows is therefore updated once per row.
                    strSQL2 = strSQL2 & " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    ' Slots of the same target row are written by separate statements, one per
                    ' staging DIV. Each statement sets different columns, so the order in which
                    ' the joined rows arrive does not change the result.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' Reached only after every joined row was written. An empty join also gets here and
            ' returns True with nothing changed.
            result = True
        Catch oExcept As Exception
            Throw New Exception("J06005更43 " & oExcept.Message, oExcept)
        Finally
            ' The reader is disposed on the success path and on the rethrow path alike.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            reader = Nothing
        End Try

        Return result

    End Function
#End Region

End Class
