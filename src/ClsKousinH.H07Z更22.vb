' Copies per-row values from the work table HENY08WK into numbered column groups of HENY08003A for
' one fiscal year and prefecture. A single joined select finds the target rows. Each row's DIV in
' the 16–30 range is turned into a two-digit suffix that picks which slot of each column group
' receives the work values. The function then issues one UPDATE per row, keyed by PKSEQ, while
' still reading the select's result. It relies on the class's FiscalYear, PrefectureNumber,
' InsurerNumber and _database being set before the call.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinH

    'DB接続必要

    Public Function H07Z更22(gikbn1 As Integer) As Boolean
        ' The reader is declared outside the Try so the Finally block can dispose it even when the
        ' query itself throws.
        Dim ODR As OdbcDataReader = Nothing
        ' Stays False until every row has been updated. A failure is rethrown, so a normal return
        ' always carries True.
        Dim wRet As Boolean = False
        Dim SQL As String

        ' The select list names each column with a tb1_ or tb2_ prefix because both tables have a
        ' DIV column. The reader is later indexed by these aliases.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' Each H20xx group has fifteen columns, suffixed 01 to 15. These match the fifteen DIV
        ' values 16–30 accepted by the where clause.
        SQL = SQL & ",tb1.H200101 as tb1_H200101"
        SQL = SQL & ",tb1.H200102 as tb1_H200102"
        SQL = SQL & ",tb1.H200103 as tb1_H200103"
        SQL = SQL & ",tb1.H200104 as tb1_H200104"
        SQL = SQL & ",tb1.H200105 as tb1_H200105"
        SQL = SQL & ",tb1.H200106 as tb1_H200106"
        SQL = SQL & ",tb1.H200107 as tb1_H200107"
        SQL = SQL & ",tb1.H200108 as tb1_H200108"
        SQL = SQL & ",tb1.H200109 as tb1_H200109"
        SQL = SQL & ",tb1.H200110 as tb1_H200110"
        SQL = SQL & ",tb1.H200111 as tb1_H200111"
        SQL = SQL & ",tb1.H200112 as tb1_H200112"
        SQL = SQL & ",tb1.H200113 as tb1_H200113"
        SQL = SQL & ",tb1.H200114 as tb1_H200114"
        SQL = SQL & ",tb1.H200115 as tb1_H200115"
        SQL = SQL & ",tb1.H200201 as tb1_H200201"
        SQL = SQL & ",tb1.H200202 as tb1_H200202"
        SQL = SQL & ",tb1.H200203 as tb1_H200203"
        SQL = SQL & ",tb1.H200204 as tb1_H200204"
        SQL = SQL & ",tb1.H200205 as tb1_H200205"
        SQL = SQL & ",tb1.H200206 as tb1_H200206"
        SQL = SQL & ",tb1.H200207 as tb1_H200207"
        SQL = SQL & ",tb1.H200208 as tb1_H200208"
        SQL = SQL & ",tb1.H200209 as tb1_H200209"
        SQL = SQL & ",tb1.H200210 as tb1_H200210"
        SQL = SQL & ",tb1.H200211 as tb1_H200211"
        SQL = SQL & ",tb1.H200212 as tb1_H200212"
        SQL = SQL & ",tb1.H200213 as tb1_H200213"
        SQL = SQL & ",tb1.H200214 as tb1_H200214"
        SQL = SQL & ",tb1.H200215 as tb1_H200215"
        SQL = SQL & ",tb1.H200301 as tb1_H200301"
        SQL = SQL & ",tb1.H200302 as tb1_H200302"
        SQL = SQL & ",tb1.H200303 as tb1_H200303"
        SQL = SQL & ",tb1.H200304 as tb1_H200304"
        SQL = SQL & ",tb1.H200305 as tb1_H200305"
        SQL = SQL & ",tb1.H200306 as tb1_H200306"
        SQL = SQL & ",tb1.H200307 as tb1_H200307"
        SQL = SQL & ",tb1.H200308 as tb1_H200308"
        SQL = SQL & ",tb1.H200309 as tb1_H200309"
        SQL = SQL & ",tb1.H200310 as tb1_H200310"
        SQL = SQL & ",tb1.H200311 as tb1_H200311"
        SQL = SQL & ",tb1.H200312 as tb1_H200312"
        SQL = SQL & ",tb1.H200313 as tb1_H200313"
        SQL = SQL & ",tb1.H200314 as tb1_H200314"
        SQL = SQL & ",tb1.H200315 as tb1_H200315"
        SQL = SQL & ",tb1.H200401 as tb1_H200401"
        SQL = SQL & ",tb1.H200402 as tb1_H200402"
        SQL = SQL & ",tb1.H200403 as tb1_H200403"
        SQL = SQL & ",tb1.H200404 as tb1_H200404"
        SQL = SQL & ",tb1.H200405 as tb1_H200405"
        SQL = SQL & ",tb1.H200406 as tb1_H200406"
        SQL = SQL & ",tb1.H200407 as tb1_H200407"
        SQL = SQL & ",tb1.H200408 as tb1_H200408"
        SQL = SQL & ",tb1.H200409 as tb1_H200409"
        SQL = SQL & ",tb1.H200410 as tb1_H200410"
        SQL = SQL & ",tb1.H200411 as tb1_H200411"
        SQL = SQL & ",tb1.H200412 as tb1_H200412"
        SQL = SQL & ",tb1.H200413 as tb1_H200413"
        SQL = SQL & ",tb1.H200414 as tb1_H200414"
        SQL = SQL & ",tb1.H200415 as tb1_H200415"
        SQL = SQL & ",tb1.H204001 as tb1_H204001"
        SQL = SQL & ",tb1.H204002 as tb1_H204002"
        SQL = SQL & ",tb1.H204003 as tb1_H204003"
        SQL = SQL & ",tb1.H204004 as tb1_H204004"
        SQL = SQL & ",tb1.H204005 as tb1_H204005"
        SQL = SQL & ",tb1.H204006 as tb1_H204006"
        SQL = SQL & ",tb1.H204007 as tb1_H204007"
        SQL = SQL & ",tb1.H204008 as tb1_H204008"
        SQL = SQL & ",tb1.H204009 as tb1_H204009"
        SQL = SQL & ",tb1.H204010 as tb1_H204010"
        SQL = SQL & ",tb1.H204011 as tb1_H204011"
        SQL = SQL & ",tb1.H204012 as tb1_H204012"
        SQL = SQL & ",tb1.H204013 as tb1_H204013"
        SQL = SQL & ",tb1.H204014 as tb1_H204014"
        SQL = SQL & ",tb1.H204015 as tb1_H204015"
        SQL = SQL & ",tb1.H204101 as tb1_H204101"
        SQL = SQL & ",tb1.H204102 as tb1_H204102"
        SQL = SQL & ",tb1.H204103 as tb1_H204103"
        SQL = SQL & ",tb1.H204104 as tb1_H204104"
        SQL = SQL & ",tb1.H204105 as tb1_H204105"
        SQL = SQL & ",tb1.H204106 as tb1_H204106"
        SQL = SQL & ",tb1.H204107 as tb1_H204107"
        SQL = SQL & ",tb1.H204108 as tb1_H204108"
        SQL = SQL & ",tb1.H204109 as tb1_H204109"
        SQL = SQL & ",tb1.H204110 as tb1_H204110"
        SQL = SQL & ",tb1.H204111 as tb1_H204111"
        SQL = SQL & ",tb1.H204112 as tb1_H204112"
        SQL = SQL & ",tb1.H204113 as tb1_H204113"
        SQL = SQL & ",tb1.H204114 as tb1_H204114"
        SQL = SQL & ",tb1.H204115 as tb1_H204115"
        SQL = SQL & ",tb1.H204201 as tb1_H204201"
        SQL = SQL & ",tb1.H204202 as tb1_H204202"
        SQL = SQL & ",tb1.H204203 as tb1_H204203"
        SQL = SQL & ",tb1.H204204 as tb1_H204204"
        SQL = SQL & ",tb1.H204205 as tb1_H204205"
        SQL = SQL & ",tb1.H204206 as tb1_H204206"
        SQL = SQL & ",tb1.H204207 as tb1_H204207"
        SQL = SQL & ",tb1.H204208 as tb1_H204208"
        SQL = SQL & ",tb1.H204209 as tb1_H204209"
        SQL = SQL & ",tb1.H204210 as tb1_H204210"
        SQL = SQL & ",tb1.H204211 as tb1_H204211"
        SQL = SQL & ",tb1.H204212 as tb1_H204212"
        SQL = SQL & ",tb1.H204213 as tb1_H204213"
        SQL = SQL & ",tb1.H204214 as tb1_H204214"
        SQL = SQL & ",tb1.H204215 as tb1_H204215"
        SQL = SQL & ",tb1.H204301 as tb1_H204301"
        SQL = SQL & ",tb1.H204302 as tb1_H204302"
        SQL = SQL & ",tb1.H204303 as tb1_H204303"
        SQL = SQL & ",tb1.H204304 as tb1_H204304"
        SQL = SQL & ",tb1.H204305 as tb1_H204305"
        SQL = SQL & ",tb1.H204306 as tb1_H204306"
        SQL = SQL & ",tb1.H204307 as tb1_H204307"
        SQL = SQL & ",tb1.H204308 as tb1_H204308"
        SQL = SQL & ",tb1.H204309 as tb1_H204309"
        SQL = SQL & ",tb1.H204310 as tb1_H204310"
        SQL = SQL & ",tb1.H204311 as tb1_H204311"
        SQL = SQL & ",tb1.H204312 as tb1_H204312"
        SQL = SQL & ",tb1.H204313 as tb1_H204313"
        SQL = SQL & ",tb1.H204314 as tb1_H204314"
        SQL = SQL & ",tb1.H204315 as tb1_H204315"
        SQL = SQL & ",tb1.H204401 as tb1_H204401"
        SQL = SQL & ",tb1.H204402 as tb1_H204402"
        SQL = SQL & ",tb1.H204403 as tb1_H204403"
        SQL = SQL & ",tb1.H204404 as tb1_H204404"
        SQL = SQL & ",tb1.H204405 as tb1_H204405"
        SQL = SQL & ",tb1.H204406 as tb1_H204406"
        SQL = SQL & ",tb1.H204407 as tb1_H204407"
        SQL = SQL & ",tb1.H204408 as tb1_H204408"
        SQL = SQL & ",tb1.H204409 as tb1_H204409"
        SQL = SQL & ",tb1.H204410 as tb1_H204410"
        SQL = SQL & ",tb1.H204411 as tb1_H204411"
        SQL = SQL & ",tb1.H204412 as tb1_H204412"
        SQL = SQL & ",tb1.H204413 as tb1_H204413"
        SQL = SQL & ",tb1.H204414 as tb1_H204414"
        SQL = SQL & ",tb1.H204415 as tb1_H204415"
        SQL = SQL & ",tb1.H204601 as tb1_H204601"
        SQL = SQL & ",tb1.H204602 as tb1_H204602"
        SQL = SQL & ",tb1.H204603 as tb1_H204603"
        SQL = SQL & ",tb1.H204604 as tb1_H204604"
        SQL = SQL & ",tb1.H204605 as tb1_H204605"
        SQL = SQL & ",tb1.H204606 as tb1_H204606"
        SQL = SQL & ",tb1.H204607 as tb1_H204607"
        SQL = SQL & ",tb1.H204608 as tb1_H204608"
        SQL = SQL & ",tb1.H204609 as tb1_H204609"
        SQL = SQL & ",tb1.H204610 as tb1_H204610"
        SQL = SQL & ",tb1.H204611 as tb1_H204611"
        SQL = SQL & ",tb1.H204612 as tb1_H204612"
        SQL = SQL & ",tb1.H204613 as tb1_H204613"
        SQL = SQL & ",tb1.H204614 as tb1_H204614"
        SQL = SQL & ",tb1.H204615 as tb1_H204615"
        SQL = SQL & ",tb1.H204701 as tb1_H204701"
        SQL = SQL & ",tb1.H204702 as tb1_H204702"
        SQL = SQL & ",tb1.H204703 as tb1_H204703"
        SQL = SQL & ",tb1.H204704 as tb1_H204704"
        SQL = SQL & ",tb1.H204705 as tb1_H204705"
        SQL = SQL & ",tb1.H204706 as tb1_H204706"
        SQL = SQL & ",tb1.H204707 as tb1_H204707"
        SQL = SQL & ",tb1.H204708 as tb1_H204708"
        SQL = SQL & ",tb1.H204709 as tb1_H204709"
        SQL = SQL & ",tb1.H204710 as tb1_H204710"
        SQL = SQL & ",tb1.H204711 as tb1_H204711"
        SQL = SQL & ",tb1.H204712 as tb1_H204712"
        SQL = SQL & ",tb1.H204713 as tb1_H204713"
        SQL = SQL & ",tb1.H204714 as tb1_H204714"
        SQL = SQL & ",tb1.H204715 as tb1_H204715"
        SQL = SQL & ",tb1.H204801 as tb1_H204801"
        SQL = SQL & ",tb1.H204802 as tb1_H204802"
        SQL = SQL & ",tb1.H204803 as tb1_H204803"
        SQL = SQL & ",tb1.H204804 as tb1_H204804"
        SQL = SQL & ",tb1.H204805 as tb1_H204805"
        SQL = SQL & ",tb1.H204806 as tb1_H204806"
        SQL = SQL & ",tb1.H204807 as tb1_H204807"
        SQL = SQL & ",tb1.H204808 as tb1_H204808"
        SQL = SQL & ",tb1.H204809 as tb1_H204809"
        SQL = SQL & ",tb1.H204810 as tb1_H204810"
        SQL = SQL & ",tb1.H204811 as tb1_H204811"
        SQL = SQL & ",tb1.H204812 as tb1_H204812"
        SQL = SQL & ",tb1.H204813 as tb1_H204813"
        SQL = SQL & ",tb1.H204814 as tb1_H204814"
        SQL = SQL & ",tb1.H204815 as tb1_H204815"
        SQL = SQL & ",tb1.H204901 as tb1_H204901"
        SQL = SQL & ",tb1.H204902 as tb1_H204902"
        SQL = SQL & ",tb1.H204903 as tb1_H204903"
        SQL = SQL & ",tb1.H204904 as tb1_H204904"
        SQL = SQL & ",tb1.H204905 as tb1_H204905"
        SQL = SQL & ",tb1.H204906 as tb1_H204906"
        SQL = SQL & ",tb1.H204907 as tb1_H204907"
        SQL = SQL & ",tb1.H204908 as tb1_H204908"
        SQL = SQL & ",tb1.H204909 as tb1_H204909"
        SQL = SQL & ",tb1.H204910 as tb1_H204910"
        SQL = SQL & ",tb1.H204911 as tb1_H204911"
        SQL = SQL & ",tb1.H204912 as tb1_H204912"
        SQL = SQL & ",tb1.H204913 as tb1_H204913"
        SQL = SQL & ",tb1.H204914 as tb1_H204914"
        SQL = SQL & ",tb1.H204915 as tb1_H204915"
        ' The H22xx columns are read only so the UPDATE can write them back with the same values.
        SQL = SQL & ",tb1.H2201 as tb1_H2201"
        SQL = SQL & ",tb1.H2203 as tb1_H2203"
        SQL = SQL & ",tb1.H2204 as tb1_H2204"
        SQL = SQL & ",tb1.H2207 as tb1_H2207"
        SQL = SQL & ",tb1.H2208 as tb1_H2208"
        SQL = SQL & ",tb1.H2209 as tb1_H2209"
        ' From the work table, only DIV and the H00xx source columns are needed. DIV chooses the
        ' slot and the H00xx values fill it.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        SQL = SQL & ",tb2.H0001 as tb2_H0001"
        SQL = SQL & ",tb2.H0002 as tb2_H0002"
        SQL = SQL & ",tb2.H0003 as tb2_H0003"
        SQL = SQL & ",tb2.H0004 as tb2_H0004"
        SQL = SQL & ",tb2.H0040 as tb2_H0040"
        SQL = SQL & ",tb2.H0042 as tb2_H0042"
        SQL = SQL & ",tb2.H0047 as tb2_H0047"
        ' The work rows are matched to the target rows on year, prefecture code and insurer code.
        ' A target row joined to several work rows is returned once per work row, and each pass
        ' fills a different slot.
        SQL = SQL & " from HENY08003A as tb1"
        SQL = SQL & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The gikbn1 value is written into the SQL as a literal comparison, so the database picks
        ' the branch. With 0, only the class's InsurerNumber is matched. With 1, every insurer in
        ' the prefecture whose 保険者マスタ row has SEL = 1 is matched. Any other value satisfies
        ' neither branch, so no rows are updated and the function still returns True.
        SQL = SQL & " " & "" & " where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " " & "and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD " & " and " & " tb2.DIV >= 16 " & " and " & " tb2.DIV <= 30"

        Try
            ' The reader stays open while the loop below runs further statements through the same
            ' _database object.
            ODR = _database.ExecuteSql2(SQL)

            ' An empty result skips the loop entirely, which is not treated as an error.
            If ODR.HasRows Then
                Do Until ODR.Read = False

                    ' NENDO, TCD, HCD, DIV and CHKKEY are set to the values just read from the
                    ' same row, so they keep their current values.
                    Dim UpdateSQL As String = "UPDATE HENY08003A SET "
                    ' Appending "" turns the Object value into a String for Replace. Doubling each
                    ' single quote keeps the value inside the quoted SQL literal.
                    UpdateSQL += " NENDO =  '" & Replace(ODR("tb1_NENDO") & "", "'", "''") & "'"
                    UpdateSQL += ",TCD =  " & ODR("tb1_TCD")
                    UpdateSQL += ",HCD =  " & ODR("tb1_HCD")
                    UpdateSQL += ",DIV =  " & ODR("tb1_DIV")
                    UpdateSQL += ",CHKKEY =  '" & Replace(ODR("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' Shifts the work DIV range 16–30 onto the suffix range 1–15. For example, DIV
                    ' 18 gives 3, which is formatted as "03" and selects H200103, H200203 and so
                    ' on. Option Strict Off lets the Object read from the reader take part in this
                    ' arithmetic.
                    Dim wwDIV As Integer = ODR("tb2_DIV") - 15
                    ' The column name is built as group prefix plus two-digit suffix. The "d2"
                    ' format keeps single-digit values padded, so 3 becomes "03" and not "3".
                    UpdateSQL += ",H2001" & wwDIV.ToString("d2") & "='" & Replace(ODR("tb2_H0001") & "", "'", "''") & "'"
                    UpdateSQL += ",H2002" & wwDIV.ToString("d2") & "='" & Replace(ODR("tb2_H0002") & "", "'", "''") & "'"
                    UpdateSQL += ",H2003" & wwDIV.ToString("d2") & "='" & Replace(ODR("tb2_H0003") & "", "'", "''") & "'"
                    UpdateSQL += ",H2004" & wwDIV.ToString("d2") & "='" & Replace(ODR("tb2_H0004") & "", "'", "''") & "'"

                    ' Source and target numbers are not aligned for the last three columns. H0040
                    ' goes to H2040, H0042 goes to H2041 and H0047 goes to H2046.
                    UpdateSQL += ",H2040" & wwDIV.ToString("d2") & "='" & Replace(ODR("tb2_H0040") & "", "'", "''") & "'"
                    ' These two values are inserted without quotes or escaping, so they appear in
                    ' the SQL exactly as their string form.
                    UpdateSQL += ",H2041" & wwDIV.ToString("d2") & "=" & ODR("tb2_H0042")
                    UpdateSQL += ",H2046" & wwDIV.ToString("d2") & "=" & ODR("tb2_H0047")
                    ' The H22xx columns are written back with the values read from this row.
                    UpdateSQL += ",H2201 =  " & ODR("tb1_H2201")
                    UpdateSQL += ",H2203 =  " & ODR("tb1_H2203")
                    UpdateSQL += ",H2204 =  " & ODR("tb1_H2204")
                    UpdateSQL += ",H2207 =  " & ODR("tb1_H2207")
                    UpdateSQL += ",H2208 =  " & ODR("tb1_H2208")
                    UpdateSQL += ",H2209 =  " & ODR("tb1_H2209")
                    ' PKSEQ identifies the single HENY08003A row being changed, so each UPDATE
                    ' affects only the row read in this pass.
                    UpdateSQL += " where PKSEQ = " & ODR("tb1_PKSEQ") & ";"
                    ' Each row's statement runs at once, so rows updated before a failure are not
                    ' rolled back by this method.
                    _database.ExecuteSql(UpdateSQL)
                Loop
            End If

            ' Reached only after the loop ends without an exception, whether or not any rows were
            ' found.
            wRet = True

        Catch ex As Exception
            ' Prefixes the message with the function name and keeps the original exception as the
            ' inner exception for the caller.
            Throw New Exception("H07Z更22 " & ex.Message, ex)
        Finally
            ' The reader may still be Nothing if ExecuteSql2 threw before returning, hence the
            ' check before disposing.
            If ODR IsNot Nothing Then
                ODR.Dispose()
            End If
        End Try

        ' Only True can be returned here, because every failure leaves through the Throw above.
        Return wRet

    End Function


End Class
