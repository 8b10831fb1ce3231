' Refreshes the HCD 999 rows of HENK03公 and HENK03B公 for the current FiscalYear and
' PrefectureNumber, filling their figures from HENY01公 and other HENY tables. Each method opens a
' reader over the matching rows through _database.ExecuteSql2, then sends one UPDATE per row
' through _database.ExecuteSql, keyed by PKSEQ. All SQL is built by string concatenation from
' class state and values read back from the database. Each method returns True once its loop ends.
' Any failure is rethrown with the method name prefixed, so neither method ever returns False.
Imports System.Data.Odbc
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Rewrites each HCD 999 row of HENK03公 from its matching HENY01公 row. It copies three pairs of
    ''' figures (H0081/82/83, H0141/42/43, H0121/22/23) into the H002x, H003x and H010x groups,
    ''' stores each group's difference, and puts the sum of the three groups into H0011 to H0014.
    ''' </summary>
    Public Function HK31公集2() As Boolean
        Dim READ_DR_HENK03, READ_DR_HENK03_WK As OdbcDataReader
        READ_DR_HENK03 = Nothing
        READ_DR_HENK03_WK = Nothing
        HK31公集2 = False
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb2.H0081 as tb2_H0081"
        strSQL += ",tb2.H0082 as tb2_H0082"
        strSQL += ",tb2.H0083 as tb2_H0083"
        strSQL += ",tb2.H0141 as tb2_H0141"
        strSQL += ",tb2.H0142 as tb2_H0142"
        strSQL += ",tb2.H0143 as tb2_H0143"
        strSQL += ",tb2.H0121 as tb2_H0121"
        strSQL += ",tb2.H0122 as tb2_H0122"
        strSQL += ",tb2.H0123 as tb2_H0123"
        strSQL += " from HENK03公 as tb1"
        ' The inner join drops HENK03公 rows that have no HENY01公 row with the same NENDO, TCD and
        ' HCD, so those rows are left untouched.
        strSQL += " inner join HENY01公 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'   and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  tb1.HCD = 999 and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD"
        Try
            READ_DR_HENK03 = _database.ExecuteSql2(strSQL)
            If READ_DR_HENK03.HasRows Then
                While READ_DR_HENK03.Read
                    strSQL = "select "
                    strSQL += " tb1.NENDO as tb1_NENDO"
                    strSQL += ",tb1.TUKI as tb1_TUKI"
                    strSQL += ",tb1.TCD as tb1_TCD"
                    strSQL += ",tb1.HCD as tb1_HCD"
                    strSQL += ",tb1.DIV as tb1_DIV"
                    strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
                    strSQL += ",tb1.H0002 as tb1_H0002"
                    strSQL += ",tb1.H0003 as tb1_H0003"
                    strSQL += ",tb1.H0004 as tb1_H0004"
                    strSQL += ",tb1.H0011 as tb1_H0011"
                    strSQL += ",tb1.H0012 as tb1_H0012"
                    strSQL += ",tb1.H0013 as tb1_H0013"
                    strSQL += ",tb1.H0014 as tb1_H0014"
                    strSQL += ",tb1.H0021 as tb1_H0021"
                    strSQL += ",tb1.H0022 as tb1_H0022"
                    strSQL += ",tb1.H0023 as tb1_H0023"
                    strSQL += ",tb1.H0024 as tb1_H0024"
                    strSQL += ",tb1.H0031 as tb1_H0031"
                    strSQL += ",tb1.H0032 as tb1_H0032"
                    strSQL += ",tb1.H0033 as tb1_H0033"
                    strSQL += ",tb1.H0034 as tb1_H0034"
                    strSQL += ",tb1.H0101 as tb1_H0101"
                    strSQL += ",tb1.H0102 as tb1_H0102"
                    strSQL += ",tb1.H0103 as tb1_H0103"
                    strSQL += ",tb1.H0104 as tb1_H0104"
                    strSQL += ",tb1.H0151 as tb1_H0151"
                    strSQL += ",tb1.H0152 as tb1_H0152"
                    strSQL += ",tb1.H0153 as tb1_H0153"
                    strSQL += ",tb1.H0154 as tb1_H0154"
                    strSQL += ",tb1.SEL as tb1_SEL"
                    strSQL += ",tb1.CDATE as tb1_CDATE"
                    strSQL += " from HENK03公 as tb1"
                    ' Reads the same row again by PKSEQ. Of this second reader, only tb1_TCD is
                    ' used below.
                    strSQL += " where PKSEQ = " & READ_DR_HENK03("tb1_PKSEQ") & ";"
                    READ_DR_HENK03_WK = _database.ExecuteSql2(strSQL)
                    READ_DR_HENK03_WK.Read()
                    ' The reader values are Objects converted implicitly to Decimal. A DBNull in
                    ' any of these columns makes the conversion throw, and the Catch below wraps
                    ' that error.
                    Dim H1TCD As Decimal = READ_DR_HENK03_WK("tb1_TCD")
                    ' Fixed to 999 to match the row filter. It only feeds the last three digits of
                    ' CHKKEY.
                    Dim H1HCD As Decimal = 999
                    Dim H1H0081 As Decimal = READ_DR_HENK03("tb2_H0081")
                    Dim H1H0082 As Decimal = READ_DR_HENK03("tb2_H0082")
                    Dim H1H0083 As Decimal = READ_DR_HENK03("tb2_H0083")
                    ' Each group's fourth figure is its first minus its second. For example, H0081
                    ' = 10 and H0082 = 4 give H0024 = 6. The same rule applies to H0034 and H0104.
                    Dim H1H0024 As Decimal = H1H0081 - H1H0082
                    Dim H1H0141 As Decimal = READ_DR_HENK03("tb2_H0141")
                    Dim H1H0142 As Decimal = READ_DR_HENK03("tb2_H0142")
                    Dim H1H0143 As Decimal = READ_DR_HENK03("tb2_H0143")
                    Dim H1H0034 As Decimal = H1H0141 - H1H0142
                    Dim H1H0121 As Decimal = READ_DR_HENK03("tb2_H0121")
                    Dim H1H0122 As Decimal = READ_DR_HENK03("tb2_H0122")
                    Dim H1H0123 As Decimal = READ_DR_HENK03("tb2_H0123")
                    Dim H1H0104 As Decimal = H1H0121 - H1H0122
                    strSQL = "UPDATE HENK03公 SET "
                    strSQL += " NENDO =  '" & FiscalYear & "'"
                    strSQL += ",TUKI =  null"
                    strSQL += ",HCD =  " & 999
                    strSQL += ",DIV =  " & 0
                    ' The key is the four-digit year, six zeros, TCD padded to two digits, HCD
                    ' padded to three digits, and "00". For example, TCD 5 gives year + "000000" +
                    ' "05" + "999" + "00", which is 17 characters.
                    strSQL += ",CHKKEY =  '" & FiscalYear.ToString("yyyy") & "000000" & H1TCD.ToString("00") & H1HCD.ToString("000") & "00'"
                    ' The totals are sums across the three groups. For example, pairs (10,4),
                    ' (20,5) and (3,1) give H0011 = 33, H0012 = 10 and H0014 = 6 + 15 + 2 = 23. So
                    ' H0014 always equals H0011 − H0012.
                    strSQL += ",H0011 =  " & (H1H0081 + H1H0141 + H1H0121)
                    strSQL += ",H0012 =  " & (H1H0082 + H1H0142 + H1H0122)
                    strSQL += ",H0013 =  " & (H1H0083 + H1H0143 + H1H0123)
                    strSQL += ",H0014 =  " & (H1H0024 + H1H0034 + H1H0104)
                    strSQL += ",H0021 =  " & READ_DR_HENK03("tb2_H0081")
                    strSQL += ",H0022 =  " & READ_DR_HENK03("tb2_H0082")
                    strSQL += ",H0023 =  " & READ_DR_HENK03("tb2_H0083")
                    strSQL += ",H0024 =  " & H1H0024
                    strSQL += ",H0031 =  " & READ_DR_HENK03("tb2_H0141")
                    strSQL += ",H0032 =  " & READ_DR_HENK03("tb2_H0142")
                    strSQL += ",H0033 =  " & READ_DR_HENK03("tb2_H0143")
                    strSQL += ",H0034 =  " & H1H0034
                    strSQL += ",H0101 =  " & READ_DR_HENK03("tb2_H0121")
                    strSQL += ",H0102 =  " & READ_DR_HENK03("tb2_H0122")
                    strSQL += ",H0103 =  " & READ_DR_HENK03("tb2_H0123")
                    strSQL += ",H0104 =  " & H1H0104
                    ' The address text comes from the 保険者マスタ row with the same TCD and HCD 000.
                    ' Single quotes are doubled so the text can sit inside a quoted SQL literal;
                    ' for example, O'Hara becomes O''Hara.
                    strSQL += ",H0151 =  '" & Replace(Refer("保険者マスタ", "ADD1", "TCD = " & H1TCD & " And HCD = 000", ""), "'", "''") & "'"
                    strSQL += ",H0152 =  '" & Replace(Refer("保険者マスタ", "ADD2", "TCD = " & H1TCD & " And HCD = 000", ""), "'", "''") & "'"
                    ' Only the row that produced this iteration is updated, so each row is
                    ' rewritten from its own joined values.
                    strSQL += " where PKSEQ = " & READ_DR_HENK03("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                    ' Disposes the per-row reader before the next iteration opens a new one. On a
                    ' normal exit the Finally disposes this last reader a second time.
                    READ_DR_HENK03_WK.Dispose()
                End While
            End If
            ' Also reached when no rows match, so an empty selection still returns True.
            HK31公集2 = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes its message with the
            ' method name.
            Throw New System.Exception("HK31公集2 " & ex.Message, ex)
        Finally
            ' Closes whichever readers are still open if an exception leaves the loop part way
            ' through.
            If READ_DR_HENK03_WK IsNot Nothing Then
                READ_DR_HENK03_WK.Dispose()
            End If
            If READ_DR_HENK03 IsNot Nothing Then
                READ_DR_HENK03.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Rewrites nine figure columns of each HCD 999 row of HENK03B公 for the year and prefecture.
    ''' Each value comes from its own Refer2 lookup keyed by that row's NENDO, TCD and HCD.
    ''' </summary>
    Public Function HK31B公集2() As Boolean
        Dim READ_DR_HENK03B As OdbcDataReader
        READ_DR_HENK03B = Nothing
        HK31B公集2 = False
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.H0011 as tb1_H0011"
        strSQL += ",tb1.H0012 as tb1_H0012"
        strSQL += ",tb1.H0021 as tb1_H0021"
        strSQL += ",tb1.H0061 as tb1_H0061"
        strSQL += ",tb1.H0062 as tb1_H0062"
        strSQL += ",tb1.H0071 as tb1_H0071"
        strSQL += ",tb1.H0072 as tb1_H0072"
        strSQL += ",tb1.H0081 as tb1_H0081"
        strSQL += ",tb1.H0082 as tb1_H0082"
        strSQL += ",tb1.SEL as tb1_SEL"
        strSQL += ",tb1.CDATE as tb1_CDATE"
        strSQL += " from HENK03B公 as tb1"
        ' NENDO is compared as a quoted string and TCD as an unquoted number.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & " and  tb1.HCD = 999 "
        Try
            READ_DR_HENK03B = _database.ExecuteSql2(strSQL)
            If READ_DR_HENK03B.HasRows Then
                While READ_DR_HENK03B.Read
                    strSQL = "UPDATE HENK03B公 SET "
                    ' Refer2 is given the expression H0061+H0065 as its column argument. Its
                    ' result is concatenated without quotes, so it lands in the UPDATE as a bare
                    ' SQL value. NENDO is quoted in the lookup condition, while TCD and HCD are
                    ' not.
                    strSQL += " H0011 =  " & Refer2("HENY01公", "H0061+H0065", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0012 =  " & Refer2("HENY01公", "H0081", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    ' This column is the only one taken from HENY11公; the others come from HENY01公
                    ' or HENY08002公.
                    strSQL += ",H0021 =  " & Refer2("HENY11公", "H0082", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0061 =  " & Refer2("HENY01公", "H0064", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0062 =  " & Refer2("HENY01公", "H0121", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    ' H0071 and H0072 are looked up in HENY08002公, from its H5313 and H5303
                    ' columns.
                    strSQL += ",H0071 =  " & Refer2("HENY08002公", "H5313", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0072 =  " & Refer2("HENY08002公", "H5303", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0081 =  " & Refer2("HENY01公", "H0063", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += ",H0082 =  " & Refer2("HENY01公", "H0141", "NENDO = '" & READ_DR_HENK03B("tb1_NENDO") & "'" & " And " & "TCD" & " = " & READ_DR_HENK03B("tb1_TCD") & " And " & "HCD" & " = " & READ_DR_HENK03B("tb1_HCD"), "")
                    strSQL += " where PKSEQ = " & READ_DR_HENK03B("tb1_PKSEQ") & ";"
                    ' Each row costs nine Refer2 lookups plus one UPDATE, and rows are processed
                    ' one at a time while the outer reader stays open.
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' Also reached when no rows match the filter.
            HK31B公集2 = True
        Catch ex As Exception
            ' Wraps the failure with the method name prefix and keeps the original as the inner
            ' exception.
            Throw New System.Exception("HK31B公集2 " & ex.Message, ex)
        Finally
            ' Closes the reader on both normal exit and exception.
            If READ_DR_HENK03B IsNot Nothing Then
                READ_DR_HENK03B.Dispose()
            End If
        End Try
    End Function
End Class
