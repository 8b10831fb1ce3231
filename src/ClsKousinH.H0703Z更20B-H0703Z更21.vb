Partial Public Class ClsKousinH

    '更新
    'センター使用１
    Public Function H0703Z更20B(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        ' Copies one indexed column set of HENY08021A into the work table HENY08WK2, with one
        ' insert per selected row. gIDX picks the set through a two-digit suffix on HGYO2 and on
        ' every H2xxx column, so gIDX 3 reads HGYO203, H200103 and H204703.
        Dim dsDataReader As Odbc.OdbcDataReader = Nothing
        Dim bRtn As Boolean = False
        Dim strSQL As String
        Dim strINS As String
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.HGYO2" & gIDX.ToString("d2") & " as tb1_HGYO2"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H2001" & gIDX.ToString("d2") & " as tb1_H2001"
        strSQL &= ",tb1.H2002" & gIDX.ToString("d2") & " as tb1_H2002"
        strSQL &= ",tb1.H2003" & gIDX.ToString("d2") & " as tb1_H2003"
        strSQL &= ",tb1.H2004" & gIDX.ToString("d2") & " as tb1_H2004"
        strSQL &= ",tb1.H2040" & gIDX.ToString("d2") & " as tb1_H2040"
        strSQL &= ",tb1.H2041" & gIDX.ToString("d2") & " as tb1_H2041"
        strSQL &= ",tb1.H2043" & gIDX.ToString("d2") & " as tb1_H2043"
        strSQL &= ",tb1.H2047" & gIDX.ToString("d2") & " as tb1_H2047"
        strSQL &= " from HENY08021A as tb1"

        ' gikbn1 picks the insurers: 0 takes only the InsurerNumber row, 1 takes every insurer in
        ' the prefecture whose 保険者マスタ SEL is 1, and any other value matches nothing. Rows whose
        ' indexed H2001 column is empty are skipped. The format "00" here gives the same suffix as
        ' "d2" above for any gIDX of zero or more.
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "' " _
                      & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                      & " and  (" _
                      & "(tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " _
                      & "or ( " _
                      & "(select SEL from 保険者マスタ where " _
                                      & " TCD = tb1.TCD " _
                                      & " and " _
                                      & " HCD = tb1.HCD" _
                                      & ") " _
                                      & " = 1 " _
                                      & " and   " & gikbn1.ToString() & " = 1" _
                                      & ")" _
                                      & ")" _
                      & "  and  tb1.H2001" & gIDX.ToString("00") & " <> '' And tb1.HCD between 300 And 887 "     '' 20140402

        Try
            dsDataReader = _database.ExecuteSql2(strSQL)
            If dsDataReader.HasRows Then
                '該当データあり
                Do Until dsDataReader.Read = False
                    ' The indexed columns land in fixed work columns. H2001 to H2004 go to H0001
                    ' to H0004, H2040 goes to H0040, H2041 to H0042, H2043 to H0044 and H2047 to
                    ' H0048.
                    strINS = "insert into HENY08WK2("
                    strINS &= "  NENDO"
                    strINS &= " ,TUKI"
                    strINS &= " ,TCD"
                    strINS &= " ,HCD"
                    strINS &= " ,DIV"
                    strINS &= " ,GYO"
                    strINS &= " ,CHKKEY"
                    strINS &= " ,H0001"
                    strINS &= " ,H0002"
                    strINS &= " ,H0003"
                    strINS &= " ,H0004"
                    strINS &= " ,H0040"
                    strINS &= " ,H0042"
                    strINS &= " ,H0044"
                    strINS &= " ,H0048"
                    strINS &= ")"

                    strINS &= " values("
                    'ﾃﾞｰﾀ
                    strINS &= " '" & dsDataReader.Item("tb1_NENDO") & "'"
                    ' TUKI is left null, and DIV is the literal 02 on every row this method
                    ' writes.
                    strINS &= ",null"
                    strINS &= "," & dsDataReader.Item("tb1_TCD").ToString
                    strINS &= "," & dsDataReader.Item("tb1_HCD").ToString
                    strINS &= ",02"
                    ' GYO takes the row's HGYO2xx value. H0703Z更21 later sums HENY08WK2 rows by
                    ' H0001 and by GYO equal to its DIV plus 30, so GYO and H0001 are what tie
                    ' these rows to that method.
                    strINS &= ",'" & dsDataReader.Item("tb1_HGYO2").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' Single quotes in each text value are doubled so the value stays inside its
                    ' SQL string literal.
                    strINS &= ",'" & dsDataReader.Item("tb1_H2001").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2002").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2003").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2004").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2040").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2041").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2043").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H2047").ToString.Replace("'", "''") & "'"
                    strINS &= ");"

                    _database.ExecuteSql(strINS)
                Loop
            End If
            ' Reached once every selected row has been inserted, and also when no row matches. Any
            ' failure is rethrown with the method name in front, so the caller gets an exception
            ' rather than False.
            bRtn = True
        Catch ex As Exception
            Throw New Exception("H0703Z更20B " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If dsDataReader IsNot Nothing Then
                dsDataReader.Dispose()
            End If
        End Try

        Return bRtn
    End Function


    '更新
    'データコード２１（１回目１号、２回目１号）はデータコード４２（災害用女性）で更新
    Public Function H0703Z更21(ByVal gikbn1 As Integer) As Boolean
        ' Adds one HENY08WK row for each qualifying HENY092F21 row under the key DIV plus 30.
        ' Three of its amounts are sums read back from HENY08WK2.
        Dim dsDataReader As Odbc.OdbcDataReader = Nothing
        Dim bRtn As Boolean = False
        Dim strSQL As String
        Dim strINS As String
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H0001 as tb1_H0001"
        strSQL &= ",tb1.H0002 as tb1_H0002"
        strSQL &= ",tb1.H0003 as tb1_H0003"
        strSQL &= ",tb1.H0004 as tb1_H0004"
        strSQL &= ",tb1.H0010 as tb1_H0010"
        strSQL &= ",tb1.H0017 as tb1_H0017"

        strSQL &= " from HENY092F21 as tb1"

        ' Besides the insurer selection, a row needs a non-empty H0010, HCD 300 to 887, and DIV 1
        ' to 3 or 16 to 18. H0011 must also be nonzero in at least one of four places: the row
        ' itself, its DIV+30 row in the same table, or the HENY102F21 row whose DIV8 equals DIV or
        ' DIV+30. Adding 0 compares H0011 as a number. A subquery that finds no row yields null,
        ' and null never passes that test on its own.
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "' " _
                      & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                      & " and  (" _
                      & "(tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " _
                      & "or ( " _
                      & "(select SEL from 保険者マスタ where " _
                                      & " TCD = tb1.TCD " _
                                      & " and " _
                                      & " HCD = tb1.HCD" _
                                      & ") " _
                                      & " = 1 " _
                                      & " and   " & gikbn1.ToString() & "= 1" _
                                      & ")" _
                                      & ")" _
                      & "  and  tb1.H0010<>''  and  tb1.HCD between 300 and 887  and  (tb1.DIV between 01 and 03  or  tb1.DIV between 16 and 18)  and  (tb1.H0011+0<>0 or ( (select H0011 from HENY092F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) +0<>0) or  ( (select H0011 from HENY102F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV8 = tb1.DIV) +0<>0) or  ( (select H0011 from HENY102F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV8 = tb1.DIV+30) +0<>0)) "
        Try
            dsDataReader = _database.ExecuteSql2(strSQL)
            If dsDataReader.HasRows Then
                '該当データあり
                Do Until dsDataReader.Read = False
                    strINS = "insert into HENY08WK("
                    strINS &= "  NENDO"
                    strINS &= " ,TUKI"
                    strINS &= " ,TCD"
                    strINS &= " ,HCD"
                    strINS &= " ,DIV"
                    strINS &= " ,GYO"
                    strINS &= " ,CHKKEY"
                    strINS &= " ,H0001"
                    strINS &= " ,H0002"
                    strINS &= " ,H0003"
                    strINS &= " ,H0004"
                    strINS &= " ,H0040"
                    strINS &= " ,H0042"
                    strINS &= " ,H0043"
                    strINS &= " ,H0044"
                    strINS &= " ,H0045"
                    strINS &= " ,H0047"
                    strINS &= " ,H0048"
                    strINS &= ")"

                    strINS &= " values("
                    'ﾃﾞｰﾀ
                    strINS &= " '" & dsDataReader.Item("tb1_NENDO") & "'"
                    strINS &= ",null"
                    strINS &= "," & dsDataReader.Item("tb1_TCD").ToString
                    strINS &= "," & dsDataReader.Item("tb1_HCD").ToString
                    ' DIV and GYO are both written as the source DIV plus 30, so DIV 1 gives 31
                    ' and DIV 16 gives 46.
                    strINS &= ",'" & dsDataReader.Item("tb1_DIV") + 30 & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_DIV") + 30 & "'"
                    ' CHKKEY keeps its first 15 characters and appends DIV plus 30; for DIV 2,
                    ' that is the 15-character prefix followed by 32. A key shorter than 15
                    ' characters makes Substring throw, and the loop then ends through the rethrow
                    ' below.
                    strINS &= ",'" & dsDataReader.Item("tb1_CHKKEY").ToString.Substring(0, 15).Replace("'", "''") & dsDataReader.Item("tb1_DIV") + 30 & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H0001").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H0002").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H0003").ToString.Replace("'", "''") & "'"
                    strINS &= ",'" & dsDataReader.Item("tb1_H0004").ToString.Replace("'", "''") & "'"
                    ' H0040 copies H0010. The three sums that follow read HENY08WK2 rows matching
                    ' NENDO, TCD, HCD, H0001 and GYO equal to DIV plus 30. They pick up rows
                    ' written by H0703Z更20B only if it ran first and wrote a matching HGYO2 value.
                    strINS &= ",'" & dsDataReader.Item("tb1_H0010").ToString.Replace("'", "''") & "'"
                    '          20140411移行対応

                    strINS &= "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & dsDataReader.Item("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dsDataReader.Item("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dsDataReader.Item("tb1_HCD") & " And " _
                                           & "H0001" & " = " & "'" & dsDataReader.Item("tb1_H0001").ToString.Replace("'", "''") & "'" & " And " _
                                           & "GYO" & " = " & dsDataReader.Item("tb1_DIV") + 30, "") + 0

                    ' H0043 is always 0, between the summed H0042 and the summed H0044.
                    strINS &= ",0"
                    '          20140411移行対応

                    strINS &= "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & dsDataReader.Item("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dsDataReader.Item("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dsDataReader.Item("tb1_HCD") & " And " _
                                           & "H0001" & " = " & "'" & dsDataReader.Item("tb1_H0001").ToString.Replace("'", "''") & "'" & " And " _
                                           & "GYO" & " = " & dsDataReader.Item("tb1_DIV") + 30, "") + 0

                    ' H0045 is likewise always 0.
                    strINS &= ",0"
                    ' H0047 is H0017 plus 0, written inside quotes.
                    strINS &= ",'" & dsDataReader.Item("tb1_H0017") + 0 & "'"

                    '          20140411移行対応
                    strINS &= "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & dsDataReader.Item("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dsDataReader.Item("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dsDataReader.Item("tb1_HCD") & " And " _
                                           & "H0001" & " = " & "'" & dsDataReader.Item("tb1_H0001").ToString.Replace("'", "''") & "'" & " And " _
                                           & "GYO" & " = " & dsDataReader.Item("tb1_DIV") + 30, "") + 0
                    strINS &= ");"

                    ' Each selected row gets its own insert. Rows already inserted are not undone
                    ' here if a later row throws.
                    _database.ExecuteSql(strINS)
                Loop
            End If
            ' Also reached when no row matches. Failures surface only as the rethrown exception,
            ' never as False.
            bRtn = True
        Catch ex As Exception
            Throw New Exception("H0703Z更21 " & ex.Message, ex)
        Finally
            ' Releases the reader on both the success path and the failure path.
            If dsDataReader IsNot Nothing Then
                dsDataReader.Dispose()
            End If
        End Try

        Return bRtn
    End Function


End Class
