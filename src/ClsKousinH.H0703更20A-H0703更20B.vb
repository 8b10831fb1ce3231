' Copies the rows of one numbered column set from the source tables HENY08011 and HENY08021 into
' the work table HENY08WK2, marking each copied row with DIV 01 or 02 to record which table it
' came from. Both methods build the same select from FiscalYear, PrefectureNumber, InsurerNumber
' and the gikbn1 switch. They read the result through _database.ExecuteSql2 and send one insert
' per row through _database.ExecuteSql while the reader is still open. Neither method deletes from
' HENY08WK2, so calling both appends both sets. Each returns True once every row is copied, and
' otherwise rethrows with its own name prefixed.
Partial Public Class ClsKousinH

    ''' <summary>
    ''' Copies the matching HENY08011 rows for column set gIDX into HENY08WK2 with DIV 01.
    ''' </summary>
    Public Function H0703更20A(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim wSql As String
        Dim wSql2 As String
        Dim rtn As Boolean = False

        wSql = "select "

        wSql = wSql & " tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TUKI as tb1_TUKI"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        ' gIDX becomes a two-digit suffix, so gIDX=3 reads HGYO203, H200103 and so on. The fixed
        ' aliases let the insert code read the same names for every index.
        wSql = wSql & ",tb1.HGYO2" & gIDX.ToString("d2") & " as tb1_HGYO2"

        wSql = wSql & ",tb1.CHKKEY as tb1_CHKKEY"

        wSql = wSql & ",tb1.H2001" & gIDX.ToString("d2") & " as tb1_H2001"
        wSql = wSql & ",tb1.H2002" & gIDX.ToString("d2") & " as tb1_H2002"
        wSql = wSql & ",tb1.H2003" & gIDX.ToString("d2") & " as tb1_H2003"
        wSql = wSql & ",tb1.H2004" & gIDX.ToString("d2") & " as tb1_H2004"

        wSql = wSql & ",tb1.H2040" & gIDX.ToString("d2") & " as tb1_H2040"
        wSql = wSql & ",tb1.H2041" & gIDX.ToString("d2") & " as tb1_H2041"
        wSql = wSql & ",tb1.H2043" & gIDX.ToString("d2") & " as tb1_H2043"
        wSql = wSql & ",tb1.H2047" & gIDX.ToString("d2") & " as tb1_H2047"

        wSql = wSql & " from HENY08011 as tb1"
        ' With gikbn1=0 only the row for InsurerNumber matches. With gikbn1=1 every insurer whose
        ' 保険者マスタ SEL is 1 matches. Any other gikbn1 fails both branches, so nothing is copied.
        ' Rows whose H2001xx is empty are skipped, and HCD must lie in 300..887 inclusive.
        wSql = wSql & "  where tb1.NENDO =  " & Chr(39) & FiscalYear & Chr(39) & "" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString() & "" _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" _
            & " or " _
            & "( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")  = 1  and   " & gikbn1.ToString() & " = 1))" _
            & "  and  tb1.H2001" & gIDX.ToString("00") & " <> ''" _
            & " And tb1.HCD between 300 And 887 "

        Try

            dr = _database.ExecuteSql2(wSql)

            ' An empty result skips the loop, and the method still returns True with nothing
            ' inserted.
            If dr.HasRows = True Then

                'データあり

                Do Until dr.Read = False

                    '項目の追加
                    wSql2 = "insert into HENY08WK2("
                    wSql2 = wSql2 & "  NENDO"
                    wSql2 = wSql2 & " ,TUKI"
                    wSql2 = wSql2 & " ,TCD"
                    wSql2 = wSql2 & " ,HCD"
                    wSql2 = wSql2 & " ,DIV"
                    wSql2 = wSql2 & " ,GYO"

                    wSql2 = wSql2 & " ,CHKKEY"

                    ' Target columns pair with source columns by position: H2001..H2004 go to
                    ' H0001..H0004.
                    wSql2 = wSql2 & " ,H0001"
                    wSql2 = wSql2 & " ,H0002"
                    wSql2 = wSql2 & " ,H0003"
                    wSql2 = wSql2 & " ,H0004"

                    ' The second group does not keep its numbers: H2040→H0040, H2041→H0042,
                    ' H2043→H0044, H2047→H0048.
                    wSql2 = wSql2 & " ,H0040"
                    wSql2 = wSql2 & " ,H0042"
                    wSql2 = wSql2 & " ,H0044"
                    wSql2 = wSql2 & " ,H0048"

                    wSql2 = wSql2 & ")"

                    wSql2 = wSql2 & " values("

                    ' Concatenating with "" turns a DBNull into an empty string before the single
                    ' quotes are doubled for the SQL literal.
                    wSql2 += " '" & (dr("tb1_NENDO") & "").Replace("'", "''") & "'"

                    ' TUKI is always written as null, even though the select reads it.
                    wSql2 += ",null"

                    ' TCD and HCD are written as bare numbers, without quotes.
                    wSql2 += "," & dr("tb1_TCD").ToString() & ""
                    wSql2 += "," & dr("tb1_HCD").ToString() & ""

                    ' DIV 01 marks rows that came from HENY08011.
                    wSql2 = wSql2 & ",01" '区分

                    wSql2 += ",'" & (dr("tb1_HGYO2") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_CHKKEY") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_H2001") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2002") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2003") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2004") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_H2040") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2041") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2043") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2047") & "").Replace("'", "''") & "'"

                    wSql2 = wSql2 & ");"

                    ' Each row is inserted on its own. If a later insert throws, this method does
                    ' not remove the rows already inserted.
                    _database.ExecuteSql(wSql2)

                Loop

            End If

            ' Reached only when no exception occurred. Failures are rethrown, so the method never
            ' returns False.
            rtn = True

        Catch ex As Exception

            ' Keeps the original exception as the inner one and prefixes the method name to the
            ' message.
            Throw New Exception("H0703更20A " & ex.Message, ex)

        Finally
            ' The reader is disposed on both the success and the failure path. The check covers a
            ' failure in ExecuteSql2 that leaves dr as Nothing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Same steps as H0703更20A, but it reads HENY08021 and tags the rows with DIV 02.
    ''' </summary>
    Public Function H0703更20B(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim wSql As String
        Dim wSql2 As String
        Dim rtn As Boolean = False

        wSql = "select "

        wSql = wSql & " tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TUKI as tb1_TUKI"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.HGYO2" & gIDX.ToString("d2") & " as tb1_HGYO2"

        wSql = wSql & ",tb1.CHKKEY as tb1_CHKKEY"

        wSql = wSql & ",tb1.H2001" & gIDX.ToString("d2") & " as tb1_H2001"
        wSql = wSql & ",tb1.H2002" & gIDX.ToString("d2") & " as tb1_H2002"
        wSql = wSql & ",tb1.H2003" & gIDX.ToString("d2") & " as tb1_H2003"
        wSql = wSql & ",tb1.H2004" & gIDX.ToString("d2") & " as tb1_H2004"

        wSql = wSql & ",tb1.H2040" & gIDX.ToString("d2") & " as tb1_H2040"
        wSql = wSql & ",tb1.H2041" & gIDX.ToString("d2") & " as tb1_H2041"
        wSql = wSql & ",tb1.H2043" & gIDX.ToString("d2") & " as tb1_H2043"
        wSql = wSql & ",tb1.H2047" & gIDX.ToString("d2") & " as tb1_H2047"

        ' This source table is the only difference in the select; the where clause matches
        ' H0703更20A's exactly.
        wSql = wSql & " from HENY08021 as tb1"
        wSql = wSql & "  where tb1.NENDO =  " & Chr(39) & FiscalYear & Chr(39) & "" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString() & "" _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" _
            & " or " _
            & "( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")  = 1  and   " & gikbn1.ToString() & " = 1))" _
            & "  and  tb1.H2001" & gIDX.ToString("00") & " <> ''" _
            & " And tb1.HCD between 300 And 887 "

        Try

            dr = _database.ExecuteSql2(wSql)

            If dr.HasRows = True Then

                'データあり

                Do Until dr.Read = False

                    '項目の追加
                    wSql2 = "insert into HENY08WK2("
                    wSql2 = wSql2 & "  NENDO"
                    wSql2 = wSql2 & " ,TUKI"
                    wSql2 = wSql2 & " ,TCD"
                    wSql2 = wSql2 & " ,HCD"
                    wSql2 = wSql2 & " ,DIV"
                    wSql2 = wSql2 & " ,GYO"

                    wSql2 = wSql2 & " ,CHKKEY"

                    wSql2 = wSql2 & " ,H0001"
                    wSql2 = wSql2 & " ,H0002"
                    wSql2 = wSql2 & " ,H0003"
                    wSql2 = wSql2 & " ,H0004"

                    wSql2 = wSql2 & " ,H0040"
                    wSql2 = wSql2 & " ,H0042"
                    wSql2 = wSql2 & " ,H0044"
                    wSql2 = wSql2 & " ,H0048"

                    wSql2 = wSql2 & ")"

                    wSql2 = wSql2 & " values("

                    wSql2 += " '" & (dr("tb1_NENDO") & "").Replace("'", "''") & "'"

                    wSql2 += ",null"

                    wSql2 += "," & dr("tb1_TCD").ToString() & ""
                    wSql2 += "," & dr("tb1_HCD").ToString() & ""

                    ' DIV 02 marks rows that came from HENY08021, so they stay apart from the DIV
                    ' 01 rows in HENY08WK2.
                    wSql2 = wSql2 & ",02" '区分

                    wSql2 += ",'" & (dr("tb1_HGYO2") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_CHKKEY") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_H2001") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2002") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2003") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2004") & "").Replace("'", "''") & "'"

                    wSql2 += ",'" & (dr("tb1_H2040") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2041") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2043") & "").Replace("'", "''") & "'"
                    wSql2 += ",'" & (dr("tb1_H2047") & "").Replace("'", "''") & "'"

                    wSql2 = wSql2 & ");"

                    ' One insert per source row, sent while the reader is still open on the
                    ' select.
                    _database.ExecuteSql(wSql2)

                Loop

            End If

            rtn = True

        Catch ex As Exception

            ' The message prefix names this method so a failure can be told apart from H0703更20A.
            Throw New Exception("H0703更20B " & ex.Message, ex)

        Finally
            ' The reader is closed here whether or not the copy succeeded.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn

    End Function

End Class
