' Copies per-division values from the HENY08WK work table into the matching HENY08032 rows for the
' current fiscal year and prefecture. One query joins the two tables on NENDO, TCD and HCD. The
' integer argument chooses whether only the current insurer is included or every insurer flagged
' in 保険者マスタ. Each joined row becomes one UPDATE keyed by PKSEQ, sent through the class's
' _database. That UPDATE writes the tb1 values back as they were and puts the tb2 values into the
' column set chosen by tb2.DIV.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 = 0 limits the rows to InsurerNumber, and gikbn1 = 1 takes every insurer whose master
    ''' SEL is 1. Any other value matches neither branch, so no rows are read and the function still
    ''' returns True.
    ''' </summary>
    Public Function H0703更42(ByVal gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        ' Errors are rethrown, so a caller gets either True or an exception and never a False
        ' return.
        Dim rtn As Boolean = False

        '月データ読込み
        Dim strSQL As String = "select "
        ' Every column gets a tb1_ or tb2_ alias because both tables have DIV, NENDO, TCD and HCD,
        ' and the reader is read by these alias names.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.H4021 as tb1_H4021"
        strSQL += ",tb1.H4023 as tb1_H4023"
        strSQL += ",tb1.H4031 as tb1_H4031"
        strSQL += ",tb1.H4033 as tb1_H4033"
        strSQL += ",tb1.H400101 as tb1_H400101"
        strSQL += ",tb1.H400102 as tb1_H400102"
        strSQL += ",tb1.H400103 as tb1_H400103"
        strSQL += ",tb1.H400104 as tb1_H400104"
        strSQL += ",tb1.H400105 as tb1_H400105"
        strSQL += ",tb1.H400106 as tb1_H400106"
        strSQL += ",tb1.H400107 as tb1_H400107"
        strSQL += ",tb1.H400201 as tb1_H400201"
        strSQL += ",tb1.H400202 as tb1_H400202"
        strSQL += ",tb1.H400203 as tb1_H400203"
        strSQL += ",tb1.H400204 as tb1_H400204"
        strSQL += ",tb1.H400205 as tb1_H400205"
        strSQL += ",tb1.H400206 as tb1_H400206"
        strSQL += ",tb1.H400207 as tb1_H400207"
        strSQL += ",tb1.H400301 as tb1_H400301"
        strSQL += ",tb1.H400302 as tb1_H400302"
        strSQL += ",tb1.H400303 as tb1_H400303"
        strSQL += ",tb1.H400304 as tb1_H400304"
        strSQL += ",tb1.H400305 as tb1_H400305"
        strSQL += ",tb1.H400306 as tb1_H400306"
        strSQL += ",tb1.H400307 as tb1_H400307"
        strSQL += ",tb1.H400401 as tb1_H400401"
        strSQL += ",tb1.H400402 as tb1_H400402"
        strSQL += ",tb1.H400403 as tb1_H400403"
        strSQL += ",tb1.H400404 as tb1_H400404"
        strSQL += ",tb1.H400405 as tb1_H400405"
        strSQL += ",tb1.H400406 as tb1_H400406"
        strSQL += ",tb1.H400407 as tb1_H400407"
        strSQL += ",tb1.H404001 as tb1_H404001"
        strSQL += ",tb1.H404002 as tb1_H404002"
        strSQL += ",tb1.H404003 as tb1_H404003"
        strSQL += ",tb1.H404004 as tb1_H404004"
        strSQL += ",tb1.H404005 as tb1_H404005"
        strSQL += ",tb1.H404006 as tb1_H404006"
        strSQL += ",tb1.H404007 as tb1_H404007"
        strSQL += ",tb1.H404101 as tb1_H404101"
        strSQL += ",tb1.H404102 as tb1_H404102"
        strSQL += ",tb1.H404103 as tb1_H404103"
        strSQL += ",tb1.H404104 as tb1_H404104"
        strSQL += ",tb1.H404105 as tb1_H404105"
        strSQL += ",tb1.H404106 as tb1_H404106"
        strSQL += ",tb1.H404107 as tb1_H404107"
        strSQL += ",tb1.H404301 as tb1_H404301"
        strSQL += ",tb1.H404302 as tb1_H404302"
        strSQL += ",tb1.H404303 as tb1_H404303"
        strSQL += ",tb1.H404304 as tb1_H404304"
        strSQL += ",tb1.H404305 as tb1_H404305"
        strSQL += ",tb1.H404306 as tb1_H404306"
        strSQL += ",tb1.H404307 as tb1_H404307"
        strSQL += ",tb1.H404401 as tb1_H404401"
        strSQL += ",tb1.H404402 as tb1_H404402"
        strSQL += ",tb1.H404403 as tb1_H404403"
        strSQL += ",tb1.H404404 as tb1_H404404"
        strSQL += ",tb1.H404405 as tb1_H404405"
        strSQL += ",tb1.H404406 as tb1_H404406"
        strSQL += ",tb1.H404407 as tb1_H404407"
        strSQL += ",tb1.H404601 as tb1_H404601"
        strSQL += ",tb1.H404602 as tb1_H404602"
        strSQL += ",tb1.H404603 as tb1_H404603"
        strSQL += ",tb1.H404604 as tb1_H404604"
        strSQL += ",tb1.H404605 as tb1_H404605"
        strSQL += ",tb1.H404606 as tb1_H404606"
        strSQL += ",tb1.H404607 as tb1_H404607"
        strSQL += ",tb1.H404701 as tb1_H404701"
        strSQL += ",tb1.H404702 as tb1_H404702"
        strSQL += ",tb1.H404703 as tb1_H404703"
        strSQL += ",tb1.H404704 as tb1_H404704"
        strSQL += ",tb1.H404705 as tb1_H404705"
        strSQL += ",tb1.H404706 as tb1_H404706"
        strSQL += ",tb1.H404707 as tb1_H404707"
        strSQL += ",tb1.H404801 as tb1_H404801"
        strSQL += ",tb1.H404802 as tb1_H404802"
        strSQL += ",tb1.H404803 as tb1_H404803"
        strSQL += ",tb1.H404804 as tb1_H404804"
        strSQL += ",tb1.H404805 as tb1_H404805"
        strSQL += ",tb1.H404806 as tb1_H404806"
        strSQL += ",tb1.H404807 as tb1_H404807"
        strSQL += ",tb1.H404901 as tb1_H404901"
        strSQL += ",tb1.H404902 as tb1_H404902"
        strSQL += ",tb1.H404903 as tb1_H404903"
        strSQL += ",tb1.H404904 as tb1_H404904"
        strSQL += ",tb1.H404905 as tb1_H404905"
        strSQL += ",tb1.H404906 as tb1_H404906"
        strSQL += ",tb1.H404907 as tb1_H404907"
        ' These H41xx columns are read only so the UPDATE can write them back with the values they
        ' already have.
        strSQL += ",tb1.H4171 as tb1_H4171"
        strSQL += ",tb1.H4173 as tb1_H4173"
        strSQL += ",tb1.H4174 as tb1_H4174"
        strSQL += ",tb1.H4177 as tb1_H4177"
        strSQL += ",tb1.H4178 as tb1_H4178"
        strSQL += ",tb1.H4179 as tb1_H4179"
        strSQL += ",tb1.H4181 as tb1_H4181"
        strSQL += ",tb1.H4183 as tb1_H4183"
        strSQL += ",tb1.H4184 as tb1_H4184"
        strSQL += ",tb1.H4187 as tb1_H4187"
        strSQL += ",tb1.H4188 as tb1_H4188"
        strSQL += ",tb1.H4189 as tb1_H4189"
        ' tb2.DIV chooses the two-digit suffix of the target columns, and the tb2 H00xx values are
        ' what gets copied.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.H0001 as tb2_H0001"
        strSQL += ",tb2.H0002 as tb2_H0002"
        strSQL += ",tb2.H0003 as tb2_H0003"
        strSQL += ",tb2.H0004 as tb2_H0004"
        strSQL += ",tb2.H0040 as tb2_H0040"
        strSQL += ",tb2.H0042 as tb2_H0042"
        strSQL += ",tb2.H0044 as tb2_H0044"
        strSQL += ",tb2.H0047 as tb2_H0047"
        strSQL += ",tb2.H0048 as tb2_H0048"
        strSQL += " from HENY08032 as tb1"
        strSQL += " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is put in as a quoted literal, while the prefecture and insurer numbers are
        ' put in as bare numbers.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL += " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ' gikbn1 is written into the SQL as a constant, so "0 = 0" or "1 = 1" switches on one
        ' branch of the OR and switches off the other.
        strSQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
        strSQL += "  and   " & gikbn1.ToString() & " = 0)"
        ' This branch takes every insurer in the prefecture whose 保険者マスタ row has SEL = 1, not only
        ' InsurerNumber.
        strSQL += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "  ' 20240612
        strSQL += " and   " & gikbn1.ToString() & "= 1))"                                                 ' 20240612

        strSQL += " and  tb1.NENDO = tb2.NENDO "
        strSQL += " and  tb1.TCD = tb2.TCD "
        strSQL += " and  tb1.HCD = tb2.HCD"
        ' Target columns exist only with suffixes 01 to 07, so DIV must not go above 7 to give a
        ' real column name.
        strSQL += " and tb2.DIV <= 7"               ' 20240612

        Try

            rs = _database.ExecuteSql2(strSQL)

            ' With no joined rows nothing is updated and the method still returns True.
            If rs.HasRows = True Then

                Do While rs.Read()
                    Dim strUpdSQL As String

                    strUpdSQL = "UPDATE HENY08032 SET "
                    ' The key and check columns are set back to the values just read, so only the
                    ' per-division columns and the H41xx set actually come from the work table.
                    strUpdSQL += " NENDO =  " & QuoteText(rs("tb1_NENDO"))
                    strUpdSQL += ",TCD =  " & rs("tb1_TCD")
                    strUpdSQL += ",HCD =  " & rs("tb1_HCD")
                    strUpdSQL += ",DIV =  " & rs("tb1_DIV")
                    strUpdSQL += ",CHKKEY =  " & QuoteText(rs("tb1_CHKKEY"))
                    strUpdSQL += ",H4021 =  " & rs("tb1_H4021")
                    strUpdSQL += ",H4023 =  " & rs("tb1_H4023")
                    strUpdSQL += ",H4031 =  " & rs("tb1_H4031")
                    strUpdSQL += ",H4033 =  " & rs("tb1_H4033")
                    ' Example: tb2.DIV = 3 formats as "03" with "d2", so the next line writes
                    ' H400103. One HENY08032 row joined to several HENY08WK rows with different
                    ' DIVs gets one UPDATE per DIV, each filling its own column group.
                    Dim intdiv As Integer = rs("tb2_DIV")
                    ' Text values go through QuoteText, and the numeric values below are added to
                    ' the SQL without quotes.
                    strUpdSQL += ",H4001" & intdiv.ToString("d2") & "=" & QuoteText(rs("tb2_H0001"))
                    strUpdSQL += ",H4002" & intdiv.ToString("d2") & "=" & QuoteText(rs("tb2_H0002"))
                    strUpdSQL += ",H4003" & intdiv.ToString("d2") & "=" & QuoteText(rs("tb2_H0003"))
                    strUpdSQL += ",H4004" & intdiv.ToString("d2") & "=" & QuoteText(rs("tb2_H0004"))
                    strUpdSQL += ",H4040" & intdiv.ToString("d2") & "=" & QuoteText(rs("tb2_H0040"))
                    ' The target prefixes do not match the source numbers one for one: H0042 goes
                    ' to H4041xx, H0044 to H4043xx, H0047 to H4046xx and H0048 to H4047xx.
                    strUpdSQL += ",H4041" & intdiv.ToString("d2") & "=" & rs("tb2_H0042")
                    strUpdSQL += ",H4043" & intdiv.ToString("d2") & "=" & rs("tb2_H0044")
                    strUpdSQL += ",H4046" & intdiv.ToString("d2") & "=" & rs("tb2_H0047")
                    strUpdSQL += ",H4047" & intdiv.ToString("d2") & "=" & rs("tb2_H0048")
                    strUpdSQL += ",H4171 =  " & rs("tb1_H4171")
                    strUpdSQL += ",H4173 =  " & rs("tb1_H4173")
                    strUpdSQL += ",H4174 =  " & rs("tb1_H4174")
                    strUpdSQL += ",H4177 =  " & rs("tb1_H4177")
                    strUpdSQL += ",H4178 =  " & rs("tb1_H4178")
                    strUpdSQL += ",H4179 =  " & rs("tb1_H4179")
                    strUpdSQL += ",H4181 =  " & rs("tb1_H4181")
                    strUpdSQL += ",H4183 =  " & rs("tb1_H4183")
                    strUpdSQL += ",H4184 =  " & rs("tb1_H4184")
                    strUpdSQL += ",H4187 =  " & rs("tb1_H4187")
                    strUpdSQL += ",H4188 =  " & rs("tb1_H4188")
                    strUpdSQL += ",H4189 =  " & rs("tb1_H4189")
                    ' PKSEQ comes from tb1, so each UPDATE touches exactly the HENY08032 row that
                    ' produced the joined record.
                    strUpdSQL += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    ' Updates run one by one while the reader is still open. If one fails, the
                    ' earlier updates have already been sent.
                    _database.ExecuteSql(strUpdSQL)

                Loop
            Else
                'レコードがない場合
                '何もしない

            End If

            ' This line is reached only after every joined row has been updated without an
            ' exception.
            rtn = True

        Catch ex As Exception
            ' The method name is put before the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("H0703更42 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. It stays Nothing only if
            ' ExecuteSql2 failed first.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Turns a value into a single-quoted SQL literal, doubling embedded quotes, so O'Neil becomes
    ''' 'O''Neil'.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As Object) As String
        ' Concatenating with "" turns the object into a string, and a Nothing value becomes an
        ' empty string.
        Dim text As String = value & ""
        Return "'" & text.Replace("'", "''") & "'"
    End Function

End Class
