' Maintains the JISY07031 rows for the current FiscalYear and PrefectureNumber. The first routine
' fills totals on DIV 02 rows and copies two fields from the matching DIV 00 row. The second flags
' DIV 02 rows based on a count in JISY07WK, and the third deletes every flagged row. The first two
' share one selection rule: gikbn1 = 0 limits the work to InsurerNumber, gikbn1 = 1 widens it to
' insurers marked SEL = 1 in 保険者マスタ, and both keep HCD between 300 and 887. Matches are read
' through _database.ExecuteSql2, and each is updated by PKSEQ with _database.ExecuteSql. Option
' Strict Off lets the reader's Object values go into Decimal and Date locals without casts.
Option Strict Off

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Recomputes five total columns on each selected DIV 02 row and copies J0012 and J0021 from
    ''' the DIV 00 row that has the same NENDO, TCD and HCD. gikbn1 picks the scope: 0 means only
    ''' InsurerNumber, and 1 means every insurer flagged SEL = 1 in 保険者マスタ. Any other value matches
    ''' no rows, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J06031Z更51(ByVal gikbn1 As Integer) As Boolean


        Dim rs1 As Odbc.OdbcDataReader = Nothing
        ' A caller never sees this False: a failure rethrows, and reaching the end sets True, even
        ' when no row matched.
        J06031Z更51 = False
        Dim strSql As String

        strSql = "select "

        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J200101 as tb1_J200101"
        strSql = strSql & ",tb1.J200102 as tb1_J200102"
        strSql = strSql & ",tb1.J200103 as tb1_J200103"
        strSql = strSql & ",tb1.J200104 as tb1_J200104"
        strSql = strSql & ",tb1.J200105 as tb1_J200105"
        strSql = strSql & ",tb1.J200106 as tb1_J200106"
        strSql = strSql & ",tb1.J200107 as tb1_J200107"
        strSql = strSql & ",tb1.J200108 as tb1_J200108"
        strSql = strSql & ",tb1.J200109 as tb1_J200109"
        strSql = strSql & ",tb1.J200201 as tb1_J200201"
        strSql = strSql & ",tb1.J200202 as tb1_J200202"
        strSql = strSql & ",tb1.J200203 as tb1_J200203"
        strSql = strSql & ",tb1.J200204 as tb1_J200204"
        strSql = strSql & ",tb1.J200205 as tb1_J200205"
        strSql = strSql & ",tb1.J200206 as tb1_J200206"
        strSql = strSql & ",tb1.J200207 as tb1_J200207"
        strSql = strSql & ",tb1.J200208 as tb1_J200208"
        strSql = strSql & ",tb1.J200209 as tb1_J200209"
        strSql = strSql & ",tb1.J200301 as tb1_J200301"
        strSql = strSql & ",tb1.J200302 as tb1_J200302"
        strSql = strSql & ",tb1.J200303 as tb1_J200303"
        strSql = strSql & ",tb1.J200304 as tb1_J200304"
        strSql = strSql & ",tb1.J200305 as tb1_J200305"
        strSql = strSql & ",tb1.J200306 as tb1_J200306"
        strSql = strSql & ",tb1.J200307 as tb1_J200307"
        strSql = strSql & ",tb1.J200308 as tb1_J200308"
        strSql = strSql & ",tb1.J200309 as tb1_J200309"
        strSql = strSql & ",tb1.J200401 as tb1_J200401"
        strSql = strSql & ",tb1.J200402 as tb1_J200402"
        strSql = strSql & ",tb1.J200403 as tb1_J200403"
        strSql = strSql & ",tb1.J200404 as tb1_J200404"
        strSql = strSql & ",tb1.J200405 as tb1_J200405"
        strSql = strSql & ",tb1.J200406 as tb1_J200406"
        strSql = strSql & ",tb1.J200407 as tb1_J200407"
        strSql = strSql & ",tb1.J200408 as tb1_J200408"
        strSql = strSql & ",tb1.J200409 as tb1_J200409"
        strSql = strSql & ",tb1.J204001 as tb1_J204001"
        strSql = strSql & ",tb1.J204002 as tb1_J204002"
        strSql = strSql & ",tb1.J204003 as tb1_J204003"
        strSql = strSql & ",tb1.J204004 as tb1_J204004"
        strSql = strSql & ",tb1.J204005 as tb1_J204005"
        strSql = strSql & ",tb1.J204006 as tb1_J204006"
        strSql = strSql & ",tb1.J204007 as tb1_J204007"
        strSql = strSql & ",tb1.J204008 as tb1_J204008"
        strSql = strSql & ",tb1.J204009 as tb1_J204009"
        strSql = strSql & ",tb1.J204101 as tb1_J204101"
        strSql = strSql & ",tb1.J204102 as tb1_J204102"
        strSql = strSql & ",tb1.J204103 as tb1_J204103"
        strSql = strSql & ",tb1.J204104 as tb1_J204104"
        strSql = strSql & ",tb1.J204105 as tb1_J204105"
        strSql = strSql & ",tb1.J204106 as tb1_J204106"
        strSql = strSql & ",tb1.J204107 as tb1_J204107"
        strSql = strSql & ",tb1.J204108 as tb1_J204108"
        strSql = strSql & ",tb1.J204109 as tb1_J204109"
        strSql = strSql & ",tb1.J204201 as tb1_J204201"
        strSql = strSql & ",tb1.J204202 as tb1_J204202"
        strSql = strSql & ",tb1.J204203 as tb1_J204203"
        strSql = strSql & ",tb1.J204204 as tb1_J204204"
        strSql = strSql & ",tb1.J204205 as tb1_J204205"
        strSql = strSql & ",tb1.J204206 as tb1_J204206"
        strSql = strSql & ",tb1.J204207 as tb1_J204207"
        strSql = strSql & ",tb1.J204208 as tb1_J204208"
        strSql = strSql & ",tb1.J204209 as tb1_J204209"
        strSql = strSql & ",tb1.J204701 as tb1_J204701"
        strSql = strSql & ",tb1.J204702 as tb1_J204702"
        strSql = strSql & ",tb1.J204703 as tb1_J204703"
        strSql = strSql & ",tb1.J204704 as tb1_J204704"
        strSql = strSql & ",tb1.J204705 as tb1_J204705"
        strSql = strSql & ",tb1.J204706 as tb1_J204706"
        strSql = strSql & ",tb1.J204707 as tb1_J204707"
        strSql = strSql & ",tb1.J204708 as tb1_J204708"
        strSql = strSql & ",tb1.J204709 as tb1_J204709"
        strSql = strSql & ",tb1.J204801 as tb1_J204801"
        strSql = strSql & ",tb1.J204802 as tb1_J204802"
        strSql = strSql & ",tb1.J204803 as tb1_J204803"
        strSql = strSql & ",tb1.J204804 as tb1_J204804"
        strSql = strSql & ",tb1.J204805 as tb1_J204805"
        strSql = strSql & ",tb1.J204806 as tb1_J204806"
        strSql = strSql & ",tb1.J204807 as tb1_J204807"
        strSql = strSql & ",tb1.J204808 as tb1_J204808"
        strSql = strSql & ",tb1.J204809 as tb1_J204809"
        strSql = strSql & ",tb1.J204401 as tb1_J204401"
        strSql = strSql & ",tb1.J204402 as tb1_J204402"
        strSql = strSql & ",tb1.J204403 as tb1_J204403"
        strSql = strSql & ",tb1.J204404 as tb1_J204404"
        strSql = strSql & ",tb1.J204405 as tb1_J204405"
        strSql = strSql & ",tb1.J204406 as tb1_J204406"
        strSql = strSql & ",tb1.J204407 as tb1_J204407"
        strSql = strSql & ",tb1.J204408 as tb1_J204408"
        strSql = strSql & ",tb1.J204409 as tb1_J204409"
        strSql = strSql & ",tb1.J204501 as tb1_J204501"
        strSql = strSql & ",tb1.J204502 as tb1_J204502"
        strSql = strSql & ",tb1.J204503 as tb1_J204503"
        strSql = strSql & ",tb1.J204504 as tb1_J204504"
        strSql = strSql & ",tb1.J204505 as tb1_J204505"
        strSql = strSql & ",tb1.J204506 as tb1_J204506"
        strSql = strSql & ",tb1.J204507 as tb1_J204507"
        strSql = strSql & ",tb1.J204508 as tb1_J204508"
        strSql = strSql & ",tb1.J204509 as tb1_J204509"
        strSql = strSql & ",tb1.J2201 as tb1_J2201"
        strSql = strSql & ",tb1.J2202 as tb1_J2202"
        strSql = strSql & ",tb1.J2207 as tb1_J2207"
        strSql = strSql & ",tb1.J2208 as tb1_J2208"
        strSql = strSql & ",tb1.J2205 as tb1_J2205"
        ' These two come from the joined DIV 00 row, not from tb1, and are the values copied onto
        ' tb1 below.
        strSql = strSql & ",tb2.J0012 as tb2_J0012"
        strSql = strSql & ",tb2.J0021 as tb2_J0021"

        strSql = strSql & " from JISY07031 as tb1"

        ' The join pairs each row with rows that share its year, prefecture and insurer. Because
        ' the where clause then requires tb2.DIV = 00, a DIV 02 row with no such partner is not
        ' returned. A row with several DIV 00 partners is returned once for each of them.
        strSql = strSql & " left join JISY07031 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' FiscalYear is quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' inlined as numbers. gikbn1 is compared as a literal, so at most one branch of the OR can
        ' hold. The subquery reads SEL from 保険者マスタ for the row's own TCD and HCD.
        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.DIV = 02  and  tb2.DIV = 00"

        Try
            rs1 = _database.ExecuteSql2(strSql)
            If rs1.HasRows = True Then
                Do Until rs1.Read = False
                    ' Each column is converted implicitly. A NULL in NENDO or in any detail column
                    ' cannot become Date or Decimal, so it throws and ends the loop through the
                    ' Catch below.
                    Dim p_NENDO As Date = rs1("tb1_NENDO")
                    Dim work_J204101HEAD As Decimal = rs1("tb1_J204101")
                    Dim work_J204102HEAD As Decimal = rs1("tb1_J204102")
                    Dim work_J204103HEAD As Decimal = rs1("tb1_J204103")
                    Dim work_J204104HEAD As Decimal = rs1("tb1_J204104")
                    Dim work_J204105HEAD As Decimal = rs1("tb1_J204105")
                    Dim work_J204106HEAD As Decimal = rs1("tb1_J204106")
                    Dim work_J204107HEAD As Decimal = rs1("tb1_J204107")
                    Dim work_J204108HEAD As Decimal = rs1("tb1_J204108")
                    Dim work_J204109HEAD As Decimal = rs1("tb1_J204109")
                    Dim work_J204201HEAD As Decimal = rs1("tb1_J204201")
                    Dim work_J204202HEAD As Decimal = rs1("tb1_J204202")
                    Dim work_J204203HEAD As Decimal = rs1("tb1_J204203")
                    Dim work_J204204HEAD As Decimal = rs1("tb1_J204204")
                    Dim work_J204205HEAD As Decimal = rs1("tb1_J204205")
                    Dim work_J204206HEAD As Decimal = rs1("tb1_J204206")
                    Dim work_J204207HEAD As Decimal = rs1("tb1_J204207")
                    Dim work_J204208HEAD As Decimal = rs1("tb1_J204208")
                    Dim work_J204209HEAD As Decimal = rs1("tb1_J204209")
                    Dim work_J204701HEAD As Decimal = rs1("tb1_J204701")
                    Dim work_J204702HEAD As Decimal = rs1("tb1_J204702")
                    Dim work_J204703HEAD As Decimal = rs1("tb1_J204703")
                    Dim work_J204704HEAD As Decimal = rs1("tb1_J204704")
                    Dim work_J204705HEAD As Decimal = rs1("tb1_J204705")
                    Dim work_J204706HEAD As Decimal = rs1("tb1_J204706")
                    Dim work_J204707HEAD As Decimal = rs1("tb1_J204707")
                    Dim work_J204708HEAD As Decimal = rs1("tb1_J204708")
                    Dim work_J204709HEAD As Decimal = rs1("tb1_J204709")
                    Dim work_J204801HEAD As Decimal = rs1("tb1_J204801")
                    Dim work_J204802HEAD As Decimal = rs1("tb1_J204802")
                    Dim work_J204803HEAD As Decimal = rs1("tb1_J204803")
                    Dim work_J204804HEAD As Decimal = rs1("tb1_J204804")
                    Dim work_J204805HEAD As Decimal = rs1("tb1_J204805")
                    Dim work_J204806HEAD As Decimal = rs1("tb1_J204806")
                    Dim work_J204807HEAD As Decimal = rs1("tb1_J204807")
                    Dim work_J204808HEAD As Decimal = rs1("tb1_J204808")
                    Dim work_J204809HEAD As Decimal = rs1("tb1_J204809")
                    ' The TAIL variables, despite their J2047 names, hold the J2045 columns and
                    ' feed only J2205.
                    Dim work_J204701TAIL As Decimal = rs1("tb1_J204501")
                    Dim work_J204702TAIL As Decimal = rs1("tb1_J204502")
                    Dim work_J204703TAIL As Decimal = rs1("tb1_J204503")
                    Dim work_J204704TAIL As Decimal = rs1("tb1_J204504")
                    Dim work_J204705TAIL As Decimal = rs1("tb1_J204505")
                    Dim work_J204706TAIL As Decimal = rs1("tb1_J204506")
                    Dim work_J204707TAIL As Decimal = rs1("tb1_J204507")
                    Dim work_J204708TAIL As Decimal = rs1("tb1_J204508")
                    Dim work_J204709TAIL As Decimal = rs1("tb1_J204509")
                    strSql = "UPDATE JISY07031 SET "
                    ' A NULL on the DIV 00 row is written as SQL Null rather than as an empty
                    ' string. Non-null text has its single quotes doubled so it stays one literal.
                    If IsDBNull(rs1("tb2_J0012")) = True Then
                        strSql = strSql & " J0012 = Null"
                    Else
                        strSql = strSql & " J0012 = '" & CStr(rs1("tb2_J0012")).Replace("'", "''") & "'"
                    End If

                    If IsDBNull(rs1("tb2_J0021")) = True Then
                        strSql = strSql & ",J0021 = Null"
                    Else
                        strSql = strSql & ",J0021 = '" & CStr(rs1("tb2_J0021")).Replace("'", "''") & "'"
                    End If

                    ' The key and identity columns are set to the values just read from the same
                    ' row. For CHKKEY, concatenating with "" turns a NULL into an empty string
                    ' before quoting.
                    strSql = strSql & ",NENDO =  '" & rs1("tb1_NENDO") & "'"
                    strSql = strSql & ",TCD =  " & rs1("tb1_TCD")
                    strSql = strSql & ",HCD =  " & rs1("tb1_HCD")
                    strSql = strSql & ",DIV =  " & rs1("tb1_DIV")
                    strSql = strSql & ",CHKKEY =  '" & CStr(rs1("tb1_CHKKEY") & "").Replace("'", "''") & "'"

                    ' Because + binds tighter than &, the nine Decimal values are added before the
                    ' sum is appended. For example, J204101 to J204109 holding 1 through 9 give
                    ' J2201 = 45; the next four lines follow the same pattern for their own column
                    ' groups.
                    strSql = strSql & ",J2201 =  " & work_J204101HEAD + work_J204102HEAD + work_J204103HEAD + work_J204104HEAD + work_J204105HEAD + work_J204106HEAD + work_J204107HEAD + work_J204108HEAD + work_J204109HEAD
                    strSql = strSql & ",J2202 =  " & work_J204201HEAD + work_J204202HEAD + work_J204203HEAD + work_J204204HEAD + work_J204205HEAD + work_J204206HEAD + work_J204207HEAD + work_J204208HEAD + work_J204209HEAD
                    strSql = strSql & ",J2207 =  " & work_J204701HEAD + work_J204702HEAD + work_J204703HEAD + work_J204704HEAD + work_J204705HEAD + work_J204706HEAD + work_J204707HEAD + work_J204708HEAD + work_J204709HEAD
                    strSql = strSql & ",J2208 =  " & work_J204801HEAD + work_J204802HEAD + work_J204803HEAD + work_J204804HEAD + work_J204805HEAD + work_J204806HEAD + work_J204807HEAD + work_J204808HEAD + work_J204809HEAD
                    strSql = strSql & ",J2205 =  " & work_J204701TAIL + work_J204702TAIL + work_J204703TAIL + work_J204704TAIL + work_J204705TAIL + work_J204706TAIL + work_J204707TAIL + work_J204708TAIL + work_J204709TAIL

                    ' PKSEQ identifies the tb1 row, so each UPDATE changes only that row.
                    strSql = strSql & " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)
                Loop
            End If

            J06031Z更51 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message.
            Throw New Exception("J06031Z更51 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. It is still Nothing if
            ' ExecuteSql2 failed before assigning it.
            If rs1 IsNot Nothing Then
                rs1.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Sets SEL on each selected DIV 02 row according to how many JISY07WK rows share its NENDO,
    ''' TCD and HCD. Scope and gikbn1 follow J06031Z更51, but there is no DIV 00 join, so rows
    ''' without a DIV 00 partner are flagged too.
    ''' </summary>
    Public Function J06031Z更24(ByVal gikbn1 As Integer) As Boolean


        Dim rs1 As Odbc.OdbcDataReader = Nothing
        J06031Z更24 = False
        Dim strSql As String

        strSql = "select "

        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.SEL as tb1_SEL"

        strSql = strSql & " from JISY07031 as tb1"

        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.DIV = 02 "

        Try
            rs1 = _database.ExecuteSql2(strSql)
            If rs1.HasRows = True Then
                Do Until rs1.Read = False
                    ' Refer2 receives the table, a count(NENDO) expression and a filter built from
                    ' the current row's quoted NENDO, TCD and HCD. Its result is used as the row
                    ' count, converted to Decimal.
                    Dim work_lngCNTHEAD As Decimal = Refer2("JISY07WK", "count(NENDO) as cnt", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    strSql = "UPDATE JISY07031 SET "
                    ' A count below 10 sets SEL = 1, and 10 or more sets 0; for example, a count
                    ' of 9 gives 1 and a count of 10 gives 0. J06031Z更25 deletes the rows marked
                    ' 1.
                    strSql = strSql & " SEL =  " & If(work_lngCNTHEAD < 10, 1, 0)
                    strSql = strSql & " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)
                Loop
            End If

            J06031Z更24 = True
        Catch ex As Exception
            Throw New Exception("J06031Z更24 " & ex.Message, ex)
        Finally
            If rs1 IsNot Nothing Then
                rs1.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Deletes every JISY07031 row of the current FiscalYear and PrefectureNumber whose SEL is 1,
    ''' whatever its HCD or DIV. Unlike the other two routines, it applies no insurer, HCD range or
    ''' DIV filter.
    ''' </summary>
    Public Function J06031Z更25(ByVal gikbn1 As Integer) As Boolean

        J06031Z更25 = False
        Dim strSql As String

        strSql = "  Delete From JISY07031 as tb1 "
        strSql = strSql & "  where tb1.NENDO ='" & FiscalYear & "'" & " and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"

        Try

            ' One statement removes all matches. Zero matches is not an error and still returns
            ' True.
            _database.ExecuteSql(strSql)

            J06031Z更25 = True
        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed; no reader is opened here, so
            ' nothing needs disposing.
            Throw New Exception("J06031Z更25 " & ex.Message, ex)
        End Try

    End Function

End Class
