' Recalculates derived total columns in the JISNC2 and JISNG tables for the class's current
' FiscalYear and PrefectureNumber. Each method builds a SELECT, reads every matching row through
' _database.ExecuteSql2, computes the totals from that row's own inputs, and issues one UPDATE
' keyed by PKSEQ through _database.ExecuteSql while the reader is still open. FiscalYear,
' PrefectureNumber, InsurerNumber and _database come from the rest of the partial class and must
' be set before either method is called. Any failure is rethrown with the method name prefixed,
' and the reader is disposed in every case.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Rewrites J0015, J0025, J0033, J0043 and J0051 through J0055 of each selected JISNC2 row;
    ''' gikbn1 chooses whether one insurer or every flagged insurer is processed.
    ''' </summary>
    Function JNC2更(gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        ' The False default is never seen by callers, because every failure leaves through the
        ' rethrow below; a normal finish returns True even when no rows match.
        JNC2更 = False
        Dim strSQL As String = "select "
        'JISNC2'
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0013 as tb1_J0013"
        strSQL &= ",tb1.J0014 as tb1_J0014"
        strSQL &= ",tb1.J0015 as tb1_J0015"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0023 as tb1_J0023"
        strSQL &= ",tb1.J0024 as tb1_J0024"
        strSQL &= ",tb1.J0025 as tb1_J0025"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0033 as tb1_J0033"
        strSQL &= ",tb1.J0034 as tb1_J0034"
        strSQL &= ",tb1.J0035 as tb1_J0035"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0043 as tb1_J0043"
        strSQL &= ",tb1.J0044 as tb1_J0044"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0053 as tb1_J0053"
        strSQL &= ",tb1.J0054 as tb1_J0054"
        strSQL &= ",tb1.J0055 as tb1_J0055"
        strSQL &= " from JISNC2 as tb1"

        ' With gikbn1 = 0, only the row whose HCD equals InsurerNumber matches; with gikbn1 = 1,
        ' any HCD whose 保険者マスタ row has SEL = 1 matches; any other value matches nothing.
        ' FiscalYear is quoted as text while the other keys are numeric, and 001 is simply the
        ' number 1, so HCD is limited to 1 through 887.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" _
                & "  and  tb1.HCD between 001 and 887 "

        Try
            reader = _database.ExecuteSql2(strSQL)
            If reader.HasRows Then
                ' Runs once per row while Read returns True, so an empty result just skips the
                ' loop.
                Do Until reader.Read <> True
                    ' Each column is converted straight to Decimal, so a NULL in any of these
                    ' columns raises an exception and stops the method.
                    Dim J0011 As Decimal = reader("tb1_J0011")
                    Dim J0012 As Decimal = reader("tb1_J0012")
                    Dim J0013 As Decimal = reader("tb1_J0013")
                    Dim J0014 As Decimal = reader("tb1_J0014")
                    Dim J0021 As Decimal = reader("tb1_J0021")
                    Dim J0022 As Decimal = reader("tb1_J0022")
                    Dim J0023 As Decimal = reader("tb1_J0023")
                    Dim J0024 As Decimal = reader("tb1_J0024")
                    Dim J0031 As Decimal = reader("tb1_J0031")
                    Dim J0032 As Decimal = reader("tb1_J0032")
                    Dim J0034 As Decimal = reader("tb1_J0034")
                    Dim J0035 As Decimal = reader("tb1_J0035")
                    Dim J0041 As Decimal = reader("tb1_J0041")
                    Dim J0042 As Decimal = reader("tb1_J0042")
                    Dim J0044 As Decimal = reader("tb1_J0044")
                    Dim J0045 As Decimal = reader("tb1_J0045")
                    ' J0033 and J0043 are recomputed here instead of taken from the row, so J0053
                    ' below adds the new values. Example: J0031=100, J0032=30, J0034=20, J0035=10
                    ' gives J0033=40.
                    Dim J0033 As Decimal = J0031 - J0032 - J0034 - J0035
                    Dim J0043 As Decimal = J0041 - J0042 - J0044 - J0045
                    strSQL = "UPDATE JISNC2 SET "
                    ' Example: J0011=10, J0012=3, J0013=2, J0014=1 gives J0015=10.
                    strSQL = strSQL & " J0015 =  " & (J0011 - J0012 + J0013 + J0014)
                    strSQL = strSQL & ",J0025 =  " & (J0021 - J0022 + J0023 + J0024)
                    strSQL = strSQL & ",J0033 =  " & (J0031 - J0032 - J0034 - J0035)
                    strSQL = strSQL & ",J0043 =  " & (J0041 - J0042 - J0044 - J0045)
                    ' J0051 through J0055 are column-wise sums of the 3x and 4x groups. With
                    ' J0033=40 and J0043=15, J0053 becomes 55.
                    strSQL = strSQL & ",J0051 =  " & (J0031 + J0041)
                    strSQL = strSQL & ",J0052 =  " & (J0032 + J0042)
                    strSQL = strSQL & ",J0053 =  " & (J0033 + J0043)
                    strSQL = strSQL & ",J0054 =  " & (J0034 + J0044)
                    strSQL = strSQL & ",J0055 =  " & (J0035 + J0045)
                    ' PKSEQ limits the update to the row just read, so each row's totals come only
                    ' from its own columns.
                    strSQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            JNC2更 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("JNC2更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when an update
            ' throws.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Rewrites the group totals and the J0111 to J0115 cross totals of each selected JISNG row,
    ''' filtered by gikbn1 in the same way as JNC2更.
    ''' </summary>
    Function JNG0更(gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        JNG0更 = False
        Dim strSQL As String = "select "
        'JISNG'
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0013 as tb1_J0013"
        strSQL &= ",tb1.J0014 as tb1_J0014"
        strSQL &= ",tb1.J0015 as tb1_J0015"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0023 as tb1_J0023"
        strSQL &= ",tb1.J0024 as tb1_J0024"
        strSQL &= ",tb1.J0025 as tb1_J0025"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0033 as tb1_J0033"
        strSQL &= ",tb1.J0034 as tb1_J0034"
        strSQL &= ",tb1.J0035 as tb1_J0035"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0043 as tb1_J0043"
        strSQL &= ",tb1.J0044 as tb1_J0044"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0053 as tb1_J0053"
        strSQL &= ",tb1.J0054 as tb1_J0054"
        strSQL &= ",tb1.J0055 as tb1_J0055"
        strSQL &= ",tb1.J0061 as tb1_J0061"
        strSQL &= ",tb1.J0062 as tb1_J0062"
        strSQL &= ",tb1.J0063 as tb1_J0063"
        strSQL &= ",tb1.J0064 as tb1_J0064"
        strSQL &= ",tb1.J0065 as tb1_J0065"
        strSQL &= ",tb1.J0071 as tb1_J0071"
        strSQL &= ",tb1.J0072 as tb1_J0072"
        strSQL &= ",tb1.J0073 as tb1_J0073"
        strSQL &= ",tb1.J0075 as tb1_J0075"
        strSQL &= ",tb1.J0131 as tb1_J0131"
        strSQL &= ",tb1.J0132 as tb1_J0132"
        strSQL &= ",tb1.J0133 as tb1_J0133"
        strSQL &= ",tb1.J0135 as tb1_J0135"
        strSQL &= ",tb1.J0082 as tb1_J0082"
        strSQL &= ",tb1.J0083 as tb1_J0083"
        strSQL &= ",tb1.J0085 as tb1_J0085"
        strSQL &= ",tb1.J0091 as tb1_J0091"
        strSQL &= ",tb1.J0092 as tb1_J0092"
        strSQL &= ",tb1.J0093 as tb1_J0093"
        strSQL &= ",tb1.J0095 as tb1_J0095"
        strSQL &= ",tb1.J0121 as tb1_J0121"
        strSQL &= ",tb1.J0122 as tb1_J0122"
        strSQL &= ",tb1.J0123 as tb1_J0123"
        strSQL &= ",tb1.J0125 as tb1_J0125"
        strSQL &= ",tb1.J0101 as tb1_J0101"
        strSQL &= ",tb1.J0102 as tb1_J0102"
        strSQL &= ",tb1.J0103 as tb1_J0103"
        strSQL &= ",tb1.J0105 as tb1_J0105"
        strSQL &= ",tb1.J0111 as tb1_J0111"
        strSQL &= ",tb1.J0112 as tb1_J0112"
        strSQL &= ",tb1.J0113 as tb1_J0113"
        strSQL &= ",tb1.J0115 as tb1_J0115"
        strSQL &= " from JISNG as tb1"

        ' Same filter as JNC2更, except that HCD is limited to 1 through 299.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" _
                & "  and  tb1.HCD between 001 and 299 "

        Try
            reader = _database.ExecuteSql2(strSQL)
            If reader.HasRows Then
                ' One UPDATE is issued per row read; nothing happens when the query returns no
                ' rows.
                Do Until reader.Read <> True
                    Dim J0011 As Decimal = reader("tb1_J0011")
                    Dim J0012 As Decimal = reader("tb1_J0012")
                    Dim J0013 As Decimal = reader("tb1_J0013")
                    Dim J0014 As Decimal = reader("tb1_J0014")
                    Dim J0021 As Decimal = reader("tb1_J0021")
                    Dim J0022 As Decimal = reader("tb1_J0022")
                    Dim J0023 As Decimal = reader("tb1_J0023")
                    Dim J0024 As Decimal = reader("tb1_J0024")
                    Dim J0031 As Decimal = reader("tb1_J0031")
                    Dim J0032 As Decimal = reader("tb1_J0032")
                    ' Unlike JNC2更, J0033, J0043 and J0053 are read as stored and feed the J0035,
                    ' J0045 and J0055 sums directly.
                    Dim J0033 As Decimal = reader("tb1_J0033")
                    Dim J0034 As Decimal = reader("tb1_J0034")
                    Dim J0041 As Decimal = reader("tb1_J0041")
                    Dim J0042 As Decimal = reader("tb1_J0042")
                    Dim J0043 As Decimal = reader("tb1_J0043")
                    Dim J0044 As Decimal = reader("tb1_J0044")
                    Dim J0051 As Decimal = reader("tb1_J0051")
                    Dim J0052 As Decimal = reader("tb1_J0052")
                    Dim J0053 As Decimal = reader("tb1_J0053")
                    Dim J0054 As Decimal = reader("tb1_J0054")
                    Dim J0061 As Decimal = reader("tb1_J0061")
                    Dim J0062 As Decimal = reader("tb1_J0062")
                    Dim J0063 As Decimal = reader("tb1_J0063")
                    Dim J0064 As Decimal = reader("tb1_J0064")
                    Dim J0071 As Decimal = reader("tb1_J0071")
                    Dim J0072 As Decimal = reader("tb1_J0072")
                    Dim J0075 As Decimal = reader("tb1_J0075")
                    Dim J0131 As Decimal = reader("tb1_J0131")
                    Dim J0132 As Decimal = reader("tb1_J0132")
                    Dim J0135 As Decimal = reader("tb1_J0135")
                    Dim J0082 As Decimal = reader("tb1_J0082")
                    Dim J0085 As Decimal = reader("tb1_J0085")
                    Dim J0091 As Decimal = reader("tb1_J0091")
                    Dim J0092 As Decimal = reader("tb1_J0092")
                    Dim J0095 As Decimal = reader("tb1_J0095")
                    Dim J0121 As Decimal = reader("tb1_J0121")
                    Dim J0122 As Decimal = reader("tb1_J0122")
                    Dim J0125 As Decimal = reader("tb1_J0125")
                    Dim J0101 As Decimal = reader("tb1_J0101")
                    Dim J0102 As Decimal = reader("tb1_J0102")
                    Dim J0105 As Decimal = reader("tb1_J0105")
                    ' These four differences are computed locally because the J0113 cross total
                    ' needs the new values, not the stored ones.
                    Dim J0073 As Decimal = J0071 - J0072 - J0075
                    ' There is no J0081 input, so J0083 is the negative of J0082 plus J0085.
                    ' Example: J0082=5 and J0085=2 give J0083=-7.
                    Dim J0083 As Decimal = 0 - J0082 - J0085
                    Dim J0093 As Decimal = J0091 - J0092 - J0095
                    Dim J0103 As Decimal = J0101 - J0102 - J0105
                    strSQL = "UPDATE JISNG SET "
                    ' Groups 1 through 6 share one pattern, x5 = x1 - x2 + x3 + x4. Example:
                    ' J0011=10, J0012=3, J0013=2, J0014=1 gives J0015=10.
                    strSQL = strSQL & " J0015 =  " & (J0011 - J0012 + J0013 + J0014)
                    strSQL = strSQL & ",J0025 =  " & (J0021 - J0022 + J0023 + J0024)
                    strSQL = strSQL & ",J0035 =  " & (J0031 - J0032 + J0033 + J0034)
                    strSQL = strSQL & ",J0045 =  " & (J0041 - J0042 + J0043 + J0044)
                    strSQL = strSQL & ",J0055 =  " & (J0051 - J0052 + J0053 + J0054)
                    strSQL = strSQL & ",J0065 =  " & (J0061 - J0062 + J0063 + J0064)
                    ' Groups 7, 13, 8, 9, 12 and 10 follow the other pattern, x3 = x1 - x2 - x5,
                    ' with group 8 starting from zero.
                    strSQL = strSQL & ",J0073 =  " & (J0071 - J0072 - J0075)
                    ' J0133 and J0123 are written for their own rows but are left out of the J0111
                    ' to J0115 totals below.
                    strSQL = strSQL & ",J0133 =  " & (J0131 - J0132 - J0135)
                    strSQL = strSQL & ",J0083 =  " & (0 - J0082 - J0085)
                    strSQL = strSQL & ",J0093 =  " & (J0091 - J0092 - J0095)
                    strSQL = strSQL & ",J0123 =  " & (J0121 - J0122 - J0125)
                    strSQL = strSQL & ",J0103 =  " & (J0101 - J0102 - J0105)
                    ' J0111 adds only three terms, because there is no J0081, while J0112, J0113
                    ' and J0115 each add the 7, 8, 9 and 10 groups. Example: J0073=40, J0083=-7,
                    ' J0093=10, J0103=5 gives J0113=48.
                    strSQL = strSQL & ",J0111 =  " & (J0071 + J0091 + J0101)
                    strSQL = strSQL & ",J0112 =  " & (J0072 + J0082 + J0092 + J0102)
                    strSQL = strSQL & ",J0113 =  " & (J0073 + J0083 + J0093 + J0103)
                    strSQL = strSQL & ",J0115 =  " & (J0075 + J0085 + J0095 + J0105)
                    ' The key comes from the current reader row, so updates never cross between
                    ' rows.
                    strSQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            JNG0更 = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the cause is kept as the inner
            ' exception, as in JNC2更.
            Throw New Exception("JNG0更 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path, including when the query itself failed and
            ' reader may still be Nothing.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

End Class
