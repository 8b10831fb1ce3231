' Recalculates figures on the HCD 999 rows of JISK04公 and JISK04B公 for the current FiscalYear and
' PrefectureNumber, using the JISY01公 row with the same NENDO, TCD and HCD. Each function opens
' one reader over the joined rows and, for each row, opens a second reader on the target row by
' PKSEQ, builds an UPDATE statement with literal values, and runs it through _database.ExecuteSql.
' The outer reader stays open while each row's statements run. Any exception is rethrown with the
' function name in front of the message.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Fills J0021–J0024, J0031–J0034 and J0101–J0104 from JISY01公 J0081–J0084, J0141–J0144 and
    ''' J0121–J0124, and sets each J0011–J0014 to the sum of its three sources. For example,
    ''' J0081=100, J0141=20 and J0121=5 give J0021=100, J0031=20, J0101=5 and J0011=125.
    ''' </summary>
    Public Function JK41公集2() As Boolean

        Dim OdbcDataReader1 As OdbcDataReader = Nothing
        Dim OdbcDataReader2 As OdbcDataReader = Nothing
        Dim bRet As Boolean = False

        Dim w_sql As String = ""
        w_sql = "select "
        w_sql &= " tb1.PKSEQ as tb1_PKSEQ"
        w_sql &= ",tb2.J0081 as tb2_J0081"
        w_sql &= ",tb2.J0082 as tb2_J0082"
        w_sql &= ",tb2.J0083 as tb2_J0083"
        w_sql &= ",tb2.J0084 as tb2_J0084"
        w_sql &= ",tb2.J0141 as tb2_J0141"
        w_sql &= ",tb2.J0142 as tb2_J0142"
        w_sql &= ",tb2.J0143 as tb2_J0143"
        w_sql &= ",tb2.J0144 as tb2_J0144"
        w_sql &= ",tb2.J0121 as tb2_J0121"
        w_sql &= ",tb2.J0122 as tb2_J0122"
        w_sql &= ",tb2.J0123 as tb2_J0123"
        w_sql &= ",tb2.J0124 as tb2_J0124"
        w_sql &= " from JISK04公 as tb1"
        ' The join keys are repeated in the WHERE clause. FiscalYear is quoted as text,
        ' PrefectureNumber is inserted unquoted, and HCD is fixed at 999, so only the 999 rows are
        ' touched.
        w_sql &= " inner join JISY01公 as tb2 on tb1.NENDO = " & " tb2.NENDO" & " and tb1.TCD = " & " tb2.TCD" & " and tb1.HCD = " & " tb2.HCD"
        w_sql &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'  " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " tb1.HCD = 999 and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD"

        Try

            OdbcDataReader1 = _database.ExecuteSql2(w_sql)
            ' With no matching rows the loop is skipped, nothing is updated, and the function
            ' still returns True.
            If (OdbcDataReader1.HasRows = True) Then
                Do Until OdbcDataReader1.Read() = False
                    w_sql = "select "
                    w_sql &= " tb1.NENDO as tb1_NENDO"
                    w_sql &= ",tb1.TUKI as tb1_TUKI"
                    w_sql &= ",tb1.TCD as tb1_TCD"
                    w_sql &= ",tb1.HCD as tb1_HCD"
                    w_sql &= ",tb1.DIV as tb1_DIV"
                    w_sql &= ",tb1.CHKKEY as tb1_CHKKEY"
                    w_sql &= ",tb1.J0002 as tb1_J0002"
                    w_sql &= ",tb1.J0003 as tb1_J0003"
                    w_sql &= ",tb1.J0004 as tb1_J0004"
                    w_sql &= ",tb1.J0011 as tb1_J0011"
                    w_sql &= ",tb1.J0012 as tb1_J0012"
                    w_sql &= ",tb1.J0013 as tb1_J0013"
                    w_sql &= ",tb1.J0014 as tb1_J0014"
                    w_sql &= ",tb1.J0021 as tb1_J0021"
                    w_sql &= ",tb1.J0022 as tb1_J0022"
                    w_sql &= ",tb1.J0023 as tb1_J0023"
                    w_sql &= ",tb1.J0024 as tb1_J0024"
                    w_sql &= ",tb1.J0031 as tb1_J0031"
                    w_sql &= ",tb1.J0032 as tb1_J0032"
                    w_sql &= ",tb1.J0033 as tb1_J0033"
                    w_sql &= ",tb1.J0034 as tb1_J0034"
                    w_sql &= ",tb1.J0101 as tb1_J0101"
                    w_sql &= ",tb1.J0102 as tb1_J0102"
                    w_sql &= ",tb1.J0103 as tb1_J0103"
                    w_sql &= ",tb1.J0104 as tb1_J0104"
                    w_sql &= ",tb1.J0151 as tb1_J0151"
                    w_sql &= ",tb1.J0152 as tb1_J0152"
                    w_sql &= ",tb1.J0153 as tb1_J0153"
                    w_sql &= ",tb1.J0154 as tb1_J0154"
                    w_sql &= ",tb1.SEL as tb1_SEL"
                    w_sql &= ",tb1.CDATE as tb1_CDATE"
                    w_sql &= " from JISK04公 as tb1"
                    ' The row is selected again by the PKSEQ of the current outer row. The result
                    ' of Read is not checked, and no column of this reader is used before it is
                    ' disposed.
                    w_sql += " where PKSEQ = " & OdbcDataReader1("tb1_PKSEQ") & ";"
                    OdbcDataReader2 = _database.ExecuteSql2(w_sql)
                    OdbcDataReader2.Read()
                    ' Each value is converted implicitly from Object to Decimal. A NULL column
                    ' (DBNull) makes the conversion throw, and the Catch block wraps that
                    ' exception.
                    Dim t0081 As Decimal = OdbcDataReader1("tb2_J0081")
                    Dim t0082 As Decimal = OdbcDataReader1("tb2_J0082")
                    Dim t0083 As Decimal = OdbcDataReader1("tb2_J0083")
                    Dim t0084 As Decimal = OdbcDataReader1("tb2_J0084")
                    Dim t0141 As Decimal = OdbcDataReader1("tb2_J0141")
                    Dim t0142 As Decimal = OdbcDataReader1("tb2_J0142")
                    Dim t0143 As Decimal = OdbcDataReader1("tb2_J0143")
                    Dim t0144 As Decimal = OdbcDataReader1("tb2_J0144")
                    Dim t0121 As Decimal = OdbcDataReader1("tb2_J0121")
                    Dim t0122 As Decimal = OdbcDataReader1("tb2_J0122")
                    Dim t0123 As Decimal = OdbcDataReader1("tb2_J0123")
                    Dim t0124 As Decimal = OdbcDataReader1("tb2_J0124")
                    w_sql = "UPDATE JISK04公 SET "
                    ' In Visual Basic `+` binds tighter than `&`, so the three Decimals are added
                    ' before the total is appended to the SQL text.
                    w_sql &= " J0011 =  " & t0081 + t0141 + t0121
                    w_sql &= ",J0012 =  " & t0082 + t0142 + t0122
                    w_sql &= ",J0013 =  " & t0083 + t0143 + t0123
                    w_sql &= ",J0014 =  " & t0084 + t0144 + t0124
                    w_sql &= ",J0021 =  " & t0081
                    w_sql &= ",J0022 =  " & t0082
                    w_sql &= ",J0023 =  " & t0083
                    w_sql &= ",J0024 =  " & t0084
                    w_sql &= ",J0031 =  " & t0141
                    w_sql &= ",J0032 =  " & t0142
                    w_sql &= ",J0033 =  " & t0143
                    w_sql &= ",J0034 =  " & t0144
                    w_sql &= ",J0101 =  " & t0121
                    w_sql &= ",J0102 =  " & t0122
                    w_sql &= ",J0103 =  " & t0123
                    w_sql &= ",J0104 =  " & t0124
                    ' The inner reader is closed before the UPDATE runs. The Finally block
                    ' disposes it again.
                    OdbcDataReader2.Dispose()
                    ' The WHERE clause is appended only now, after the SET list, and uses the
                    ' outer reader's PKSEQ so the update hits the row that was re-selected.
                    w_sql += " where PKSEQ = " & OdbcDataReader1("tb1_PKSEQ") & ";"

                    ' One UPDATE runs per matched row, while OdbcDataReader1 is still open.
                    _database.ExecuteSql(w_sql)
                Loop
            End If
            bRet = True
        Catch ex As Exception
            ' The original exception is kept as InnerException. The function name is prefixed so
            ' the caller can tell which step failed.
            Throw New Exception("JK41公集2 " & ex.Message, ex)
        Finally
            ' Both readers are disposed on success and on failure. A reader that was never
            ' assigned is still Nothing and is skipped.
            If OdbcDataReader2 IsNot Nothing Then
                OdbcDataReader2.Dispose()
            End If
            If OdbcDataReader1 IsNot Nothing Then
                OdbcDataReader1.Dispose()
            End If
        End Try

        ' The value is True whenever the function returns normally, because every failure leaves
        ' by the rethrow.
        JK41公集2 = bRet
    End Function

    ''' <summary>
    ''' Works like JK41公集2 against JISK04B公 but with a different column mapping. J0011 gets JISY01公
    ''' J0061 + J0065, and J0012, J0081, J0082, J0061 and J0062 are copied from J0081, J0063, J0141,
    ''' J0064 and J0121.
    ''' </summary>
    Public Function JK41B公集2() As Boolean
        Dim OdbcDataReader1 As OdbcDataReader = Nothing
        Dim OdbcDataReader2 As OdbcDataReader = Nothing
        Dim bRet As Boolean = False

        Dim w_sql As String = ""
        w_sql = "select "
        w_sql &= " tb1.PKSEQ as tb1_PKSEQ"
        w_sql &= ",tb2.J0061 as tb2_J0061"
        w_sql &= ",tb2.J0065 as tb2_J0065"
        w_sql &= ",tb2.J0081 as tb2_J0081"
        w_sql &= ",tb2.J0063 as tb2_J0063"
        w_sql &= ",tb2.J0141 as tb2_J0141"
        w_sql &= ",tb2.J0064 as tb2_J0064"
        w_sql &= ",tb2.J0121 as tb2_J0121"
        w_sql &= " from JISK04B公 as tb1"
        w_sql &= " inner join JISY01公 as tb2 on tb1.NENDO = " & " tb2.NENDO" & " and tb1.TCD = " & " tb2.TCD" & " and tb1.HCD = " & " tb2.HCD"
        ' The filter is the same as in JK41公集2: this fiscal year and prefecture, with HCD 999
        ' only.
        w_sql &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'  " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " tb1.HCD = 999 and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD"

        Try

            OdbcDataReader1 = _database.ExecuteSql2(w_sql)
            If (OdbcDataReader1.HasRows = True) Then
                Do Until OdbcDataReader1.Read() = False
                    w_sql = "select "
                    w_sql &= " tb1.NENDO as tb1_NENDO"
                    w_sql &= ",tb1.TUKI as tb1_TUKI"
                    w_sql &= ",tb1.TCD as tb1_TCD"
                    w_sql &= ",tb1.HCD as tb1_HCD"
                    w_sql &= ",tb1.DIV as tb1_DIV"
                    w_sql &= ",tb1.CHKKEY as tb1_CHKKEY"
                    w_sql &= ",tb1.J0011 as tb1_J0011"
                    w_sql &= ",tb1.J0012 as tb1_J0012"
                    w_sql &= ",tb1.J0021 as tb1_J0021"
                    w_sql &= ",tb1.J0071 as tb1_J0071"
                    w_sql &= ",tb1.J0072 as tb1_J0072"
                    w_sql &= ",tb1.J0081 as tb1_J0081"
                    w_sql &= ",tb1.J0082 as tb1_J0082"
                    w_sql &= ",tb1.J0061 as tb1_J0061"
                    w_sql &= ",tb1.J0062 as tb1_J0062"
                    w_sql &= ",tb1.SEL as tb1_SEL"
                    w_sql &= ",tb1.CDATE as tb1_CDATE"
                    w_sql &= " from JISK04B公 as tb1"
                    w_sql += " where PKSEQ = " & OdbcDataReader1("tb1_PKSEQ") & ";"
                    OdbcDataReader2 = _database.ExecuteSql2(w_sql)
                    ' As in JK41公集2, this reader's row is not used before the reader is disposed.
                    OdbcDataReader2.Read()
                    w_sql = "UPDATE JISK04B公 SET "
                    ' Both operands are Object, so the addition is late-bound and its result
                    ' follows the runtime types of the two column values. `+` still runs before
                    ' `&`.
                    w_sql += " J0011 =  " & OdbcDataReader1("tb2_J0061") + OdbcDataReader1("tb2_J0065")
                    w_sql += ",J0012 =  " & OdbcDataReader1("tb2_J0081")
                    ' The Refer2 filters use FiscalYear, PrefectureNumber and InsurerNumber rather
                    ' than any value from the current row. All rows in this loop therefore receive
                    ' the same J0021, J0071 and J0072. The DIV filter applies only to the JISY10公
                    ' lookup.
                    w_sql &= ",J0021 =  " & Refer2("JISY10公", "J0082", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber & " And DIV = 00", "")
                    w_sql &= ",J0071 =  " & Refer2("JISY07001C公", "J5313", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    w_sql &= ",J0072 =  " & Refer2("JISY07001C公", "J5303", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    ' These four columns are plain copies from the joined JISY01公 row, with no
                    ' conversion in between.
                    w_sql += ",J0081 =  " & OdbcDataReader1("tb2_J0063")
                    w_sql += ",J0082 =  " & OdbcDataReader1("tb2_J0141")
                    w_sql += ",J0061 =  " & OdbcDataReader1("tb2_J0064")
                    w_sql += ",J0062 =  " & OdbcDataReader1("tb2_J0121")
                    OdbcDataReader2.Dispose()
                    ' The statement is finished with the outer row's PKSEQ, after the inner reader
                    ' is already closed.
                    w_sql += " where PKSEQ = " & OdbcDataReader1("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs immediately, so rows already processed stay changed
                    ' if a later row throws.
                    _database.ExecuteSql(w_sql)
                Loop
            End If
            bRet = True
        Catch ex As Exception
            ' The exception is wrapped in the same way as in JK41公集2, with this function's name as
            ' the prefix.
            Throw New Exception("JK41B公集2 " & ex.Message, ex)
        Finally
            ' Cleanup is the same as in JK41公集2: the inner reader may be disposed a second time
            ' here.
            If OdbcDataReader2 IsNot Nothing Then
                OdbcDataReader2.Dispose()
            End If
            If OdbcDataReader1 IsNot Nothing Then
                OdbcDataReader1.Dispose()
            End If
        End Try

        ' Returns True after a complete pass. Failures never reach this line, because they
        ' propagate as exceptions.
        JK41B公集2 = bRet
    End Function
End Class
