' Recomputes the total columns of HENY08031 rows for the current fiscal year and prefecture,
' either for the current insurer alone or for every insurer flagged in 保険者マスタ, depending on
' gikbn1. One SELECT gathers the matching rows. For each row, four base amounts are rebuilt as the
' sum of the same column in HENY08011 and HENY08021, six nine-column groups are summed into their
' total columns, and the HENY08031A totals are added into the grand totals. Each row is then
' rewritten with its own UPDATE keyed by PKSEQ, issued while the reader is still open. FiscalYear,
' PrefectureNumber, InsurerNumber, _database and Refer2 are read from outside the method.
Imports BRINOVAN.ClsGlobal
Imports BRINOVAN.ClsGlobal.InsertValueCls

Partial Public Class ClsKousinH

    '*****************************************************************************************************************
    '* 名称        : H0703更23
    '* 機能        : 市町村集計を更新する（総括）
    '* 戻り値      : True      ：正常
    '*             : False     ：異常
    '*****************************************************************************************************************
    Function H0703更23(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query itself
        ' throws, in which case it is still Nothing and the disposal is skipped.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        ' Holds the UPDATE text for one row at a time; it is reassigned, not appended, at the
        ' start of each row.
        Dim SWK_Sqlフッター As String = ""

        ' The result stays False unless the whole loop finishes; on any failure the method throws
        ' instead of returning False.
        H0703更23 = False

        ' The column aliases use a tb1_ prefix, and every myReader lookup below must use these
        ' exact alias names, not the bare column names.
        Dim SqlTxt As String
        SqlTxt = "select "
        SqlTxt = SqlTxt & " tb1.PKSEQ as tb1_PKSEQ"
        SqlTxt = SqlTxt & ",tb1.NENDO as tb1_NENDO"
        SqlTxt = SqlTxt & ",tb1.TUKI as tb1_TUKI"
        SqlTxt = SqlTxt & ",tb1.TCD as tb1_TCD"
        SqlTxt = SqlTxt & ",tb1.HCD as tb1_HCD"
        SqlTxt = SqlTxt & ",tb1.DIV as tb1_DIV"
        SqlTxt = SqlTxt & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The four H20xx columns are selected but their stored values are not used; the update
        ' rebuilds them from HENY08011 and HENY08021.
        SqlTxt = SqlTxt & ",tb1.H2021 as tb1_H2021"
        SqlTxt = SqlTxt & ",tb1.H2023 as tb1_H2023"
        SqlTxt = SqlTxt & ",tb1.H2031 as tb1_H2031"
        SqlTxt = SqlTxt & ",tb1.H2033 as tb1_H2033"
        SqlTxt = SqlTxt & ",tb1.H204101 as tb1_H204101"
        SqlTxt = SqlTxt & ",tb1.H204102 as tb1_H204102"
        SqlTxt = SqlTxt & ",tb1.H204103 as tb1_H204103"
        SqlTxt = SqlTxt & ",tb1.H204104 as tb1_H204104"
        SqlTxt = SqlTxt & ",tb1.H204105 as tb1_H204105"
        SqlTxt = SqlTxt & ",tb1.H204106 as tb1_H204106"
        SqlTxt = SqlTxt & ",tb1.H204107 as tb1_H204107"
        SqlTxt = SqlTxt & ",tb1.H204108 as tb1_H204108"
        SqlTxt = SqlTxt & ",tb1.H204109 as tb1_H204109"
        SqlTxt = SqlTxt & ",tb1.H204301 as tb1_H204301"
        SqlTxt = SqlTxt & ",tb1.H204302 as tb1_H204302"
        SqlTxt = SqlTxt & ",tb1.H204303 as tb1_H204303"
        SqlTxt = SqlTxt & ",tb1.H204304 as tb1_H204304"
        SqlTxt = SqlTxt & ",tb1.H204305 as tb1_H204305"
        SqlTxt = SqlTxt & ",tb1.H204306 as tb1_H204306"
        SqlTxt = SqlTxt & ",tb1.H204307 as tb1_H204307"
        SqlTxt = SqlTxt & ",tb1.H204308 as tb1_H204308"
        SqlTxt = SqlTxt & ",tb1.H204309 as tb1_H204309"
        SqlTxt = SqlTxt & ",tb1.H204401 as tb1_H204401"
        SqlTxt = SqlTxt & ",tb1.H204402 as tb1_H204402"
        SqlTxt = SqlTxt & ",tb1.H204403 as tb1_H204403"
        SqlTxt = SqlTxt & ",tb1.H204404 as tb1_H204404"
        SqlTxt = SqlTxt & ",tb1.H204405 as tb1_H204405"
        SqlTxt = SqlTxt & ",tb1.H204406 as tb1_H204406"
        SqlTxt = SqlTxt & ",tb1.H204407 as tb1_H204407"
        SqlTxt = SqlTxt & ",tb1.H204408 as tb1_H204408"
        SqlTxt = SqlTxt & ",tb1.H204409 as tb1_H204409"
        SqlTxt = SqlTxt & ",tb1.H204601 as tb1_H204601"
        SqlTxt = SqlTxt & ",tb1.H204602 as tb1_H204602"
        SqlTxt = SqlTxt & ",tb1.H204603 as tb1_H204603"
        SqlTxt = SqlTxt & ",tb1.H204604 as tb1_H204604"
        SqlTxt = SqlTxt & ",tb1.H204605 as tb1_H204605"
        SqlTxt = SqlTxt & ",tb1.H204606 as tb1_H204606"
        SqlTxt = SqlTxt & ",tb1.H204607 as tb1_H204607"
        SqlTxt = SqlTxt & ",tb1.H204608 as tb1_H204608"
        SqlTxt = SqlTxt & ",tb1.H204609 as tb1_H204609"
        SqlTxt = SqlTxt & ",tb1.H204701 as tb1_H204701"
        SqlTxt = SqlTxt & ",tb1.H204702 as tb1_H204702"
        SqlTxt = SqlTxt & ",tb1.H204703 as tb1_H204703"
        SqlTxt = SqlTxt & ",tb1.H204704 as tb1_H204704"
        SqlTxt = SqlTxt & ",tb1.H204705 as tb1_H204705"
        SqlTxt = SqlTxt & ",tb1.H204706 as tb1_H204706"
        SqlTxt = SqlTxt & ",tb1.H204707 as tb1_H204707"
        SqlTxt = SqlTxt & ",tb1.H204708 as tb1_H204708"
        SqlTxt = SqlTxt & ",tb1.H204709 as tb1_H204709"
        SqlTxt = SqlTxt & ",tb1.H204801 as tb1_H204801"
        SqlTxt = SqlTxt & ",tb1.H204802 as tb1_H204802"
        SqlTxt = SqlTxt & ",tb1.H204803 as tb1_H204803"
        SqlTxt = SqlTxt & ",tb1.H204804 as tb1_H204804"
        SqlTxt = SqlTxt & ",tb1.H204805 as tb1_H204805"
        SqlTxt = SqlTxt & ",tb1.H204806 as tb1_H204806"
        SqlTxt = SqlTxt & ",tb1.H204807 as tb1_H204807"
        SqlTxt = SqlTxt & ",tb1.H204808 as tb1_H204808"
        SqlTxt = SqlTxt & ",tb1.H204809 as tb1_H204809"
        SqlTxt = SqlTxt & ",tb1.H204901 as tb1_H204901"
        SqlTxt = SqlTxt & ",tb1.H204902 as tb1_H204902"
        SqlTxt = SqlTxt & ",tb1.H204903 as tb1_H204903"
        SqlTxt = SqlTxt & ",tb1.H204904 as tb1_H204904"
        SqlTxt = SqlTxt & ",tb1.H204905 as tb1_H204905"
        SqlTxt = SqlTxt & ",tb1.H204906 as tb1_H204906"
        SqlTxt = SqlTxt & ",tb1.H204907 as tb1_H204907"
        SqlTxt = SqlTxt & ",tb1.H204908 as tb1_H204908"
        SqlTxt = SqlTxt & ",tb1.H204909 as tb1_H204909"
        ' Of this block of total columns, only H2184, H2188 and H2189 are written back as read;
        ' the others are recomputed from the group columns and lookups.
        SqlTxt = SqlTxt & ",tb1.H2171 as tb1_H2171"
        SqlTxt = SqlTxt & ",tb1.H2173 as tb1_H2173"
        SqlTxt = SqlTxt & ",tb1.H2174 as tb1_H2174"
        SqlTxt = SqlTxt & ",tb1.H2177 as tb1_H2177"
        SqlTxt = SqlTxt & ",tb1.H2178 as tb1_H2178"
        SqlTxt = SqlTxt & ",tb1.H2179 as tb1_H2179"
        SqlTxt = SqlTxt & ",tb1.H2181 as tb1_H2181"
        SqlTxt = SqlTxt & ",tb1.H2183 as tb1_H2183"
        SqlTxt = SqlTxt & ",tb1.H2184 as tb1_H2184"
        SqlTxt = SqlTxt & ",tb1.H2187 as tb1_H2187"
        SqlTxt = SqlTxt & ",tb1.H2188 as tb1_H2188"
        SqlTxt = SqlTxt & ",tb1.H2189 as tb1_H2189"

        SqlTxt = SqlTxt & " from HENY08031 as tb1"
        ' Single quotes in FiscalYear are doubled so the year is embedded as one SQL string
        ' literal.
        SqlTxt = SqlTxt & "  where tb1.NENDO =  '" & Replace(FiscalYear, "'", "''") & "' "
        ' PrefectureNumber and InsurerNumber are embedded as bare numbers, so TCD and HCD are
        ' compared as numeric columns.
        SqlTxt = SqlTxt & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so the database decides the branch. With
        ' gikbn1 = 0 the text reads "HCD = <insurer> and 0 = 0" for the first branch and "... and
        ' 0= 1" for the second, so only the current insurer's rows match. Any value other than 0
        ' or 1 makes both branches false and selects nothing.
        SqlTxt = SqlTxt & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' With gikbn1 = 1, a row qualifies when its insurer's SEL flag in 保険者マスタ is 1. If the
        ' master has no row for that TCD and HCD, the subquery yields NULL, the comparison is not
        ' true, and the row is left out.
        SqlTxt = SqlTxt & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' This range applies to both branches, so with gikbn1 = 0 an InsurerNumber outside 300 to
        ' 887 updates nothing.
        SqlTxt = SqlTxt & "  and  tb1.HCD between 300 and 887 "


        Try
            ' The reader is consumed row by row while UPDATEs run through _database.ExecuteSql in
            ' the same loop.
            myReader = _database.ExecuteSql2(SqlTxt)
            ' With no matching rows the loop is skipped and the method still returns True, so
            ' "nothing to update" is a success.
            If myReader.HasRows Then
                ' Read returns False after the last row, which ends the loop; each pass handles
                ' exactly one HENY08031 row.
                Do Until myReader.Read <> True
                    ' Each base amount is the sum of the same column looked up in HENY08011 and
                    ' HENY08021 for this row's NENDO, TCD and HCD. For example, 4 and 6 give H2021
                    ' = 10. The lookup key is built from the reader's values, so it follows the
                    ' current row, not the method's globals.
                    Dim H2021 As Decimal = (Refer2("HENY08011", "H2021", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "") + Refer2("HENY08021", "H2021", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), ""))
                    Dim H2023 As Decimal = (Refer2("HENY08011", "H2023", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "") + Refer2("HENY08021", "H2023", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), ""))
                    Dim H2031 As Decimal = (Refer2("HENY08011", "H2031", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "") + Refer2("HENY08021", "H2031", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), ""))
                    Dim H2033 As Decimal = (Refer2("HENY08011", "H2033", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "") + Refer2("HENY08021", "H2033", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), ""))

                    ' CDec on a DBNull column throws InvalidCastException, which the Catch below
                    ' wraps, ending the whole run at the first row with an empty amount.
                    Dim H204101 As Decimal = CDec(myReader("tb1_H204101"))
                    Dim H204102 As Decimal = CDec(myReader("tb1_H204102"))
                    Dim H204103 As Decimal = CDec(myReader("tb1_H204103"))
                    Dim H204104 As Decimal = CDec(myReader("tb1_H204104"))
                    Dim H204105 As Decimal = CDec(myReader("tb1_H204105"))
                    Dim H204106 As Decimal = CDec(myReader("tb1_H204106"))
                    Dim H204107 As Decimal = CDec(myReader("tb1_H204107"))
                    Dim H204108 As Decimal = CDec(myReader("tb1_H204108"))
                    Dim H204109 As Decimal = CDec(myReader("tb1_H204109"))

                    Dim H204301 As Decimal = CDec(myReader("tb1_H204301"))
                    Dim H204302 As Decimal = CDec(myReader("tb1_H204302"))
                    Dim H204303 As Decimal = CDec(myReader("tb1_H204303"))
                    Dim H204304 As Decimal = CDec(myReader("tb1_H204304"))
                    Dim H204305 As Decimal = CDec(myReader("tb1_H204305"))
                    Dim H204306 As Decimal = CDec(myReader("tb1_H204306"))
                    Dim H204307 As Decimal = CDec(myReader("tb1_H204307"))
                    Dim H204308 As Decimal = CDec(myReader("tb1_H204308"))
                    Dim H204309 As Decimal = CDec(myReader("tb1_H204309"))

                    Dim H204401 As Decimal = CDec(myReader("tb1_H204401"))
                    Dim H204402 As Decimal = CDec(myReader("tb1_H204402"))
                    Dim H204403 As Decimal = CDec(myReader("tb1_H204403"))
                    Dim H204404 As Decimal = CDec(myReader("tb1_H204404"))
                    Dim H204405 As Decimal = CDec(myReader("tb1_H204405"))
                    Dim H204406 As Decimal = CDec(myReader("tb1_H204406"))
                    Dim H204407 As Decimal = CDec(myReader("tb1_H204407"))
                    Dim H204408 As Decimal = CDec(myReader("tb1_H204408"))
                    Dim H204409 As Decimal = CDec(myReader("tb1_H204409"))

                    ' The H2046xx group is not read into variables; it is copied into the update
                    ' as the reader returns it.
                    Dim H204701 As Decimal = CDec(myReader("tb1_H204701"))
                    Dim H204702 As Decimal = CDec(myReader("tb1_H204702"))
                    Dim H204703 As Decimal = CDec(myReader("tb1_H204703"))
                    Dim H204704 As Decimal = CDec(myReader("tb1_H204704"))
                    Dim H204705 As Decimal = CDec(myReader("tb1_H204705"))
                    Dim H204706 As Decimal = CDec(myReader("tb1_H204706"))
                    Dim H204707 As Decimal = CDec(myReader("tb1_H204707"))
                    Dim H204708 As Decimal = CDec(myReader("tb1_H204708"))
                    Dim H204709 As Decimal = CDec(myReader("tb1_H204709"))

                    Dim H204801 As Decimal = CDec(myReader("tb1_H204801"))
                    Dim H204802 As Decimal = CDec(myReader("tb1_H204802"))
                    Dim H204803 As Decimal = CDec(myReader("tb1_H204803"))
                    Dim H204804 As Decimal = CDec(myReader("tb1_H204804"))
                    Dim H204805 As Decimal = CDec(myReader("tb1_H204805"))
                    Dim H204806 As Decimal = CDec(myReader("tb1_H204806"))
                    Dim H204807 As Decimal = CDec(myReader("tb1_H204807"))
                    Dim H204808 As Decimal = CDec(myReader("tb1_H204808"))
                    Dim H204809 As Decimal = CDec(myReader("tb1_H204809"))

                    Dim H204901 As Decimal = CDec(myReader("tb1_H204901"))
                    Dim H204902 As Decimal = CDec(myReader("tb1_H204902"))
                    Dim H204903 As Decimal = CDec(myReader("tb1_H204903"))
                    Dim H204904 As Decimal = CDec(myReader("tb1_H204904"))
                    Dim H204905 As Decimal = CDec(myReader("tb1_H204905"))
                    Dim H204906 As Decimal = CDec(myReader("tb1_H204906"))
                    Dim H204907 As Decimal = CDec(myReader("tb1_H204907"))
                    Dim H204908 As Decimal = CDec(myReader("tb1_H204908"))
                    Dim H204909 As Decimal = CDec(myReader("tb1_H204909"))

                    ' The three group totals are held in variables because each one is written to
                    ' its own column and also reused in a grand total further down. For example,
                    ' H204101 to H204109 of 1 to 9 give h2171 = 45.
                    Dim h2171 As Decimal = H204101 + H204102 + H204103 + H204104 + H204105 + H204106 + H204107 + H204108 + H204109
                    Dim h2173 As Decimal = H204301 + H204302 + H204303 + H204304 + H204305 + H204306 + H204307 + H204308 + H204309
                    Dim h2177 As Decimal = H204701 + H204702 + H204703 + H204704 + H204705 + H204706 + H204707 + H204708 + H204709

                    'UPDATE
                    'SQL文の作成
                    SWK_Sqlフッター = "UPDATE HENY08031 SET "
                    ' NENDO, TCD, HCD and DIV are set back to the values just read from this same
                    ' row, so the key columns stay as they were.
                    SWK_Sqlフッター += " NENDO =  '" & myReader("tb1_NENDO") & "'"
                    SWK_Sqlフッター += ",TCD =  " & myReader("tb1_TCD")
                    SWK_Sqlフッター += ",HCD =  " & myReader("tb1_HCD")
                    SWK_Sqlフッター += ",DIV =  " & myReader("tb1_DIV")
                    ' CHKKEY is treated as text; its single quotes are doubled so the value
                    ' survives as one SQL literal.
                    SWK_Sqlフッター += ",CHKKEY =  '" & myReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The four base amounts replace whatever was stored, so a change in HENY08011
                    ' or HENY08021 shows up here only when this method runs again.
                    SWK_Sqlフッター += ",H2021 =  " & H2021.ToString
                    SWK_Sqlフッター += ",H2023 =  " & H2023.ToString
                    SWK_Sqlフッター += ",H2031 =  " & H2031.ToString
                    SWK_Sqlフッター += ",H2033 =  " & H2033.ToString

                    ' The group columns are written back from the Decimal values read above, so
                    ' their stored amounts do not change; only the totals built from them do.
                    SWK_Sqlフッター += ",H204101 =  " & H204101.ToString
                    SWK_Sqlフッター += ",H204102 =  " & H204102.ToString
                    SWK_Sqlフッター += ",H204103 =  " & H204103.ToString
                    SWK_Sqlフッター += ",H204104 =  " & H204104.ToString
                    SWK_Sqlフッター += ",H204105 =  " & H204105.ToString
                    SWK_Sqlフッター += ",H204106 =  " & H204106.ToString
                    SWK_Sqlフッター += ",H204107 =  " & H204107.ToString
                    SWK_Sqlフッター += ",H204108 =  " & H204108.ToString
                    SWK_Sqlフッター += ",H204109 =  " & H204109.ToString

                    SWK_Sqlフッター += ",H204301 =  " & H204301.ToString
                    SWK_Sqlフッター += ",H204302 =  " & H204302.ToString
                    SWK_Sqlフッター += ",H204303 =  " & H204303.ToString
                    SWK_Sqlフッター += ",H204304 =  " & H204304.ToString
                    SWK_Sqlフッター += ",H204305 =  " & H204305.ToString
                    SWK_Sqlフッター += ",H204306 =  " & H204306.ToString
                    SWK_Sqlフッター += ",H204307 =  " & H204307.ToString
                    SWK_Sqlフッター += ",H204308 =  " & H204308.ToString
                    SWK_Sqlフッター += ",H204309 =  " & H204309.ToString

                    SWK_Sqlフッター += ",H204401 =  " & H204401.ToString
                    SWK_Sqlフッター += ",H204402 =  " & H204402.ToString
                    SWK_Sqlフッター += ",H204403 =  " & H204403.ToString
                    SWK_Sqlフッター += ",H204404 =  " & H204404.ToString
                    SWK_Sqlフッター += ",H204405 =  " & H204405.ToString
                    SWK_Sqlフッター += ",H204406 =  " & H204406.ToString
                    SWK_Sqlフッター += ",H204407 =  " & H204407.ToString
                    SWK_Sqlフッター += ",H204408 =  " & H204408.ToString
                    SWK_Sqlフッター += ",H204409 =  " & H204409.ToString


                    ' These nine values are concatenated straight from the reader without Decimal
                    ' conversion and take no part in any total.
                    SWK_Sqlフッター += ",H204601 =  " & myReader("tb1_H204601")
                    SWK_Sqlフッター += ",H204602 =  " & myReader("tb1_H204602")
                    SWK_Sqlフッター += ",H204603 =  " & myReader("tb1_H204603")
                    SWK_Sqlフッター += ",H204604 =  " & myReader("tb1_H204604")
                    SWK_Sqlフッター += ",H204605 =  " & myReader("tb1_H204605")
                    SWK_Sqlフッター += ",H204606 =  " & myReader("tb1_H204606")
                    SWK_Sqlフッター += ",H204607 =  " & myReader("tb1_H204607")
                    SWK_Sqlフッター += ",H204608 =  " & myReader("tb1_H204608")
                    SWK_Sqlフッター += ",H204609 =  " & myReader("tb1_H204609")

                    SWK_Sqlフッター += ",H204701 =  " & H204701.ToString
                    SWK_Sqlフッター += ",H204702 =  " & H204702.ToString
                    SWK_Sqlフッター += ",H204703 =  " & H204703.ToString
                    SWK_Sqlフッター += ",H204704 =  " & H204704.ToString
                    SWK_Sqlフッター += ",H204705 =  " & H204705.ToString
                    SWK_Sqlフッター += ",H204706 =  " & H204706.ToString
                    SWK_Sqlフッター += ",H204707 =  " & H204707.ToString
                    SWK_Sqlフッター += ",H204708 =  " & H204708.ToString
                    SWK_Sqlフッター += ",H204709 =  " & H204709.ToString

                    SWK_Sqlフッター += ",H204801 =  " & H204801.ToString
                    SWK_Sqlフッター += ",H204802 =  " & H204802.ToString
                    SWK_Sqlフッター += ",H204803 =  " & H204803.ToString
                    SWK_Sqlフッター += ",H204804 =  " & H204804.ToString
                    SWK_Sqlフッター += ",H204805 =  " & H204805.ToString
                    SWK_Sqlフッター += ",H204806 =  " & H204806.ToString
                    SWK_Sqlフッター += ",H204807 =  " & H204807.ToString
                    SWK_Sqlフッター += ",H204808 =  " & H204808.ToString
                    SWK_Sqlフッター += ",H204809 =  " & H204809.ToString

                    SWK_Sqlフッター += ",H204901 =  " & H204901.ToString
                    SWK_Sqlフッター += ",H204902 =  " & H204902.ToString
                    SWK_Sqlフッター += ",H204903 =  " & H204903.ToString
                    SWK_Sqlフッター += ",H204904 =  " & H204904.ToString
                    SWK_Sqlフッター += ",H204905 =  " & H204905.ToString
                    SWK_Sqlフッター += ",H204906 =  " & H204906.ToString
                    SWK_Sqlフッター += ",H204907 =  " & H204907.ToString
                    SWK_Sqlフッター += ",H204908 =  " & H204908.ToString
                    SWK_Sqlフッター += ",H204909 =  " & H204909.ToString

                    ' H2171 and H2173 store the same sums that later feed H2181 and H2183, so each
                    ' stored total and its share of the grand total always agree.
                    SWK_Sqlフッター += ",H2171 =  " & h2171.ToString
                    SWK_Sqlフッター += ",H2173 =  " & h2173.ToString

                    ' H2174 is summed inline because nothing else in this method reuses it.
                    SWK_Sqlフッター += ",H2174 =  " & (H204401 +
                                                       H204402 +
                                                       H204403 +
                                                       H204404 +
                                                       H204405 +
                                                       H204406 +
                                                       H204407 +
                                                       H204408 +
                                                       H204409).ToString


                    SWK_Sqlフッター += ",H2177 =  " & h2177.ToString


                    ' H2178 and H2179 are likewise inline sums of their nine-column groups, used
                    ' only for their own columns.
                    SWK_Sqlフッター += ",H2178 =  " & (H204801 +
                                                       H204802 +
                                                       H204803 +
                                                       H204804 +
                                                       H204805 +
                                                       H204806 +
                                                       H204807 +
                                                       H204808 +
                                                       H204809).ToString

                    SWK_Sqlフッター += ",H2179 =  " & (H204901 +
                                                       H204902 +
                                                       H204903 +
                                                       H204904 +
                                                       H204905 +
                                                       H204906 +
                                                       H204907 +
                                                       H204908 +
                                                       H204909).ToString

                    ' H2181 adds four parts: the two base amounts H2021 and H2031, this row's
                    ' H2171 group total, and H2171 from HENY08031A for the same NENDO, TCD and
                    ' HCD. For example, 10 + 20 + 45 + 5 = 80. It depends on H2021, H2031 and
                    ' h2171 already being computed above.
                    SWK_Sqlフッター += ",H2181 =  " & (H2021 +
                                                       H2031 +
                                                       h2171 +
                                                       Refer2("HENY08031A", "H2171", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")).ToString

                    ' H2183 follows the same pattern as H2181, using H2023, H2033, this row's
                    ' H2173 group total and HENY08031A's H2173.
                    SWK_Sqlフッター += ",H2183 =  " & (H2023 +
                                                       H2033 +
                                                       h2173 +
                                                       Refer2("HENY08031A", "H2173", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")).ToString

                    ' H2184 is copied back from the row exactly as read and is not recomputed
                    ' here.
                    SWK_Sqlフッター += ",H2184 =  " & myReader("tb1_H2184")

                    SWK_Sqlフッター += ",H2187 =  " & (H2023 +
                                                       H2033 +
                                                       h2177 +
                                                       Refer2("HENY08031A", "H2177", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")).ToString

                    ' H2188 and H2189 are also copied back unchanged from the row.
                    SWK_Sqlフッター += ",H2188 =  " & myReader("tb1_H2188")
                    SWK_Sqlフッター += ",H2189 =  " & myReader("tb1_H2189")

                    ' PKSEQ limits each UPDATE to the one row just read, so rows with the same
                    ' NENDO, TCD and HCD are never touched by another row's statement.
                    SWK_Sqlフッター += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Each row is committed by its own statement in turn, so a failure partway
                    ' through leaves the earlier rows already updated.
                    _database.ExecuteSql(SWK_Sqlフッター)
                Loop
            End If

            ' True is reached only after every selected row has been updated, or when none
            ' matched.
            H0703更23 = True

        Catch ex As System.Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can trace which update routine failed.
            Throw New System.Exception("H0703更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike; the check covers a failure
            ' before ExecuteSql2 returned.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

End Class
