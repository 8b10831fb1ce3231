' Clears and then refills the per-division result columns of JISY07002B for the class's current
' fiscal year and prefecture. J06006更42 finds the target rows and sets the nine column sets
' (suffixes 01 to 09) to '' for text and 0 for numbers. J06006更43 joins the same rows with
' JISY07WK and copies each work row's values into the column set named by its DIV. Both pick rows
' with the same filter, built from FiscalYear, PrefectureNumber, InsurerNumber and the gikbn1
' argument, then send one UPDATE per row keyed by PKSEQ through _database. J06006更43 writes only
' the sets whose DIV appears in JISY07WK, so sets for other divisions keep their old values unless
' J06006更42 has cleared them.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '更新,追加,削除処理用クラス

    Public Function J06006更42(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever returned a reader
        ' before disposing it.
        Dim rs As OdbcDataReader = Nothing
        ' Set to True only after the loop ends, so the method returns True whenever it returns,
        ' including when no rows match. Failures are rethrown and never reach the return.
        Dim rtn As Boolean = False
        Dim sql As String

        ' Builds the query that picks the rows to clear; the loop below uses each row's tb1_PKSEQ
        ' as the key of its UPDATE.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"		        'シーケンス番号
        sql += ",tb1.NENDO as tb1_NENDO"		        '処理年度
        sql += ",tb1.TUKI as tb1_TUKI"		        '処理月
        sql += ",tb1.TCD as tb1_TCD"		        '都道府県番号
        sql += ",tb1.HCD as tb1_HCD"		        '保健者番号
        sql += ",tb1.DIV as tb1_DIV"		        '集計対象
        sql += ",tb1.CHKKEY as tb1_CHKKEY"		        'ﾁｪｯｸKEY
        sql += ",tb1.J400101 as tb1_J400101"
        sql += ",tb1.J400102 as tb1_J400102"
        sql += ",tb1.J400103 as tb1_J400103"
        sql += ",tb1.J400104 as tb1_J400104"
        sql += ",tb1.J400105 as tb1_J400105"
        sql += ",tb1.J400106 as tb1_J400106"
        sql += ",tb1.J400107 as tb1_J400107"
        sql += ",tb1.J400108 as tb1_J400108"
        sql += ",tb1.J400109 as tb1_J400109"
        sql += ",tb1.J400201 as tb1_J400201"
        sql += ",tb1.J400202 as tb1_J400202"
        sql += ",tb1.J400203 as tb1_J400203"
        sql += ",tb1.J400204 as tb1_J400204"
        sql += ",tb1.J400205 as tb1_J400205"
        sql += ",tb1.J400206 as tb1_J400206"
        sql += ",tb1.J400207 as tb1_J400207"
        sql += ",tb1.J400208 as tb1_J400208"
        sql += ",tb1.J400209 as tb1_J400209"
        sql += ",tb1.J400301 as tb1_J400301"
        sql += ",tb1.J400302 as tb1_J400302"
        sql += ",tb1.J400303 as tb1_J400303"
        sql += ",tb1.J400304 as tb1_J400304"
        sql += ",tb1.J400305 as tb1_J400305"
        sql += ",tb1.J400306 as tb1_J400306"
        sql += ",tb1.J400307 as tb1_J400307"
        sql += ",tb1.J400308 as tb1_J400308"
        sql += ",tb1.J400309 as tb1_J400309"
        sql += ",tb1.J400401 as tb1_J400401"
        sql += ",tb1.J400402 as tb1_J400402"
        sql += ",tb1.J400403 as tb1_J400403"
        sql += ",tb1.J400404 as tb1_J400404"
        sql += ",tb1.J400405 as tb1_J400405"
        sql += ",tb1.J400406 as tb1_J400406"
        sql += ",tb1.J400407 as tb1_J400407"
        sql += ",tb1.J400408 as tb1_J400408"
        sql += ",tb1.J400409 as tb1_J400409"
        sql += ",tb1.J404001 as tb1_J404001"
        sql += ",tb1.J404002 as tb1_J404002"
        sql += ",tb1.J404003 as tb1_J404003"
        sql += ",tb1.J404004 as tb1_J404004"
        sql += ",tb1.J404005 as tb1_J404005"
        sql += ",tb1.J404006 as tb1_J404006"
        sql += ",tb1.J404007 as tb1_J404007"
        sql += ",tb1.J404008 as tb1_J404008"
        sql += ",tb1.J404009 as tb1_J404009"
        sql += ",tb1.J404101 as tb1_J404101"
        sql += ",tb1.J404102 as tb1_J404102"
        sql += ",tb1.J404103 as tb1_J404103"
        sql += ",tb1.J404104 as tb1_J404104"
        sql += ",tb1.J404105 as tb1_J404105"
        sql += ",tb1.J404106 as tb1_J404106"
        sql += ",tb1.J404107 as tb1_J404107"
        sql += ",tb1.J404108 as tb1_J404108"
        sql += ",tb1.J404109 as tb1_J404109"
        sql += ",tb1.J404401 as tb1_J404401"
        sql += ",tb1.J404402 as tb1_J404402"
        sql += ",tb1.J404403 as tb1_J404403"
        sql += ",tb1.J404404 as tb1_J404404"
        sql += ",tb1.J404405 as tb1_J404405"
        sql += ",tb1.J404406 as tb1_J404406"
        sql += ",tb1.J404407 as tb1_J404407"
        sql += ",tb1.J404408 as tb1_J404408"
        sql += ",tb1.J404409 as tb1_J404409"
        sql += ",tb1.J404501 as tb1_J404501"
        sql += ",tb1.J404502 as tb1_J404502"
        sql += ",tb1.J404503 as tb1_J404503"
        sql += ",tb1.J404504 as tb1_J404504"
        sql += ",tb1.J404505 as tb1_J404505"
        sql += ",tb1.J404506 as tb1_J404506"
        sql += ",tb1.J404507 as tb1_J404507"
        sql += ",tb1.J404508 as tb1_J404508"
        sql += ",tb1.J404509 as tb1_J404509"
        sql += " from JISY07002B as tb1"
        ' gikbn1 goes into the SQL as a literal, so each branch test becomes a constant. With
        ' gikbn1 = 0 the text reads "0 = 0", so only rows with HCD = InsurerNumber match. With
        ' gikbn1 = 1, every insurer in the prefecture whose 保険者マスタ row has SEL = 1 matches. Any
        ' other value makes both branches false, so no rows are selected and nothing changes.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString _
        & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
        & "  and   " & gikbn1.ToString _
        & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
        & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString _
        & "= 1)) "
        Try
            ' Reads through the result and sends one UPDATE per row through _database.ExecuteSql
            ' while the reader is open.
            rs = _database.ExecuteSql2(sql)
            If rs.HasRows Then
                While rs.Read
                    Dim sqlUPD As String
                    ' The text groups J4001, J4002, J4003, J4004 and J4040 for suffixes 01 to 09
                    ' are set to empty strings. The numeric groups J4041, J4044 and J4045 are set
                    ' to 0. This matches the quoted and unquoted forms that J06006更43 writes into
                    ' the same columns.
                    sqlUPD = "UPDATE JISY07002B SET "
                    sqlUPD += " J400101 = ''"
                    sqlUPD += ",J400102 = ''"
                    sqlUPD += ",J400103 = ''"
                    sqlUPD += ",J400104 = ''"
                    sqlUPD += ",J400105 = ''"
                    sqlUPD += ",J400106 = ''"
                    sqlUPD += ",J400107 = ''"
                    sqlUPD += ",J400108 = ''"
                    sqlUPD += ",J400109 = ''"
                    sqlUPD += ",J400201 = ''"
                    sqlUPD += ",J400202 = ''"
                    sqlUPD += ",J400203 = ''"
                    sqlUPD += ",J400204 = ''"
                    sqlUPD += ",J400205 = ''"
                    sqlUPD += ",J400206 = ''"
                    sqlUPD += ",J400207 = ''"
                    sqlUPD += ",J400208 = ''"
                    sqlUPD += ",J400209 = ''"
                    sqlUPD += ",J400301 = ''"
                    sqlUPD += ",J400302 = ''"
                    sqlUPD += ",J400303 = ''"
                    sqlUPD += ",J400304 = ''"
                    sqlUPD += ",J400305 = ''"
                    sqlUPD += ",J400306 = ''"
                    sqlUPD += ",J400307 = ''"
                    sqlUPD += ",J400308 = ''"
                    sqlUPD += ",J400309 = ''"
                    sqlUPD += ",J400401 = ''"
                    sqlUPD += ",J400402 = ''"
                    sqlUPD += ",J400403 = ''"
                    sqlUPD += ",J400404 = ''"
                    sqlUPD += ",J400405 = ''"
                    sqlUPD += ",J400406 = ''"
                    sqlUPD += ",J400407 = ''"
                    sqlUPD += ",J400408 = ''"
                    sqlUPD += ",J400409 = ''"
                    sqlUPD += ",J404001 = ''"
                    sqlUPD += ",J404002 = ''"
                    sqlUPD += ",J404003 = ''"
                    sqlUPD += ",J404004 = ''"
                    sqlUPD += ",J404005 = ''"
                    sqlUPD += ",J404006 = ''"
                    sqlUPD += ",J404007 = ''"
                    sqlUPD += ",J404008 = ''"
                    sqlUPD += ",J404009 = ''"
                    ' Concatenating the integer 0 appends the digit 0, so these columns get the
                    ' number zero rather than an empty string.
                    sqlUPD += ",J404101 =  " & 0
                    sqlUPD += ",J404102 =  " & 0
                    sqlUPD += ",J404103 =  " & 0
                    sqlUPD += ",J404104 =  " & 0
                    sqlUPD += ",J404105 =  " & 0
                    sqlUPD += ",J404106 =  " & 0
                    sqlUPD += ",J404107 =  " & 0
                    sqlUPD += ",J404108 =  " & 0
                    sqlUPD += ",J404109 =  " & 0
                    sqlUPD += ",J404401 =  " & 0
                    sqlUPD += ",J404402 =  " & 0
                    sqlUPD += ",J404403 =  " & 0
                    sqlUPD += ",J404404 =  " & 0
                    sqlUPD += ",J404405 =  " & 0
                    sqlUPD += ",J404406 =  " & 0
                    sqlUPD += ",J404407 =  " & 0
                    sqlUPD += ",J404408 =  " & 0
                    sqlUPD += ",J404409 =  " & 0
                    sqlUPD += ",J404501 =  " & 0
                    sqlUPD += ",J404502 =  " & 0
                    sqlUPD += ",J404503 =  " & 0
                    sqlUPD += ",J404504 =  " & 0
                    sqlUPD += ",J404505 =  " & 0
                    sqlUPD += ",J404506 =  " & 0
                    sqlUPD += ",J404507 =  " & 0
                    sqlUPD += ",J404508 =  " & 0
                    sqlUPD += ",J404509 =  " & 0
                    ' PKSEQ identifies the row just read, so each matched row is cleared by its
                    ' own statement.
                    sqlUPD += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlUPD)
                End While
            End If
            ' Reached only when every UPDATE has run without an exception.
            rtn = True
        Catch ex As Exception
            ' Puts the method name in front of the original message and keeps the original
            ' exception as InnerException, so the caller can tell which step failed.
            Throw New Exception("J06006更42 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, closing the reader whether or not the loop finished.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return rtn
    End Function
    ''' <summary>
    ''' Copies work-table values into the per-division columns of the same rows that J06006更42
    ''' targets, using the same gikbn1 filter.
    ''' </summary>
    Public Function J06006更43(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String

        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"		        'シーケンス番号
        sql += ",tb1.NENDO as tb1_NENDO"		        '処理年度
        sql += ",tb1.TUKI as tb1_TUKI"		        '処理月
        sql += ",tb1.TCD as tb1_TCD"		        '都道府県番号
        sql += ",tb1.HCD as tb1_HCD"		        '保健者番号
        sql += ",tb1.DIV as tb1_DIV"		        '集計対象
        sql += ",tb1.CHKKEY as tb1_CHKKEY"		        'ﾁｪｯｸKEY
        sql += ",tb1.J400101 as tb1_J400101"
        sql += ",tb1.J400102 as tb1_J400102"
        sql += ",tb1.J400103 as tb1_J400103"
        sql += ",tb1.J400104 as tb1_J400104"
        sql += ",tb1.J400105 as tb1_J400105"
        sql += ",tb1.J400106 as tb1_J400106"
        sql += ",tb1.J400107 as tb1_J400107"
        sql += ",tb1.J400108 as tb1_J400108"
        sql += ",tb1.J400109 as tb1_J400109"
        sql += ",tb1.J400201 as tb1_J400201"
        sql += ",tb1.J400202 as tb1_J400202"
        sql += ",tb1.J400203 as tb1_J400203"
        sql += ",tb1.J400204 as tb1_J400204"
        sql += ",tb1.J400205 as tb1_J400205"
        sql += ",tb1.J400206 as tb1_J400206"
        sql += ",tb1.J400207 as tb1_J400207"
        sql += ",tb1.J400208 as tb1_J400208"
        sql += ",tb1.J400209 as tb1_J400209"
        sql += ",tb1.J400301 as tb1_J400301"
        sql += ",tb1.J400302 as tb1_J400302"
        sql += ",tb1.J400303 as tb1_J400303"
        sql += ",tb1.J400304 as tb1_J400304"
        sql += ",tb1.J400305 as tb1_J400305"
        sql += ",tb1.J400306 as tb1_J400306"
        sql += ",tb1.J400307 as tb1_J400307"
        sql += ",tb1.J400308 as tb1_J400308"
        sql += ",tb1.J400309 as tb1_J400309"
        sql += ",tb1.J400401 as tb1_J400401"
        sql += ",tb1.J400402 as tb1_J400402"
        sql += ",tb1.J400403 as tb1_J400403"
        sql += ",tb1.J400404 as tb1_J400404"
        sql += ",tb1.J400405 as tb1_J400405"
        sql += ",tb1.J400406 as tb1_J400406"
        sql += ",tb1.J400407 as tb1_J400407"
        sql += ",tb1.J400408 as tb1_J400408"
        sql += ",tb1.J400409 as tb1_J400409"
        sql += ",tb1.J404001 as tb1_J404001"
        sql += ",tb1.J404002 as tb1_J404002"
        sql += ",tb1.J404003 as tb1_J404003"
        sql += ",tb1.J404004 as tb1_J404004"
        sql += ",tb1.J404005 as tb1_J404005"
        sql += ",tb1.J404006 as tb1_J404006"
        sql += ",tb1.J404007 as tb1_J404007"
        sql += ",tb1.J404008 as tb1_J404008"
        sql += ",tb1.J404009 as tb1_J404009"
        sql += ",tb1.J404101 as tb1_J404101"
        sql += ",tb1.J404102 as tb1_J404102"
        sql += ",tb1.J404103 as tb1_J404103"
        sql += ",tb1.J404104 as tb1_J404104"
        sql += ",tb1.J404105 as tb1_J404105"
        sql += ",tb1.J404106 as tb1_J404106"
        sql += ",tb1.J404107 as tb1_J404107"
        sql += ",tb1.J404108 as tb1_J404108"
        sql += ",tb1.J404109 as tb1_J404109"
        sql += ",tb1.J404401 as tb1_J404401"
        sql += ",tb1.J404402 as tb1_J404402"
        sql += ",tb1.J404403 as tb1_J404403"
        sql += ",tb1.J404404 as tb1_J404404"
        sql += ",tb1.J404405 as tb1_J404405"
        sql += ",tb1.J404406 as tb1_J404406"
        sql += ",tb1.J404407 as tb1_J404407"
        sql += ",tb1.J404408 as tb1_J404408"
        sql += ",tb1.J404409 as tb1_J404409"
        sql += ",tb1.J404501 as tb1_J404501"
        sql += ",tb1.J404502 as tb1_J404502"
        sql += ",tb1.J404503 as tb1_J404503"
        sql += ",tb1.J404504 as tb1_J404504"
        sql += ",tb1.J404505 as tb1_J404505"
        sql += ",tb1.J404506 as tb1_J404506"
        sql += ",tb1.J404507 as tb1_J404507"
        sql += ",tb1.J404508 as tb1_J404508"
        sql += ",tb1.J404509 as tb1_J404509"
        ' The tb2 columns supply the DIV that picks the column suffix and the values to write:
        ' J0001 to J0004 and J0040 as text, J0041 and J0044 as numbers.
        sql += ",tb2.DIV as tb2_DIV"		        '集計対象
        sql += ",tb2.J0001 as tb2_J0001"		        '一致状況
        sql += ",tb2.J0002 as tb2_J0002"		        '相違理由
        sql += ",tb2.J0003 as tb2_J0003"		        '確認事項
        sql += ",tb2.J0004 as tb2_J0004"		        '補足事項
        sql += ",tb2.J0040 as tb2_J0040"		        '入力され数値との差の理由
        sql += ",tb2.J0041 as tb2_J0041"		        '「前月数値」
        sql += ",tb2.J0044 as tb2_J0044"		        '乗率
        sql += " from JISY07002B as tb1"
        ' With an inner join, JISY07002B rows that have no JISY07WK row for the same year,
        ' prefecture and insurer are not updated. A row that matches several work rows, one per
        ' DIV, is read once per DIV and gets one UPDATE each time, each touching a different
        ' column set.
        sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO " _
         & "and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' Uses the same insurer filter as J06006更42 and caps DIV at 9, the highest suffix among
        ' the JISY07002B columns listed above.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString _
        & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
        & "  and   " & gikbn1.ToString _
        & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
        & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString _
        & "= 1)) and  tb1.NENDO = tb2.NENDO  and  " _
         & "tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  " _
         & "tb2.DIV <= 9"
        Try
            rs = _database.ExecuteSql2(sql)
            If rs.HasRows Then
                While rs.Read
                    ' Option Strict Off lets the field value convert to Integer without an
                    ' explicit cast. ToString("d2") pads it to two digits, so DIV 3 gives suffix
                    ' 03 and targets J400103, J400203 and so on.
                    Dim divNo As Integer = rs("tb2_DIV")
                    Dim sqlUPD As String
                    sqlUPD = "UPDATE JISY07002B SET "
                    ' Single quotes in the text are doubled so the value stays inside its SQL
                    ' literal; for example O'Neil is written as 'O''Neil'.
                    sqlUPD += " J4001" & divNo.ToString("d2") & "='" & rs("tb2_J0001").ToString.Replace("'", "''") & "'"
                    sqlUPD += ",J4002" & divNo.ToString("d2") & "='" & rs("tb2_J0002").ToString.Replace("'", "''") & "'"
                    sqlUPD += ",J4003" & divNo.ToString("d2") & "='" & rs("tb2_J0003").ToString.Replace("'", "''") & "'"
                    sqlUPD += ",J4004" & divNo.ToString("d2") & "='" & rs("tb2_J0004").ToString.Replace("'", "''") & "'"
                    sqlUPD += ",J4040" & divNo.ToString("d2") & "='" & rs("tb2_J0040").ToString.Replace("'", "''") & "'"
                    ' Numeric values are appended in their string form without quotes, matching
                    ' the unquoted 0 that J06006更42 writes here.
                    sqlUPD += ",J4041" & divNo.ToString("d2") & "=" & rs("tb2_J0041")
                    sqlUPD += ",J4044" & divNo.ToString("d2") & "=" & rs("tb2_J0044")
                    ' J4045xx gets the product of J0041 and J0044, multiplied late-bound under
                    ' Option Strict Off and passed to _common.Round with zero digits and
                    ' ROUND_DOWN. For example, 1235 and 1.5 give 1852.5 before rounding. The
                    ' format pattern writes the result with no grouping separators and at least
                    ' one digit, so zero is written as 0, not an empty string.
                    sqlUPD += ",J4045" & divNo.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(rs("tb2_J0041") * rs("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Keyed by tb1's PKSEQ, so the update lands on the joined JISY07002B row and
                    ' not on the work table.
                    sqlUPD += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlUPD)
                End While
            End If
            ' Reached only when every per-division UPDATE has run without an exception.
            rtn = True
        Catch ex As Exception
            ' Uses the same wrapping as J06006更42, prefixed with this method's name.
            Throw New Exception("J06006更43 " + ex.Message, ex)
        Finally
            ' Closes the reader on both paths, including when a conversion or UPDATE inside the
            ' loop fails.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return rtn
    End Function
End Class
