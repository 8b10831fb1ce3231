Partial Public Class ClsKousinJ
    ''' <summary>
    ''' 事務費の帳票毎にクリア処理（集計ワークから）
    ''' </summary>
    Public Function J06003更22(ByVal gikbn1 As Integer) As Boolean
        ' Blanks every administrative-cost column of the matching rows, for suffixes 01 to 15. The
        ' text groups J2001, J2002, J2003, J2004 and J2040 become empty strings. The number groups
        ' J2041, J2044 and J2045 become 0. The method returns True when it finishes; any failure
        ' is rethrown with the method name in front, so False is never returned.
        Dim str1 As String
        ' str1 holds the select statement and is built once; str2 is started again from "UPDATE
        ' JISY07001 SET " on each pass of the loop, so no column text from the previous row
        ' carries over into the next statement.
        Dim str2 As String
        ' Starts as Nothing so the Finally block can tell whether the query ever returned a
        ' reader; if ExecuteSql2 itself throws, there is nothing to dispose and the check skips
        ' it.
        Dim drJL1 As Odbc.OdbcDataReader = Nothing
        ' Set to True only after the query and every per-row update have run, so reaching the
        ' Return with this value means the whole clear pass went through.
        Dim blnRtn As Boolean = False

        ' Every field is aliased with a tb1_ prefix, and the loop reads the row key through the
        ' alias tb1_PKSEQ, so that alias must stay exactly as written here.
        str1 = "select "
        str1 &= " tb1.PKSEQ as tb1_PKSEQ"
        str1 &= ",tb1.NENDO as tb1_NENDO"
        str1 &= ",tb1.TUKI as tb1_TUKI"
        str1 &= ",tb1.TCD as tb1_TCD"
        str1 &= ",tb1.HCD as tb1_HCD"
        str1 &= ",tb1.DIV as tb1_DIV"
        str1 &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' The listed columns are eight groups of fifteen, J2001 to J2004, J2040, J2041, J2044 and
        ' J2045, each with suffixes 01 to 15, which is the same set of 120 columns that the UPDATE
        ' below clears.
        str1 &= ",tb1.J200101 as tb1_J200101"
        str1 &= ",tb1.J200102 as tb1_J200102"
        str1 &= ",tb1.J200103 as tb1_J200103"
        str1 &= ",tb1.J200104 as tb1_J200104"
        str1 &= ",tb1.J200105 as tb1_J200105"
        str1 &= ",tb1.J200106 as tb1_J200106"
        str1 &= ",tb1.J200107 as tb1_J200107"
        str1 &= ",tb1.J200108 as tb1_J200108"
        str1 &= ",tb1.J200109 as tb1_J200109"
        str1 &= ",tb1.J200110 as tb1_J200110"
        str1 &= ",tb1.J200111 as tb1_J200111"
        str1 &= ",tb1.J200112 as tb1_J200112"
        str1 &= ",tb1.J200113 as tb1_J200113"
        str1 &= ",tb1.J200114 as tb1_J200114"
        str1 &= ",tb1.J200115 as tb1_J200115"
        str1 &= ",tb1.J200201 as tb1_J200201"
        str1 &= ",tb1.J200202 as tb1_J200202"
        str1 &= ",tb1.J200203 as tb1_J200203"
        str1 &= ",tb1.J200204 as tb1_J200204"
        str1 &= ",tb1.J200205 as tb1_J200205"
        str1 &= ",tb1.J200206 as tb1_J200206"
        str1 &= ",tb1.J200207 as tb1_J200207"
        str1 &= ",tb1.J200208 as tb1_J200208"
        str1 &= ",tb1.J200209 as tb1_J200209"
        str1 &= ",tb1.J200210 as tb1_J200210"
        str1 &= ",tb1.J200211 as tb1_J200211"
        str1 &= ",tb1.J200212 as tb1_J200212"
        str1 &= ",tb1.J200213 as tb1_J200213"
        str1 &= ",tb1.J200214 as tb1_J200214"
        str1 &= ",tb1.J200215 as tb1_J200215"
        str1 &= ",tb1.J200301 as tb1_J200301"
        str1 &= ",tb1.J200302 as tb1_J200302"
        str1 &= ",tb1.J200303 as tb1_J200303"
        str1 &= ",tb1.J200304 as tb1_J200304"
        str1 &= ",tb1.J200305 as tb1_J200305"
        str1 &= ",tb1.J200306 as tb1_J200306"
        str1 &= ",tb1.J200307 as tb1_J200307"
        str1 &= ",tb1.J200308 as tb1_J200308"
        str1 &= ",tb1.J200309 as tb1_J200309"
        str1 &= ",tb1.J200310 as tb1_J200310"
        str1 &= ",tb1.J200311 as tb1_J200311"
        str1 &= ",tb1.J200312 as tb1_J200312"
        str1 &= ",tb1.J200313 as tb1_J200313"
        str1 &= ",tb1.J200314 as tb1_J200314"
        str1 &= ",tb1.J200315 as tb1_J200315"
        str1 &= ",tb1.J200401 as tb1_J200401"
        str1 &= ",tb1.J200402 as tb1_J200402"
        str1 &= ",tb1.J200403 as tb1_J200403"
        str1 &= ",tb1.J200404 as tb1_J200404"
        str1 &= ",tb1.J200405 as tb1_J200405"
        str1 &= ",tb1.J200406 as tb1_J200406"
        str1 &= ",tb1.J200407 as tb1_J200407"
        str1 &= ",tb1.J200408 as tb1_J200408"
        str1 &= ",tb1.J200409 as tb1_J200409"
        str1 &= ",tb1.J200410 as tb1_J200410"
        str1 &= ",tb1.J200411 as tb1_J200411"
        str1 &= ",tb1.J200412 as tb1_J200412"
        str1 &= ",tb1.J200413 as tb1_J200413"
        str1 &= ",tb1.J200414 as tb1_J200414"
        str1 &= ",tb1.J200415 as tb1_J200415"
        str1 &= ",tb1.J204001 as tb1_J204001"
        str1 &= ",tb1.J204002 as tb1_J204002"
        str1 &= ",tb1.J204003 as tb1_J204003"
        str1 &= ",tb1.J204004 as tb1_J204004"
        str1 &= ",tb1.J204005 as tb1_J204005"
        str1 &= ",tb1.J204006 as tb1_J204006"
        str1 &= ",tb1.J204007 as tb1_J204007"
        str1 &= ",tb1.J204008 as tb1_J204008"
        str1 &= ",tb1.J204009 as tb1_J204009"
        str1 &= ",tb1.J204010 as tb1_J204010"
        str1 &= ",tb1.J204011 as tb1_J204011"
        str1 &= ",tb1.J204012 as tb1_J204012"
        str1 &= ",tb1.J204013 as tb1_J204013"
        str1 &= ",tb1.J204014 as tb1_J204014"
        str1 &= ",tb1.J204015 as tb1_J204015"
        str1 &= ",tb1.J204101 as tb1_J204101"
        str1 &= ",tb1.J204102 as tb1_J204102"
        str1 &= ",tb1.J204103 as tb1_J204103"
        str1 &= ",tb1.J204104 as tb1_J204104"
        str1 &= ",tb1.J204105 as tb1_J204105"
        str1 &= ",tb1.J204106 as tb1_J204106"
        str1 &= ",tb1.J204107 as tb1_J204107"
        str1 &= ",tb1.J204108 as tb1_J204108"
        str1 &= ",tb1.J204109 as tb1_J204109"
        str1 &= ",tb1.J204110 as tb1_J204110"
        str1 &= ",tb1.J204111 as tb1_J204111"
        str1 &= ",tb1.J204112 as tb1_J204112"
        str1 &= ",tb1.J204113 as tb1_J204113"
        str1 &= ",tb1.J204114 as tb1_J204114"
        str1 &= ",tb1.J204115 as tb1_J204115"
        str1 &= ",tb1.J204401 as tb1_J204401"
        str1 &= ",tb1.J204402 as tb1_J204402"
        str1 &= ",tb1.J204403 as tb1_J204403"
        str1 &= ",tb1.J204404 as tb1_J204404"
        str1 &= ",tb1.J204405 as tb1_J204405"
        str1 &= ",tb1.J204406 as tb1_J204406"
        str1 &= ",tb1.J204407 as tb1_J204407"
        str1 &= ",tb1.J204408 as tb1_J204408"
        str1 &= ",tb1.J204409 as tb1_J204409"
        str1 &= ",tb1.J204410 as tb1_J204410"
        str1 &= ",tb1.J204411 as tb1_J204411"
        str1 &= ",tb1.J204412 as tb1_J204412"
        str1 &= ",tb1.J204413 as tb1_J204413"
        str1 &= ",tb1.J204414 as tb1_J204414"
        str1 &= ",tb1.J204415 as tb1_J204415"
        str1 &= ",tb1.J204501 as tb1_J204501"
        str1 &= ",tb1.J204502 as tb1_J204502"
        str1 &= ",tb1.J204503 as tb1_J204503"
        str1 &= ",tb1.J204504 as tb1_J204504"
        str1 &= ",tb1.J204505 as tb1_J204505"
        str1 &= ",tb1.J204506 as tb1_J204506"
        str1 &= ",tb1.J204507 as tb1_J204507"
        str1 &= ",tb1.J204508 as tb1_J204508"
        str1 &= ",tb1.J204509 as tb1_J204509"
        str1 &= ",tb1.J204510 as tb1_J204510"
        str1 &= ",tb1.J204511 as tb1_J204511"
        str1 &= ",tb1.J204512 as tb1_J204512"
        str1 &= ",tb1.J204513 as tb1_J204513"
        str1 &= ",tb1.J204514 as tb1_J204514"
        str1 &= ",tb1.J204515 as tb1_J204515"
        ' The alias tb1 is used by the correlated subquery in the where clause, which looks up
        ' each row's TCD and HCD in 保険者マスタ. With gikbn1 = 1, an insurer whose SEL is 0 is left
        ' out, and an insurer with no master row is left out too, because the subquery gives NULL
        ' and NULL = 1 is not true. FiscalYear is put in quotes as text, while PrefectureNumber,
        ' InsurerNumber, gikbn1 and the DIV literal 02 go in without quotes.
        str1 &= " from JISY07001 as tb1"

        ' With gikbn1 = 0, only rows for InsurerNumber are taken. With gikbn1 = 1, rows for every
        ' insurer whose SEL in 保険者マスタ is 1 are taken. Any other value matches no row, and the
        ' method still returns True.
        str1 &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                           & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                           & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                           & "  and  tb1.DIV = " & "02" & " "

        ' The query and all updates share this one Try, so an error on any row stops the loop
        ' there; rows already cleared before the failing one are not restored by this method.
        Try
            ' ExecuteSql2 returns an ODBC reader over the matched rows; it is read forward only,
            ' one row per pass of the loop.
            drJL1 = _database.ExecuteSql2(str1)
            ' When no row matches, nothing is changed and the result is still True.
            If drJL1.HasRows = True Then
                ' Each matched row gets its own UPDATE statement, so the number of statements sent
                ' equals the number of rows the select found.
                While drJL1.Read = True

                    '事務費
                    str2 = "UPDATE JISY07001 SET "

                    ' The five text groups J2001 to J2004 and J2040 are set to an empty quoted
                    ' string for all fifteen suffixes, which is the same quoted-text form that
                    ' J06003更23 later writes into these columns.
                    str2 &= " J200101 = ''"
                    str2 &= ",J200102 = ''"
                    str2 &= ",J200103 = ''"
                    str2 &= ",J200104 = ''"
                    str2 &= ",J200105 = ''"
                    str2 &= ",J200106 = ''"
                    str2 &= ",J200107 = ''"
                    str2 &= ",J200108 = ''"
                    str2 &= ",J200109 = ''"
                    str2 &= ",J200110 = ''"
                    str2 &= ",J200111 = ''"
                    str2 &= ",J200112 = ''"
                    str2 &= ",J200113 = ''"
                    str2 &= ",J200114 = ''"
                    str2 &= ",J200115 = ''"
                    str2 &= ",J200201 = ''"
                    str2 &= ",J200202 = ''"
                    str2 &= ",J200203 = ''"
                    str2 &= ",J200204 = ''"
                    str2 &= ",J200205 = ''"
                    str2 &= ",J200206 = ''"
                    str2 &= ",J200207 = ''"
                    str2 &= ",J200208 = ''"
                    str2 &= ",J200209 = ''"
                    str2 &= ",J200210 = ''"
                    str2 &= ",J200211 = ''"
                    str2 &= ",J200212 = ''"
                    str2 &= ",J200213 = ''"
                    str2 &= ",J200214 = ''"
                    str2 &= ",J200215 = ''"
                    str2 &= ",J200301 = ''"
                    str2 &= ",J200302 = ''"
                    str2 &= ",J200303 = ''"
                    str2 &= ",J200304 = ''"
                    str2 &= ",J200305 = ''"
                    str2 &= ",J200306 = ''"
                    str2 &= ",J200307 = ''"
                    str2 &= ",J200308 = ''"
                    str2 &= ",J200309 = ''"
                    str2 &= ",J200310 = ''"
                    str2 &= ",J200311 = ''"
                    str2 &= ",J200312 = ''"
                    str2 &= ",J200313 = ''"
                    str2 &= ",J200314 = ''"
                    str2 &= ",J200315 = ''"
                    str2 &= ",J200401 = ''"
                    str2 &= ",J200402 = ''"
                    str2 &= ",J200403 = ''"
                    str2 &= ",J200404 = ''"
                    str2 &= ",J200405 = ''"
                    str2 &= ",J200406 = ''"
                    str2 &= ",J200407 = ''"
                    str2 &= ",J200408 = ''"
                    str2 &= ",J200409 = ''"
                    str2 &= ",J200410 = ''"
                    str2 &= ",J200411 = ''"
                    str2 &= ",J200412 = ''"
                    str2 &= ",J200413 = ''"
                    str2 &= ",J200414 = ''"
                    str2 &= ",J200415 = ''"
                    str2 &= ",J204001 = ''"
                    str2 &= ",J204002 = ''"
                    str2 &= ",J204003 = ''"
                    str2 &= ",J204004 = ''"
                    str2 &= ",J204005 = ''"
                    str2 &= ",J204006 = ''"
                    str2 &= ",J204007 = ''"
                    str2 &= ",J204008 = ''"
                    str2 &= ",J204009 = ''"
                    str2 &= ",J204010 = ''"
                    str2 &= ",J204011 = ''"
                    str2 &= ",J204012 = ''"
                    str2 &= ",J204013 = ''"
                    str2 &= ",J204014 = ''"
                    str2 &= ",J204015 = ''"
                    ' Groups J2041, J2044 and J2045 hold numbers, so they are reset to 0 rather
                    ' than to an empty string.
                    str2 &= ",J204101 =  " & 0
                    str2 &= ",J204102 =  " & 0
                    str2 &= ",J204103 =  " & 0
                    str2 &= ",J204104 =  " & 0
                    str2 &= ",J204105 =  " & 0
                    str2 &= ",J204106 =  " & 0
                    str2 &= ",J204107 =  " & 0
                    str2 &= ",J204108 =  " & 0
                    str2 &= ",J204109 =  " & 0
                    str2 &= ",J204110 =  " & 0
                    str2 &= ",J204111 =  " & 0
                    str2 &= ",J204112 =  " & 0
                    str2 &= ",J204113 =  " & 0
                    str2 &= ",J204114 =  " & 0
                    str2 &= ",J204115 =  " & 0
                    str2 &= ",J204401 =  " & 0
                    str2 &= ",J204402 =  " & 0
                    str2 &= ",J204403 =  " & 0
                    str2 &= ",J204404 =  " & 0
                    str2 &= ",J204405 =  " & 0
                    str2 &= ",J204406 =  " & 0
                    str2 &= ",J204407 =  " & 0
                    str2 &= ",J204408 =  " & 0
                    str2 &= ",J204409 =  " & 0
                    str2 &= ",J204410 =  " & 0
                    str2 &= ",J204411 =  " & 0
                    str2 &= ",J204412 =  " & 0
                    str2 &= ",J204413 =  " & 0
                    str2 &= ",J204414 =  " & 0
                    str2 &= ",J204415 =  " & 0
                    ' J2045 is cleared along with J2041 and J2044; J06003更23 does not copy J2045
                    ' from the work table but computes it from the J2041 and J2044 values it
                    ' writes.
                    str2 &= ",J204501 =  " & 0
                    str2 &= ",J204502 =  " & 0
                    str2 &= ",J204503 =  " & 0
                    str2 &= ",J204504 =  " & 0
                    str2 &= ",J204505 =  " & 0
                    str2 &= ",J204506 =  " & 0
                    str2 &= ",J204507 =  " & 0
                    str2 &= ",J204508 =  " & 0
                    str2 &= ",J204509 =  " & 0
                    str2 &= ",J204510 =  " & 0
                    str2 &= ",J204511 =  " & 0
                    str2 &= ",J204512 =  " & 0
                    str2 &= ",J204513 =  " & 0
                    str2 &= ",J204514 =  " & 0
                    str2 &= ",J204515 =  " & 0

                    ' Each row is updated on its own, keyed by its PKSEQ.
                    str2 += " where PKSEQ = " & drJL1("tb1_PKSEQ") & ";"
                    ' The statement is sent while the reader is still open on the selected rows;
                    ' any error here leaves the loop through the Catch below, which puts the
                    ' method name in front of the message.
                    _database.ExecuteSql(str2)


                End While
            End If
            ' Reached only when the query and every update succeeded, which includes the case
            ' where no row matched and no UPDATE was sent.
            blnRtn = True
        Catch ex As Exception
            ' The inner exception is kept, so the original database error is still available to
            ' the caller.
            Throw New Exception("J06003更22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every path, including when the query or an update throws.
            If drJL1 IsNot Nothing Then
                drJL1.Dispose()
            End If
        End Try

        ' Whenever this line is reached the value is True, because every failure leaves the method
        ' through the rethrow in the Catch.
        Return blnRtn
    End Function
    ''' <summary>
    ''' 事務費の帳票毎にクリア処理後、集計ワークからのデータを埋め込む処理
    ''' </summary>
    Public Function J06003更23(ByVal gikbn1 As Integer) As Boolean
        ' Refills the columns that J06003更22 cleared, using data from JISY07WK. Run J06003更22
        ' first: this method writes only the suffixes that have a work row, so any other suffix
        ' would keep its old value.
        Dim str1 As String
        ' str2 is rebuilt for each joined row, so one JISY07001 row can receive several UPDATE
        ' statements in a single call, one per matching work DIV.
        Dim str2 As String
        Dim drJL1 As Odbc.OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        ' Holds the work row's DIV; assigning the column value to this Integer converts it, so a
        ' DIV that cannot be converted raises an error, which the Catch rethrows with the method
        ' name.
        Dim jﾐ_DIV As Integer

        ' Only suffixes 01 to 09 of the eight groups are listed here, in line with the where
        ' clause that keeps work DIV at 9 or below; the work columns J0001 to J0004, J0040, J0041
        ' and J0044 follow the tb1 fields.
        str1 = "select "
        str1 &= " tb1.PKSEQ as tb1_PKSEQ"
        str1 &= ",tb1.NENDO as tb1_NENDO"
        str1 &= ",tb1.TUKI as tb1_TUKI"
        str1 &= ",tb1.TCD as tb1_TCD"
        str1 &= ",tb1.HCD as tb1_HCD"
        str1 &= ",tb1.DIV as tb1_DIV"
        str1 &= ",tb1.CHKKEY as tb1_CHKKEY"
        str1 &= ",tb1.J200101 as tb1_J200101"
        str1 &= ",tb1.J200102 as tb1_J200102"
        str1 &= ",tb1.J200103 as tb1_J200103"
        str1 &= ",tb1.J200104 as tb1_J200104"
        str1 &= ",tb1.J200105 as tb1_J200105"
        str1 &= ",tb1.J200106 as tb1_J200106"
        str1 &= ",tb1.J200107 as tb1_J200107"
        str1 &= ",tb1.J200108 as tb1_J200108"
        str1 &= ",tb1.J200109 as tb1_J200109"
        str1 &= ",tb1.J200201 as tb1_J200201"
        str1 &= ",tb1.J200202 as tb1_J200202"
        str1 &= ",tb1.J200203 as tb1_J200203"
        str1 &= ",tb1.J200204 as tb1_J200204"
        str1 &= ",tb1.J200205 as tb1_J200205"
        str1 &= ",tb1.J200206 as tb1_J200206"
        str1 &= ",tb1.J200207 as tb1_J200207"
        str1 &= ",tb1.J200208 as tb1_J200208"
        str1 &= ",tb1.J200209 as tb1_J200209"
        str1 &= ",tb1.J200301 as tb1_J200301"
        str1 &= ",tb1.J200302 as tb1_J200302"
        str1 &= ",tb1.J200303 as tb1_J200303"
        str1 &= ",tb1.J200304 as tb1_J200304"
        str1 &= ",tb1.J200305 as tb1_J200305"
        str1 &= ",tb1.J200306 as tb1_J200306"
        str1 &= ",tb1.J200307 as tb1_J200307"
        str1 &= ",tb1.J200308 as tb1_J200308"
        str1 &= ",tb1.J200309 as tb1_J200309"
        str1 &= ",tb1.J200401 as tb1_J200401"
        str1 &= ",tb1.J200402 as tb1_J200402"
        str1 &= ",tb1.J200403 as tb1_J200403"
        str1 &= ",tb1.J200404 as tb1_J200404"
        str1 &= ",tb1.J200405 as tb1_J200405"
        str1 &= ",tb1.J200406 as tb1_J200406"
        str1 &= ",tb1.J200407 as tb1_J200407"
        str1 &= ",tb1.J200408 as tb1_J200408"
        str1 &= ",tb1.J200409 as tb1_J200409"
        str1 &= ",tb1.J204001 as tb1_J204001"
        str1 &= ",tb1.J204002 as tb1_J204002"
        str1 &= ",tb1.J204003 as tb1_J204003"
        str1 &= ",tb1.J204004 as tb1_J204004"
        str1 &= ",tb1.J204005 as tb1_J204005"
        str1 &= ",tb1.J204006 as tb1_J204006"
        str1 &= ",tb1.J204007 as tb1_J204007"
        str1 &= ",tb1.J204008 as tb1_J204008"
        str1 &= ",tb1.J204009 as tb1_J204009"
        str1 &= ",tb1.J204101 as tb1_J204101"
        str1 &= ",tb1.J204102 as tb1_J204102"
        str1 &= ",tb1.J204103 as tb1_J204103"
        str1 &= ",tb1.J204104 as tb1_J204104"
        str1 &= ",tb1.J204105 as tb1_J204105"
        str1 &= ",tb1.J204106 as tb1_J204106"
        str1 &= ",tb1.J204107 as tb1_J204107"
        str1 &= ",tb1.J204108 as tb1_J204108"
        str1 &= ",tb1.J204109 as tb1_J204109"
        str1 &= ",tb1.J204401 as tb1_J204401"
        str1 &= ",tb1.J204402 as tb1_J204402"
        str1 &= ",tb1.J204403 as tb1_J204403"
        str1 &= ",tb1.J204404 as tb1_J204404"
        str1 &= ",tb1.J204405 as tb1_J204405"
        str1 &= ",tb1.J204406 as tb1_J204406"
        str1 &= ",tb1.J204407 as tb1_J204407"
        str1 &= ",tb1.J204408 as tb1_J204408"
        str1 &= ",tb1.J204409 as tb1_J204409"
        str1 &= ",tb1.J204501 as tb1_J204501"
        str1 &= ",tb1.J204502 as tb1_J204502"
        str1 &= ",tb1.J204503 as tb1_J204503"
        str1 &= ",tb1.J204504 as tb1_J204504"
        str1 &= ",tb1.J204505 as tb1_J204505"
        str1 &= ",tb1.J204506 as tb1_J204506"
        str1 &= ",tb1.J204507 as tb1_J204507"
        str1 &= ",tb1.J204508 as tb1_J204508"
        str1 &= ",tb1.J204509 as tb1_J204509"
        ' These work fields supply the values written below, and tb2_DIV decides which suffix set
        ' of columns on the JISY07001 row receives them.
        str1 &= ",tb2.DIV as tb2_DIV"
        str1 &= ",tb2.J0001 as tb2_J0001"
        str1 &= ",tb2.J0002 as tb2_J0002"
        str1 &= ",tb2.J0003 as tb2_J0003"
        str1 &= ",tb2.J0004 as tb2_J0004"
        str1 &= ",tb2.J0040 as tb2_J0040"
        str1 &= ",tb2.J0041 as tb2_J0041"
        str1 &= ",tb2.J0044 as tb2_J0044"
        str1 &= " from JISY07001 as tb1"
        ' One JISY07001 row can match several work rows, one per work DIV. Each match fills its
        ' own suffix set on that same row with a separate UPDATE.
        str1 &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' The filter on fiscal year, prefecture, insurer and gikbn1 is the same as in J06003更22,
        ' so both methods touch the same JISY07001 rows. The condition tb2.DIV <= 9 keeps suffixes
        ' at 09 or below, so work rows with DIV 10 to 15 are not read, and suffixes 10 to 15,
        ' which J06003更22 cleared, stay blank after this method.
        str1 &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                           & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                           & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                           & " and " _
                           & " tb1.NENDO = tb2.NENDO " _
                           & " and  tb1.TCD = tb2.TCD " _
                           & " and  tb1.HCD = tb2.HCD " _
                           & " and  tb1.DIV = " & "02" & " " _
                           & " and  tb2.DIV <= 9"

        ' As in J06003更22, the query and every update share one Try; a failure partway through
        ' leaves the rows refilled before it as they are.
        Try
            drJL1 = _database.ExecuteSql2(str1)
            ' With no joined row there is no work data to write, so the columns stay as J06003更22
            ' left them and the method still returns True.
            If drJL1.HasRows = True Then
                While drJL1.Read = True
                    ' The work DIV picks the column suffix. For example, DIV 3 formats with "d2"
                    ' as "03", so J2001 becomes J200103 and J2045 becomes J204503.
                    jﾐ_DIV = drJL1("tb2_DIV")
#Region "事務費"
                    ' Each UPDATE writes one suffix set of eight columns on one row. For example,
                    ' two work rows with DIV 1 and DIV 4 for the same insurer give two statements
                    ' against the same PKSEQ, the first filling suffix 01 and the second filling
                    ' suffix 04.
                    str2 = "UPDATE JISY07001 SET "
                    ' Text values are put in single quotes with any single quote inside doubled,
                    ' so an apostrophe in the data stays inside the literal.
                    str2 += " J2001" & jﾐ_DIV.ToString("d2") & "='" + drJL1("tb2_J0001").ToString().Replace("'", "''") + "'"
                    str2 += ",J2002" & jﾐ_DIV.ToString("d2") & "='" + drJL1("tb2_J0002").ToString().Replace("'", "''") + "'"
                    str2 += ",J2003" & jﾐ_DIV.ToString("d2") & "='" + drJL1("tb2_J0003").ToString().Replace("'", "''") + "'"
                    str2 += ",J2004" & jﾐ_DIV.ToString("d2") & "='" + drJL1("tb2_J0004").ToString().Replace("'", "''") + "'"
                    ' Calling ToString on a DBNull value gives an empty string, so a null text
                    ' value in the work table is written as '' and matches what J06003更22 set.
                    str2 += ",J2040" & jﾐ_DIV.ToString("d2") & "='" + drJL1("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 go into the statement without quotes and are multiplied on
                    ' the J2045 line, so both must hold non-null numbers.
                    str2 += ",J2041" & jﾐ_DIV.ToString("d2") & "=" & drJL1("tb2_J0041")
                    ' J0044 is used both here and as the second factor for J2045 on the next
                    ' statement line, so the value stored in J2044 and the one used to compute
                    ' J2045 always come from the same work field.
                    str2 += ",J2044" & jﾐ_DIV.ToString("d2") & "=" & drJL1("tb2_J0044")
                    ' J2045 gets quantity times unit price, rounded by _common.Round to 0 digits.
                    ' For example, 12 × 150 gives 1800, which is written as 1800. The format uses
                    ' no group separators and always prints at least one digit.
                    str2 &= ",J2045" & jﾐ_DIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(drJL1("tb2_J0041") * drJL1("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' PKSEQ comes from the JISY07001 side of the join, not from the work row, so
                    ' the write lands on the matched administrative-cost row and not on any other
                    ' row with the same insurer.
                    str2 += " where PKSEQ = " & drJL1("tb1_PKSEQ") & ";"
                    ' Each statement runs before the next joined row is read; if it fails, the
                    ' loop stops and the Catch puts the method name in front of the message.
                    _database.ExecuteSql(str2)
#End Region
                End While
            End If
            blnRtn = True
        Catch ex As Exception
            ' Putting the method name in front of the message, in the same way as J06003更22 does,
            ' lets a caller tell a failure in the refill step from a failure in the clear step.
            Throw New Exception("J06003更23 " & ex.Message, ex)
        Finally
            If drJL1 IsNot Nothing Then
                ' The Finally runs whether the loop finished or threw, so the reader is closed
                ' before any rethrown exception reaches the caller.
                drJL1.Dispose()
            End If
        End Try

        ' Returns True once every joined row's UPDATE has run; a failure never reaches this line,
        ' because the Catch always rethrows.
        Return blnRtn
    End Function

End Class
