' Copies values from the work table HENY08WK into numbered slot columns of HENY08031. One query
' joins the two tables on NENDO, TCD and HCD. For each joined row, an UPDATE is built and run
' against the HENY08031 row identified by PKSEQ. The work row's DIV picks which two-digit-suffixed
' group of columns receives its values, and a fixed set of tb1 columns is written back with the
' values just read. The reader from _database.ExecuteSql2 stays open while each update runs
' through _database.ExecuteSql, and it is disposed in the Finally block.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
#Region "え"

    ''' <summary>
    ''' gikbn1 selects the scope. With 0, only the insurer in InsurerNumber is processed. With 1,
    ''' every insurer whose 保険者マスタ row has SEL = 1 is processed. Any other value makes both branches
    ''' of the filter false, so nothing is updated, but the method still returns True.
    ''' </summary>
    Public Function H0703更12(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        ' False is only the starting value. Failures leave the method through the rethrown
        ' exception, so a caller sees either True or an exception.
        H0703更12 = False
        Dim SQL As String = ""
        ' The select lists every slot column H1001xx through H1049xx of tb1, but the update below
        ' reads only the tb1 scalar columns and the tb2 values.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H0012 as tb1_H0012"
        SQL = SQL & ",tb1.H0016 as tb1_H0016"
        SQL = SQL & ",tb1.H0023 as tb1_H0023"
        SQL = SQL & ",tb1.H1021 as tb1_H1021"
        SQL = SQL & ",tb1.H1023 as tb1_H1023"
        SQL = SQL & ",tb1.H1031 as tb1_H1031"
        SQL = SQL & ",tb1.H1033 as tb1_H1033"
        SQL = SQL & ",tb1.H100101 as tb1_H100101"
        SQL = SQL & ",tb1.H100102 as tb1_H100102"
        SQL = SQL & ",tb1.H100103 as tb1_H100103"
        SQL = SQL & ",tb1.H100104 as tb1_H100104"
        SQL = SQL & ",tb1.H100105 as tb1_H100105"
        SQL = SQL & ",tb1.H100106 as tb1_H100106"
        SQL = SQL & ",tb1.H100107 as tb1_H100107"
        SQL = SQL & ",tb1.H100108 as tb1_H100108"
        SQL = SQL & ",tb1.H100109 as tb1_H100109"
        SQL = SQL & ",tb1.H100201 as tb1_H100201"
        SQL = SQL & ",tb1.H100202 as tb1_H100202"
        SQL = SQL & ",tb1.H100203 as tb1_H100203"
        SQL = SQL & ",tb1.H100204 as tb1_H100204"
        SQL = SQL & ",tb1.H100205 as tb1_H100205"
        SQL = SQL & ",tb1.H100206 as tb1_H100206"
        SQL = SQL & ",tb1.H100207 as tb1_H100207"
        SQL = SQL & ",tb1.H100208 as tb1_H100208"
        SQL = SQL & ",tb1.H100209 as tb1_H100209"
        SQL = SQL & ",tb1.H100301 as tb1_H100301"
        SQL = SQL & ",tb1.H100302 as tb1_H100302"
        SQL = SQL & ",tb1.H100303 as tb1_H100303"
        SQL = SQL & ",tb1.H100304 as tb1_H100304"
        SQL = SQL & ",tb1.H100305 as tb1_H100305"
        SQL = SQL & ",tb1.H100306 as tb1_H100306"
        SQL = SQL & ",tb1.H100307 as tb1_H100307"
        SQL = SQL & ",tb1.H100308 as tb1_H100308"
        SQL = SQL & ",tb1.H100309 as tb1_H100309"
        SQL = SQL & ",tb1.H100401 as tb1_H100401"
        SQL = SQL & ",tb1.H100402 as tb1_H100402"
        SQL = SQL & ",tb1.H100403 as tb1_H100403"
        SQL = SQL & ",tb1.H100404 as tb1_H100404"
        SQL = SQL & ",tb1.H100405 as tb1_H100405"
        SQL = SQL & ",tb1.H100406 as tb1_H100406"
        SQL = SQL & ",tb1.H100407 as tb1_H100407"
        SQL = SQL & ",tb1.H100408 as tb1_H100408"
        SQL = SQL & ",tb1.H100409 as tb1_H100409"
        SQL = SQL & ",tb1.H104001 as tb1_H104001"
        SQL = SQL & ",tb1.H104002 as tb1_H104002"
        SQL = SQL & ",tb1.H104003 as tb1_H104003"
        SQL = SQL & ",tb1.H104004 as tb1_H104004"
        SQL = SQL & ",tb1.H104005 as tb1_H104005"
        SQL = SQL & ",tb1.H104006 as tb1_H104006"
        SQL = SQL & ",tb1.H104007 as tb1_H104007"
        SQL = SQL & ",tb1.H104008 as tb1_H104008"
        SQL = SQL & ",tb1.H104009 as tb1_H104009"
        SQL = SQL & ",tb1.H104101 as tb1_H104101"
        SQL = SQL & ",tb1.H104102 as tb1_H104102"
        SQL = SQL & ",tb1.H104103 as tb1_H104103"
        SQL = SQL & ",tb1.H104104 as tb1_H104104"
        SQL = SQL & ",tb1.H104105 as tb1_H104105"
        SQL = SQL & ",tb1.H104106 as tb1_H104106"
        SQL = SQL & ",tb1.H104107 as tb1_H104107"
        SQL = SQL & ",tb1.H104108 as tb1_H104108"
        SQL = SQL & ",tb1.H104109 as tb1_H104109"
        SQL = SQL & ",tb1.H104301 as tb1_H104301"
        SQL = SQL & ",tb1.H104302 as tb1_H104302"
        SQL = SQL & ",tb1.H104303 as tb1_H104303"
        SQL = SQL & ",tb1.H104304 as tb1_H104304"
        SQL = SQL & ",tb1.H104305 as tb1_H104305"
        SQL = SQL & ",tb1.H104306 as tb1_H104306"
        SQL = SQL & ",tb1.H104307 as tb1_H104307"
        SQL = SQL & ",tb1.H104308 as tb1_H104308"
        SQL = SQL & ",tb1.H104309 as tb1_H104309"
        SQL = SQL & ",tb1.H104401 as tb1_H104401"
        SQL = SQL & ",tb1.H104402 as tb1_H104402"
        SQL = SQL & ",tb1.H104403 as tb1_H104403"
        SQL = SQL & ",tb1.H104404 as tb1_H104404"
        SQL = SQL & ",tb1.H104405 as tb1_H104405"
        SQL = SQL & ",tb1.H104406 as tb1_H104406"
        SQL = SQL & ",tb1.H104407 as tb1_H104407"
        SQL = SQL & ",tb1.H104408 as tb1_H104408"
        SQL = SQL & ",tb1.H104409 as tb1_H104409"
        SQL = SQL & ",tb1.H104601 as tb1_H104601"
        SQL = SQL & ",tb1.H104602 as tb1_H104602"
        SQL = SQL & ",tb1.H104603 as tb1_H104603"
        SQL = SQL & ",tb1.H104604 as tb1_H104604"
        SQL = SQL & ",tb1.H104605 as tb1_H104605"
        SQL = SQL & ",tb1.H104606 as tb1_H104606"
        SQL = SQL & ",tb1.H104607 as tb1_H104607"
        SQL = SQL & ",tb1.H104608 as tb1_H104608"
        SQL = SQL & ",tb1.H104609 as tb1_H104609"
        SQL = SQL & ",tb1.H104701 as tb1_H104701"
        SQL = SQL & ",tb1.H104702 as tb1_H104702"
        SQL = SQL & ",tb1.H104703 as tb1_H104703"
        SQL = SQL & ",tb1.H104704 as tb1_H104704"
        SQL = SQL & ",tb1.H104705 as tb1_H104705"
        SQL = SQL & ",tb1.H104706 as tb1_H104706"
        SQL = SQL & ",tb1.H104707 as tb1_H104707"
        SQL = SQL & ",tb1.H104708 as tb1_H104708"
        SQL = SQL & ",tb1.H104709 as tb1_H104709"
        SQL = SQL & ",tb1.H104801 as tb1_H104801"
        SQL = SQL & ",tb1.H104802 as tb1_H104802"
        SQL = SQL & ",tb1.H104803 as tb1_H104803"
        SQL = SQL & ",tb1.H104804 as tb1_H104804"
        SQL = SQL & ",tb1.H104805 as tb1_H104805"
        SQL = SQL & ",tb1.H104806 as tb1_H104806"
        SQL = SQL & ",tb1.H104807 as tb1_H104807"
        SQL = SQL & ",tb1.H104808 as tb1_H104808"
        SQL = SQL & ",tb1.H104809 as tb1_H104809"
        SQL = SQL & ",tb1.H104901 as tb1_H104901"
        SQL = SQL & ",tb1.H104902 as tb1_H104902"
        SQL = SQL & ",tb1.H104903 as tb1_H104903"
        SQL = SQL & ",tb1.H104904 as tb1_H104904"
        SQL = SQL & ",tb1.H104905 as tb1_H104905"
        SQL = SQL & ",tb1.H104906 as tb1_H104906"
        SQL = SQL & ",tb1.H104907 as tb1_H104907"
        SQL = SQL & ",tb1.H104908 as tb1_H104908"
        SQL = SQL & ",tb1.H104909 as tb1_H104909"
        SQL = SQL & ",tb1.H1171 as tb1_H1171"
        SQL = SQL & ",tb1.H1173 as tb1_H1173"
        SQL = SQL & ",tb1.H1174 as tb1_H1174"
        SQL = SQL & ",tb1.H1177 as tb1_H1177"
        SQL = SQL & ",tb1.H1178 as tb1_H1178"
        SQL = SQL & ",tb1.H1179 as tb1_H1179"
        SQL = SQL & ",tb1.H1181 as tb1_H1181"
        SQL = SQL & ",tb1.H1183 as tb1_H1183"
        SQL = SQL & ",tb1.H1184 as tb1_H1184"
        SQL = SQL & ",tb1.H1187 as tb1_H1187"
        SQL = SQL & ",tb1.H1188 as tb1_H1188"
        SQL = SQL & ",tb1.H1189 as tb1_H1189"
        ' These tb2 fields are the source values. Their DIV decides the target slot suffix.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        SQL = SQL & ",tb2.H0001 as tb2_H0001"
        SQL = SQL & ",tb2.H0002 as tb2_H0002"
        SQL = SQL & ",tb2.H0003 as tb2_H0003"
        SQL = SQL & ",tb2.H0004 as tb2_H0004"
        SQL = SQL & ",tb2.H0040 as tb2_H0040"
        SQL = SQL & ",tb2.H0042 as tb2_H0042"
        SQL = SQL & ",tb2.H0044 as tb2_H0044"
        SQL = SQL & ",tb2.H0047 as tb2_H0047"
        SQL = SQL & ",tb2.H0048 as tb2_H0048"
        SQL = SQL & " from HENY08031 as tb1"
        ' The join can return several rows per HENY08031 row, one per matching HENY08WK DIV. The
        ' same PKSEQ is then updated once per match, and each pass fills a different slot.
        SQL = SQL & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' inlined as bare numbers. The gikbn1 test is done inside SQL by comparing the literal
        ' with 0 or 1. The DIV <= 9 filter keeps the slot suffix within the 00–09 range that "d2"
        ' produces.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD and tb2.DIV <= 9"

        Dim KousinSQL As String
        Try
            dr = _database.ExecuteSql2(SQL)
            ' An empty result skips the loop and still reaches the True assignment.
            If dr.HasRows = True Then
                While dr.Read = True
                    ' Each statement starts fresh, so nothing from the previous row's update
                    ' carries over.
                    KousinSQL = "UPDATE HENY08031 SET "
                    ' NENDO, TCD, HCD and DIV are rewritten with their current values. They match
                    ' the join keys, so the row keeps its identity.
                    KousinSQL += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    KousinSQL += ",TCD =  " & dr("tb1_TCD")
                    KousinSQL += ",HCD =  " & dr("tb1_HCD")
                    KousinSQL += ",DIV =  " & dr("tb1_DIV")
                    ' Appending "" turns a DBNull into an empty string. Doubling single quotes
                    ' keeps the text from ending the SQL literal early.
                    KousinSQL += ",CHKKEY =  '" & Replace(dr("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' Numeric columns are inserted unquoted, exactly as the reader formats them.
                    KousinSQL += ",H0012 =  " & dr("tb1_H0012")
                    KousinSQL += ",H0016 =  " & dr("tb1_H0016")
                    KousinSQL += ",H0023 =  " & dr("tb1_H0023")
                    KousinSQL += ",H1021 =  " & dr("tb1_H1021")
                    KousinSQL += ",H1023 =  " & dr("tb1_H1023")
                    KousinSQL += ",H1031 =  " & dr("tb1_H1031")
                    KousinSQL += ",H1033 =  " & dr("tb1_H1033")

                    ' The DIV is converted implicitly to Integer. It becomes the slot number, e.g.
                    ' DIV 3 gives the suffix "03".
                    Dim i As Integer = dr("tb2_DIV")
                    ' Text fields map straight across: H0001 → H1001xx, H0002 → H1002xx, H0003 →
                    ' H1003xx, H0004 → H1004xx and H0040 → H1040xx. For DIV 3 the first target is
                    ' H100103.
                    KousinSQL += ",H1001" & i.ToString("d2") & "='" & Replace(dr("tb2_H0001") & "", "'", "''") & "'"
                    KousinSQL += ",H1002" & i.ToString("d2") & "='" & Replace(dr("tb2_H0002") & "", "'", "''") & "'"
                    KousinSQL += ",H1003" & i.ToString("d2") & "='" & Replace(dr("tb2_H0003") & "", "'", "''") & "'"
                    KousinSQL += ",H1004" & i.ToString("d2") & "='" & Replace(dr("tb2_H0004") & "", "'", "''") & "'"
                    KousinSQL += ",H1040" & i.ToString("d2") & "='" & Replace(dr("tb2_H0040") & "", "'", "''") & "'"
                    ' The numeric fields shift names when copied: H0042 → H1041xx, H0044 →
                    ' H1043xx, H0047 → H1046xx, H0048 → H1047xx. They are written unquoted.
                    KousinSQL += ",H1041" & i.ToString("d2") & "=" & dr("tb2_H0042")
                    KousinSQL += ",H1043" & i.ToString("d2") & "=" & dr("tb2_H0044")
                    KousinSQL += ",H1046" & i.ToString("d2") & "=" & dr("tb2_H0047")
                    KousinSQL += ",H1047" & i.ToString("d2") & "=" & dr("tb2_H0048")


                    ' These tb1 totals are written back with the values just selected, so other
                    ' writers' changes between the select and this update would be overwritten.
                    KousinSQL += ",H1171 =  " & dr("tb1_H1171")
                    KousinSQL += ",H1173 =  " & dr("tb1_H1173")
                    KousinSQL += ",H1174 =  " & dr("tb1_H1174")
                    KousinSQL += ",H1177 =  " & dr("tb1_H1177")
                    KousinSQL += ",H1178 =  " & dr("tb1_H1178")
                    KousinSQL += ",H1179 =  " & dr("tb1_H1179")
                    KousinSQL += ",H1181 =  " & dr("tb1_H1181")
                    KousinSQL += ",H1183 =  " & dr("tb1_H1183")
                    KousinSQL += ",H1184 =  " & dr("tb1_H1184")
                    KousinSQL += ",H1187 =  " & dr("tb1_H1187")
                    KousinSQL += ",H1188 =  " & dr("tb1_H1188")
                    KousinSQL += ",H1189 =  " & dr("tb1_H1189")

                    ' PKSEQ alone identifies the target row, so the NENDO/TCD/HCD written above do
                    ' not affect which row is hit.
                    KousinSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The update runs while the reader is still positioned on the current row. The
                    ' provider must therefore allow a command alongside an open reader on the same
                    ' database object.
                    _database.ExecuteSql(KousinSQL)
                End While
            End If
            ' Reached only after every joined row has been updated. Updates already executed
            ' before an exception are not undone here.
            H0703更12 = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which update step
            ' failed. The original exception is kept as the inner exception.
            Throw New Exception("H0703更12 " + ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. The Nothing check covers the case
            ' where ExecuteSql2 threw before assigning it.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

#End Region
End Class
