' Copies per-division values from the work table HENY08WK into the matching numbered columns of
' HENY08001 for one fiscal year and prefecture. One joined query pairs each HENY08001 row with its
' work rows. Each result row then becomes its own UPDATE keyed by PKSEQ, run while the reader is
' still open. The work row's DIV picks the two-digit suffix of the columns that receive the
' values, so a HENY08001 row joined to several work rows is updated once per division. The fiscal
' year, prefecture number, insurer number and database object come from the class's shared state
' and must be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' <summary>
    ''' gikbn1 chooses the scope. With 0, only the insurer in InsurerNumber is processed. With 1,
    ''' every insurer in the prefecture whose 保険者マスタ entry has SEL = 1 is processed. Any other value
    ''' makes both branches of the filter false, so nothing is selected and the method still returns
    ''' True.
    ''' </summary>
    Public Function H07更12(ByVal gikbn1 As Integer) As Boolean

        ' Declared as Nothing before the Try so the Finally block can tell whether ExecuteSql2
        ' ever returned a reader.
        Dim objDataReader As Odbc.OdbcDataReader = Nothing
        ' The result is set to True only after the loop finishes. The Catch block rethrows, so a
        ' caller sees a failure as an exception rather than as a False result.
        H07更12 = False
        Dim strSQL, strSQL2 As String
        ' The tb1_ and tb2_ aliases keep same-named columns such as DIV apart when the reader is
        ' indexed by name below.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H0012 as tb1_H0012"
        strSQL &= ",tb1.H0016 as tb1_H0016"
        strSQL &= ",tb1.H1021 as tb1_H1021"
        strSQL &= ",tb1.H1022 as tb1_H1022"
        strSQL &= ",tb1.H1023 as tb1_H1023"
        strSQL &= ",tb1.H1031 as tb1_H1031"
        strSQL &= ",tb1.H1032 as tb1_H1032"
        strSQL &= ",tb1.H1033 as tb1_H1033"
        ' Each group of per-division columns shares a prefix and ends in a suffix from 01 to 15.
        ' The update builds the same suffixes from tb2.DIV.
        strSQL &= ",tb1.H100101 as tb1_H100101"
        strSQL &= ",tb1.H100102 as tb1_H100102"
        strSQL &= ",tb1.H100103 as tb1_H100103"
        strSQL &= ",tb1.H100104 as tb1_H100104"
        strSQL &= ",tb1.H100105 as tb1_H100105"
        strSQL &= ",tb1.H100106 as tb1_H100106"
        strSQL &= ",tb1.H100107 as tb1_H100107"
        strSQL &= ",tb1.H100108 as tb1_H100108"
        strSQL &= ",tb1.H100109 as tb1_H100109"
        strSQL &= ",tb1.H100110 as tb1_H100110"
        strSQL &= ",tb1.H100111 as tb1_H100111"
        strSQL &= ",tb1.H100112 as tb1_H100112"
        strSQL &= ",tb1.H100113 as tb1_H100113"
        strSQL &= ",tb1.H100114 as tb1_H100114"
        strSQL &= ",tb1.H100115 as tb1_H100115"
        strSQL &= ",tb1.H100201 as tb1_H100201"
        strSQL &= ",tb1.H100202 as tb1_H100202"
        strSQL &= ",tb1.H100203 as tb1_H100203"
        strSQL &= ",tb1.H100204 as tb1_H100204"
        strSQL &= ",tb1.H100205 as tb1_H100205"
        strSQL &= ",tb1.H100206 as tb1_H100206"
        strSQL &= ",tb1.H100207 as tb1_H100207"
        strSQL &= ",tb1.H100208 as tb1_H100208"
        strSQL &= ",tb1.H100209 as tb1_H100209"
        strSQL &= ",tb1.H100210 as tb1_H100210"
        strSQL &= ",tb1.H100211 as tb1_H100211"
        strSQL &= ",tb1.H100212 as tb1_H100212"
        strSQL &= ",tb1.H100213 as tb1_H100213"
        strSQL &= ",tb1.H100214 as tb1_H100214"
        strSQL &= ",tb1.H100215 as tb1_H100215"
        strSQL &= ",tb1.H100301 as tb1_H100301"
        strSQL &= ",tb1.H100302 as tb1_H100302"
        strSQL &= ",tb1.H100303 as tb1_H100303"
        strSQL &= ",tb1.H100304 as tb1_H100304"
        strSQL &= ",tb1.H100305 as tb1_H100305"
        strSQL &= ",tb1.H100306 as tb1_H100306"
        strSQL &= ",tb1.H100307 as tb1_H100307"
        strSQL &= ",tb1.H100308 as tb1_H100308"
        strSQL &= ",tb1.H100309 as tb1_H100309"
        strSQL &= ",tb1.H100310 as tb1_H100310"
        strSQL &= ",tb1.H100311 as tb1_H100311"
        strSQL &= ",tb1.H100312 as tb1_H100312"
        strSQL &= ",tb1.H100313 as tb1_H100313"
        strSQL &= ",tb1.H100314 as tb1_H100314"
        strSQL &= ",tb1.H100315 as tb1_H100315"
        strSQL &= ",tb1.H100401 as tb1_H100401"
        strSQL &= ",tb1.H100402 as tb1_H100402"
        strSQL &= ",tb1.H100403 as tb1_H100403"
        strSQL &= ",tb1.H100404 as tb1_H100404"
        strSQL &= ",tb1.H100405 as tb1_H100405"
        strSQL &= ",tb1.H100406 as tb1_H100406"
        strSQL &= ",tb1.H100407 as tb1_H100407"
        strSQL &= ",tb1.H100408 as tb1_H100408"
        strSQL &= ",tb1.H100409 as tb1_H100409"
        strSQL &= ",tb1.H100410 as tb1_H100410"
        strSQL &= ",tb1.H100411 as tb1_H100411"
        strSQL &= ",tb1.H100412 as tb1_H100412"
        strSQL &= ",tb1.H100413 as tb1_H100413"
        strSQL &= ",tb1.H100414 as tb1_H100414"
        strSQL &= ",tb1.H100415 as tb1_H100415"
        strSQL &= ",tb1.H104001 as tb1_H104001"
        strSQL &= ",tb1.H104002 as tb1_H104002"
        strSQL &= ",tb1.H104003 as tb1_H104003"
        strSQL &= ",tb1.H104004 as tb1_H104004"
        strSQL &= ",tb1.H104005 as tb1_H104005"
        strSQL &= ",tb1.H104006 as tb1_H104006"
        strSQL &= ",tb1.H104007 as tb1_H104007"
        strSQL &= ",tb1.H104008 as tb1_H104008"
        strSQL &= ",tb1.H104009 as tb1_H104009"
        strSQL &= ",tb1.H104010 as tb1_H104010"
        strSQL &= ",tb1.H104011 as tb1_H104011"
        strSQL &= ",tb1.H104012 as tb1_H104012"
        strSQL &= ",tb1.H104013 as tb1_H104013"
        strSQL &= ",tb1.H104014 as tb1_H104014"
        strSQL &= ",tb1.H104015 as tb1_H104015"
        strSQL &= ",tb1.H104101 as tb1_H104101"
        strSQL &= ",tb1.H104102 as tb1_H104102"
        strSQL &= ",tb1.H104103 as tb1_H104103"
        strSQL &= ",tb1.H104104 as tb1_H104104"
        strSQL &= ",tb1.H104105 as tb1_H104105"
        strSQL &= ",tb1.H104106 as tb1_H104106"
        strSQL &= ",tb1.H104107 as tb1_H104107"
        strSQL &= ",tb1.H104108 as tb1_H104108"
        strSQL &= ",tb1.H104109 as tb1_H104109"
        strSQL &= ",tb1.H104110 as tb1_H104110"
        strSQL &= ",tb1.H104111 as tb1_H104111"
        strSQL &= ",tb1.H104112 as tb1_H104112"
        strSQL &= ",tb1.H104113 as tb1_H104113"
        strSQL &= ",tb1.H104114 as tb1_H104114"
        strSQL &= ",tb1.H104115 as tb1_H104115"
        strSQL &= ",tb1.H104201 as tb1_H104201"
        strSQL &= ",tb1.H104202 as tb1_H104202"
        strSQL &= ",tb1.H104203 as tb1_H104203"
        strSQL &= ",tb1.H104204 as tb1_H104204"
        strSQL &= ",tb1.H104205 as tb1_H104205"
        strSQL &= ",tb1.H104206 as tb1_H104206"
        strSQL &= ",tb1.H104207 as tb1_H104207"
        strSQL &= ",tb1.H104208 as tb1_H104208"
        strSQL &= ",tb1.H104209 as tb1_H104209"
        strSQL &= ",tb1.H104210 as tb1_H104210"
        strSQL &= ",tb1.H104211 as tb1_H104211"
        strSQL &= ",tb1.H104212 as tb1_H104212"
        strSQL &= ",tb1.H104213 as tb1_H104213"
        strSQL &= ",tb1.H104214 as tb1_H104214"
        strSQL &= ",tb1.H104215 as tb1_H104215"
        strSQL &= ",tb1.H104301 as tb1_H104301"
        strSQL &= ",tb1.H104302 as tb1_H104302"
        strSQL &= ",tb1.H104303 as tb1_H104303"
        strSQL &= ",tb1.H104304 as tb1_H104304"
        strSQL &= ",tb1.H104305 as tb1_H104305"
        strSQL &= ",tb1.H104306 as tb1_H104306"
        strSQL &= ",tb1.H104307 as tb1_H104307"
        strSQL &= ",tb1.H104308 as tb1_H104308"
        strSQL &= ",tb1.H104309 as tb1_H104309"
        strSQL &= ",tb1.H104310 as tb1_H104310"
        strSQL &= ",tb1.H104311 as tb1_H104311"
        strSQL &= ",tb1.H104312 as tb1_H104312"
        strSQL &= ",tb1.H104313 as tb1_H104313"
        strSQL &= ",tb1.H104314 as tb1_H104314"
        strSQL &= ",tb1.H104315 as tb1_H104315"
        strSQL &= ",tb1.H104401 as tb1_H104401"
        strSQL &= ",tb1.H104402 as tb1_H104402"
        strSQL &= ",tb1.H104403 as tb1_H104403"
        strSQL &= ",tb1.H104404 as tb1_H104404"
        strSQL &= ",tb1.H104405 as tb1_H104405"
        strSQL &= ",tb1.H104406 as tb1_H104406"
        strSQL &= ",tb1.H104407 as tb1_H104407"
        strSQL &= ",tb1.H104408 as tb1_H104408"
        strSQL &= ",tb1.H104409 as tb1_H104409"
        strSQL &= ",tb1.H104410 as tb1_H104410"
        strSQL &= ",tb1.H104411 as tb1_H104411"
        strSQL &= ",tb1.H104412 as tb1_H104412"
        strSQL &= ",tb1.H104413 as tb1_H104413"
        strSQL &= ",tb1.H104414 as tb1_H104414"
        strSQL &= ",tb1.H104415 as tb1_H104415"
        strSQL &= ",tb1.H104601 as tb1_H104601"
        strSQL &= ",tb1.H104602 as tb1_H104602"
        strSQL &= ",tb1.H104603 as tb1_H104603"
        strSQL &= ",tb1.H104604 as tb1_H104604"
        strSQL &= ",tb1.H104605 as tb1_H104605"
        strSQL &= ",tb1.H104606 as tb1_H104606"
        strSQL &= ",tb1.H104607 as tb1_H104607"
        strSQL &= ",tb1.H104608 as tb1_H104608"
        strSQL &= ",tb1.H104609 as tb1_H104609"
        strSQL &= ",tb1.H104610 as tb1_H104610"
        strSQL &= ",tb1.H104611 as tb1_H104611"
        strSQL &= ",tb1.H104612 as tb1_H104612"
        strSQL &= ",tb1.H104613 as tb1_H104613"
        strSQL &= ",tb1.H104614 as tb1_H104614"
        strSQL &= ",tb1.H104615 as tb1_H104615"
        strSQL &= ",tb1.H104701 as tb1_H104701"
        strSQL &= ",tb1.H104702 as tb1_H104702"
        strSQL &= ",tb1.H104703 as tb1_H104703"
        strSQL &= ",tb1.H104704 as tb1_H104704"
        strSQL &= ",tb1.H104705 as tb1_H104705"
        strSQL &= ",tb1.H104706 as tb1_H104706"
        strSQL &= ",tb1.H104707 as tb1_H104707"
        strSQL &= ",tb1.H104708 as tb1_H104708"
        strSQL &= ",tb1.H104709 as tb1_H104709"
        strSQL &= ",tb1.H104710 as tb1_H104710"
        strSQL &= ",tb1.H104711 as tb1_H104711"
        strSQL &= ",tb1.H104712 as tb1_H104712"
        strSQL &= ",tb1.H104713 as tb1_H104713"
        strSQL &= ",tb1.H104714 as tb1_H104714"
        strSQL &= ",tb1.H104715 as tb1_H104715"
        strSQL &= ",tb1.H104801 as tb1_H104801"
        strSQL &= ",tb1.H104802 as tb1_H104802"
        strSQL &= ",tb1.H104803 as tb1_H104803"
        strSQL &= ",tb1.H104804 as tb1_H104804"
        strSQL &= ",tb1.H104805 as tb1_H104805"
        strSQL &= ",tb1.H104806 as tb1_H104806"
        strSQL &= ",tb1.H104807 as tb1_H104807"
        strSQL &= ",tb1.H104808 as tb1_H104808"
        strSQL &= ",tb1.H104809 as tb1_H104809"
        strSQL &= ",tb1.H104810 as tb1_H104810"
        strSQL &= ",tb1.H104811 as tb1_H104811"
        strSQL &= ",tb1.H104812 as tb1_H104812"
        strSQL &= ",tb1.H104813 as tb1_H104813"
        strSQL &= ",tb1.H104814 as tb1_H104814"
        strSQL &= ",tb1.H104815 as tb1_H104815"
        strSQL &= ",tb1.H104901 as tb1_H104901"
        strSQL &= ",tb1.H104902 as tb1_H104902"
        strSQL &= ",tb1.H104903 as tb1_H104903"
        strSQL &= ",tb1.H104904 as tb1_H104904"
        strSQL &= ",tb1.H104905 as tb1_H104905"
        strSQL &= ",tb1.H104906 as tb1_H104906"
        strSQL &= ",tb1.H104907 as tb1_H104907"
        strSQL &= ",tb1.H104908 as tb1_H104908"
        strSQL &= ",tb1.H104909 as tb1_H104909"
        strSQL &= ",tb1.H104910 as tb1_H104910"
        strSQL &= ",tb1.H104911 as tb1_H104911"
        strSQL &= ",tb1.H104912 as tb1_H104912"
        strSQL &= ",tb1.H104913 as tb1_H104913"
        strSQL &= ",tb1.H104914 as tb1_H104914"
        strSQL &= ",tb1.H104915 as tb1_H104915"
        ' These trailing HENY08001 columns are read so the update can write them back with the
        ' values just read.
        strSQL &= ",tb1.H1201 as tb1_H1201"
        strSQL &= ",tb1.H1203 as tb1_H1203"
        strSQL &= ",tb1.H1204 as tb1_H1204"
        strSQL &= ",tb1.H1207 as tb1_H1207"
        strSQL &= ",tb1.H1208 as tb1_H1208"
        strSQL &= ",tb1.H1209 as tb1_H1209"
        strSQL &= ",tb1.H1211 as tb1_H1211"
        strSQL &= ",tb1.H1213 as tb1_H1213"
        strSQL &= ",tb1.H1214 as tb1_H1214"
        strSQL &= ",tb1.H1217 as tb1_H1217"
        strSQL &= ",tb1.H1218 as tb1_H1218"
        strSQL &= ",tb1.H1219 as tb1_H1219"
        ' The work-table fields are the source values, and tb2.DIV decides which suffix they are
        ' written to.
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.H0001 as tb2_H0001"
        strSQL &= ",tb2.H0002 as tb2_H0002"
        strSQL &= ",tb2.H0003 as tb2_H0003"
        strSQL &= ",tb2.H0004 as tb2_H0004"
        strSQL &= ",tb2.H0040 as tb2_H0040"
        strSQL &= ",tb2.H0042 as tb2_H0042"
        strSQL &= ",tb2.H0047 as tb2_H0047"
        strSQL &= " from HENY08001 as tb1"
        ' The join key is year, prefecture code and insurer code. A HENY08001 row therefore
        ' appears once for every work row that has the same key.
        strSQL &= " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is quoted as a text literal, while the prefecture and insurer numbers are
        ' inlined as numbers. With gikbn1 = 0 the test reads "(tb1.HCD = <InsurerNumber> and 0 =
        ' 0) or (... and 0= 1)", so only the first branch can hold. With 1, only the 保険者マスタ branch
        ' can hold. That subquery is compared as a scalar, so it needs at most one row per TCD and
        ' HCD. The filter tb2.DIV <= 15 keeps the suffix within the fifteen columns of each group.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) and " & " tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD and tb2.DIV <= 15"
        Try
            ' ExecuteSql2 returns a reader that is consumed row by row. Each UPDATE below runs
            ' through ExecuteSql before the next Read, so reading and writing are interleaved on
            ' the same table.
            objDataReader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still reports success.
            If objDataReader.HasRows Then
                While objDataReader.Read
                    ' One UPDATE is built per joined row. The key and fixed columns are set to the
                    ' values just read, so in effect only the division columns change.
                    strSQL2 = "UPDATE HENY08001 SET "
                    ' Text values are wrapped in single quotes with embedded quotes doubled, so
                    ' O'Neil becomes 'O''Neil'. Appending an empty string first turns the item
                    ' into a string for Replace.
                    strSQL2 &= " NENDO =  '" & Replace(objDataReader.Item("tb1_NENDO") & "", "'", "''") & "'"
                    ' Numeric fields are inlined as read, with no quotes.
                    strSQL2 &= ",TCD =  " & objDataReader.Item("tb1_TCD")
                    strSQL2 &= ",HCD =  " & objDataReader.Item("tb1_HCD")
                    strSQL2 &= ",DIV =  " & objDataReader.Item("tb1_DIV")
                    strSQL2 &= ",CHKKEY =  '" & Replace(objDataReader.Item("tb1_CHKKEY") & "", "'", "''") & "'"
                    strSQL2 &= ",H0012 =  " & objDataReader.Item("tb1_H0012")
                    strSQL2 &= ",H0016 =  " & objDataReader.Item("tb1_H0016")
                    strSQL2 &= ",H1021 =  " & objDataReader.Item("tb1_H1021")
                    strSQL2 &= ",H1022 =  " & objDataReader.Item("tb1_H1022")
                    strSQL2 &= ",H1023 =  " & objDataReader.Item("tb1_H1023")
                    strSQL2 &= ",H1031 =  " & objDataReader.Item("tb1_H1031")
                    strSQL2 &= ",H1032 =  " & objDataReader.Item("tb1_H1032")
                    strSQL2 &= ",H1033 =  " & objDataReader.Item("tb1_H1033")

                    Dim i As Integer

                    ' The DIV value is converted implicitly to Integer. The d2 format pads it to
                    ' two digits, so DIV 7 becomes "07" and the lines below target H100107,
                    ' H100207, H100307, H100407, H104007, H104107 and H104607.
                    i = objDataReader.Item("tb2_DIV")
                    ' H0001 to H0004 go into H1001 to H1004 for this division, written as quoted
                    ' text.
                    strSQL2 &= ",H1001" & i.ToString("d2") & "='" & Replace(objDataReader.Item("tb2_H0001") & "", "'", "''") & "'"
                    strSQL2 &= ",H1002" & i.ToString("d2") & "='" & Replace(objDataReader.Item("tb2_H0002") & "", "'", "''") & "'"
                    strSQL2 &= ",H1003" & i.ToString("d2") & "='" & Replace(objDataReader.Item("tb2_H0003") & "", "'", "''") & "'"
                    strSQL2 &= ",H1004" & i.ToString("d2") & "='" & Replace(objDataReader.Item("tb2_H0004") & "", "'", "''") & "'"
                    ' H0040 goes into H1040 for this division, also as quoted text.
                    strSQL2 &= ",H1040" & i.ToString("d2") & "='" & Replace(objDataReader.Item("tb2_H0040") & "", "'", "''") & "'"
                    ' The source and target numbers differ here: H0042 goes into H1041 and, on the
                    ' next line, H0047 goes into H1046. Both are inlined without quotes.
                    strSQL2 &= ",H1041" & i.ToString("d2") & "=" & objDataReader.Item("tb2_H0042")
                    strSQL2 &= ",H1046" & i.ToString("d2") & "=" & objDataReader.Item("tb2_H0047")


                    ' The trailing fixed columns are written back with the values read for this
                    ' row.
                    strSQL2 &= ",H1201 =  " & objDataReader.Item("tb1_H1201")
                    strSQL2 &= ",H1203 =  " & objDataReader.Item("tb1_H1203")
                    strSQL2 &= ",H1204 =  " & objDataReader.Item("tb1_H1204")
                    strSQL2 &= ",H1207 =  " & objDataReader.Item("tb1_H1207")
                    strSQL2 &= ",H1208 =  " & objDataReader.Item("tb1_H1208")
                    strSQL2 &= ",H1209 =  " & objDataReader.Item("tb1_H1209")
                    strSQL2 &= ",H1211 =  " & objDataReader.Item("tb1_H1211")
                    strSQL2 &= ",H1213 =  " & objDataReader.Item("tb1_H1213")
                    strSQL2 &= ",H1214 =  " & objDataReader.Item("tb1_H1214")
                    strSQL2 &= ",H1217 =  " & objDataReader.Item("tb1_H1217")
                    strSQL2 &= ",H1218 =  " & objDataReader.Item("tb1_H1218")
                    strSQL2 &= ",H1219 =  " & objDataReader.Item("tb1_H1219")
                    ' PKSEQ from tb1 ties the statement to the exact HENY08001 row that was read,
                    ' and the trailing semicolon ends the statement.
                    strSQL2 &= " where PKSEQ = " & objDataReader.Item("tb1_PKSEQ") & ";"
                    ' Each statement runs at once, one row at a time. This method does no
                    ' rollback, so rows updated before a later failure keep their new values.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' Reached only after every selected row has been updated without an exception.
            H07更12 = True

        Catch Ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can tell which update step failed.
            Throw New Exception("H07更12 " & Ex.Message, Ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers the
            ' case where ExecuteSql2 threw before a reader was assigned.
            If objDataReader IsNot Nothing Then
                objDataReader.Dispose()
            End If
        End Try

    End Function

End Class
