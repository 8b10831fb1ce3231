' Copies per-DIV figures from the work table HENY08WK into the matching numbered column group of
' HENY08031A rows for one fiscal year and prefecture. H0703Z更22 reads every joined row of the two
' tables through one data reader. For each row it issues a separate UPDATE keyed on that row's
' PKSEQ, choosing the target columns from the work row's DIV. It reads the class members
' FiscalYear, PrefectureNumber, InsurerNumber and _database, so these must hold their values
' before the call. The reader stays open while the updates run on the same database object, and it
' is disposed whether the method succeeds or fails.
Partial Public Class ClsKousinH

    Public Function H0703Z更22(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it is still Nothing if the
        ' query call throws, which the Finally check allows for.
        Dim dr2 As Odbc.OdbcDataReader = Nothing

        Dim returnVal As Boolean = False
        Dim sql As String
        Dim strUpdate As String

        ' Of tb1, only PKSEQ, the key columns and the H217x values are read back below; tb2
        ' supplies the DIV that picks the target column group and the nine source values.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H0013 as tb1_H0013"
        sql = sql & ",tb1.H0020 as tb1_H0020"
        sql = sql & ",tb1.H200101 as tb1_H200101"
        sql = sql & ",tb1.H200102 as tb1_H200102"
        sql = sql & ",tb1.H200103 as tb1_H200103"
        sql = sql & ",tb1.H200104 as tb1_H200104"
        sql = sql & ",tb1.H200105 as tb1_H200105"
        sql = sql & ",tb1.H200106 as tb1_H200106"
        sql = sql & ",tb1.H200107 as tb1_H200107"
        sql = sql & ",tb1.H200108 as tb1_H200108"
        sql = sql & ",tb1.H200109 as tb1_H200109"
        sql = sql & ",tb1.H200201 as tb1_H200201"
        sql = sql & ",tb1.H200202 as tb1_H200202"
        sql = sql & ",tb1.H200203 as tb1_H200203"
        sql = sql & ",tb1.H200204 as tb1_H200204"
        sql = sql & ",tb1.H200205 as tb1_H200205"
        sql = sql & ",tb1.H200206 as tb1_H200206"
        sql = sql & ",tb1.H200207 as tb1_H200207"
        sql = sql & ",tb1.H200208 as tb1_H200208"
        sql = sql & ",tb1.H200209 as tb1_H200209"
        sql = sql & ",tb1.H200301 as tb1_H200301"
        sql = sql & ",tb1.H200302 as tb1_H200302"
        sql = sql & ",tb1.H200303 as tb1_H200303"
        sql = sql & ",tb1.H200304 as tb1_H200304"
        sql = sql & ",tb1.H200305 as tb1_H200305"
        sql = sql & ",tb1.H200306 as tb1_H200306"
        sql = sql & ",tb1.H200307 as tb1_H200307"
        sql = sql & ",tb1.H200308 as tb1_H200308"
        sql = sql & ",tb1.H200309 as tb1_H200309"
        sql = sql & ",tb1.H200401 as tb1_H200401"
        sql = sql & ",tb1.H200402 as tb1_H200402"
        sql = sql & ",tb1.H200403 as tb1_H200403"
        sql = sql & ",tb1.H200404 as tb1_H200404"
        sql = sql & ",tb1.H200405 as tb1_H200405"
        sql = sql & ",tb1.H200406 as tb1_H200406"
        sql = sql & ",tb1.H200407 as tb1_H200407"
        sql = sql & ",tb1.H200408 as tb1_H200408"
        sql = sql & ",tb1.H200409 as tb1_H200409"
        sql = sql & ",tb1.H204001 as tb1_H204001"
        sql = sql & ",tb1.H204002 as tb1_H204002"
        sql = sql & ",tb1.H204003 as tb1_H204003"
        sql = sql & ",tb1.H204004 as tb1_H204004"
        sql = sql & ",tb1.H204005 as tb1_H204005"
        sql = sql & ",tb1.H204006 as tb1_H204006"
        sql = sql & ",tb1.H204007 as tb1_H204007"
        sql = sql & ",tb1.H204008 as tb1_H204008"
        sql = sql & ",tb1.H204009 as tb1_H204009"
        sql = sql & ",tb1.H204101 as tb1_H204101"
        sql = sql & ",tb1.H204102 as tb1_H204102"
        sql = sql & ",tb1.H204103 as tb1_H204103"
        sql = sql & ",tb1.H204104 as tb1_H204104"
        sql = sql & ",tb1.H204105 as tb1_H204105"
        sql = sql & ",tb1.H204106 as tb1_H204106"
        sql = sql & ",tb1.H204107 as tb1_H204107"
        sql = sql & ",tb1.H204108 as tb1_H204108"
        sql = sql & ",tb1.H204109 as tb1_H204109"
        sql = sql & ",tb1.H204301 as tb1_H204301"
        sql = sql & ",tb1.H204302 as tb1_H204302"
        sql = sql & ",tb1.H204303 as tb1_H204303"
        sql = sql & ",tb1.H204304 as tb1_H204304"
        sql = sql & ",tb1.H204305 as tb1_H204305"
        sql = sql & ",tb1.H204306 as tb1_H204306"
        sql = sql & ",tb1.H204307 as tb1_H204307"
        sql = sql & ",tb1.H204308 as tb1_H204308"
        sql = sql & ",tb1.H204309 as tb1_H204309"
        sql = sql & ",tb1.H204401 as tb1_H204401"
        sql = sql & ",tb1.H204402 as tb1_H204402"
        sql = sql & ",tb1.H204403 as tb1_H204403"
        sql = sql & ",tb1.H204404 as tb1_H204404"
        sql = sql & ",tb1.H204405 as tb1_H204405"
        sql = sql & ",tb1.H204406 as tb1_H204406"
        sql = sql & ",tb1.H204407 as tb1_H204407"
        sql = sql & ",tb1.H204408 as tb1_H204408"
        sql = sql & ",tb1.H204409 as tb1_H204409"
        sql = sql & ",tb1.H204601 as tb1_H204601"
        sql = sql & ",tb1.H204602 as tb1_H204602"
        sql = sql & ",tb1.H204603 as tb1_H204603"
        sql = sql & ",tb1.H204604 as tb1_H204604"
        sql = sql & ",tb1.H204605 as tb1_H204605"
        sql = sql & ",tb1.H204606 as tb1_H204606"
        sql = sql & ",tb1.H204607 as tb1_H204607"
        sql = sql & ",tb1.H204608 as tb1_H204608"
        sql = sql & ",tb1.H204609 as tb1_H204609"
        sql = sql & ",tb1.H204701 as tb1_H204701"
        sql = sql & ",tb1.H204702 as tb1_H204702"
        sql = sql & ",tb1.H204703 as tb1_H204703"
        sql = sql & ",tb1.H204704 as tb1_H204704"
        sql = sql & ",tb1.H204705 as tb1_H204705"
        sql = sql & ",tb1.H204706 as tb1_H204706"
        sql = sql & ",tb1.H204707 as tb1_H204707"
        sql = sql & ",tb1.H204708 as tb1_H204708"
        sql = sql & ",tb1.H204709 as tb1_H204709"
        sql = sql & ",tb1.H204801 as tb1_H204801"
        sql = sql & ",tb1.H204802 as tb1_H204802"
        sql = sql & ",tb1.H204803 as tb1_H204803"
        sql = sql & ",tb1.H204804 as tb1_H204804"
        sql = sql & ",tb1.H204805 as tb1_H204805"
        sql = sql & ",tb1.H204806 as tb1_H204806"
        sql = sql & ",tb1.H204807 as tb1_H204807"
        sql = sql & ",tb1.H204808 as tb1_H204808"
        sql = sql & ",tb1.H204809 as tb1_H204809"
        sql = sql & ",tb1.H204901 as tb1_H204901"
        sql = sql & ",tb1.H204902 as tb1_H204902"
        sql = sql & ",tb1.H204903 as tb1_H204903"
        sql = sql & ",tb1.H204904 as tb1_H204904"
        sql = sql & ",tb1.H204905 as tb1_H204905"
        sql = sql & ",tb1.H204906 as tb1_H204906"
        sql = sql & ",tb1.H204907 as tb1_H204907"
        sql = sql & ",tb1.H204908 as tb1_H204908"
        sql = sql & ",tb1.H204909 as tb1_H204909"
        sql = sql & ",tb1.H2171 as tb1_H2171"
        sql = sql & ",tb1.H2173 as tb1_H2173"
        sql = sql & ",tb1.H2174 as tb1_H2174"
        sql = sql & ",tb1.H2177 as tb1_H2177"
        sql = sql & ",tb1.H2178 as tb1_H2178"
        sql = sql & ",tb1.H2179 as tb1_H2179"
        sql = sql & ",tb2.DIV as tb2_DIV"
        sql = sql & ",tb2.H0001 as tb2_H0001"
        sql = sql & ",tb2.H0002 as tb2_H0002"
        sql = sql & ",tb2.H0003 as tb2_H0003"
        sql = sql & ",tb2.H0004 as tb2_H0004"
        sql = sql & ",tb2.H0040 as tb2_H0040"
        sql = sql & ",tb2.H0042 as tb2_H0042"
        sql = sql & ",tb2.H0044 as tb2_H0044"
        sql = sql & ",tb2.H0047 as tb2_H0047"
        sql = sql & ",tb2.H0048 as tb2_H0048"
        sql = sql & " from HENY08031A as tb1"
        ' A tb1 row can match several work rows, one per DIV, so the same PKSEQ may be updated
        ' several times, each time in a different column group.
        sql = sql & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 picks the scope: 0 limits rows to HCD = InsurerNumber, and 1 takes every insurer
        ' of the prefecture whose 保険者マスタ row has SEL = 1. Any other value makes both branches
        ' false, so the reader has no rows and the function still returns True. The DIV range 10
        ' to 18 keeps colSuffix between 01 and 09, the suffixes the target columns carry.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'"
        sql = sql & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb2.DIV >= 10  and  tb2.DIV <= 18"

        Try

            ' ExecuteSql2 returns the reader for this select; each UPDATE goes through ExecuteSql
            ' on the same _database object while this reader is still open.
            dr2 = _database.ExecuteSql2(sql)
            ' With no matching rows nothing is updated, and the call still counts as success.
            If dr2.HasRows Then
                Do Until dr2.Read = False
                    ' The key columns NENDO, TCD, HCD, DIV and CHKKEY, and the H217x columns
                    ' further down, are written back with the values just read from the same row,
                    ' so only the column group chosen by colSuffix changes.
                    strUpdate = "UPDATE HENY08031A SET "
                    ' Text values have single quotes doubled for the SQL literal, and
                    ' concatenating with an empty string turns a database null into an empty
                    ' string.
                    strUpdate = strUpdate & " NENDO =  '" & Replace(dr2("tb1_NENDO") & "", "'", "''") & "'"
                    strUpdate = strUpdate & ",TCD =  " & dr2("tb1_TCD")
                    strUpdate = strUpdate & ",HCD =  " & dr2("tb1_HCD")
                    strUpdate = strUpdate & ",DIV =  " & dr2("tb1_DIV")
                    strUpdate = strUpdate & ",CHKKEY =  '" & Replace(dr2("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The DIV maps to a column suffix: DIV 12 gives colSuffix 3, so the targets become
                    ' H200103, H200203 and so on.
                    Dim colSuffix As Integer = dr2("tb2_DIV") - 9
                    ' For DIV 10 the suffix is 01, so this line sets H200101 from the work row's
                    ' H0001; the first five source values are written as quoted text.
                    strUpdate = strUpdate & ",H2001" & colSuffix.ToString("d2") & "='" & Replace(dr2("tb2_H0001") & "", "'", "''") & "'"
                    strUpdate = strUpdate & ",H2002" & colSuffix.ToString("d2") & "='" & Replace(dr2("tb2_H0002") & "", "'", "''") & "'"
                    strUpdate = strUpdate & ",H2003" & colSuffix.ToString("d2") & "='" & Replace(dr2("tb2_H0003") & "", "'", "''") & "'"
                    strUpdate = strUpdate & ",H2004" & colSuffix.ToString("d2") & "='" & Replace(dr2("tb2_H0004") & "", "'", "''") & "'"
                    strUpdate = strUpdate & ",H2040" & colSuffix.ToString("d2") & "='" & Replace(dr2("tb2_H0040") & "", "'", "''") & "'"
                    ' The last four source values are written without quotes, as numbers, and
                    ' their numbering shifts: H0042 goes to H2041xx, H0044 to H2043xx, H0047 to
                    ' H2046xx and H0048 to H2047xx.
                    strUpdate = strUpdate & ",H2041" & colSuffix.ToString("d2") & "=" & dr2("tb2_H0042")
                    strUpdate = strUpdate & ",H2043" & colSuffix.ToString("d2") & "=" & dr2("tb2_H0044")
                    strUpdate = strUpdate & ",H2046" & colSuffix.ToString("d2") & "=" & dr2("tb2_H0047")
                    strUpdate = strUpdate & ",H2047" & colSuffix.ToString("d2") & "=" & dr2("tb2_H0048")
                    strUpdate = strUpdate & ",H2171 =  " & dr2("tb1_H2171")
                    strUpdate = strUpdate & ",H2173 =  " & dr2("tb1_H2173")
                    strUpdate = strUpdate & ",H2174 =  " & dr2("tb1_H2174")
                    strUpdate = strUpdate & ",H2177 =  " & dr2("tb1_H2177")
                    strUpdate = strUpdate & ",H2178 =  " & dr2("tb1_H2178")
                    strUpdate = strUpdate & ",H2179 =  " & dr2("tb1_H2179")
                    ' PKSEQ picks the tb1 row this joined record came from, so the joined key
                    ' values only choose which data to copy, not where it lands.
                    strUpdate = strUpdate & " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"
                    ' Each joined record gets its own UPDATE, run before the next record is read.
                    ' If two records share both PKSEQ and DIV, the one read last wins, and the
                    ' select has no ORDER BY to fix that order.
                    _database.ExecuteSql(strUpdate)
                Loop
            End If
            returnVal = True
        Catch ex As Exception
            ' Any failure, from the select or from any UPDATE, is rethrown with the method name
            ' prefixed to the message and the original kept as the inner exception.
            Throw New Exception("H0703Z更22 " & ex.Message, ex)
        Finally
            ' Disposing the reader here releases it on success and on failure alike.
            If dr2 IsNot Nothing Then dr2.Dispose()
        End Try

        ' This line is reached only when the loop finished without an exception, because the Catch
        ' always rethrows; the value returned here is therefore always True.
        Return returnVal
    End Function

End Class
