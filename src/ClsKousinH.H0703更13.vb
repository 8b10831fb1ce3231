' Recomputes derived totals in the HENY08031 rows for the class's FiscalYear and PrefectureNumber
' and writes each row back. Category picks the rows: either the single insurer InsurerNumber, or
' every insurer flagged with SEL = 1 in 保険者マスタ. For each row read, H1021, H1023, H1031 and H1033
' are rebuilt by adding the same columns from HENY08011 and HENY08021 through Refer2. Nine-column
' groups are summed into H1171 to H1179, and H1181, H1183 and H1187 are derived from those
' results. Everything is then issued as one UPDATE keyed by PKSEQ, through the shared _database
' object.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Category 0 limits the work to the row set of InsurerNumber, and Category 1 covers all
    ''' insurers whose 保険者マスタ SEL is 1. Any other value makes both OR branches false, so no rows are
    ''' selected and the method still returns True. Any failure is rethrown with the method name
    ''' prefixed, so a normal return is always True.
    ''' </summary>
    Public Function H0703更13(Category As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader before disposing it.
        Dim dr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String
        ' The select list carries every column the UPDATE writes back, including those copied
        ' unchanged (H104601 to H104609, H1184, H1188, H1189), because the UPDATE rewrites the
        ' full row rather than only the recomputed fields.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H0012 as tb1_H0012"
        sql = sql & ",tb1.H0013 as tb1_H0013"
        sql = sql & ",tb1.H0016 as tb1_H0016"
        sql = sql & ",tb1.H0020 as tb1_H0020"
        sql = sql & ",tb1.H0023 as tb1_H0023"
        sql = sql & ",tb1.H1021 as tb1_H1021"
        sql = sql & ",tb1.H1023 as tb1_H1023"
        sql = sql & ",tb1.H1031 as tb1_H1031"
        sql = sql & ",tb1.H1033 as tb1_H1033"
        sql = sql & ",tb1.H104101 as tb1_H104101"
        sql = sql & ",tb1.H104102 as tb1_H104102"
        sql = sql & ",tb1.H104103 as tb1_H104103"
        sql = sql & ",tb1.H104104 as tb1_H104104"
        sql = sql & ",tb1.H104105 as tb1_H104105"
        sql = sql & ",tb1.H104106 as tb1_H104106"
        sql = sql & ",tb1.H104107 as tb1_H104107"
        sql = sql & ",tb1.H104108 as tb1_H104108"
        sql = sql & ",tb1.H104109 as tb1_H104109"
        sql = sql & ",tb1.H104301 as tb1_H104301"
        sql = sql & ",tb1.H104302 as tb1_H104302"
        sql = sql & ",tb1.H104303 as tb1_H104303"
        sql = sql & ",tb1.H104304 as tb1_H104304"
        sql = sql & ",tb1.H104305 as tb1_H104305"
        sql = sql & ",tb1.H104306 as tb1_H104306"
        sql = sql & ",tb1.H104307 as tb1_H104307"
        sql = sql & ",tb1.H104308 as tb1_H104308"
        sql = sql & ",tb1.H104309 as tb1_H104309"
        sql = sql & ",tb1.H104401 as tb1_H104401"
        sql = sql & ",tb1.H104402 as tb1_H104402"
        sql = sql & ",tb1.H104403 as tb1_H104403"
        sql = sql & ",tb1.H104404 as tb1_H104404"
        sql = sql & ",tb1.H104405 as tb1_H104405"
        sql = sql & ",tb1.H104406 as tb1_H104406"
        sql = sql & ",tb1.H104407 as tb1_H104407"
        sql = sql & ",tb1.H104408 as tb1_H104408"
        sql = sql & ",tb1.H104409 as tb1_H104409"
        sql = sql & ",tb1.H104601 as tb1_H104601"
        sql = sql & ",tb1.H104602 as tb1_H104602"
        sql = sql & ",tb1.H104603 as tb1_H104603"
        sql = sql & ",tb1.H104604 as tb1_H104604"
        sql = sql & ",tb1.H104605 as tb1_H104605"
        sql = sql & ",tb1.H104606 as tb1_H104606"
        sql = sql & ",tb1.H104607 as tb1_H104607"
        sql = sql & ",tb1.H104608 as tb1_H104608"
        sql = sql & ",tb1.H104609 as tb1_H104609"
        sql = sql & ",tb1.H104701 as tb1_H104701"
        sql = sql & ",tb1.H104702 as tb1_H104702"
        sql = sql & ",tb1.H104703 as tb1_H104703"
        sql = sql & ",tb1.H104704 as tb1_H104704"
        sql = sql & ",tb1.H104705 as tb1_H104705"
        sql = sql & ",tb1.H104706 as tb1_H104706"
        sql = sql & ",tb1.H104707 as tb1_H104707"
        sql = sql & ",tb1.H104708 as tb1_H104708"
        sql = sql & ",tb1.H104709 as tb1_H104709"
        sql = sql & ",tb1.H104801 as tb1_H104801"
        sql = sql & ",tb1.H104802 as tb1_H104802"
        sql = sql & ",tb1.H104803 as tb1_H104803"
        sql = sql & ",tb1.H104804 as tb1_H104804"
        sql = sql & ",tb1.H104805 as tb1_H104805"
        sql = sql & ",tb1.H104806 as tb1_H104806"
        sql = sql & ",tb1.H104807 as tb1_H104807"
        sql = sql & ",tb1.H104808 as tb1_H104808"
        sql = sql & ",tb1.H104809 as tb1_H104809"
        sql = sql & ",tb1.H104901 as tb1_H104901"
        sql = sql & ",tb1.H104902 as tb1_H104902"
        sql = sql & ",tb1.H104903 as tb1_H104903"
        sql = sql & ",tb1.H104904 as tb1_H104904"
        sql = sql & ",tb1.H104905 as tb1_H104905"
        sql = sql & ",tb1.H104906 as tb1_H104906"
        sql = sql & ",tb1.H104907 as tb1_H104907"
        sql = sql & ",tb1.H104908 as tb1_H104908"
        sql = sql & ",tb1.H104909 as tb1_H104909"
        sql = sql & ",tb1.H1171 as tb1_H1171"
        sql = sql & ",tb1.H1173 as tb1_H1173"
        sql = sql & ",tb1.H1174 as tb1_H1174"
        sql = sql & ",tb1.H1177 as tb1_H1177"
        sql = sql & ",tb1.H1178 as tb1_H1178"
        sql = sql & ",tb1.H1179 as tb1_H1179"
        sql = sql & ",tb1.H1181 as tb1_H1181"
        sql = sql & ",tb1.H1183 as tb1_H1183"
        sql = sql & ",tb1.H1184 as tb1_H1184"
        sql = sql & ",tb1.H1187 as tb1_H1187"
        sql = sql & ",tb1.H1188 as tb1_H1188"
        sql = sql & ",tb1.H1189 as tb1_H1189"

        sql = sql & " from HENY08031 as tb1"
        ' Category is spliced in as a literal, so the branch choice happens inside SQL. For
        ' example, Category 1 produces "(HCD = n and 1 = 0) or ((select SEL ...) = 1 and 1 = 1)",
        ' and only the 保険者マスタ branch can match. That subquery is correlated on tb1.TCD and
        ' tb1.HCD. The HCD between 300 and 887 bound applies to both branches, so an InsurerNumber
        ' outside that range selects nothing. NENDO is compared as a quoted string, while TCD and
        ' HCD are compared as bare numbers.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & Category.ToString & " = 0) or ( (select " & "SEL" & " from " & "保険者マスタ" & " where " & " TCD = " & "tb1.TCD" & "  and " &
                                    " HCD = " & "tb1.HCD" & ")  = 1" & "  and   " & Category.ToString & "= 1))" & "  and " & " tb1.HCD between 300 and 887 "
        Try

            ' The reader stays open for the whole loop while each row's UPDATE is issued through
            ' ExecuteSql on the same _database object.
            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows Then
                While dr.Read
                    ' H1021 is the sum of H1021 from HENY08011 and from HENY08021 for the same
                    ' NENDO, TCD and HCD as the current row. For example, values of 100 and 250
                    ' store 350 here. The same filter string is repeated for each of the four
                    ' columns H1021, H1023, H1031 and H1033.
                    Dim H1021 As Decimal = Refer2("HENY08011", "H1021", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08021", "H1021", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim H1023 As Decimal = Refer2("HENY08011", "H1023", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08021", "H1023", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim H1031 As Decimal = Refer2("HENY08011", "H1031", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08021", "H1031", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim H1033 As Decimal = Refer2("HENY08011", "H1033", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08021", "H1033", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Each group value is converted to Decimal from the reader; a DBNull in any of
                    ' these columns raises an InvalidCastException, which the Catch block rewraps.
                    Dim H104101 As Decimal = dr("tb1_H104101")
                    Dim H104102 As Decimal = dr("tb1_H104102")
                    Dim H104103 As Decimal = dr("tb1_H104103")
                    Dim H104104 As Decimal = dr("tb1_H104104")
                    Dim H104105 As Decimal = dr("tb1_H104105")
                    Dim H104106 As Decimal = dr("tb1_H104106")
                    Dim H104107 As Decimal = dr("tb1_H104107")
                    Dim H104108 As Decimal = dr("tb1_H104108")
                    Dim H104109 As Decimal = dr("tb1_H104109")
                    Dim H104301 As Decimal = dr("tb1_H104301")
                    Dim H104302 As Decimal = dr("tb1_H104302")
                    Dim H104303 As Decimal = dr("tb1_H104303")
                    Dim H104304 As Decimal = dr("tb1_H104304")
                    Dim H104305 As Decimal = dr("tb1_H104305")
                    Dim H104306 As Decimal = dr("tb1_H104306")
                    Dim H104307 As Decimal = dr("tb1_H104307")
                    Dim H104308 As Decimal = dr("tb1_H104308")
                    Dim H104309 As Decimal = dr("tb1_H104309")
                    Dim H104401 As Decimal = dr("tb1_H104401")
                    Dim H104402 As Decimal = dr("tb1_H104402")
                    Dim H104403 As Decimal = dr("tb1_H104403")
                    Dim H104404 As Decimal = dr("tb1_H104404")
                    Dim H104405 As Decimal = dr("tb1_H104405")
                    Dim H104406 As Decimal = dr("tb1_H104406")
                    Dim H104407 As Decimal = dr("tb1_H104407")
                    Dim H104408 As Decimal = dr("tb1_H104408")
                    Dim H104409 As Decimal = dr("tb1_H104409")
                    ' The H10460x group is not read into variables; those nine values are copied
                    ' straight from the reader into the UPDATE further down and play no part in
                    ' any total.
                    Dim H104701 As Decimal = dr("tb1_H104701")
                    Dim H104702 As Decimal = dr("tb1_H104702")
                    Dim H104703 As Decimal = dr("tb1_H104703")
                    Dim H104704 As Decimal = dr("tb1_H104704")
                    Dim H104705 As Decimal = dr("tb1_H104705")
                    Dim H104706 As Decimal = dr("tb1_H104706")
                    Dim H104707 As Decimal = dr("tb1_H104707")
                    Dim H104708 As Decimal = dr("tb1_H104708")
                    Dim H104709 As Decimal = dr("tb1_H104709")
                    Dim H104801 As Decimal = dr("tb1_H104801")
                    Dim H104802 As Decimal = dr("tb1_H104802")
                    Dim H104803 As Decimal = dr("tb1_H104803")
                    Dim H104804 As Decimal = dr("tb1_H104804")
                    Dim H104805 As Decimal = dr("tb1_H104805")
                    Dim H104806 As Decimal = dr("tb1_H104806")
                    Dim H104807 As Decimal = dr("tb1_H104807")
                    Dim H104808 As Decimal = dr("tb1_H104808")
                    Dim H104809 As Decimal = dr("tb1_H104809")
                    Dim H104901 As Decimal = dr("tb1_H104901")
                    Dim H104902 As Decimal = dr("tb1_H104902")
                    Dim H104903 As Decimal = dr("tb1_H104903")
                    Dim H104904 As Decimal = dr("tb1_H104904")
                    Dim H104905 As Decimal = dr("tb1_H104905")
                    Dim H104906 As Decimal = dr("tb1_H104906")
                    Dim H104907 As Decimal = dr("tb1_H104907")
                    Dim H104908 As Decimal = dr("tb1_H104908")
                    Dim H104909 As Decimal = dr("tb1_H104909")

                    ' H1171, H1173 and H1177 are held in variables because they are reused in
                    ' H1181, H1183 and H1187. For example, sub-values 1 through 9 give 45. The
                    ' H10444, H10448 and H10449 groups are summed inline in the UPDATE instead.
                    Dim H1171 As Decimal = H104101 + H104102 + H104103 + H104104 + H104105 + H104106 + H104107 + H104108 + H104109
                    Dim H1173 As Decimal = H104301 + H104302 + H104303 + H104304 + H104305 + H104306 + H104307 + H104308 + H104309
                    Dim H1177 As Decimal = H104701 + H104702 + H104703 + H104704 + H104705 + H104706 + H104707 + H104708 + H104709

                    ' The sql variable is reused for the UPDATE; the select text is no longer
                    ' needed once the reader has executed it.
                    sql = "UPDATE HENY08031 SET "
                    ' Key and descriptive columns are written back with the values just read, so
                    ' only the recomputed columns actually change.
                    sql += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    sql += ",TCD =  " & dr("tb1_TCD")
                    sql += ",HCD =  " & dr("tb1_HCD")
                    sql += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled so the value stays inside its SQL string
                    ' literal.
                    sql += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sql += ",H0012 =  " & dr("tb1_H0012")
                    ' H0013 and H0020 are added to the SET list only when not null, so a null
                    ' value leaves that column out of the statement entirely.
                    If Not IsDBNull(dr("tb1_H0013")) Then
                        sql += ",H0013 =  '" & dr("tb1_H0013") & "'"
                    End If
                    sql += ",H0016 =  " & dr("tb1_H0016")
                    If Not IsDBNull(dr("tb1_H0020")) Then
                        sql += ",H0020 =  '" & dr("tb1_H0020") & "'"
                    End If
                    sql += ",H0023 =  " & dr("tb1_H0023")
                    ' These four values come from the HENY08011 and HENY08021 sums, not from the
                    ' HENY08031 row itself.
                    sql += ",H1021 =  " & H1021
                    sql += ",H1023 =  " & H1023
                    sql += ",H1031 =  " & H1031
                    sql += ",H1033 =  " & H1033
                    sql += ",H104101 =  " & H104101
                    sql += ",H104102 =  " & H104102
                    sql += ",H104103 =  " & H104103
                    sql += ",H104104 =  " & H104104
                    sql += ",H104105 =  " & H104105
                    sql += ",H104106 =  " & H104106
                    sql += ",H104107 =  " & H104107
                    sql += ",H104108 =  " & H104108
                    sql += ",H104109 =  " & H104109
                    sql += ",H104301 =  " & H104301
                    sql += ",H104302 =  " & H104302
                    sql += ",H104303 =  " & H104303
                    sql += ",H104304 =  " & H104304
                    sql += ",H104305 =  " & H104305
                    sql += ",H104306 =  " & H104306
                    sql += ",H104307 =  " & H104307
                    sql += ",H104308 =  " & H104308
                    sql += ",H104309 =  " & H104309
                    sql += ",H104401 =  " & H104401
                    sql += ",H104402 =  " & H104402
                    sql += ",H104403 =  " & H104403
                    sql += ",H104404 =  " & H104404
                    sql += ",H104405 =  " & H104405
                    sql += ",H104406 =  " & H104406
                    sql += ",H104407 =  " & H104407
                    sql += ",H104408 =  " & H104408
                    sql += ",H104409 =  " & H104409
                    ' The H10460x values pass through unchanged from the selected row.
                    sql += ",H104601 =  " & dr("tb1_H104601")
                    sql += ",H104602 =  " & dr("tb1_H104602")
                    sql += ",H104603 =  " & dr("tb1_H104603")
                    sql += ",H104604 =  " & dr("tb1_H104604")
                    sql += ",H104605 =  " & dr("tb1_H104605")
                    sql += ",H104606 =  " & dr("tb1_H104606")
                    sql += ",H104607 =  " & dr("tb1_H104607")
                    sql += ",H104608 =  " & dr("tb1_H104608")
                    sql += ",H104609 =  " & dr("tb1_H104609")
                    sql += ",H104701 =  " & H104701
                    sql += ",H104702 =  " & H104702
                    sql += ",H104703 =  " & H104703
                    sql += ",H104704 =  " & H104704
                    sql += ",H104705 =  " & H104705
                    sql += ",H104706 =  " & H104706
                    sql += ",H104707 =  " & H104707
                    sql += ",H104708 =  " & H104708
                    sql += ",H104709 =  " & H104709
                    sql += ",H104801 =  " & H104801
                    sql += ",H104802 =  " & H104802
                    sql += ",H104803 =  " & H104803
                    sql += ",H104804 =  " & H104804
                    sql += ",H104805 =  " & H104805
                    sql += ",H104806 =  " & H104806
                    sql += ",H104807 =  " & H104807
                    sql += ",H104808 =  " & H104808
                    sql += ",H104809 =  " & H104809
                    sql += ",H104901 =  " & H104901
                    sql += ",H104902 =  " & H104902
                    sql += ",H104903 =  " & H104903
                    sql += ",H104904 =  " & H104904
                    sql += ",H104905 =  " & H104905
                    sql += ",H104906 =  " & H104906
                    sql += ",H104907 =  " & H104907
                    sql += ",H104908 =  " & H104908
                    sql += ",H104909 =  " & H104909

                    ' H1171 and H1173 use the variables computed earlier; H1174 below is summed in
                    ' place.
                    sql += ",H1171 =  " & H1171
                    sql += ",H1173 =  " & H1173
                    ' In Visual Basic + binds tighter than &, so the nine-term sum is computed as
                    ' a Decimal before being appended. For example, group values 1 through 9
                    ' append "45", not a digit string.
                    sql += ",H1174 =  " & H104401 + H104402 + H104403 + H104404 + H104405 + H104406 + H104407 + H104408 + H104409

                    sql += ",H1177 =  " & H1177
                    ' H1178 is the sum of the nine H10480x values, computed before concatenation
                    ' in the same way as H1174.
                    sql += ",H1178 =  " & H104801 + H104802 + H104803 + H104804 + H104805 + H104806 + H104807 + H104808 + H104809

                    ' H1179 is the sum of the nine H10490x values.
                    sql += ",H1179 =  " & H104901 + H104902 + H104903 + H104904 + H104905 + H104906 + H104907 + H104908 + H104909

                    ' H1181 adds the two rebuilt columns to the 1041 group total. For example,
                    ' H1021 = 350, H1031 = 200 and H1171 = 45 append 595. The addition happens
                    ' before the & because of operator precedence.
                    sql += ",H1181 =  " & H1021 + H1031 + H1171

                    ' H1183 pairs H1023 and H1033 with the 1043 group total H1173.
                    sql += ",H1183 =  " & H1023 + H1033 + H1173

                    ' H1184, H1188 and H1189 are not recomputed; they are written back with the
                    ' values just read.
                    sql += ",H1184 =  " & dr("tb1_H1184")
                    ' H1187 reuses the same H1023 + H1033 pair as H1183 but adds the 1047 group
                    ' total H1177 instead.
                    sql += ",H1187 =  " & H1023 + H1033 + H1177
                    sql += ",H1188 =  " & dr("tb1_H1188")
                    sql += ",H1189 =  " & dr("tb1_H1189")
                    ' PKSEQ identifies the single row being rewritten, so each UPDATE touches
                    ' exactly the row it was built from.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each UPDATE is sent as soon as its row has been read. A failure on a later
                    ' row ends the loop with the earlier rows' statements already sent.
                    _database.ExecuteSql(sql)

                End While
            End If
            ' Reached only after every selected row has been updated.
            rtn = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException so the caller can see which step failed.
            Throw New Exception("H0703更13 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, releasing the reader even when ExecuteSql2 or an
            ' UPDATE throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Always True here, because every failure path leaves by the rethrow above.
        Return rtn
    End Function

End Class
