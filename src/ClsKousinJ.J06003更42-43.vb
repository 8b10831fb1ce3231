' Resets and then refills a grid of per-division columns in JISY07002 rows for the current fiscal
' year and prefecture, for either one insurer or all selected insurers. J06003更42 finds the
' matching rows and blanks their J4001xx–J4004xx and J4040xx text columns and zeroes their
' J4041xx, J4044xx and J4045xx numeric columns. J06003更43 joins the same rows to JISY07WK and
' writes each work row's values into the column group whose two-digit suffix is that work row's
' DIV. Both methods read matching rows through one reader and issue one UPDATE per row keyed by
' PKSEQ. Both share the class state FiscalYear, PrefectureNumber, InsurerNumber, _database and
' _common.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears every J40xxxx data column of each matching DIV 02 row of JISY07002. Text columns are
    ''' set to an empty string and numeric columns to 0. It returns True once the loop finishes,
    ''' including when nothing matched, and it throws instead of returning False when anything
    ''' fails.
    ''' </summary>
    Public Function J06003更42(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sql1 As String
        Dim sql2 As String

        ' The loop reads only tb1_PKSEQ to target its update, so the rest of this column list does
        ' not affect what gets written.
        sql1 = "select "
        sql1 &= " tb1.PKSEQ as tb1_PKSEQ"
        sql1 &= ",tb1.NENDO as tb1_NENDO"
        sql1 &= ",tb1.TUKI as tb1_TUKI"
        sql1 &= ",tb1.TCD as tb1_TCD"
        sql1 &= ",tb1.HCD as tb1_HCD"
        sql1 &= ",tb1.DIV as tb1_DIV"
        sql1 &= ",tb1.CHKKEY as tb1_CHKKEY"

        sql1 &= ",tb1.J400101 as tb1_J400101"
        sql1 &= ",tb1.J400102 as tb1_J400102"
        sql1 &= ",tb1.J400103 as tb1_J400103"
        sql1 &= ",tb1.J400104 as tb1_J400104"
        sql1 &= ",tb1.J400105 as tb1_J400105"
        sql1 &= ",tb1.J400106 as tb1_J400106"
        sql1 &= ",tb1.J400107 as tb1_J400107"
        sql1 &= ",tb1.J400108 as tb1_J400108"
        sql1 &= ",tb1.J400109 as tb1_J400109"
        sql1 &= ",tb1.J400201 as tb1_J400201"
        sql1 &= ",tb1.J400202 as tb1_J400202"
        sql1 &= ",tb1.J400203 as tb1_J400203"
        sql1 &= ",tb1.J400204 as tb1_J400204"
        sql1 &= ",tb1.J400205 as tb1_J400205"
        sql1 &= ",tb1.J400206 as tb1_J400206"
        sql1 &= ",tb1.J400207 as tb1_J400207"
        sql1 &= ",tb1.J400208 as tb1_J400208"
        sql1 &= ",tb1.J400209 as tb1_J400209"
        sql1 &= ",tb1.J400301 as tb1_J400301"
        sql1 &= ",tb1.J400302 as tb1_J400302"
        sql1 &= ",tb1.J400303 as tb1_J400303"
        sql1 &= ",tb1.J400304 as tb1_J400304"
        sql1 &= ",tb1.J400305 as tb1_J400305"
        sql1 &= ",tb1.J400306 as tb1_J400306"
        sql1 &= ",tb1.J400307 as tb1_J400307"
        sql1 &= ",tb1.J400308 as tb1_J400308"
        sql1 &= ",tb1.J400309 as tb1_J400309"
        sql1 &= ",tb1.J400401 as tb1_J400401"
        sql1 &= ",tb1.J400402 as tb1_J400402"
        sql1 &= ",tb1.J400403 as tb1_J400403"
        sql1 &= ",tb1.J400404 as tb1_J400404"
        sql1 &= ",tb1.J400405 as tb1_J400405"
        sql1 &= ",tb1.J400406 as tb1_J400406"
        sql1 &= ",tb1.J400407 as tb1_J400407"
        sql1 &= ",tb1.J400408 as tb1_J400408"
        sql1 &= ",tb1.J400409 as tb1_J400409"
        sql1 &= ",tb1.J404001 as tb1_J404001"
        sql1 &= ",tb1.J404002 as tb1_J404002"
        sql1 &= ",tb1.J404003 as tb1_J404003"
        sql1 &= ",tb1.J404004 as tb1_J404004"
        sql1 &= ",tb1.J404005 as tb1_J404005"
        sql1 &= ",tb1.J404006 as tb1_J404006"
        sql1 &= ",tb1.J404007 as tb1_J404007"
        sql1 &= ",tb1.J404008 as tb1_J404008"
        sql1 &= ",tb1.J404009 as tb1_J404009"
        sql1 &= ",tb1.J404101 as tb1_J404101"
        sql1 &= ",tb1.J404102 as tb1_J404102"
        sql1 &= ",tb1.J404103 as tb1_J404103"
        sql1 &= ",tb1.J404104 as tb1_J404104"
        sql1 &= ",tb1.J404105 as tb1_J404105"
        sql1 &= ",tb1.J404106 as tb1_J404106"
        sql1 &= ",tb1.J404107 as tb1_J404107"
        sql1 &= ",tb1.J404108 as tb1_J404108"
        sql1 &= ",tb1.J404109 as tb1_J404109"
        sql1 &= ",tb1.J404401 as tb1_J404401"
        sql1 &= ",tb1.J404402 as tb1_J404402"
        sql1 &= ",tb1.J404403 as tb1_J404403"
        sql1 &= ",tb1.J404404 as tb1_J404404"
        sql1 &= ",tb1.J404405 as tb1_J404405"
        sql1 &= ",tb1.J404406 as tb1_J404406"
        sql1 &= ",tb1.J404407 as tb1_J404407"
        sql1 &= ",tb1.J404408 as tb1_J404408"
        sql1 &= ",tb1.J404409 as tb1_J404409"
        sql1 &= ",tb1.J404501 as tb1_J404501"
        sql1 &= ",tb1.J404502 as tb1_J404502"
        sql1 &= ",tb1.J404503 as tb1_J404503"
        sql1 &= ",tb1.J404504 as tb1_J404504"
        sql1 &= ",tb1.J404505 as tb1_J404505"
        sql1 &= ",tb1.J404506 as tb1_J404506"
        sql1 &= ",tb1.J404507 as tb1_J404507"
        sql1 &= ",tb1.J404508 as tb1_J404508"
        sql1 &= ",tb1.J404509 as tb1_J404509"

        sql1 &= " from JISY07002 as tb1"


        ' The gikbn1 flag picks the insurer scope. With 0, only rows whose HCD equals
        ' InsurerNumber match. With 1, rows match for any HCD whose 保険者マスタ entry for the same TCD
        ' and HCD has SEL = 1. Any other value makes both branches false, so no rows match.
        ' FiscalYear is compared as quoted text, while the prefecture and insurer numbers are
        ' inlined as bare numbers.
        sql2 = "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString _
                & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.DIV = 02 "

        sql1 &= sql2


        Try

            dr = _database.ExecuteSql2(sql1)

            ' When the reader has no rows, no UPDATE runs and ret still becomes True below.
            If dr.HasRows Then
                Do While (dr.Read())

                    ' sql1 is rebuilt from scratch on each pass because the SELECT text it held is
                    ' no longer needed once the reader is open.
                    sql1 = "UPDATE JISY07002 SET "

                    ' Text columns are cleared to an empty string rather than NULL, across
                    ' suffixes 01 through 09 of the J4001, J4002, J4003, J4004 and J4040 groups.
                    sql1 &= " J400101 = ''"
                    sql1 &= ",J400102 = ''"
                    sql1 &= ",J400103 = ''"
                    sql1 &= ",J400104 = ''"
                    sql1 &= ",J400105 = ''"
                    sql1 &= ",J400106 = ''"
                    sql1 &= ",J400107 = ''"
                    sql1 &= ",J400108 = ''"
                    sql1 &= ",J400109 = ''"
                    sql1 &= ",J400201 = ''"
                    sql1 &= ",J400202 = ''"
                    sql1 &= ",J400203 = ''"
                    sql1 &= ",J400204 = ''"
                    sql1 &= ",J400205 = ''"
                    sql1 &= ",J400206 = ''"
                    sql1 &= ",J400207 = ''"
                    sql1 &= ",J400208 = ''"
                    sql1 &= ",J400209 = ''"
                    sql1 &= ",J400301 = ''"
                    sql1 &= ",J400302 = ''"
                    sql1 &= ",J400303 = ''"
                    sql1 &= ",J400304 = ''"
                    sql1 &= ",J400305 = ''"
                    sql1 &= ",J400306 = ''"
                    sql1 &= ",J400307 = ''"
                    sql1 &= ",J400308 = ''"
                    sql1 &= ",J400309 = ''"
                    sql1 &= ",J400401 = ''"
                    sql1 &= ",J400402 = ''"
                    sql1 &= ",J400403 = ''"
                    sql1 &= ",J400404 = ''"
                    sql1 &= ",J400405 = ''"
                    sql1 &= ",J400406 = ''"
                    sql1 &= ",J400407 = ''"
                    sql1 &= ",J400408 = ''"
                    sql1 &= ",J400409 = ''"
                    sql1 &= ",J404001 = ''"
                    sql1 &= ",J404002 = ''"
                    sql1 &= ",J404003 = ''"
                    sql1 &= ",J404004 = ''"
                    sql1 &= ",J404005 = ''"
                    sql1 &= ",J404006 = ''"
                    sql1 &= ",J404007 = ''"
                    sql1 &= ",J404008 = ''"
                    sql1 &= ",J404009 = ''"
                    ' Appending the Integer 0 puts the literal digit into the SQL, so every J4041,
                    ' J4044 and J4045 column for suffixes 01 to 09 becomes numeric zero.
                    sql1 &= ",J404101 =  " & 0
                    sql1 &= ",J404102 =  " & 0
                    sql1 &= ",J404103 =  " & 0
                    sql1 &= ",J404104 =  " & 0
                    sql1 &= ",J404105 =  " & 0
                    sql1 &= ",J404106 =  " & 0
                    sql1 &= ",J404107 =  " & 0
                    sql1 &= ",J404108 =  " & 0
                    sql1 &= ",J404109 =  " & 0
                    sql1 &= ",J404401 =  " & 0
                    sql1 &= ",J404402 =  " & 0
                    sql1 &= ",J404403 =  " & 0
                    sql1 &= ",J404404 =  " & 0
                    sql1 &= ",J404405 =  " & 0
                    sql1 &= ",J404406 =  " & 0
                    sql1 &= ",J404407 =  " & 0
                    sql1 &= ",J404408 =  " & 0
                    sql1 &= ",J404409 =  " & 0
                    sql1 &= ",J404501 =  " & 0
                    sql1 &= ",J404502 =  " & 0
                    sql1 &= ",J404503 =  " & 0
                    sql1 &= ",J404504 =  " & 0
                    sql1 &= ",J404505 =  " & 0
                    sql1 &= ",J404506 =  " & 0
                    sql1 &= ",J404507 =  " & 0
                    sql1 &= ",J404508 =  " & 0
                    sql1 &= ",J404509 =  " & 0

                    ' PKSEQ identifies the single row read in this pass, so each UPDATE touches
                    ' exactly that row.
                    sql1 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql1)

                Loop
            End If

            ' This line is reached only after every row's UPDATE has run without throwing.
            ret = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can tell which step failed.
            Throw New Exception("J06003更42 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike; it can still be Nothing here
            ' if ExecuteSql2 threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Copies JISY07WK values into the matching JISY07002 DIV 02 rows, one column group per work
    ''' row. The work row's DIV chooses the two-digit column suffix. Only the suffix groups that
    ''' appear in JISY07WK are written, so any other group keeps its existing value unless J06003更42
    ''' cleared it first. It returns True after the loop and throws on any failure.
    ''' </summary>
    Public Function J06003更43(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sql1 As String
        Dim sql2 As String

        sql1 = "select "
        sql1 &= " tb1.PKSEQ as tb1_PKSEQ"
        sql1 &= ",tb1.NENDO as tb1_NENDO"
        sql1 &= ",tb1.TUKI as tb1_TUKI"
        sql1 &= ",tb1.TCD as tb1_TCD"
        sql1 &= ",tb1.HCD as tb1_HCD"
        sql1 &= ",tb1.DIV as tb1_DIV"
        sql1 &= ",tb1.CHKKEY as tb1_CHKKEY"

        sql1 &= ",tb1.J400101 as tb1_J400101"
        sql1 &= ",tb1.J400102 as tb1_J400102"
        sql1 &= ",tb1.J400103 as tb1_J400103"
        sql1 &= ",tb1.J400104 as tb1_J400104"
        sql1 &= ",tb1.J400105 as tb1_J400105"
        sql1 &= ",tb1.J400106 as tb1_J400106"
        sql1 &= ",tb1.J400107 as tb1_J400107"
        sql1 &= ",tb1.J400108 as tb1_J400108"
        sql1 &= ",tb1.J400109 as tb1_J400109"
        sql1 &= ",tb1.J400201 as tb1_J400201"
        sql1 &= ",tb1.J400202 as tb1_J400202"
        sql1 &= ",tb1.J400203 as tb1_J400203"
        sql1 &= ",tb1.J400204 as tb1_J400204"
        sql1 &= ",tb1.J400205 as tb1_J400205"
        sql1 &= ",tb1.J400206 as tb1_J400206"
        sql1 &= ",tb1.J400207 as tb1_J400207"
        sql1 &= ",tb1.J400208 as tb1_J400208"
        sql1 &= ",tb1.J400209 as tb1_J400209"
        sql1 &= ",tb1.J400301 as tb1_J400301"
        sql1 &= ",tb1.J400302 as tb1_J400302"
        sql1 &= ",tb1.J400303 as tb1_J400303"
        sql1 &= ",tb1.J400304 as tb1_J400304"
        sql1 &= ",tb1.J400305 as tb1_J400305"
        sql1 &= ",tb1.J400306 as tb1_J400306"
        sql1 &= ",tb1.J400307 as tb1_J400307"
        sql1 &= ",tb1.J400308 as tb1_J400308"
        sql1 &= ",tb1.J400309 as tb1_J400309"
        sql1 &= ",tb1.J400401 as tb1_J400401"
        sql1 &= ",tb1.J400402 as tb1_J400402"
        sql1 &= ",tb1.J400403 as tb1_J400403"
        sql1 &= ",tb1.J400404 as tb1_J400404"
        sql1 &= ",tb1.J400405 as tb1_J400405"
        sql1 &= ",tb1.J400406 as tb1_J400406"
        sql1 &= ",tb1.J400407 as tb1_J400407"
        sql1 &= ",tb1.J400408 as tb1_J400408"
        sql1 &= ",tb1.J400409 as tb1_J400409"
        sql1 &= ",tb1.J404001 as tb1_J404001"
        sql1 &= ",tb1.J404002 as tb1_J404002"
        sql1 &= ",tb1.J404003 as tb1_J404003"
        sql1 &= ",tb1.J404004 as tb1_J404004"
        sql1 &= ",tb1.J404005 as tb1_J404005"
        sql1 &= ",tb1.J404006 as tb1_J404006"
        sql1 &= ",tb1.J404007 as tb1_J404007"
        sql1 &= ",tb1.J404008 as tb1_J404008"
        sql1 &= ",tb1.J404009 as tb1_J404009"
        sql1 &= ",tb1.J404101 as tb1_J404101"
        sql1 &= ",tb1.J404102 as tb1_J404102"
        sql1 &= ",tb1.J404103 as tb1_J404103"
        sql1 &= ",tb1.J404104 as tb1_J404104"
        sql1 &= ",tb1.J404105 as tb1_J404105"
        sql1 &= ",tb1.J404106 as tb1_J404106"
        sql1 &= ",tb1.J404107 as tb1_J404107"
        sql1 &= ",tb1.J404108 as tb1_J404108"
        sql1 &= ",tb1.J404109 as tb1_J404109"
        sql1 &= ",tb1.J404401 as tb1_J404401"
        sql1 &= ",tb1.J404402 as tb1_J404402"
        sql1 &= ",tb1.J404403 as tb1_J404403"
        sql1 &= ",tb1.J404404 as tb1_J404404"
        sql1 &= ",tb1.J404405 as tb1_J404405"
        sql1 &= ",tb1.J404406 as tb1_J404406"
        sql1 &= ",tb1.J404407 as tb1_J404407"
        sql1 &= ",tb1.J404408 as tb1_J404408"
        sql1 &= ",tb1.J404409 as tb1_J404409"
        sql1 &= ",tb1.J404501 as tb1_J404501"
        sql1 &= ",tb1.J404502 as tb1_J404502"
        sql1 &= ",tb1.J404503 as tb1_J404503"
        sql1 &= ",tb1.J404504 as tb1_J404504"
        sql1 &= ",tb1.J404505 as tb1_J404505"
        sql1 &= ",tb1.J404506 as tb1_J404506"
        sql1 &= ",tb1.J404507 as tb1_J404507"
        sql1 &= ",tb1.J404508 as tb1_J404508"
        sql1 &= ",tb1.J404509 as tb1_J404509"

        ' These work-table columns supply the values to write, and tb2.DIV supplies the column
        ' suffix.
        sql1 &= ",tb2.DIV as tb2_DIV"
        sql1 &= ",tb2.J0001 as tb2_J0001"
        sql1 &= ",tb2.J0002 as tb2_J0002"
        sql1 &= ",tb2.J0003 as tb2_J0003"
        sql1 &= ",tb2.J0004 as tb2_J0004"
        sql1 &= ",tb2.J0040 as tb2_J0040"
        sql1 &= ",tb2.J0041 as tb2_J0041"
        sql1 &= ",tb2.J0044 as tb2_J0044"

        sql1 &= " from JISY07002 as tb1"
        ' The join pairs each JISY07002 row with every JISY07WK row that has the same year,
        ' prefecture and insurer. A tb1 row with several work rows is therefore read once per work
        ' row.
        sql1 &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"


        ' The insurer filter is the same as in J06003更42, with gikbn1 = 0 for one insurer and 1
        ' for insurers whose SEL is 1. The repeated join equalities do not narrow the result
        ' further. The condition tb2.DIV <= 9 keeps the suffix at or below 09, the highest one in
        ' the column set.
        sql2 = "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString _
                & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1))" _
                & " and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD " _
                & " and  tb1.DIV = 02 " _
                & " and  tb2.DIV <= 9"

        sql1 &= sql2


        Try

            dr = _database.ExecuteSql2(sql1)

            If dr.HasRows Then
                Do While (dr.Read())
                    ' Option Strict Off lets the Object from the reader be assigned to an Integer
                    ' without an explicit conversion.
                    Dim i As Integer = dr("tb2_DIV")

                    sql1 = "UPDATE JISY07002 SET "

                    ' The "d2" format pads the division to two digits, so DIV 4 targets J400104,
                    ' J400204 and so on. Single quotes inside the copied text are doubled so the
                    ' literal stays intact; for example, a'b becomes 'a''b'.
                    sql1 += " J4001" & i.ToString("d2") & "='" + dr("tb2_J0001").ToString().Replace("'", "''") + "'"
                    sql1 += ",J4002" & i.ToString("d2") & "='" + dr("tb2_J0002").ToString().Replace("'", "''") + "'"
                    sql1 += ",J4003" & i.ToString("d2") & "='" + dr("tb2_J0003").ToString().Replace("'", "''") + "'"
                    sql1 += ",J4004" & i.ToString("d2") & "='" + dr("tb2_J0004").ToString().Replace("'", "''") + "'"
                    sql1 += ",J4040" & i.ToString("d2") & "='" + dr("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 are concatenated unquoted, so they land in the SQL as
                    ' numeric literals in their string form.
                    sql1 += ",J4041" & i.ToString("d2") & "=" & dr("tb2_J0041")
                    sql1 += ",J4044" & i.ToString("d2") & "=" & dr("tb2_J0044")
                    ' J4045 stores the product of J0041 and J0044, passed to _common.Round with 0
                    ' digits and ROUND_DOWN. The multiplication of two reader Objects is
                    ' late-bound under Option Strict Off. The format string prints the result with
                    ' no group separators and at least one digit. For example, J0041 = 3 and J0044
                    ' = 250 at DIV 2 give J404502=750.
                    sql1 &= ",J4045" & i.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr("tb2_J0041") * dr("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))

                    ' Each pass updates the tb1 row by PKSEQ. Work rows with different DIV values
                    ' fill different column groups of the same row. If two work rows share a DIV,
                    ' the one read last determines the stored values.
                    sql1 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql1)

                Loop
            End If

            ' This line is reached only when every per-row UPDATE has completed without an
            ' exception.
            ret = True

        Catch ex As Exception
            ' As in J06003更42, the method name is added to the message and the cause is preserved
            ' as the inner exception.
            Throw New Exception("J06003更43 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw; it is Nothing only if the
            ' query itself failed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret
    End Function

End Class
