' Recalculates six total columns in HENY08031A for one fiscal year and prefecture, and refreshes
' two descriptive columns from HENY08031. H0703Z更23 selects the target rows first. For each row it
' then issues a separate UPDATE keyed on PKSEQ. That UPDATE writes the detail amounts back
' unchanged, copies H0013 and H0020 from the matching HENY08031 row, and sets H2171, H2173, H2174,
' H2177, H2178 and H2179 to the sum of their nine detail columns. The class members FiscalYear,
' PrefectureNumber and InsurerNumber must be set before the call, and _database serves both the
' read and every write.
Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 sets the scope. With 0, only the insurer in InsurerNumber is processed. With 1, every
    ''' insurer whose 保険者マスタ row has SEL = 1 is processed. Any other value matches no rows, so
    ''' nothing is updated and True is still returned. Failures are rethrown rather than reported as
    ''' False, so callers get either True or an exception.
    ''' </summary>
    Public Function H0703Z更23(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it, and left as Nothing if
        ' ExecuteSql2 throws before assigning it.
        Dim dt As Odbc.OdbcDataReader = Nothing

        ' Stays False until the whole loop has finished.
        H0703Z更23 = False
        ' Every column is aliased with a tb1_ or tb2_ prefix because both tables have H0013 and
        ' H0020, and the aliases let the reader tell the two apart.
        Dim SQL As String = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.H0013 as tb1_H0013"
        SQL += ",tb1.H0020 as tb1_H0020"
        ' The detail columns form groups 2041, 2043, 2044, 2046, 2047, 2048 and 2049, each
        ' numbered 01 to 09. Every group except 2046 gets a total written further down.
        SQL += ",tb1.H204101 as tb1_H204101"
        SQL += ",tb1.H204102 as tb1_H204102"
        SQL += ",tb1.H204103 as tb1_H204103"
        SQL += ",tb1.H204104 as tb1_H204104"
        SQL += ",tb1.H204105 as tb1_H204105"
        SQL += ",tb1.H204106 as tb1_H204106"
        SQL += ",tb1.H204107 as tb1_H204107"
        SQL += ",tb1.H204108 as tb1_H204108"
        SQL += ",tb1.H204109 as tb1_H204109"
        SQL += ",tb1.H204301 as tb1_H204301"
        SQL += ",tb1.H204302 as tb1_H204302"
        SQL += ",tb1.H204303 as tb1_H204303"
        SQL += ",tb1.H204304 as tb1_H204304"
        SQL += ",tb1.H204305 as tb1_H204305"
        SQL += ",tb1.H204306 as tb1_H204306"
        SQL += ",tb1.H204307 as tb1_H204307"
        SQL += ",tb1.H204308 as tb1_H204308"
        SQL += ",tb1.H204309 as tb1_H204309"
        SQL += ",tb1.H204401 as tb1_H204401"
        SQL += ",tb1.H204402 as tb1_H204402"
        SQL += ",tb1.H204403 as tb1_H204403"
        SQL += ",tb1.H204404 as tb1_H204404"
        SQL += ",tb1.H204405 as tb1_H204405"
        SQL += ",tb1.H204406 as tb1_H204406"
        SQL += ",tb1.H204407 as tb1_H204407"
        SQL += ",tb1.H204408 as tb1_H204408"
        SQL += ",tb1.H204409 as tb1_H204409"
        SQL += ",tb1.H204601 as tb1_H204601"
        SQL += ",tb1.H204602 as tb1_H204602"
        SQL += ",tb1.H204603 as tb1_H204603"
        SQL += ",tb1.H204604 as tb1_H204604"
        SQL += ",tb1.H204605 as tb1_H204605"
        SQL += ",tb1.H204606 as tb1_H204606"
        SQL += ",tb1.H204607 as tb1_H204607"
        SQL += ",tb1.H204608 as tb1_H204608"
        SQL += ",tb1.H204609 as tb1_H204609"
        SQL += ",tb1.H204701 as tb1_H204701"
        SQL += ",tb1.H204702 as tb1_H204702"
        SQL += ",tb1.H204703 as tb1_H204703"
        SQL += ",tb1.H204704 as tb1_H204704"
        SQL += ",tb1.H204705 as tb1_H204705"
        SQL += ",tb1.H204706 as tb1_H204706"
        SQL += ",tb1.H204707 as tb1_H204707"
        SQL += ",tb1.H204708 as tb1_H204708"
        SQL += ",tb1.H204709 as tb1_H204709"
        SQL += ",tb1.H204801 as tb1_H204801"
        SQL += ",tb1.H204802 as tb1_H204802"
        SQL += ",tb1.H204803 as tb1_H204803"
        SQL += ",tb1.H204804 as tb1_H204804"
        SQL += ",tb1.H204805 as tb1_H204805"
        SQL += ",tb1.H204806 as tb1_H204806"
        SQL += ",tb1.H204807 as tb1_H204807"
        SQL += ",tb1.H204808 as tb1_H204808"
        SQL += ",tb1.H204809 as tb1_H204809"
        SQL += ",tb1.H204901 as tb1_H204901"
        SQL += ",tb1.H204902 as tb1_H204902"
        SQL += ",tb1.H204903 as tb1_H204903"
        SQL += ",tb1.H204904 as tb1_H204904"
        SQL += ",tb1.H204905 as tb1_H204905"
        SQL += ",tb1.H204906 as tb1_H204906"
        SQL += ",tb1.H204907 as tb1_H204907"
        SQL += ",tb1.H204908 as tb1_H204908"
        SQL += ",tb1.H204909 as tb1_H204909"
        ' The stored totals are selected, but the update recomputes them from the detail columns
        ' instead of reading these values.
        SQL += ",tb1.H2171 as tb1_H2171"
        SQL += ",tb1.H2173 as tb1_H2173"
        SQL += ",tb1.H2174 as tb1_H2174"
        SQL += ",tb1.H2177 as tb1_H2177"
        SQL += ",tb1.H2178 as tb1_H2178"
        SQL += ",tb1.H2179 as tb1_H2179"

        ' HENY08031 contributes only these two columns. Because of the left join, a tb1 row with
        ' no match is still returned, with both values as DBNull.
        SQL += ",tb2.H0013 as tb2_H0013"
        SQL += ",tb2.H0020 as tb2_H0020"

        SQL += " from HENY08031A as tb1"
        ' The join key is NENDO, TCD and HCD. If several tb2 rows share one key, the tb1 row comes
        ' back once per match and is updated once per match, so the last write decides H0013 and
        ' H0020.
        SQL += " left join HENY08031 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' Values are concatenated into the text, with NENDO quoted as a string and TCD and HCD as
        ' numbers. With gikbn1 = 0 and InsurerNumber = 301, the filter reads "(tb1.HCD = 301 and 0
        ' = 0) or (... and 0= 1)", so only insurer 301 qualifies. With gikbn1 = 1, the first
        ' branch is false and the 保険者マスタ SEL flag decides instead. The 300 to 887 bound applies in
        ' both cases, so an InsurerNumber outside it selects nothing.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.HCD between 300 and 887 "

        Try

            dt = _database.ExecuteSql2(SQL)
            ' An empty result skips the loop and still reaches the True assignment.
            If dt.HasRows = True Then
                Do While dt.Read
                    ' These groups go into Decimal locals because each value is used twice: once
                    ' written back and once summed. The implicit conversion from the reader's
                    ' Object fails on a NULL column, which ends the whole pass in the Catch block.
                    ' Rows updated before that point are not reverted here.
                    Dim tb1_H204101 As Decimal = dt("tb1_H204101")
                    Dim tb1_H204102 As Decimal = dt("tb1_H204102")
                    Dim tb1_H204103 As Decimal = dt("tb1_H204103")
                    Dim tb1_H204104 As Decimal = dt("tb1_H204104")
                    Dim tb1_H204105 As Decimal = dt("tb1_H204105")
                    Dim tb1_H204106 As Decimal = dt("tb1_H204106")
                    Dim tb1_H204107 As Decimal = dt("tb1_H204107")
                    Dim tb1_H204108 As Decimal = dt("tb1_H204108")
                    Dim tb1_H204109 As Decimal = dt("tb1_H204109")

                    Dim tb1_H204301 As Decimal = dt("tb1_H204301")
                    Dim tb1_H204302 As Decimal = dt("tb1_H204302")
                    Dim tb1_H204303 As Decimal = dt("tb1_H204303")
                    Dim tb1_H204304 As Decimal = dt("tb1_H204304")
                    Dim tb1_H204305 As Decimal = dt("tb1_H204305")
                    Dim tb1_H204306 As Decimal = dt("tb1_H204306")
                    Dim tb1_H204307 As Decimal = dt("tb1_H204307")
                    Dim tb1_H204308 As Decimal = dt("tb1_H204308")
                    Dim tb1_H204309 As Decimal = dt("tb1_H204309")

                    Dim tb1_H204401 As Decimal = dt("tb1_H204401")
                    Dim tb1_H204402 As Decimal = dt("tb1_H204402")
                    Dim tb1_H204403 As Decimal = dt("tb1_H204403")
                    Dim tb1_H204404 As Decimal = dt("tb1_H204404")
                    Dim tb1_H204405 As Decimal = dt("tb1_H204405")
                    Dim tb1_H204406 As Decimal = dt("tb1_H204406")
                    Dim tb1_H204407 As Decimal = dt("tb1_H204407")
                    Dim tb1_H204408 As Decimal = dt("tb1_H204408")
                    Dim tb1_H204409 As Decimal = dt("tb1_H204409")

                    Dim tb1_H204701 As Decimal = dt("tb1_H204701")
                    Dim tb1_H204702 As Decimal = dt("tb1_H204702")
                    Dim tb1_H204703 As Decimal = dt("tb1_H204703")
                    Dim tb1_H204704 As Decimal = dt("tb1_H204704")
                    Dim tb1_H204705 As Decimal = dt("tb1_H204705")
                    Dim tb1_H204706 As Decimal = dt("tb1_H204706")
                    Dim tb1_H204707 As Decimal = dt("tb1_H204707")
                    Dim tb1_H204708 As Decimal = dt("tb1_H204708")
                    Dim tb1_H204709 As Decimal = dt("tb1_H204709")

                    Dim tb1_H204801 As Decimal = dt("tb1_H204801")
                    Dim tb1_H204802 As Decimal = dt("tb1_H204802")
                    Dim tb1_H204803 As Decimal = dt("tb1_H204803")
                    Dim tb1_H204804 As Decimal = dt("tb1_H204804")
                    Dim tb1_H204805 As Decimal = dt("tb1_H204805")
                    Dim tb1_H204806 As Decimal = dt("tb1_H204806")
                    Dim tb1_H204807 As Decimal = dt("tb1_H204807")
                    Dim tb1_H204808 As Decimal = dt("tb1_H204808")
                    Dim tb1_H204809 As Decimal = dt("tb1_H204809")

                    Dim tb1_H204901 As Decimal = dt("tb1_H204901")
                    Dim tb1_H204902 As Decimal = dt("tb1_H204902")
                    Dim tb1_H204903 As Decimal = dt("tb1_H204903")
                    Dim tb1_H204904 As Decimal = dt("tb1_H204904")
                    Dim tb1_H204905 As Decimal = dt("tb1_H204905")
                    Dim tb1_H204906 As Decimal = dt("tb1_H204906")
                    Dim tb1_H204907 As Decimal = dt("tb1_H204907")
                    Dim tb1_H204908 As Decimal = dt("tb1_H204908")
                    Dim tb1_H204909 As Decimal = dt("tb1_H204909")

                    ' NENDO, TCD, HCD, DIV and CHKKEY are set to the values just read from the
                    ' same row, so they do not change. The row itself is chosen by the PKSEQ
                    ' condition at the end.
                    Dim SQL2 As String = "UPDATE HENY08031A SET "
                    SQL2 += " NENDO =  '" & dt("tb1_NENDO") & "'"
                    SQL2 += ",TCD =  " & dt("tb1_TCD")
                    SQL2 += ",HCD =  " & dt("tb1_HCD")
                    SQL2 += ",DIV =  " & dt("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled so that an embedded apostrophe stays
                    ' inside the SQL literal.
                    SQL2 += ",CHKKEY =  '" & Replace(dt("tb1_CHKKEY").ToString, "'", "''") & "'"

                    ' NULL is written when there was no matching HENY08031 row or its value was
                    ' NULL. Otherwise the text is copied with its quotes doubled. Either way,
                    ' tb1's own previous H0013 is replaced.
                    If IsDBNull(dt("tb2_H0013")) = True Then
                        SQL2 += ",H0013 = Null"
                    Else
                        SQL2 += ",H0013 = '" & Replace(CStr(dt("tb2_H0013")), "'", "''") & "'"
                    End If

                    ' H0020 follows the same rule as H0013, taking its value only from the joined
                    ' row.
                    If IsDBNull(dt("tb2_H0020")) = True Then
                        SQL2 += ",H0020 = Null"
                    Else
                        SQL2 += ",H0020 = '" & Replace(CStr(dt("tb2_H0020")), "'", "''") & "'"
                    End If


                    SQL2 += ",H204101 =  " & tb1_H204101
                    SQL2 += ",H204102 =  " & tb1_H204102
                    SQL2 += ",H204103 =  " & tb1_H204103
                    SQL2 += ",H204104 =  " & tb1_H204104
                    SQL2 += ",H204105 =  " & tb1_H204105
                    SQL2 += ",H204106 =  " & tb1_H204106
                    SQL2 += ",H204107 =  " & tb1_H204107
                    SQL2 += ",H204108 =  " & tb1_H204108
                    SQL2 += ",H204109 =  " & tb1_H204109

                    SQL2 += ",H204301 =  " & tb1_H204301
                    SQL2 += ",H204302 =  " & tb1_H204302
                    SQL2 += ",H204303 =  " & tb1_H204303
                    SQL2 += ",H204304 =  " & tb1_H204304
                    SQL2 += ",H204305 =  " & tb1_H204305
                    SQL2 += ",H204306 =  " & tb1_H204306
                    SQL2 += ",H204307 =  " & tb1_H204307
                    SQL2 += ",H204308 =  " & tb1_H204308
                    SQL2 += ",H204309 =  " & tb1_H204309

                    SQL2 += ",H204401 =  " & tb1_H204401
                    SQL2 += ",H204402 =  " & tb1_H204402
                    SQL2 += ",H204403 =  " & tb1_H204403
                    SQL2 += ",H204404 =  " & tb1_H204404
                    SQL2 += ",H204405 =  " & tb1_H204405
                    SQL2 += ",H204406 =  " & tb1_H204406
                    SQL2 += ",H204407 =  " & tb1_H204407
                    SQL2 += ",H204408 =  " & tb1_H204408
                    SQL2 += ",H204409 =  " & tb1_H204409

                    ' Group 2046 is written straight from the reader without locals, and no total
                    ' is recalculated for it in this method.
                    SQL2 += ",H204601 =  " & dt("tb1_H204601")
                    SQL2 += ",H204602 =  " & dt("tb1_H204602")
                    SQL2 += ",H204603 =  " & dt("tb1_H204603")
                    SQL2 += ",H204604 =  " & dt("tb1_H204604")
                    SQL2 += ",H204605 =  " & dt("tb1_H204605")
                    SQL2 += ",H204606 =  " & dt("tb1_H204606")
                    SQL2 += ",H204607 =  " & dt("tb1_H204607")
                    SQL2 += ",H204608 =  " & dt("tb1_H204608")
                    SQL2 += ",H204609 =  " & dt("tb1_H204609")


                    SQL2 += ",H204701 =  " & tb1_H204701
                    SQL2 += ",H204702 =  " & tb1_H204702
                    SQL2 += ",H204703 =  " & tb1_H204703
                    SQL2 += ",H204704 =  " & tb1_H204704
                    SQL2 += ",H204705 =  " & tb1_H204705
                    SQL2 += ",H204706 =  " & tb1_H204706
                    SQL2 += ",H204707 =  " & tb1_H204707
                    SQL2 += ",H204708 =  " & tb1_H204708
                    SQL2 += ",H204709 =  " & tb1_H204709

                    SQL2 += ",H204801 =  " & tb1_H204801
                    SQL2 += ",H204802 =  " & tb1_H204802
                    SQL2 += ",H204803 =  " & tb1_H204803
                    SQL2 += ",H204804 =  " & tb1_H204804
                    SQL2 += ",H204805 =  " & tb1_H204805
                    SQL2 += ",H204806 =  " & tb1_H204806
                    SQL2 += ",H204807 =  " & tb1_H204807
                    SQL2 += ",H204808 =  " & tb1_H204808
                    SQL2 += ",H204809 =  " & tb1_H204809

                    SQL2 += ",H204901 =  " & tb1_H204901
                    SQL2 += ",H204902 =  " & tb1_H204902
                    SQL2 += ",H204903 =  " & tb1_H204903
                    SQL2 += ",H204904 =  " & tb1_H204904
                    SQL2 += ",H204905 =  " & tb1_H204905
                    SQL2 += ",H204906 =  " & tb1_H204906
                    SQL2 += ",H204907 =  " & tb1_H204907
                    SQL2 += ",H204908 =  " & tb1_H204908
                    SQL2 += ",H204909 =  " & tb1_H204909

                    ' In VB, + binds tighter than &, so the nine decimals are added before the
                    ' result is appended. For example, H204101 through H204109 holding 1 to 9
                    ' produce ",H2171 =  45". Decimal addition keeps every fractional digit of the
                    ' inputs.
                    SQL2 += ",H2171 =  " & tb1_H204101 + tb1_H204102 + tb1_H204103 + tb1_H204104 + tb1_H204105 + tb1_H204106 + tb1_H204107 + tb1_H204108 + tb1_H204109

                    SQL2 += ",H2173 =  " & tb1_H204301 + tb1_H204302 + tb1_H204303 + tb1_H204304 + tb1_H204305 + tb1_H204306 + tb1_H204307 + tb1_H204308 + tb1_H204309

                    SQL2 += ",H2174 =  " & tb1_H204401 + tb1_H204402 + tb1_H204403 + tb1_H204404 + tb1_H204405 + tb1_H204406 + tb1_H204407 + tb1_H204408 + tb1_H204409

                    ' The same nine-column sum as H2171, applied to group 2047. The next two lines
                    ' do the same for groups 2048 and 2049.
                    SQL2 += ",H2177 =  " & tb1_H204701 + tb1_H204702 + tb1_H204703 + tb1_H204704 + tb1_H204705 + tb1_H204706 + tb1_H204707 + tb1_H204708 + tb1_H204709

                    SQL2 += ",H2178 =  " & tb1_H204801 + tb1_H204802 + tb1_H204803 + tb1_H204804 + tb1_H204805 + tb1_H204806 + tb1_H204807 + tb1_H204808 + tb1_H204809

                    SQL2 += ",H2179 =  " & tb1_H204901 + tb1_H204902 + tb1_H204903 + tb1_H204904 + tb1_H204905 + tb1_H204906 + tb1_H204907 + tb1_H204908 + tb1_H204909

                    ' PKSEQ selects exactly the row this iteration read. The trailing semicolon
                    ' ends the statement.
                    SQL2 += " where PKSEQ = " & dt("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as it is built, one statement per selected row,
                    ' while the select reader is still open.
                    _database.ExecuteSql(SQL2)

                Loop
            End If
            ' Reached only when every selected row was updated without an exception.
            H0703Z更23 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception kept as the
            ' inner exception, so callers can see which step failed.
            Throw New Exception("H0703Z更23 " & ex.Message, ex)

        Finally
            ' Runs on success and failure alike, so the reader is closed even when a row
            ' conversion or an UPDATE throws. The Nothing check covers a failure in ExecuteSql2
            ' itself.
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
        End Try

    End Function

End Class
