' Copies values from JISY07WK rows into numbered column slots of matching JISY07012 rows.
' J06011更43 reads JISY07012 rows with DIV 00, joined on NENDO, TCD and HCD to JISY07WK rows whose
' DIV is at most 7, for the current FiscalYear and PrefectureNumber. For each joined row it builds
' and runs one UPDATE keyed by PKSEQ, writing into columns whose last two digits come from
' tb2.DIV. The reader stays open while those updates run through _database, and it is disposed in
' Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the insurer filter. With 0, only rows with HCD equal to InsurerNumber match.
    ''' With 1, rows match whose 保険者マスタ entry has SEL = 1. With any other value, neither branch
    ''' holds, so no rows are read and True is returned with nothing changed.
    ''' </summary>
    Public Function J06011更43(ByVal gikbn1 As Integer) As Boolean

        Dim myreader As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim SqlStr As String

        ' The tb1_ and tb2_ aliases let the reader tell apart columns that share a name in both
        ' tables, such as DIV and NENDO.
        SqlStr = "select "
        SqlStr &= " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr &= ",tb1.NENDO as tb1_NENDO"
        SqlStr &= ",tb1.TUKI as tb1_TUKI"
        SqlStr &= ",tb1.TCD as tb1_TCD"
        SqlStr &= ",tb1.HCD as tb1_HCD"
        SqlStr &= ",tb1.DIV as tb1_DIV"
        SqlStr &= ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr &= ",tb1.J400101 as tb1_J400101"
        SqlStr &= ",tb1.J400102 as tb1_J400102"
        SqlStr &= ",tb1.J400103 as tb1_J400103"
        SqlStr &= ",tb1.J400104 as tb1_J400104"
        SqlStr &= ",tb1.J400105 as tb1_J400105"
        SqlStr &= ",tb1.J400106 as tb1_J400106"
        SqlStr &= ",tb1.J400107 as tb1_J400107"
        SqlStr &= ",tb1.J400201 as tb1_J400201"
        SqlStr &= ",tb1.J400202 as tb1_J400202"
        SqlStr &= ",tb1.J400203 as tb1_J400203"
        SqlStr &= ",tb1.J400204 as tb1_J400204"
        SqlStr &= ",tb1.J400205 as tb1_J400205"
        SqlStr &= ",tb1.J400206 as tb1_J400206"
        SqlStr &= ",tb1.J400207 as tb1_J400207"
        SqlStr &= ",tb1.J400301 as tb1_J400301"
        SqlStr &= ",tb1.J400302 as tb1_J400302"
        SqlStr &= ",tb1.J400303 as tb1_J400303"
        SqlStr &= ",tb1.J400304 as tb1_J400304"
        SqlStr &= ",tb1.J400305 as tb1_J400305"
        SqlStr &= ",tb1.J400306 as tb1_J400306"
        SqlStr &= ",tb1.J400307 as tb1_J400307"
        SqlStr &= ",tb1.J400401 as tb1_J400401"
        SqlStr &= ",tb1.J400402 as tb1_J400402"
        SqlStr &= ",tb1.J400403 as tb1_J400403"
        SqlStr &= ",tb1.J400404 as tb1_J400404"
        SqlStr &= ",tb1.J400405 as tb1_J400405"
        SqlStr &= ",tb1.J400406 as tb1_J400406"
        SqlStr &= ",tb1.J400407 as tb1_J400407"
        SqlStr &= ",tb1.J404001 as tb1_J404001"
        SqlStr &= ",tb1.J404002 as tb1_J404002"
        SqlStr &= ",tb1.J404003 as tb1_J404003"
        SqlStr &= ",tb1.J404004 as tb1_J404004"
        SqlStr &= ",tb1.J404005 as tb1_J404005"
        SqlStr &= ",tb1.J404006 as tb1_J404006"
        SqlStr &= ",tb1.J404007 as tb1_J404007"
        SqlStr &= ",tb1.J404101 as tb1_J404101"
        SqlStr &= ",tb1.J404102 as tb1_J404102"
        SqlStr &= ",tb1.J404103 as tb1_J404103"
        SqlStr &= ",tb1.J404104 as tb1_J404104"
        SqlStr &= ",tb1.J404105 as tb1_J404105"
        SqlStr &= ",tb1.J404106 as tb1_J404106"
        SqlStr &= ",tb1.J404107 as tb1_J404107"
        SqlStr &= ",tb1.J404401 as tb1_J404401"
        SqlStr &= ",tb1.J404402 as tb1_J404402"
        SqlStr &= ",tb1.J404403 as tb1_J404403"
        SqlStr &= ",tb1.J404404 as tb1_J404404"
        SqlStr &= ",tb1.J404405 as tb1_J404405"
        SqlStr &= ",tb1.J404406 as tb1_J404406"
        SqlStr &= ",tb1.J404407 as tb1_J404407"
        SqlStr &= ",tb1.J404501 as tb1_J404501"
        SqlStr &= ",tb1.J404502 as tb1_J404502"
        SqlStr &= ",tb1.J404503 as tb1_J404503"
        SqlStr &= ",tb1.J404504 as tb1_J404504"
        SqlStr &= ",tb1.J404505 as tb1_J404505"
        SqlStr &= ",tb1.J404506 as tb1_J404506"
        SqlStr &= ",tb1.J404507 as tb1_J404507"
        SqlStr &= ",tb2.DIV as tb2_DIV"
        SqlStr &= ",tb2.J0001 as tb2_J0001"
        SqlStr &= ",tb2.J0002 as tb2_J0002"
        SqlStr &= ",tb2.J0003 as tb2_J0003"
        SqlStr &= ",tb2.J0004 as tb2_J0004"
        SqlStr &= ",tb2.J0040 as tb2_J0040"
        SqlStr &= ",tb2.J0041 as tb2_J0041"
        SqlStr &= ",tb2.J0044 as tb2_J0044"
        SqlStr &= " from JISY07012 as tb1"
        SqlStr &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The subquery on 保険者マスタ is scalar, so it must yield at most one row per TCD and HCD pair
        ' or the statement fails. The tb2.DIV <= 7 limit keeps the generated column suffixes
        ' between 00 and 07.
        SqlStr &= "  where tb1.NENDO =  '" & CStr(FiscalYear) & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                & " and   " & gikbn1.ToString & " = 0)" _
                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & " and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD " _
                & " and  tb1.DIV = 00" _
                & " and tb2.DIV <= 7"


        Dim UpdSql As String
        Dim 胃カメラ更新額 As Decimal
        Dim 胃カメラ次年度金額 As Decimal

        Try
            myreader = _database.ExecuteSql2(SqlStr)
            If myreader.HasRows Then
                Do While myreader.Read
                    胃カメラ更新額 = myreader("tb2_J0041")
                    胃カメラ次年度金額 = _common.Round(myreader("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    UpdSql = "UPDATE JISY07012 SET "
                    ' Appending "" turns the field into a string for Replace. Doubling single
                    ' quotes keeps the value inside its SQL literal. The key columns are written
                    ' back with the values just read.
                    UpdSql &= " NENDO =  '" & Replace(myreader("tb1_NENDO") & "", "'", "''") & "'"
                    UpdSql &= ",TCD =  " & myreader("tb1_TCD")
                    UpdSql &= ",HCD =  " & myreader("tb1_HCD")
                    UpdSql &= ",DIV =  " & myreader("tb1_DIV")
                    UpdSql &= ",CHKKEY =  '" & Replace(myreader("tb1_CHKKEY") & "", "'", "''") & "'"

                    ' Every column name below is built from this suffix: tb2.DIV = 3 becomes "03",
                    ' targeting J400103 through J404503 of that same JISY07012 row.
                    Dim index As Integer = myreader("tb2_DIV")

                    UpdSql &= ",J4001" & index.ToString("d2") & "='" & Replace(myreader("tb2_J0001") & "", "'", "''") & "'"
                    UpdSql &= ",J4002" & index.ToString("d2") & "='" & Replace(myreader("tb2_J0002") & "", "'", "''") & "'"
                    UpdSql &= ",J4003" & index.ToString("d2") & "='" & Replace(myreader("tb2_J0003") & "", "'", "''") & "'"
                    UpdSql &= ",J4004" & index.ToString("d2") & "='" & Replace(myreader("tb2_J0004") & "", "'", "''") & "'"
                    UpdSql &= ",J4040" & index.ToString("d2") & "='" & Replace(myreader("tb2_J0040") & "", "'", "''") & "'"

                    UpdSql &= ",J4041" & index.ToString("d2") & "=" & 胃カメラ更新額
                    UpdSql &= ",J4044" & index.ToString("d2") & "=" & 胃カメラ次年度金額
                    ' J4045xx holds the product of the two amounts rounded to zero places in
                    ' ROUND_DOWN mode. For example, 1500 × 0.3333 = 499.95 gives 499.
                    UpdSql &= ",J4045" & index.ToString("d2") & "=" & _common.Round(胃カメラ更新額 * 胃カメラ次年度金額, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ confines each UPDATE to the single row this reader record came from.
                    UpdSql &= " where PKSEQ = " & myreader("tb1_PKSEQ") & ";"

                    ' Each update runs at once and independently, so an exception part way through
                    ' leaves the rows already processed updated.
                    _database.ExecuteSql(UpdSql)

                Loop
            End If

            ' True is reached only after every row is processed; failures surface as exceptions
            ' rather than a False result.
            ret = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception.
            Throw New Exception("J06011更43 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, and skips disposal when ExecuteSql2 threw before
            ' a reader was assigned.
            If myreader IsNot Nothing Then
                myreader.Dispose()
            End If
        End Try

        Return ret
    End Function

End Class
