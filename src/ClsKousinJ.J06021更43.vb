' Copies values from the work table JISY07WK into the matching JISY07022 rows for the current
' FiscalYear and PrefectureNumber. Each JISY07022 row with DIV 00 is joined on NENDO, TCD and HCD
' to work rows with DIV up to 7. For each joined pair, one UPDATE writes the work values into the
' JISY07022 columns whose two-digit suffix equals the work row's DIV. The updates are issued one
' by one while the select reader is still open.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Math
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the scope of the update. 0 limits it to InsurerNumber, and 1 takes every HCD
    ''' whose 保険者マスタ SEL is 1. Any other value makes both branches false, so no rows are selected.
    ''' </summary>
    Public Function J06021更43(gikbn1 As Integer) As Boolean

        Dim ds As Odbc.OdbcDataReader = Nothing
        Dim blnRet As Boolean = False

        Dim sqlstr As String

        'JISY07022からNENDO, TCDでデータを取得
        sqlstr = "select "
        ' The tb1_ and tb2_ prefixes keep the columns the two tables share, such as DIV, apart in
        ' the reader.
        sqlstr &= " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr &= ",tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.DIV as tb1_DIV"
        sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr &= ",tb1.J400101 as tb1_J400101"
        sqlstr &= ",tb1.J400102 as tb1_J400102"
        sqlstr &= ",tb1.J400103 as tb1_J400103"
        sqlstr &= ",tb1.J400104 as tb1_J400104"
        sqlstr &= ",tb1.J400105 as tb1_J400105"
        sqlstr &= ",tb1.J400106 as tb1_J400106"
        sqlstr &= ",tb1.J400107 as tb1_J400107"
        sqlstr &= ",tb1.J400201 as tb1_J400201"
        sqlstr &= ",tb1.J400202 as tb1_J400202"
        sqlstr &= ",tb1.J400203 as tb1_J400203"
        sqlstr &= ",tb1.J400204 as tb1_J400204"
        sqlstr &= ",tb1.J400205 as tb1_J400205"
        sqlstr &= ",tb1.J400206 as tb1_J400206"
        sqlstr &= ",tb1.J400207 as tb1_J400207"
        sqlstr &= ",tb1.J400301 as tb1_J400301"
        sqlstr &= ",tb1.J400302 as tb1_J400302"
        sqlstr &= ",tb1.J400303 as tb1_J400303"
        sqlstr &= ",tb1.J400304 as tb1_J400304"
        sqlstr &= ",tb1.J400305 as tb1_J400305"
        sqlstr &= ",tb1.J400306 as tb1_J400306"
        sqlstr &= ",tb1.J400307 as tb1_J400307"
        sqlstr &= ",tb1.J400401 as tb1_J400401"
        sqlstr &= ",tb1.J400402 as tb1_J400402"
        sqlstr &= ",tb1.J400403 as tb1_J400403"
        sqlstr &= ",tb1.J400404 as tb1_J400404"
        sqlstr &= ",tb1.J400405 as tb1_J400405"
        sqlstr &= ",tb1.J400406 as tb1_J400406"
        sqlstr &= ",tb1.J400407 as tb1_J400407"
        sqlstr &= ",tb1.J404001 as tb1_J404001"
        sqlstr &= ",tb1.J404002 as tb1_J404002"
        sqlstr &= ",tb1.J404003 as tb1_J404003"
        sqlstr &= ",tb1.J404004 as tb1_J404004"
        sqlstr &= ",tb1.J404005 as tb1_J404005"
        sqlstr &= ",tb1.J404006 as tb1_J404006"
        sqlstr &= ",tb1.J404007 as tb1_J404007"
        sqlstr &= ",tb1.J404101 as tb1_J404101"
        sqlstr &= ",tb1.J404102 as tb1_J404102"
        sqlstr &= ",tb1.J404103 as tb1_J404103"
        sqlstr &= ",tb1.J404104 as tb1_J404104"
        sqlstr &= ",tb1.J404105 as tb1_J404105"
        sqlstr &= ",tb1.J404106 as tb1_J404106"
        sqlstr &= ",tb1.J404107 as tb1_J404107"
        sqlstr &= ",tb1.J404401 as tb1_J404401"
        sqlstr &= ",tb1.J404402 as tb1_J404402"
        sqlstr &= ",tb1.J404403 as tb1_J404403"
        sqlstr &= ",tb1.J404404 as tb1_J404404"
        sqlstr &= ",tb1.J404405 as tb1_J404405"
        sqlstr &= ",tb1.J404406 as tb1_J404406"
        sqlstr &= ",tb1.J404407 as tb1_J404407"
        sqlstr &= ",tb1.J404501 as tb1_J404501"
        sqlstr &= ",tb1.J404502 as tb1_J404502"
        sqlstr &= ",tb1.J404503 as tb1_J404503"
        sqlstr &= ",tb1.J404504 as tb1_J404504"
        sqlstr &= ",tb1.J404505 as tb1_J404505"
        sqlstr &= ",tb1.J404506 as tb1_J404506"
        sqlstr &= ",tb1.J404507 as tb1_J404507"

        sqlstr &= ",tb2.DIV as tb2_DIV"
        sqlstr &= ",tb2.J0001 as tb2_J0001"
        sqlstr &= ",tb2.J0002 as tb2_J0002"
        sqlstr &= ",tb2.J0003 as tb2_J0003"
        sqlstr &= ",tb2.J0004 as tb2_J0004"
        sqlstr &= ",tb2.J0040 as tb2_J0040"
        sqlstr &= ",tb2.J0041 as tb2_J0041"
        sqlstr &= ",tb2.J0044 as tb2_J0044"
        sqlstr &= " from JISY07022 as tb1"
        sqlstr &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 0 the text becomes "0 = 0" in the first branch and "0 = 1" in the second,
        ' so only HCD = InsurerNumber qualifies. With gikbn1 = 1 the branches swap. FiscalYear is
        ' quoted as text, while the numbers are inlined unquoted.
        sqlstr &= "  where tb1.NENDO =  '" & FiscalYear & "' " & _
            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
            " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
            " and   " & gikbn1.ToString & " = 0) or ( " & _
            "(select SEL from 保険者マスタ where " & _
            " TCD = tb1.TCD " & _
            " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO " & _
            " and  tb1.TCD = tb2.TCD " & _
            " and  tb1.HCD = tb2.HCD " & _
            " and  tb1.DIV = 00 and tb2.DIV <= 7"
        Try

            ds = _database.ExecuteSql2(sqlstr)
            ' When nothing matches, the loop is skipped and the method still returns True.
            If ds.HasRows = True Then

                While (ds.Read() = True)

                    ' rate1 is used as stored, while rate2 is rounded to 4 decimal places with
                    ' ROUND_OFF before it is used or written.
                    Dim rate1 As Decimal = ds("tb2_J0041")
                    Dim rate2 As Decimal = _common.Round(ds("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    ' UPDATEコマンド発行
                    sqlstr = "UPDATE JISY07022 SET "
                    ' The key columns are set back to their own read values. Apostrophes are
                    ' doubled for the SQL literal, and & "" turns a null into an empty string.
                    sqlstr &= " NENDO =  '" & Replace(ds("tb1_NENDO") & "", "'", "''") & "'"
                    sqlstr &= ",TCD =  " & ds("tb1_TCD")
                    sqlstr &= ",HCD =  " & ds("tb1_HCD")
                    sqlstr &= ",DIV =  " & ds("tb1_DIV")
                    sqlstr &= ",CHKKEY =  '" & Replace(ds("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' n picks the target column set. For example, work DIV 3 formats with "d2" as
                    ' "03", so J4001 becomes J400103, J4041 becomes J404103, and so on.
                    Dim n As Integer = ds("tb2_DIV")
                    sqlstr &= ",J4001" & n.ToString("d2") & "='" & Replace(ds("tb2_J0001") & "", "'", "''") & "'"
                    sqlstr &= ",J4002" & n.ToString("d2") & "='" & Replace(ds("tb2_J0002") & "", "'", "''") & "'"
                    sqlstr &= ",J4003" & n.ToString("d2") & "='" & Replace(ds("tb2_J0003") & "", "'", "''") & "'"
                    sqlstr &= ",J4004" & n.ToString("d2") & "='" & Replace(ds("tb2_J0004") & "", "'", "''") & "'"
                    sqlstr &= ",J4040" & n.ToString("d2") & "='" & Replace(ds("tb2_J0040") & "", "'", "''") & "'"
                    sqlstr &= ",J4041" & n.ToString("d2") & "=" & rate1
                    sqlstr &= ",J4044" & n.ToString("d2") & "=" & rate2
                    ' The stored product is rate1 times rate2, rounded down to 0 decimals. For
                    ' example, 1500 × 0.0825 = 123.75, which is written as 123.
                    sqlstr &= ",J4045" & n.ToString("d2") & "=" & _common.Round(rate1 * rate2, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ pins the single tb1 row. A tb1 row that joins to several work rows
                    ' with different DIVs is updated once per work row, and each update fills a
                    ' different suffix set.
                    sqlstr &= " where PKSEQ = " & ds("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sqlstr)
                End While

            End If
            ' Failures are rethrown, so any normal return yields True.
            blnRet = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06021更43 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If ds IsNot Nothing Then
                ds.Dispose()
            End If
        End Try

        Return blnRet

    End Function

End Class
