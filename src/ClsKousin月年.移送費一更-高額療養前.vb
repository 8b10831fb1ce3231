' Recalculates the current month's 秋田移送費 rows and creates missing 高額療養 rows for the class's
' YearMonth, PrefectureCode and InsurerNumber. 移送費一更 reads each DIV=1 row. For each one it takes
' the DIV=0 values, subtracts the summed DIV 2–4 values, derives the IK15/IK25 and IK3x columns,
' and writes the results back to that DIV=1 row. 高額療養前 inserts a blank 高額療養 row for the insurer
' only when none exists yet for the month and the given DIV. Both methods issue their writes
' through _database.ExecuteSql while the reader from ExecuteSql2 is still open. Any failure is
' rethrown with the method name prefixed.
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Returns True after every selected row has been rewritten; a failure reaches the caller as an
    ''' exception rather than as a False result.
    ''' </summary>
    Public Function 移送費一更() As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim flag As Boolean = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.IK11 as tb1_IK11"
        SQL = SQL & ",tb1.IK12 as tb1_IK12"
        SQL = SQL & ",tb1.IK13 as tb1_IK13"
        SQL = SQL & ",tb1.IK14 as tb1_IK14"
        SQL = SQL & ",tb1.IK15 as tb1_IK15"
        SQL = SQL & ",tb1.IK21 as tb1_IK21"
        SQL = SQL & ",tb1.IK22 as tb1_IK22"
        SQL = SQL & ",tb1.IK23 as tb1_IK23"
        SQL = SQL & ",tb1.IK24 as tb1_IK24"
        SQL = SQL & ",tb1.IK25 as tb1_IK25"
        SQL = SQL & ",tb1.IK31 as tb1_IK31"
        SQL = SQL & ",tb1.IK32 as tb1_IK32"
        SQL = SQL & ",tb1.IK33 as tb1_IK33"
        SQL = SQL & ",tb1.IK34 as tb1_IK34"
        SQL = SQL & ",tb1.IK35 as tb1_IK35"
        SQL = SQL & " from 秋田移送費 as tb1"
        ' YearMonth is compared as quoted text, while the two codes are inlined as bare numbers.
        SQL = SQL & " where tb1.TUKI = '" & YearMonth & "'"
        SQL = SQL & " and tb1.TCD = " & PrefectureCode.ToString()
        SQL = SQL & " and tb1.HCD = " & InsurerNumber.ToString()
        SQL = SQL & " and tb1.DIV = 1"
        SQL = SQL & ";"
        Try
            ' The i-variables end up holding the values written to the DIV=1 row, and the
            ' w-variables hold the DIV 2–4 sums. IK15 and IK25 have no w-counterpart because they
            ' are derived, not looked up.
            Dim iIK11 As Decimal
            Dim iIK12 As Decimal
            Dim iIK13 As Decimal
            Dim iIK14 As Decimal
            Dim iIK15 As Decimal
            Dim wIK11 As Decimal
            Dim wIK12 As Decimal
            Dim wIK13 As Decimal
            Dim wIK14 As Decimal

            Dim iIK21 As Decimal
            Dim iIK22 As Decimal
            Dim iIK23 As Decimal
            Dim iIK24 As Decimal
            Dim iIK25 As Decimal
            Dim wIK21 As Decimal
            Dim wIK22 As Decimal
            Dim wIK23 As Decimal
            Dim wIK24 As Decimal

            reader = _database.ExecuteSql2(SQL)
            If reader.HasRows = True Then
                While reader.Read = True

                    ' Each lookup reads one column from the DIV=0 row that shares this row's TUKI,
                    ' TCD and HCD, so the DIV=1 row's own stored IK values are never read back.
                    iIK11 = Refer2("秋田移送費", "IK11", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK12 = Refer2("秋田移送費", "IK12", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK13 = Refer2("秋田移送費", "IK13", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK14 = Refer2("秋田移送費", "IK14", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")

                    iIK21 = Refer2("秋田移送費", "IK21", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK22 = Refer2("秋田移送費", "IK22", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK23 = Refer2("秋田移送費", "IK23", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")
                    iIK24 = Refer2("秋田移送費", "IK24", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0", "")

                    ' Passing an aggregate as the column name makes Refer2 return the total of
                    ' that column across DIV 2, 3 and 4 rows for the same month and insurer.
                    wIK11 = Refer2("秋田移送費", "sum(IK11)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK12 = Refer2("秋田移送費", "sum(IK12)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK13 = Refer2("秋田移送費", "sum(IK13)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK14 = Refer2("秋田移送費", "sum(IK14)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")

                    wIK21 = Refer2("秋田移送費", "sum(IK21)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK22 = Refer2("秋田移送費", "sum(IK22)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK23 = Refer2("秋田移送費", "sum(IK23)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    wIK24 = Refer2("秋田移送費", "sum(IK24)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")

                    ' Worked example: a DIV=0 IK11 of 1000 with DIV 2–4 IK11 values summing to 300
                    ' yields 700.
                    iIK11 = iIK11 - wIK11
                    iIK12 = iIK12 - wIK12
                    iIK13 = iIK13 - wIK13
                    iIK14 = iIK14 - wIK14
                    ' IK15 comes from the already-adjusted values rather than from any stored
                    ' IK15. For example, adjusted IK12 500, IK13 200 and IK14 100 give IK15 = 200.
                    iIK15 = iIK12 - iIK13 - iIK14

                    iIK21 = iIK21 - wIK21
                    iIK22 = iIK22 - wIK22
                    iIK23 = iIK23 - wIK23
                    iIK24 = iIK24 - wIK24
                    ' IK25 follows the same rule as IK15, applied to the second group of columns.
                    iIK25 = iIK22 - iIK23 - iIK24

                    ' Reusing SQL is harmless here because the select has already been executed
                    ' and its reader is independent of this string.
                    SQL = "UPDATE 秋田移送費 SET "
                    SQL = SQL & " IK11 =  " & iIK11
                    SQL = SQL & ",IK12 =  " & iIK12
                    SQL = SQL & ",IK13 =  " & iIK13
                    SQL = SQL & ",IK14 =  " & iIK14
                    SQL = SQL & ",IK15 =  " & iIK15

                    SQL = SQL & ",IK21 =  " & iIK21
                    SQL = SQL & ",IK22 =  " & iIK22
                    SQL = SQL & ",IK23 =  " & iIK23
                    SQL = SQL & ",IK24 =  " & iIK24
                    SQL = SQL & ",IK25 =  " & iIK25

                    ' Each IK3x is the first-group value minus the matching second-group value.
                    ' For example, IK11 700 and IK21 250 give IK31 450, and IK35 is taken from the
                    ' two derived totals.
                    SQL = SQL & ",IK31 =  " & (iIK11 - iIK21)
                    SQL = SQL & ",IK32 =  " & (iIK12 - iIK22)
                    SQL = SQL & ",IK33 =  " & (iIK13 - iIK23)
                    SQL = SQL & ",IK34 =  " & (iIK14 - iIK24)
                    SQL = SQL & ",IK35 =  " & (iIK15 - iIK25)
                    ' PKSEQ restricts the update to the DIV=1 row currently being read, so the DIV
                    ' 0 and DIV 2–4 rows used as inputs stay untouched.
                    SQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' The update runs on the same _database while the reader is still being
                    ' iterated, one statement per row.
                    _database.ExecuteSql(SQL)

                End While
            End If

            flag = True
        Catch ex As Exception
            ' The inner exception is kept, and the message gains the method name so the caller can
            ' tell which step failed.
            Throw New Exception("移送費一更 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success and the failure paths.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return flag
    End Function


    ''' <summary>
    ''' Adds one blank 高額療養 row with DIV = gDIV for each 保険者マスタ row that matches the class's codes
    ''' and has no such row for YearMonth.
    ''' </summary>
    Public Function 高額療養前(gDIV As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim flag As Boolean = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & " from 保険者マスタ as tb1"
        SQL = SQL & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' The NOT EXISTS check makes repeat calls with the same gDIV insert nothing. Other DIV
        ' values for the same month are checked independently.
        SQL = SQL & " and NOT EXISTS(select TUKI from 高額療養 where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        SQL = SQL & ";"

        Try
            reader = _database.ExecuteSql2(SQL)
            If reader.HasRows = True Then
                While reader.Read = True

                    SQL = "insert into 高額療養("
                    SQL = SQL & "  NENDO"
                    SQL = SQL & " ,TUKI"
                    SQL = SQL & " ,TCD"
                    SQL = SQL & " ,HCD"
                    SQL = SQL & " ,DIV"
                    ' Format(i, "00") pads the numbers, so the column names run CHK01 through
                    ' CHK30.
                    For i As Integer = 1 To 30
                        SQL = SQL & ",CHK" & Format(i, "00")
                    Next
                    SQL = SQL & " ,SEL"
                    SQL = SQL & " ,CDATE"
                    SQL = SQL & ")"
                    SQL = SQL & " values("
                    ' NENDO is taken from FiscalYear, while TUKI uses YearMonth, so the two can
                    ' differ.
                    SQL = SQL & " '" & FiscalYear & "'"
                    SQL = SQL & ",'" & YearMonth & "'"
                    SQL = SQL & "," & reader("tb1_TCD")
                    SQL = SQL & "," & reader("tb1_HCD")
                    SQL = SQL & "," & gDIV
                    ' This loop must stay in step with the column loop above, supplying one empty
                    ' string for each of the 30 CHK columns.
                    For i As Integer = 1 To 30
                        SQL = SQL & ",''"
                    Next
                    ' SEL starts at 0 for every newly created row.
                    SQL = SQL & "," & 0
                    ' CDATE stores today's date as text. In a .NET custom format, "/" becomes the
                    ' current culture's date separator.
                    SQL = SQL & ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    SQL = SQL & ");"

                    _database.ExecuteSql(SQL)
                End While
            End If

            ' This is reached only after every missing row has been inserted, or immediately when
            ' none were missing.
            flag = True
        Catch ex As Exception
            Throw New Exception("高額療養前 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return flag
    End Function

End Class
