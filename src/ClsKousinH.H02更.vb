' Recomputes yearly totals and monthly averages on HENY02 rows. One select picks the rows for the
' class's FiscalYear and PrefectureNumber. Each row's twelve monthly column pairs are then summed
' and written back to that row through a separate update keyed on PKSEQ, issued while the reader
' is still open. FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper are all
' read from the class.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 chooses the row set: 0 limits it to InsurerNumber, and 1 takes every insurer whose
    ''' 保険者マスタ row has SEL = 1. Any other value matches no row, so nothing is updated and True is
    ''' still returned.
    ''' </summary>
    Public Function H02更(gikbn1 As Integer) As Boolean
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim myRet As Boolean = False
        Dim mySQL As String

        mySQL = "select "
        mySQL += " tb1.PKSEQ as tb1_PKSEQ"
        mySQL += ",tb1.NENDO as tb1_NENDO"
        mySQL += ",tb1.TUKI as tb1_TUKI"
        mySQL += ",tb1.TCD as tb1_TCD"
        mySQL += ",tb1.HCD as tb1_HCD"
        mySQL += ",tb1.DIV as tb1_DIV"
        mySQL += ",tb1.CHKKEY as tb1_CHKKEY"
        mySQL += ",tb1.H0011 as tb1_H0011"
        mySQL += ",tb1.H0012 as tb1_H0012"
        mySQL += ",tb1.H0021 as tb1_H0021"
        mySQL += ",tb1.H0022 as tb1_H0022"
        mySQL += ",tb1.H0031 as tb1_H0031"
        mySQL += ",tb1.H0032 as tb1_H0032"
        mySQL += ",tb1.H0041 as tb1_H0041"
        mySQL += ",tb1.H0042 as tb1_H0042"
        mySQL += ",tb1.H0051 as tb1_H0051"
        mySQL += ",tb1.H0052 as tb1_H0052"
        mySQL += ",tb1.H0061 as tb1_H0061"
        mySQL += ",tb1.H0062 as tb1_H0062"
        mySQL += ",tb1.H0071 as tb1_H0071"
        mySQL += ",tb1.H0072 as tb1_H0072"
        mySQL += ",tb1.H0081 as tb1_H0081"
        mySQL += ",tb1.H0082 as tb1_H0082"
        mySQL += ",tb1.H0091 as tb1_H0091"
        mySQL += ",tb1.H0092 as tb1_H0092"
        mySQL += ",tb1.H0101 as tb1_H0101"
        mySQL += ",tb1.H0102 as tb1_H0102"
        mySQL += ",tb1.H0111 as tb1_H0111"
        mySQL += ",tb1.H0112 as tb1_H0112"
        mySQL += ",tb1.H0121 as tb1_H0121"
        mySQL += ",tb1.H0122 as tb1_H0122"
        mySQL += ",tb1.H0131 as tb1_H0131"
        mySQL += ",tb1.H0132 as tb1_H0132"
        mySQL += ",tb1.H0141 as tb1_H0141"
        mySQL += ",tb1.H0142 as tb1_H0142"
        mySQL += " from HENY02 as tb1"
        ' Both branches also require HCD between 300 and 887, so an InsurerNumber outside that
        ' range selects nothing. FiscalYear is compared as a quoted string, while the codes are
        ' compared as numbers.
        mySQL += " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) " & " and  tb1.HCD between 300 and 887 "

        Try
            DR = _database.ExecuteSql2(mySQL)
            ' With no matching rows the loop is skipped and the method still reports success.
            If DR.HasRows = True Then
                Do Until DR.Read = False
                    Dim w11 As Decimal = DR("tb1_H0011")
                    Dim w12 As Decimal = DR("tb1_H0012")
                    Dim w21 As Decimal = DR("tb1_H0021")
                    Dim w22 As Decimal = DR("tb1_H0022")
                    Dim w31 As Decimal = DR("tb1_H0031")
                    Dim w32 As Decimal = DR("tb1_H0032")
                    Dim w41 As Decimal = DR("tb1_H0041")
                    Dim w42 As Decimal = DR("tb1_H0042")
                    Dim w51 As Decimal = DR("tb1_H0051")
                    Dim w52 As Decimal = DR("tb1_H0052")
                    Dim w61 As Decimal = DR("tb1_H0061")
                    Dim w62 As Decimal = DR("tb1_H0062")
                    Dim w71 As Decimal = DR("tb1_H0071")
                    Dim w72 As Decimal = DR("tb1_H0072")
                    Dim w81 As Decimal = DR("tb1_H0081")
                    Dim w82 As Decimal = DR("tb1_H0082")
                    Dim w91 As Decimal = DR("tb1_H0091")
                    Dim w92 As Decimal = DR("tb1_H0092")
                    Dim w101 As Decimal = DR("tb1_H0101")
                    Dim w102 As Decimal = DR("tb1_H0102")
                    Dim w111 As Decimal = DR("tb1_H0111")
                    Dim w112 As Decimal = DR("tb1_H0112")
                    Dim w121 As Decimal = DR("tb1_H0121")
                    Dim w122 As Decimal = DR("tb1_H0122")

                    ' s1 adds the columns ending in 1 for periods 001 to 012, and s2 adds those
                    ' ending in 2. For example, twelve values of 100 give s1 = 1200.
                    Dim s1 As Decimal = w11 + w21 + w31 + w41 + w51 + w61 + w71 + w81 + w91 + w101 + w111 + w121
                    Dim s2 As Decimal = w12 + w22 + w32 + w42 + w52 + w62 + w72 + w82 + w92 + w102 + w112 + w122
                    mySQL = "UPDATE HENY02 SET "
                    mySQL += " H0131 =  " & s1
                    mySQL += ",H0132 =  " & s2
                    ' Each total is divided by 12 and passed to Round with ROUND_DOWN at 0 places.
                    ' So s1 = 1200 gives 100, and s1 = 1000 gives 83.33... before rounding.
                    mySQL += ",H0141 =  " & _commonHelper.Round(s1 / 12, 0, enmRoundType.ROUND_DOWN)
                    mySQL += ",H0142 =  " & _commonHelper.Round(s2 / 12, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ comes from the row just read, so each update touches only that row.
                    mySQL += " where PKSEQ = " & DR("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(mySQL)
                Loop
            End If
            myRet = True

        Catch ex As Exception
            ' Any failure, in the select or in one of the updates, is rethrown with the method
            ' name prefixed and the original as inner exception. Updates already executed stay in
            ' place, since this method issues no rollback.
            Throw New Exception("H02更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and failure paths. DR stays Nothing if
            ' ExecuteSql2 throws.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try
        Return myRet
    End Function
End Class
