' Copies per-division values from the HENY08WK work table into numbered slot columns of HENY08031
' rows for one fiscal year and prefecture. One join query pairs each HENY08031 row with every
' matching HENY08WK row whose DIV is at most 9. Each pair then drives one UPDATE keyed on PKSEQ.
' The work row's DIV chooses the slot, so a HENY08031 row matched by several work rows is updated
' once per pair, each time into a different slot. The filter reads FiscalYear, PrefectureNumber
' and InsurerNumber, and statements run through _database, all members of the partial class
' ClsKousinH.
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.SqlTypes
Imports System.Web

Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 picks the row set: 0 limits it to the class's InsurerNumber, 1 to each insurer of the
    ''' prefecture whose 保険者マスタ SEL is 1, and any other value matches no row. Returns True when the
    ''' loop ends, even if no row matched; any failure is rethrown instead, so False is never
    ''' returned.
    ''' </summary>
    Public Function H0703更22(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so Finally can dispose it whichever step fails.
        Dim rd As OdbcDataReader = Nothing
        Dim buf As String
        Dim retValue As Boolean = False


        ' Both tables carry DIV and the join keys, so every column gets a tb1_ or tb2_ alias, and
        ' the loop reads the row by these aliases.
        buf = "select "
        buf += " tb1.PKSEQ as tb1_PKSEQ"
        buf += ",tb1.NENDO as tb1_NENDO"
        buf += ",tb1.TUKI as tb1_TUKI"
        buf += ",tb1.TCD as tb1_TCD"
        buf += ",tb1.HCD as tb1_HCD"
        buf += ",tb1.DIV as tb1_DIV"
        buf += ",tb1.CHKKEY as tb1_CHKKEY"
        buf += ",tb1.H2021 as tb1_H2021"
        buf += ",tb1.H2023 as tb1_H2023"
        buf += ",tb1.H2031 as tb1_H2031"
        buf += ",tb1.H2033 as tb1_H2033"
        buf += ",tb1.H200101 as tb1_H200101"
        buf += ",tb1.H200102 as tb1_H200102"
        buf += ",tb1.H200103 as tb1_H200103"
        buf += ",tb1.H200104 as tb1_H200104"
        buf += ",tb1.H200105 as tb1_H200105"
        buf += ",tb1.H200106 as tb1_H200106"
        buf += ",tb1.H200107 as tb1_H200107"
        buf += ",tb1.H200108 as tb1_H200108"
        buf += ",tb1.H200109 as tb1_H200109"
        buf += ",tb1.H200201 as tb1_H200201"
        buf += ",tb1.H200202 as tb1_H200202"
        buf += ",tb1.H200203 as tb1_H200203"
        buf += ",tb1.H200204 as tb1_H200204"
        buf += ",tb1.H200205 as tb1_H200205"
        buf += ",tb1.H200206 as tb1_H200206"
        buf += ",tb1.H200207 as tb1_H200207"
        buf += ",tb1.H200208 as tb1_H200208"
        buf += ",tb1.H200209 as tb1_H200209"
        buf += ",tb1.H200301 as tb1_H200301"
        buf += ",tb1.H200302 as tb1_H200302"
        buf += ",tb1.H200303 as tb1_H200303"
        buf += ",tb1.H200304 as tb1_H200304"
        buf += ",tb1.H200305 as tb1_H200305"
        buf += ",tb1.H200306 as tb1_H200306"
        buf += ",tb1.H200307 as tb1_H200307"
        buf += ",tb1.H200308 as tb1_H200308"
        buf += ",tb1.H200309 as tb1_H200309"
        buf += ",tb1.H200401 as tb1_H200401"
        buf += ",tb1.H200402 as tb1_H200402"
        buf += ",tb1.H200403 as tb1_H200403"
        buf += ",tb1.H200404 as tb1_H200404"
        buf += ",tb1.H200405 as tb1_H200405"
        buf += ",tb1.H200406 as tb1_H200406"
        buf += ",tb1.H200407 as tb1_H200407"
        buf += ",tb1.H200408 as tb1_H200408"
        buf += ",tb1.H200409 as tb1_H200409"
        buf += ",tb1.H204001 as tb1_H204001"
        buf += ",tb1.H204002 as tb1_H204002"
        buf += ",tb1.H204003 as tb1_H204003"
        buf += ",tb1.H204004 as tb1_H204004"
        buf += ",tb1.H204005 as tb1_H204005"
        buf += ",tb1.H204006 as tb1_H204006"
        buf += ",tb1.H204007 as tb1_H204007"
        buf += ",tb1.H204008 as tb1_H204008"
        buf += ",tb1.H204009 as tb1_H204009"
        buf += ",tb1.H204101 as tb1_H204101"
        buf += ",tb1.H204102 as tb1_H204102"
        buf += ",tb1.H204103 as tb1_H204103"
        buf += ",tb1.H204104 as tb1_H204104"
        buf += ",tb1.H204105 as tb1_H204105"
        buf += ",tb1.H204106 as tb1_H204106"
        buf += ",tb1.H204107 as tb1_H204107"
        buf += ",tb1.H204108 as tb1_H204108"
        buf += ",tb1.H204109 as tb1_H204109"
        buf += ",tb1.H204301 as tb1_H204301"
        buf += ",tb1.H204302 as tb1_H204302"
        buf += ",tb1.H204303 as tb1_H204303"
        buf += ",tb1.H204304 as tb1_H204304"
        buf += ",tb1.H204305 as tb1_H204305"
        buf += ",tb1.H204306 as tb1_H204306"
        buf += ",tb1.H204307 as tb1_H204307"
        buf += ",tb1.H204308 as tb1_H204308"
        buf += ",tb1.H204309 as tb1_H204309"
        buf += ",tb1.H204401 as tb1_H204401"
        buf += ",tb1.H204402 as tb1_H204402"
        buf += ",tb1.H204403 as tb1_H204403"
        buf += ",tb1.H204404 as tb1_H204404"
        buf += ",tb1.H204405 as tb1_H204405"
        buf += ",tb1.H204406 as tb1_H204406"
        buf += ",tb1.H204407 as tb1_H204407"
        buf += ",tb1.H204408 as tb1_H204408"
        buf += ",tb1.H204409 as tb1_H204409"
        buf += ",tb1.H204601 as tb1_H204601"
        buf += ",tb1.H204602 as tb1_H204602"
        buf += ",tb1.H204603 as tb1_H204603"
        buf += ",tb1.H204604 as tb1_H204604"
        buf += ",tb1.H204605 as tb1_H204605"
        buf += ",tb1.H204606 as tb1_H204606"
        buf += ",tb1.H204607 as tb1_H204607"
        buf += ",tb1.H204608 as tb1_H204608"
        buf += ",tb1.H204609 as tb1_H204609"
        buf += ",tb1.H204701 as tb1_H204701"
        buf += ",tb1.H204702 as tb1_H204702"
        buf += ",tb1.H204703 as tb1_H204703"
        buf += ",tb1.H204704 as tb1_H204704"
        buf += ",tb1.H204705 as tb1_H204705"
        buf += ",tb1.H204706 as tb1_H204706"
        buf += ",tb1.H204707 as tb1_H204707"
        buf += ",tb1.H204708 as tb1_H204708"
        buf += ",tb1.H204709 as tb1_H204709"
        buf += ",tb1.H204801 as tb1_H204801"
        buf += ",tb1.H204802 as tb1_H204802"
        buf += ",tb1.H204803 as tb1_H204803"
        buf += ",tb1.H204804 as tb1_H204804"
        buf += ",tb1.H204805 as tb1_H204805"
        buf += ",tb1.H204806 as tb1_H204806"
        buf += ",tb1.H204807 as tb1_H204807"
        buf += ",tb1.H204808 as tb1_H204808"
        buf += ",tb1.H204809 as tb1_H204809"
        buf += ",tb1.H204901 as tb1_H204901"
        buf += ",tb1.H204902 as tb1_H204902"
        buf += ",tb1.H204903 as tb1_H204903"
        buf += ",tb1.H204904 as tb1_H204904"
        buf += ",tb1.H204905 as tb1_H204905"
        buf += ",tb1.H204906 as tb1_H204906"
        buf += ",tb1.H204907 as tb1_H204907"
        buf += ",tb1.H204908 as tb1_H204908"
        buf += ",tb1.H204909 as tb1_H204909"
        buf += ",tb1.H2171 as tb1_H2171"
        buf += ",tb1.H2173 as tb1_H2173"
        buf += ",tb1.H2174 as tb1_H2174"
        buf += ",tb1.H2177 as tb1_H2177"
        buf += ",tb1.H2178 as tb1_H2178"
        buf += ",tb1.H2179 as tb1_H2179"
        buf += ",tb1.H2181 as tb1_H2181"
        buf += ",tb1.H2183 as tb1_H2183"
        buf += ",tb1.H2184 as tb1_H2184"
        buf += ",tb1.H2187 as tb1_H2187"
        buf += ",tb1.H2188 as tb1_H2188"
        buf += ",tb1.H2189 as tb1_H2189"
        buf += ",tb2.DIV as tb2_DIV"
        buf += ",tb2.H0001 as tb2_H0001"
        buf += ",tb2.H0002 as tb2_H0002"
        buf += ",tb2.H0003 as tb2_H0003"
        buf += ",tb2.H0004 as tb2_H0004"
        buf += ",tb2.H0040 as tb2_H0040"
        buf += ",tb2.H0042 as tb2_H0042"
        buf += ",tb2.H0044 as tb2_H0044"
        buf += ",tb2.H0047 as tb2_H0047"
        buf += ",tb2.H0048 as tb2_H0048"
        buf += " from HENY08031 as tb1"
        ' Inner join: a HENY08031 row with no matching work row is never updated, and one with N
        ' matching work rows appears N times.
        buf += " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear goes in as a quoted string literal and PrefectureNumber as a bare number,
        ' both concatenated into the text.
        buf += "  where tb1.NENDO =  '" & (FiscalYear) & "' "
        buf += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "

        ' Example: gikbn1 = 0 with InsurerNumber 12 keeps only HCD 12, since the test becomes "0 =
        ' 0"; gikbn1 = 1 ignores InsurerNumber and keeps each HCD whose 保険者マスタ row for the same
        ' TCD and HCD has SEL = 1.
        buf += " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"

        buf += " and  tb1.NENDO = tb2.NENDO"
        buf += "  and  tb1.TCD = tb2.TCD"
        buf += "  and  tb1.HCD = tb2.HCD"
        ' Keeps work rows with DIV at most 9, in line with the slot columns suffixed 01 to 09 that
        ' the select lists.
        buf += "  and  tb2.DIV <= 9"
        Try
            rd = _database.ExecuteSql2(buf)
            ' With no rows the loop is skipped and the method still returns True.
            If rd.HasRows Then

                Do While rd.Read
                    '更新処理  
                    buf = "UPDATE HENY08031 SET "
                    ' Key and fixed columns are written back with the values just read, so they
                    ' keep their values. Convert.ToString turns a database null into an empty
                    ' string, and doubled quotes keep the text inside the literal.
                    buf += " NENDO =  '" & Convert.ToString(rd("tb1_NENDO")).Replace("'", "''") & "'"
                    buf += ",TCD =  " & rd("tb1_TCD")
                    buf += ",HCD =  " & rd("tb1_HCD")
                    buf += ",DIV =  " & rd("tb1_DIV")
                    buf += ",CHKKEY =  '" & Convert.ToString(rd("tb1_CHKKEY")).Replace("'", "''") & "'"
                    ' Numeric columns are concatenated without quotes or escaping.
                    buf += ",H2021 =  " & rd("tb1_H2021")
                    buf += ",H2023 =  " & rd("tb1_H2023")
                    buf += ",H2031 =  " & rd("tb1_H2031")
                    buf += ",H2033 =  " & rd("tb1_H2033")
                    Dim VAL1 As Integer
                    ' The work row's DIV picks the target slot; "d2" pads it to two digits, e.g.
                    ' DIV 3 gives "03", so the next line sets H200103.
                    VAL1 = rd.Item("tb2_DIV")
                    ' Text fields H0001 to H0004 and H0040 go into quoted slot columns H2001,
                    ' H2002, H2003, H2004 and H2040 plus the suffix.
                    buf += "," + "H2001" + VAL1.ToString("d2") + "='" & Convert.ToString(rd("tb2_H0001")).Replace("'", "''") & "'"
                    buf += "," + "H2002" + VAL1.ToString("d2") + "='" & Convert.ToString(rd("tb2_H0002")).Replace("'", "''") & "'"
                    buf += "," + "H2003" + VAL1.ToString("d2") + "='" & Convert.ToString(rd("tb2_H0003")).Replace("'", "''") & "'"
                    buf += "," + "H2004" + VAL1.ToString("d2") + "='" & Convert.ToString(rd("tb2_H0004")).Replace("'", "''") & "'"
                    buf += "," + "H2040" + VAL1.ToString("d2") + "='" & Convert.ToString(rd("tb2_H0040")).Replace("'", "''") & "'"
                    ' The numeric fields map to differently numbered columns: H0042 to H2041,
                    ' H0044 to H2043, H0047 to H2046 and H0048 to H2047, each plus the suffix and
                    ' unquoted. For example, DIV 3 writes H0042 into H204103.
                    buf += "," + "H2041" + VAL1.ToString("d2") + "=" & rd("tb2_H0042")
                    buf += "," + "H2043" + VAL1.ToString("d2") + "=" & rd("tb2_H0044")
                    buf += "," + "H2046" + VAL1.ToString("d2") + "=" & rd("tb2_H0047")
                    buf += "," + "H2047" + VAL1.ToString("d2") + "=" & rd("tb2_H0048")


                    ' Columns H2171 to H2189 are rewritten with their own read values whatever DIV
                    ' is.
                    buf += ",H2171 =  " & rd("tb1_H2171")
                    buf += ",H2173 =  " & rd("tb1_H2173")
                    buf += ",H2174 =  " & rd("tb1_H2174")
                    buf += ",H2177 =  " & rd("tb1_H2177")
                    buf += ",H2178 =  " & rd("tb1_H2178")
                    buf += ",H2179 =  " & rd("tb1_H2179")
                    buf += ",H2181 =  " & rd("tb1_H2181")
                    buf += ",H2183 =  " & rd("tb1_H2183")
                    buf += ",H2184 =  " & rd("tb1_H2184")
                    buf += ",H2187 =  " & rd("tb1_H2187")
                    buf += ",H2188 =  " & rd("tb1_H2188")
                    buf += ",H2189 =  " & rd("tb1_H2189")

                    ' The row is addressed by the PKSEQ read from tb1, not by the join keys.
                    buf += " where PKSEQ = " & rd("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per joined row while the reader is still being read.
                    _database.ExecuteSql(buf)
                Loop
            End If
            ' Reached only after every update has run without an exception.
            retValue = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as inner exception,
            ' so callers can tell which step failed; the assignment below is not reached on error.
            Throw New Exception("H0703更22 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, releasing the reader returned by ExecuteSql2.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

        ' Always True here, since every failure leaves through the Throw above.
        H0703更22 = retValue
        Exit Function

    End Function

End Class
