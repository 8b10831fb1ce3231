' Recomputes the derived total columns of HENY051 rows for one fiscal year and prefecture. A
' select reads each matching row's input columns through _database.ExecuteSql2. For each row read,
' an UPDATE is built from that row's values and sent through _database.ExecuteSql while the reader
' is still open. gikbn1 chooses the insurer filter: 0 keeps only rows of InsurerNumber, and 1
' keeps every insurer whose 保険者マスタ row has SEL = 1. FiscalYear, PrefectureNumber and InsurerNumber
' are class state and must be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' H04更
    ''' </summary>
    Public Function H04更(ByVal gikbn1 As Integer) As Boolean
        ' The reader is declared outside the Try so that the Finally block can dispose it after
        ' either success or failure.
        Dim cmd As OdbcDataReader = Nothing
        ' False is only the initial value. The function returns True after the loop, even when no
        ' row matched, and any failure is rethrown rather than returned as False.
        H04更 = False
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
        strSQL += ",tb1.H0013 as tb1_H0013"
        strSQL += ",tb1.H0021 as tb1_H0021"
        strSQL += ",tb1.H0022 as tb1_H0022"
        strSQL += ",tb1.H0023 as tb1_H0023"
        strSQL += ",tb1.H0031 as tb1_H0031"
        strSQL += ",tb1.H0032 as tb1_H0032"
        strSQL += ",tb1.H0033 as tb1_H0033"
        strSQL += ",tb1.H0041 as tb1_H0041"
        strSQL += ",tb1.H0042 as tb1_H0042"
        strSQL += ",tb1.H0043 as tb1_H0043"
        strSQL += ",tb1.H0051 as tb1_H0051"
        strSQL += ",tb1.H0052 as tb1_H0052"
        strSQL += ",tb1.H0053 as tb1_H0053"
        strSQL += ",tb1.H0061 as tb1_H0061"
        strSQL += ",tb1.H0062 as tb1_H0062"
        strSQL += ",tb1.H0063 as tb1_H0063"
        strSQL += ",tb1.H0071 as tb1_H0071"
        strSQL += ",tb1.H0072 as tb1_H0072"
        strSQL += ",tb1.H0073 as tb1_H0073"
        strSQL += ",tb1.H0081 as tb1_H0081"
        strSQL += ",tb1.H0082 as tb1_H0082"
        strSQL += ",tb1.H0083 as tb1_H0083"
        strSQL += ",tb1.H0091 as tb1_H0091"
        strSQL += ",tb1.H0092 as tb1_H0092"
        strSQL += ",tb1.H0093 as tb1_H0093"
        strSQL += ",tb1.H0101 as tb1_H0101"
        strSQL += ",tb1.H0102 as tb1_H0102"
        strSQL += ",tb1.H0103 as tb1_H0103"
        strSQL += ",tb1.H0111 as tb1_H0111"
        strSQL += ",tb1.H0112 as tb1_H0112"
        strSQL += ",tb1.H0113 as tb1_H0113"
        strSQL += ",tb1.H0121 as tb1_H0121"
        strSQL += ",tb1.H0122 as tb1_H0122"
        strSQL += ",tb1.H0123 as tb1_H0123"
        strSQL += ",tb1.H0131 as tb1_H0131"
        strSQL += ",tb1.H0132 as tb1_H0132"
        strSQL += ",tb1.H0133 as tb1_H0133"
        strSQL += ",tb1.H0141 as tb1_H0141"
        strSQL += ",tb1.H0142 as tb1_H0142"
        strSQL += ",tb1.H0143 as tb1_H0143"
        strSQL += ",tb1.H0151 as tb1_H0151"
        strSQL += ",tb1.H0152 as tb1_H0152"
        strSQL += ",tb1.H0153 as tb1_H0153"
        strSQL += " from HENY051 as tb1"
        ' gikbn1 is written into the SQL as a literal, so the comparisons become constants such as
        ' "0 = 0" or "1= 1", and at most one OR branch can match. With gikbn1 = 0, only rows with
        ' HCD = InsurerNumber qualify. With gikbn1 = 1, rows qualify when the insurer's SEL is 1.
        ' Any other value matches no rows. In every case, HCD must also lie between 300 and 887
        ' inclusive.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0) or (" _
            & " (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD)  = 1 " _
            & " and   " & gikbn1.ToString & "= 1)) " _
            & " and  tb1.HCD between 300 and 887 "
        Try

            cmd = _database.ExecuteSql2(strSQL)
            ' When the select finds no rows, nothing is updated and the method still returns True.
            If cmd.HasRows Then
                While cmd.Read
                    'データセット
                    Dim P0011 As Decimal = cmd("tb1_H0011")                         'J開始日(事業主分)
                    Dim P0012 As Decimal = cmd("tb1_H0012")                         'J開始日(一般)
                    Dim P0021 As Decimal = cmd("tb1_H0021")                         'J資格喪失日(事業主分)
                    Dim P0022 As Decimal = cmd("tb1_H0022")                         'J資格喪失日(一般)
                    Dim P0031 As Decimal = cmd("tb1_H0031")                         'J歴年数月(事業主分)
                    Dim P0032 As Decimal = cmd("tb1_H0032")                         'J歴年数月(一般)
                    Dim P0041 As Decimal = cmd("tb1_H0041")                         'J実在籍数月(事業主分)
                    Dim P0042 As Decimal = cmd("tb1_H0042")                         'J実在籍数月(一般)
                    Dim P0061 As Decimal = cmd("tb1_H0061")                         'J当期整理期間
                    Dim P0062 As Decimal = cmd("tb1_H0062")                         'J当期整理期間（一般）
                    Dim P0071 As Decimal = cmd("tb1_H0071")                         'J実在籍以外数月(事業主分)
                    Dim P0072 As Decimal = cmd("tb1_H0072")                         'J実在籍以外数月(一般)
                    Dim P0081 As Decimal = cmd("tb1_H0081")                         'J国保組合へ移った数月(事業主分)
                    Dim P0082 As Decimal = cmd("tb1_H0082")                         'J国保組合へ移った数月(一般)
                    Dim P0091 As Decimal = cmd("tb1_H0091")                         'J健保組合へ移った数月(事業主分)
                    Dim P0092 As Decimal = cmd("tb1_H0092")                         'J健保組合へ移った数月(一般)
                    Dim P0101 As Decimal = cmd("tb1_H0101")                         'J他県から移った数月(事業主分)
                    Dim P0102 As Decimal = cmd("tb1_H0102")                         'J他県から移った数月(一般)
                    Dim P0111 As Decimal = cmd("tb1_H0111")                         'J他県へ移った数月(事業主分)
                    Dim P0112 As Decimal = cmd("tb1_H0112")                         'J他県へ移った数月(一般)
                    Dim P0121 As Decimal = cmd("tb1_H0121")                         'J当県の別の保険者から移った数月(事業主分)
                    Dim P0122 As Decimal = cmd("tb1_H0122")                         'J当県の別の保険者から移った数月(一般)
                    Dim P0131 As Decimal = cmd("tb1_H0131")                         'J当県の別の保険者に移った数月(事業主分)
                    Dim P0132 As Decimal = cmd("tb1_H0132")                         'J当県の別の保険者に移った数月(一般)

                    Dim D0041 As Decimal                                            'J実在籍数月計(事業主分)
                    Dim D0042 As Decimal                                            'J実在籍数月計(一般)
                    Dim D0071 As Decimal                                            '非保険者期間事業主分
                    Dim D0072 As Decimal                                            '非保険者期間一般
                    Dim D0141 As Decimal
                    Dim D0142 As Decimal
                    ' D0041 adds the four 事業主分 inputs. For example, P0011 = 2, P0021 = 1, P0031 =
                    ' 3 and P0041 = 4 give D0041 = 10. D0042 does the same for the 一般 columns.
                    D0041 = P0011 + P0021 + P0031 + P0041
                    D0042 = P0012 + P0022 + P0032 + P0042
                    ' D0071 adds the eight 事業主分 columns from H006x through H013x. D0072 adds their
                    ' 一般 counterparts.
                    D0071 = P0061 + P0071 + P0081 + P0091 + P0101 + P0111 + P0121 + P0131

                    D0072 = P0062 + P0072 + P0082 + P0092 + P0102 + P0112 + P0122 + P0132
                    ' D0141 and D0142 combine the two group sums for each side. For example, D0041
                    ' = 10 and D0071 = 6 give D0141 = 16.
                    D0141 = D0041 + D0071
                    D0142 = D0042 + D0072
                    ' Each column ending in 3 receives the sum of its 事業主分 (…1) and 一般 (…2) pair.
                    ' H005x, H014x and H015x receive the derived sums. For example, D0041 = 10 and
                    ' D0042 = 5 write H0051 = 10, H0052 = 5 and H0053 = 15.
                    strSQL = "UPDATE HENY051 SET "
                    strSQL += " H0013 =  " & (P0011 + P0012)

                    strSQL += ",H0023 =  " & (P0021 + P0022)

                    strSQL += ",H0033 =  " & (P0031 + P0032)

                    strSQL += ",H0043 =  " & (P0041 + P0042)
                    strSQL += ",H0051 =  " & (D0041)
                    strSQL += ",H0052 =  " & (D0042)
                    strSQL += ",H0053 =  " & (D0041 + D0042)

                    strSQL += ",H0063 =  " & (P0061 + P0062)

                    strSQL += ",H0073 =  " & (P0071 + P0072)

                    strSQL += ",H0083 =  " & (P0081 + P0082)

                    strSQL += ",H0093 =  " & (P0091 + P0092)

                    strSQL += ",H0103 =  " & (P0101 + P0102)

                    strSQL += ",H0113 =  " & (P0111 + P0112)

                    strSQL += ",H0123 =  " & (P0121 + P0122)

                    strSQL += ",H0133 =  " & (P0131 + P0132)
                    strSQL += ",H0141 =  " & (D0071)
                    strSQL += ",H0142 =  " & (D0072)
                    strSQL += ",H0143 =  " & (D0071 + D0072)
                    strSQL += ",H0151 =  " & (D0141)
                    strSQL += ",H0152 =  " & (D0142)
                    strSQL += ",H0153 =  " & (D0141 + D0142)
                    ' The update is keyed on the row's own PKSEQ, so each iteration changes only
                    ' the row it just read.
                    strSQL += " where PKSEQ = " & cmd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                End While
            End If
            Return True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H04更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path.
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try
    End Function
End Class
