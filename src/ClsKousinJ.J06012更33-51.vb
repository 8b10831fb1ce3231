Partial Public Class ClsKousinJ

    ''' <summary>
    ''' For the selected year, prefecture and insurer set, this copies each JISY07WK row onto its
    ''' matching JISY07012 record. The values go into the column group chosen by the work row's DIV.
    ''' The caller gets True when every update has run. Any failure comes back as an exception that
    ''' wraps the original, so False is never returned.
    ''' </summary>
    Public Function J06012更33(ByVal gikbn1 As Integer) As Boolean
        ' dc starts as Nothing so the Finally block can tell whether the query ran before it
        ' disposes anything.
        Dim dc As Odbc.OdbcDataReader = Nothing
        Dim returnCode As Boolean = False
        Dim SQL As String
        Dim SQLx As String
        ' The select list reads the tb1 keys and every J30xx0y column for suffixes 01 to 07. The
        ' loop uses only PKSEQ, the key fields, CHKKEY and the tb2 columns.
        SQL = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.J300101 as tb1_J300101"
        SQL &= ",tb1.J300102 as tb1_J300102"
        SQL &= ",tb1.J300103 as tb1_J300103"
        SQL &= ",tb1.J300104 as tb1_J300104"
        SQL &= ",tb1.J300105 as tb1_J300105"
        SQL &= ",tb1.J300106 as tb1_J300106"
        SQL &= ",tb1.J300107 as tb1_J300107"
        SQL &= ",tb1.J300201 as tb1_J300201"
        SQL &= ",tb1.J300202 as tb1_J300202"
        SQL &= ",tb1.J300203 as tb1_J300203"
        SQL &= ",tb1.J300204 as tb1_J300204"
        SQL &= ",tb1.J300205 as tb1_J300205"
        SQL &= ",tb1.J300206 as tb1_J300206"
        SQL &= ",tb1.J300207 as tb1_J300207"
        SQL &= ",tb1.J300301 as tb1_J300301"
        SQL &= ",tb1.J300302 as tb1_J300302"
        SQL &= ",tb1.J300303 as tb1_J300303"
        SQL &= ",tb1.J300304 as tb1_J300304"
        SQL &= ",tb1.J300305 as tb1_J300305"
        SQL &= ",tb1.J300306 as tb1_J300306"
        SQL &= ",tb1.J300307 as tb1_J300307"
        SQL &= ",tb1.J300401 as tb1_J300401"
        SQL &= ",tb1.J300402 as tb1_J300402"
        SQL &= ",tb1.J300403 as tb1_J300403"
        SQL &= ",tb1.J300404 as tb1_J300404"
        SQL &= ",tb1.J300405 as tb1_J300405"
        SQL &= ",tb1.J300406 as tb1_J300406"
        SQL &= ",tb1.J300407 as tb1_J300407"
        SQL &= ",tb1.J304001 as tb1_J304001"
        SQL &= ",tb1.J304002 as tb1_J304002"
        SQL &= ",tb1.J304003 as tb1_J304003"
        SQL &= ",tb1.J304004 as tb1_J304004"
        SQL &= ",tb1.J304005 as tb1_J304005"
        SQL &= ",tb1.J304006 as tb1_J304006"
        SQL &= ",tb1.J304007 as tb1_J304007"
        SQL &= ",tb1.J304101 as tb1_J304101"
        SQL &= ",tb1.J304102 as tb1_J304102"
        SQL &= ",tb1.J304103 as tb1_J304103"
        SQL &= ",tb1.J304104 as tb1_J304104"
        SQL &= ",tb1.J304105 as tb1_J304105"
        SQL &= ",tb1.J304106 as tb1_J304106"
        SQL &= ",tb1.J304107 as tb1_J304107"
        SQL &= ",tb1.J304401 as tb1_J304401"
        SQL &= ",tb1.J304402 as tb1_J304402"
        SQL &= ",tb1.J304403 as tb1_J304403"
        SQL &= ",tb1.J304404 as tb1_J304404"
        SQL &= ",tb1.J304405 as tb1_J304405"
        SQL &= ",tb1.J304406 as tb1_J304406"
        SQL &= ",tb1.J304407 as tb1_J304407"
        SQL &= ",tb1.J304501 as tb1_J304501"
        SQL &= ",tb1.J304502 as tb1_J304502"
        SQL &= ",tb1.J304503 as tb1_J304503"
        SQL &= ",tb1.J304504 as tb1_J304504"
        SQL &= ",tb1.J304505 as tb1_J304505"
        SQL &= ",tb1.J304506 as tb1_J304506"
        SQL &= ",tb1.J304507 as tb1_J304507"
        ' tb2.DIV picks the target column suffix in the loop, so it has to stay in the list next
        ' to the value columns.
        SQL &= ",tb2.DIV as tb2_DIV"
        SQL &= ",tb2.J0001 as tb2_J0001"
        SQL &= ",tb2.J0002 as tb2_J0002"
        SQL &= ",tb2.J0003 as tb2_J0003"
        SQL &= ",tb2.J0004 as tb2_J0004"
        SQL &= ",tb2.J0040 as tb2_J0040"
        SQL &= ",tb2.J0041 as tb2_J0041"
        SQL &= ",tb2.J0044 as tb2_J0044"
        SQL &= " from JISY07012 as tb1"
        ' The join matches on NENDO, TCD and HCD but not on DIV. One JISY07012 record can
        ' therefore pair with several work rows, one per tb2.DIV. Each pairing issues its own
        ' UPDATE of the same PKSEQ and fills a different suffix.
        SQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 is written into the text as a constant comparison. With 0, only the InsurerNumber
        ' branch can hold. With 1, only insurers whose 保険者マスタ row has SEL = 1 are kept. Any other
        ' value matches nothing. tb2.DIV <= 7 keeps the suffix inside the 01 to 07 range of target
        ' columns listed above.
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
   "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
   "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
   " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb1.DIV = 01" & _
   " and tb2.DIV <= 7"
        Try
            ' The reader returned here stays open for the whole loop, while each UPDATE goes
            ' through ExecuteSql separately.
            dc = _database.ExecuteSql2(SQL)
            ' With no rows, no UPDATE runs and the method still returns True.
            If dc.HasRows Then
                While dc.Read
                    ' J0041 is stored exactly as read and is also one factor of the J3045 product
                    ' below.
                    Dim J0041 As Decimal = dc("tb2_J0041")
                    ' J0044 is rounded to 4 decimal places in ROUND_OFF mode before it is stored
                    ' and before it is multiplied. This way the stored J3044 is the same value the
                    ' product was computed from.
                    Dim J0044 As Decimal = _common.Round(dc("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    SQLx = "UPDATE JISY07012 SET "
                    ' The key fields are written back with the values just read, so they do not
                    ' change. CHKKEY has its single quotes doubled so that its text literal stays
                    ' intact.
                    SQLx &= " NENDO =  '" & dc("tb1_NENDO") & "'"
                    SQLx &= ",TCD =  " & dc("tb1_TCD")
                    SQLx &= ",HCD =  " & dc("tb1_HCD")
                    SQLx &= ",DIV =  " & dc("tb1_DIV")
                    SQLx &= ",CHKKEY =  '" & dc("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' ToString("d2") pads to two digits. DIV 3 gives "03", which targets J300103,
                    ' J300203, J300303, J300403, J304003, J304103, J304403 and J304503.
                    Dim bnDIV As Integer = dc("tb2_DIV")
                    ' The five text values are quoted with their single quotes doubled. J3041,
                    ' J3044 and J3045 below are numeric and go in unquoted.
                    SQLx &= ",J3001" & bnDIV.ToString("d2") & "='" & dc("tb2_J0001").ToString.Replace("'", "''") & "'"
                    SQLx &= ",J3002" & bnDIV.ToString("d2") & "='" & dc("tb2_J0002").ToString.Replace("'", "''") & "'"
                    SQLx &= ",J3003" & bnDIV.ToString("d2") & "='" & dc("tb2_J0003").ToString.Replace("'", "''") & "'"
                    SQLx &= ",J3004" & bnDIV.ToString("d2") & "='" & dc("tb2_J0004").ToString.Replace("'", "''") & "'"
                    SQLx &= ",J3040" & bnDIV.ToString("d2") & "='" & dc("tb2_J0040").ToString.Replace("'", "''") & "'"
                    SQLx &= ",J3041" & bnDIV.ToString("d2") & "=" & J0041
                    SQLx &= ",J3044" & bnDIV.ToString("d2") & "=" & J0044
                    ' J3045 is J0041 times the rounded J0044, reduced to no decimal places under
                    ' ROUND_DOWN. For example, J0041 = 12 and J0044 = 0.2575 give 3.09 before
                    ' rounding.
                    SQLx &= ",J3045" & bnDIV.ToString("d2") & "=" & _common.Round(J0041 * J0044, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ alone picks the row, so each statement changes only the record this
                    ' joined row came from.
                    SQLx &= " where PKSEQ = " & dc("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs on its own with no transaction. If one fails, the records
                    ' already written keep their new values and the later ones keep their old
                    ' values.
                    _database.ExecuteSql(SQLx)
                End While
            End If
            ' This line is reached only after the update for every joined row has succeeded.
            returnCode = True
            Return returnCode
        Catch ex As Exception
            ' The method name is prefixed to the message, and the cause is kept as the inner
            ' exception.
            Throw New Exception("J06012更33 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure. If the query itself threw, dc is still
            ' Nothing and nothing is disposed.
            If dc IsNot Nothing Then
                dc.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This recomputes the J2 summary columns of each selected JISY07011 record. It takes two
    ''' totals looked up in JISY0812A and two sums of the record's own J2041 and J2045 groups. From
    ''' these it writes J2021, J2031, J2201, J2205, J2211 and J2215. Like J06012更33, it returns True
    ''' or throws.
    ''' </summary>
    Public Function J06012更51(ByVal gikbn1 As Integer) As Boolean
        Dim dc As Odbc.OdbcDataReader = Nothing
        Dim returnCode As Boolean = False
        Dim SQL As String
        Dim SQLx As String
        '加算
        SQL = "select "
        ' Many columns are listed, but the loop reads only PKSEQ, the key fields, CHKKEY, J204101
        ' to J204109 and J204501 to J204509.
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.J2021 as tb1_J2021"
        SQL &= ",tb1.J2031 as tb1_J2031"
        SQL &= ",tb1.J200101 as tb1_J200101"
        SQL &= ",tb1.J200102 as tb1_J200102"
        SQL &= ",tb1.J200103 as tb1_J200103"
        SQL &= ",tb1.J200104 as tb1_J200104"
        SQL &= ",tb1.J200105 as tb1_J200105"
        SQL &= ",tb1.J200106 as tb1_J200106"
        SQL &= ",tb1.J200107 as tb1_J200107"
        SQL &= ",tb1.J200108 as tb1_J200108"
        SQL &= ",tb1.J200109 as tb1_J200109"
        SQL &= ",tb1.J200201 as tb1_J200201"
        SQL &= ",tb1.J200202 as tb1_J200202"
        SQL &= ",tb1.J200203 as tb1_J200203"
        SQL &= ",tb1.J200204 as tb1_J200204"
        SQL &= ",tb1.J200205 as tb1_J200205"
        SQL &= ",tb1.J200206 as tb1_J200206"
        SQL &= ",tb1.J200207 as tb1_J200207"
        SQL &= ",tb1.J200208 as tb1_J200208"
        SQL &= ",tb1.J200209 as tb1_J200209"
        SQL &= ",tb1.J200301 as tb1_J200301"
        SQL &= ",tb1.J200302 as tb1_J200302"
        SQL &= ",tb1.J200303 as tb1_J200303"
        SQL &= ",tb1.J200304 as tb1_J200304"
        SQL &= ",tb1.J200305 as tb1_J200305"
        SQL &= ",tb1.J200306 as tb1_J200306"
        SQL &= ",tb1.J200307 as tb1_J200307"
        SQL &= ",tb1.J200308 as tb1_J200308"
        SQL &= ",tb1.J200309 as tb1_J200309"
        SQL &= ",tb1.J200401 as tb1_J200401"
        SQL &= ",tb1.J200402 as tb1_J200402"
        SQL &= ",tb1.J200403 as tb1_J200403"
        SQL &= ",tb1.J200404 as tb1_J200404"
        SQL &= ",tb1.J200405 as tb1_J200405"
        SQL &= ",tb1.J200406 as tb1_J200406"
        SQL &= ",tb1.J200407 as tb1_J200407"
        SQL &= ",tb1.J200408 as tb1_J200408"
        SQL &= ",tb1.J200409 as tb1_J200409"
        SQL &= ",tb1.J204001 as tb1_J204001"
        SQL &= ",tb1.J204002 as tb1_J204002"
        SQL &= ",tb1.J204003 as tb1_J204003"
        SQL &= ",tb1.J204004 as tb1_J204004"
        SQL &= ",tb1.J204005 as tb1_J204005"
        SQL &= ",tb1.J204006 as tb1_J204006"
        SQL &= ",tb1.J204007 as tb1_J204007"
        SQL &= ",tb1.J204008 as tb1_J204008"
        SQL &= ",tb1.J204009 as tb1_J204009"
        SQL &= ",tb1.J204101 as tb1_J204101"
        SQL &= ",tb1.J204102 as tb1_J204102"
        SQL &= ",tb1.J204103 as tb1_J204103"
        SQL &= ",tb1.J204104 as tb1_J204104"
        SQL &= ",tb1.J204105 as tb1_J204105"
        SQL &= ",tb1.J204106 as tb1_J204106"
        SQL &= ",tb1.J204107 as tb1_J204107"
        SQL &= ",tb1.J204108 as tb1_J204108"
        SQL &= ",tb1.J204109 as tb1_J204109"
        SQL &= ",tb1.J204401 as tb1_J204401"
        SQL &= ",tb1.J204402 as tb1_J204402"
        SQL &= ",tb1.J204403 as tb1_J204403"
        SQL &= ",tb1.J204404 as tb1_J204404"
        SQL &= ",tb1.J204405 as tb1_J204405"
        SQL &= ",tb1.J204406 as tb1_J204406"
        SQL &= ",tb1.J204407 as tb1_J204407"
        SQL &= ",tb1.J204408 as tb1_J204408"
        SQL &= ",tb1.J204409 as tb1_J204409"
        SQL &= ",tb1.J204501 as tb1_J204501"
        SQL &= ",tb1.J204502 as tb1_J204502"
        SQL &= ",tb1.J204503 as tb1_J204503"
        SQL &= ",tb1.J204504 as tb1_J204504"
        SQL &= ",tb1.J204505 as tb1_J204505"
        SQL &= ",tb1.J204506 as tb1_J204506"
        SQL &= ",tb1.J204507 as tb1_J204507"
        SQL &= ",tb1.J204508 as tb1_J204508"
        SQL &= ",tb1.J204509 as tb1_J204509"
        SQL &= ",tb1.J2201 as tb1_J2201"
        SQL &= ",tb1.J2205 as tb1_J2205"
        SQL &= ",tb1.J2211 as tb1_J2211"
        SQL &= ",tb1.J2215 as tb1_J2215"
        ' The gikbn1 rule matches J06012更33, but here JISY07011 is read on its own, with no join.
        ' Each record therefore gets exactly one UPDATE. HCD between 300 and 887 is inclusive, so
        ' insurers 300 and 887 are both processed.
        SQL &= " from JISY07011 as tb1"
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
   "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
   "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
   "  and  tb1.HCD between 300 and 887" & _
   "  and  tb1.DIV = 01 "
        Try
            dc = _database.ExecuteSql2(SQL)
            If dc.HasRows Then
                While dc.Read
                    Dim JISNENDO As Date = CDate(dc("tb1_NENDO"))
                    ' Refer2 receives the table JISY0812A, an arithmetic expression over its
                    ' columns and a condition on this record's NENDO, TCD and HCD. The result is
                    ' held as a Decimal. J2021 nets J0011, J0071 and J0171 against J0015, J0075
                    ' and J0175.
                    Dim J2021 As Decimal = Refer2("JISY0812A", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dc("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dc("tb1_TCD") & " And " & "HCD" & " = " & dc("tb1_HCD"), "")
                    ' J2031 uses the same condition with five column pairs. In each pair, the
                    ' column ending in 1 is reduced by its partner ending in 5, from J0031 and
                    ' J0035 through J0161 and J0165.
                    Dim J2031 As Decimal = Refer2("JISY0812A", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dc("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dc("tb1_TCD") & " And " & "HCD" & " = " & dc("tb1_HCD"), "")

                    ' The nine J2041 entries are read as Decimal and summed into J3045KEI.
                    Dim JKipu1 As Decimal = dc("tb1_J204101")
                    Dim JKipu2 As Decimal = dc("tb1_J204102")
                    Dim JKipu3 As Decimal = dc("tb1_J204103")
                    Dim JKipu4 As Decimal = dc("tb1_J204104")
                    Dim JKipu5 As Decimal = dc("tb1_J204105")
                    Dim JKipu6 As Decimal = dc("tb1_J204106")
                    Dim JKipu7 As Decimal = dc("tb1_J204107")
                    Dim JKipu8 As Decimal = dc("tb1_J204108")
                    Dim JKipu9 As Decimal = dc("tb1_J204109")

                    ' The nine J2045 entries are read the same way and summed into J3055KEI.
                    Dim JMeisai1 As Decimal = dc("tb1_J204501")
                    Dim JMeisai2 As Decimal = dc("tb1_J204502")
                    Dim JMeisai3 As Decimal = dc("tb1_J204503")
                    Dim JMeisai4 As Decimal = dc("tb1_J204504")
                    Dim JMeisai5 As Decimal = dc("tb1_J204505")
                    Dim JMeisai6 As Decimal = dc("tb1_J204506")
                    Dim JMeisai7 As Decimal = dc("tb1_J204507")
                    Dim JMeisai8 As Decimal = dc("tb1_J204508")
                    Dim JMeisai9 As Decimal = dc("tb1_J204509")
                    Dim J3045KEI As Decimal = JKipu1 + JKipu2 + JKipu3 + JKipu4 + JKipu5 + JKipu6 + JKipu7 + JKipu8 + JKipu9

                    Dim J3055KEI As Decimal = JMeisai1 + JMeisai2 + JMeisai3 + JMeisai4 + JMeisai5 + JMeisai6 + JMeisai7 + JMeisai8 + JMeisai9

                    ' The key fields and CHKKEY are written back unchanged, just as in J06012更33.
                    SQLx = "UPDATE JISY07011 SET "
                    SQLx &= " NENDO =  '" & dc("tb1_NENDO") & "'"
                    SQLx &= ",TCD =  " & dc("tb1_TCD")
                    SQLx &= ",HCD =  " & dc("tb1_HCD")
                    SQLx &= ",DIV =  " & dc("tb1_DIV")
                    SQLx &= ",CHKKEY =  '" & dc("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' J2021 and J2031 go in as returned by Refer2, with no rounding applied here.
                    SQLx &= ",J2021 =  " & J2021
                    SQLx &= ",J2031 =  " & J2031
                    SQLx &= ",J2201 =  " & J3045KEI
                    SQLx &= ",J2205 =  " & J3055KEI
                    ' In Visual Basic, + binds tighter than &, so each sum is computed before it
                    ' is appended. For example, J2021 = 100, J2031 = 50, J3045KEI = 30 and
                    ' J3055KEI = 20 give J2201 = 30, J2205 = 20, J2211 = 180 and J2215 = 170.
                    SQLx &= ",J2211 =  " & J2021 + J2031 + J3045KEI
                    SQLx &= ",J2215 =  " & J2021 + J2031 + J3055KEI
                    ' PKSEQ alone selects the row, so only the record that was just read changes.
                    SQLx &= " where PKSEQ = " & dc("tb1_PKSEQ") & ";"
                    ' Each record is updated separately and without a transaction. A failure
                    ' leaves the earlier records recomputed and the later ones untouched.
                    _database.ExecuteSql(SQLx)
                End While
            End If
            returnCode = True
            ' This line is reached only after every record's update has succeeded.
            Return returnCode
        Catch ex As Exception
            ' The method name is prefixed to the message, and the cause is kept as the inner
            ' exception.
            Throw New Exception("J06012更51 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws. It stays Nothing only if
            ' the query itself failed.
            If dc IsNot Nothing Then
                dc.Dispose()
            End If
        End Try
    End Function

End Class
