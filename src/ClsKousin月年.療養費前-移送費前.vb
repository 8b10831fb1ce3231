' Creates and recalculates monthly rows in 秋田療養費 and 秋田移送費 for the insurer chosen by
' PrefectureCode and InsurerNumber and the month in YearMonth. 療養費前 and 移送費前 add one row for a
' given DIV to their table, but only if the 保険者マスタ entry exists and that month, insurer and DIV
' has no row yet. 療養費一更 then rewrites each DIV 1 row of 秋田療養費 from the DIV 0 row minus the summed
' DIV 2 to 4 rows. All three build SQL from the shared class state and run it through _database.
' Each returns True on success and rethrows any error with its own name as a prefix.
Imports System.Web
Partial Public Class ClsKousin月年
    ''' <summary>
    ''' 秋田療養費前
    ''' </summary>
    Public Function 療養費前(gDIV As Integer) As Boolean
        ' strSQL first holds the lookup query and is then reused for each insert statement.
        Dim strSQL As String = ""
        Dim Dr As Odbc.OdbcDataReader = Nothing
        療養費前 = False

        strSQL = "select "
        strSQL &= " tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= " from 保険者マスタ as tb1"
        strSQL &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' The NOT EXISTS clause makes a repeat call insert nothing: if a row with this TUKI, TCD,
        ' HCD and DIV is already there, the select returns no rows. For example, calling 療養費前(1)
        ' twice for one month adds only one DIV 1 row.
        strSQL &= " and NOT EXISTS(select TUKI from 秋田療養費 where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        strSQL &= ";"
        Try
            ' The reader stays open while ExecuteSql runs each insert inside the loop.
            Dr = _database.ExecuteSql2(strSQL)
            If Dr.HasRows Then
                While Dr.Read
                    strSQL = "insert into 秋田療養費("
                    strSQL &= "  NENDO"
                    strSQL &= " ,TUKI"
                    strSQL &= " ,TCD"
                    strSQL &= " ,HCD"
                    strSQL &= " ,DIV"
                    strSQL &= " ,SEL"
                    strSQL &= " ,CDATE"
                    strSQL &= ")"
                    strSQL &= " values("
                    ' NENDO and TUKI are written as quoted strings, and CDATE as today's date in
                    ' yyyy/MM/dd form.
                    strSQL &= " '" & FiscalYear & "'"
                    strSQL &= ",'" & YearMonth & "'"
                    strSQL &= "," & Dr("tb1_TCD")
                    strSQL &= "," & Dr("tb1_HCD")
                    strSQL &= "," & gDIV
                    ' SEL always starts at 0 on a new row.
                    strSQL &= "," & 0
                    strSQL &= ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    strSQL &= ");"
                    _database.ExecuteSql(strSQL)
                End While
            End If

            療養費前 = True
        Catch ex As Exception
            ' The message keeps the method name and the original exception is kept as the inner
            ' exception. Because every failure is rethrown, a caller sees only True or an
            ' exception, never False.
            Throw New Exception("療養費前 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader whether the loop finished or threw.
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' 秋田療養費一更
    ''' </summary>
    Public Function 療養費一更() As Boolean

        Dim strSQL As String = ""
        Dim Dr As Odbc.OdbcDataReader = Nothing
        ' These hold one column each from the DIV 0 row of the same month and insurer.
        Dim vntRK71 As Decimal
        Dim vntRK72 As Decimal
        Dim vntRK73 As Decimal
        Dim vntRK74 As Decimal
        Dim vntRK171 As Decimal
        Dim vntRK172 As Decimal
        Dim vntRK173 As Decimal
        Dim vntRK174 As Decimal
        ' These hold column totals over the DIV 2, 3 and 4 rows of the same month and insurer.
        Dim vntSumRK71 As Decimal
        Dim vntSumRK72 As Decimal
        Dim vntSumRK73 As Decimal
        Dim vntSumRK74 As Decimal
        Dim vntSumRK171 As Decimal
        Dim vntSumRK172 As Decimal
        Dim vntSumRK173 As Decimal
        Dim vntSumRK174 As Decimal
        ' These are the differences written back to the DIV 1 row.
        Dim vnt1 As Decimal
        Dim vnt2 As Decimal
        Dim vnt3 As Decimal
        Dim vnt4 As Decimal
        Dim vnt2_1 As Decimal
        Dim vnt2_2 As Decimal
        Dim vnt2_3 As Decimal
        Dim vnt2_4 As Decimal
        Dim vnt2_5 As Decimal
        Dim vnt As Decimal
        療養費一更 = False

        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.RK71 as tb1_RK71"
        strSQL &= ",tb1.RK72 as tb1_RK72"
        strSQL &= ",tb1.RK73 as tb1_RK73"
        strSQL &= ",tb1.RK74 as tb1_RK74"
        strSQL &= ",tb1.RK75 as tb1_RK75"
        strSQL &= ",tb1.RK171 as tb1_RK171"
        strSQL &= ",tb1.RK172 as tb1_RK172"
        strSQL &= ",tb1.RK173 as tb1_RK173"
        strSQL &= ",tb1.RK174 as tb1_RK174"
        strSQL &= ",tb1.RK175 as tb1_RK175"
        strSQL &= ",tb1.RK271 as tb1_RK271"
        strSQL &= ",tb1.RK272 as tb1_RK272"
        strSQL &= ",tb1.RK273 as tb1_RK273"
        strSQL &= ",tb1.RK274 as tb1_RK274"
        strSQL &= ",tb1.RK275 as tb1_RK275"
        strSQL &= " from 秋田療養費 as tb1"
        ' Only DIV 1 rows are selected, so only those rows are overwritten; the DIV 0 and DIV 2 to
        ' 4 rows are only read.
        strSQL &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = 1"
        strSQL &= ";"
        Try
            Dr = _database.ExecuteSql2(strSQL)
            If Dr.HasRows Then
                While Dr.Read
                    ' Refer2 is given the table, the column and a WHERE condition. Its result is
                    ' converted to Decimal on assignment.
                    vntRK71 = Refer2("秋田療養費", "RK71", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK72 = Refer2("秋田療養費", "RK72", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK73 = Refer2("秋田療養費", "RK73", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK74 = Refer2("秋田療養費", "RK74", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK171 = Refer2("秋田療養費", "RK171", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK172 = Refer2("秋田療養費", "RK172", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK173 = Refer2("秋田療養費", "RK173", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    vntRK174 = Refer2("秋田療養費", "RK174", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV = 0", "")
                    ' The column argument is an aggregate, so Refer2 returns the total of that
                    ' column over DIV 2 through 4.
                    vntSumRK71 = Refer2("秋田療養費", "sum(RK71)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK72 = Refer2("秋田療養費", "sum(RK72)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK73 = Refer2("秋田療養費", "sum(RK73)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK74 = Refer2("秋田療養費", "sum(RK74)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK171 = Refer2("秋田療養費", "sum(RK171)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK172 = Refer2("秋田療養費", "sum(RK172)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK173 = Refer2("秋田療養費", "sum(RK173)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    vntSumRK174 = Refer2("秋田療養費", "sum(RK174)", "TUKI = '" & Dr("tb1_TUKI") & "' And TCD = " & Dr("tb1_TCD") & " And HCD = " & Dr("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    ' Worked example: with RK72 = 100 and a DIV 2 to 4 sum of 30, vnt2 = 70. With
                    ' RK73 = 20 and sum 5, vnt3 = 15. With RK74 = 10 and sum 2, vnt4 = 8.
                    vnt1 = vntRK71 - vntSumRK71
                    vnt2 = vntRK72 - vntSumRK72
                    vnt3 = vntRK73 - vntSumRK73
                    vnt4 = vntRK74 - vntSumRK74
                    ' RK75 is derived rather than read: with the numbers above it is 70 - 15 - 8 =
                    ' 47. RK71 does not enter into it.
                    vnt = vnt2 - vnt3 - vnt4
                    vnt2_1 = vntRK171 - vntSumRK171
                    vnt2_2 = vntRK172 - vntSumRK172
                    vnt2_3 = vntRK173 - vntSumRK173
                    vnt2_4 = vntRK174 - vntSumRK174
                    ' The RK17x group follows the same rule, so RK175 = RK172 - RK173 - RK174,
                    ' each taken after its DIV 2 to 4 subtraction.
                    vnt2_5 = vnt2_2 - vnt2_3 - vnt2_4
                    strSQL = "UPDATE 秋田療養費 SET "
                    strSQL &= " RK71 =  " & vnt1
                    strSQL &= ",RK72 =  " & vnt2
                    strSQL &= ",RK73 =  " & vnt3
                    strSQL &= ",RK74 =  " & vnt4
                    strSQL &= ",RK75 =  " & vnt
                    strSQL &= ",RK171 =  " & vnt2_1
                    strSQL &= ",RK172 =  " & vnt2_2
                    strSQL &= ",RK173 =  " & vnt2_3
                    strSQL &= ",RK174 =  " & vnt2_4
                    strSQL &= ",RK175 =  " & vnt2_5
                    ' In VB, subtraction binds tighter than &, so the difference is computed
                    ' before it is appended. RK27x is the first group minus the RK17x group; for
                    ' example, vnt1 = 50 and vnt2_1 = 20 give RK271 = 30.
                    strSQL &= ",RK271 =  " & vnt1 - vnt2_1
                    strSQL &= ",RK272 =  " & vnt2 - vnt2_2
                    strSQL &= ",RK273 =  " & vnt3 - vnt2_3
                    strSQL &= ",RK274 =  " & vnt4 - vnt2_4
                    strSQL &= ",RK275 =  " & vnt - vnt2_5
                    ' Matching on PKSEQ limits the update to the single DIV 1 row currently being
                    ' read.
                    strSQL += " where PKSEQ = " & Dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                End While
            End If

            療養費一更 = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the inner exception is kept, as in
            ' 療養費前.
            Throw New Exception("療養費一更 " & ex.Message, ex)
        Finally
            ' The reader is released here even when a Refer2 call or an update throws.
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' 秋田移送費前
    ''' </summary>
    Public Function 移送費前(gDIV As Integer) As Boolean
        ' The same pattern as 療養費前, but applied to 秋田移送費.
        Dim strSQL As String = ""
        Dim Dr As Odbc.OdbcDataReader = Nothing
        移送費前 = False

        strSQL = "select "
        strSQL &= " tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= " from 保険者マスタ as tb1"
        strSQL &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' The NOT EXISTS check is against 秋田移送費, so only one row per month, insurer and DIV is
        ' ever added there.
        strSQL &= " and NOT EXISTS(select TUKI from 秋田移送費 where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        strSQL &= ";"
        Try
            Dr = _database.ExecuteSql2(strSQL)
            If Dr.HasRows Then
                While Dr.Read
                    strSQL = "insert into 秋田移送費("
                    strSQL &= "  NENDO"
                    strSQL &= " ,TUKI"
                    strSQL &= " ,TCD"
                    strSQL &= " ,HCD"
                    strSQL &= " ,DIV"
                    strSQL &= " ,SEL"
                    strSQL &= " ,CDATE"
                    strSQL &= ")"
                    strSQL &= " values("
                    strSQL &= " '" & FiscalYear & "'"
                    strSQL &= ",'" & YearMonth & "'"
                    strSQL &= "," & Dr("tb1_TCD")
                    strSQL &= "," & Dr("tb1_HCD")
                    strSQL &= "," & gDIV
                    strSQL &= "," & 0
                    ' CDATE is written as today's date as text in yyyy/MM/dd form.
                    strSQL &= ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    strSQL &= ");"
                    _database.ExecuteSql(strSQL)
                End While
            End If

            移送費前 = True
        Catch ex As Exception
            ' As with the other two methods, a failure is rethrown with the method name in front,
            ' so the False return value is never seen by callers.
            Throw New Exception("移送費前 " & ex.Message, ex)
        Finally
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try
    End Function
End Class
