Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Empties the work table HENY08WK, then refills it from qualifying HENY09F31 rows with one
    ''' INSERT per row. H0701更32 joins on HENY08WK, so it only sees what the latest call of this
    ''' method left there.
    ''' </summary>
    Public Function H0701更31(ByVal gikbn1 As Integer) As Boolean

        ' Assigning Nothing to a Boolean result gives False. True is set only after every row has
        ' been inserted, and any failure is rethrown, so callers see either True or an exception.
        H0701更31 = Nothing

        Dim R As OdbcDataReader = Nothing
        Dim W_SQL As String

        ' This DELETE sits outside the Try, so a failure here propagates without the method-name
        ' prefix. Each call discards all earlier work rows, whichever insurers they came from.
        _database.ExecuteSql("Delete From HENY08WK")

        W_SQL = "select "
        W_SQL = W_SQL & " tb1.NENDO as tb1_NENDO"
        W_SQL = W_SQL & ",tb1.TUKI as tb1_TUKI"
        W_SQL = W_SQL & ",tb1.TCD as tb1_TCD"
        W_SQL = W_SQL & ",tb1.HCD as tb1_HCD"
        W_SQL = W_SQL & ",tb1.DIV as tb1_DIV"
        W_SQL = W_SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        W_SQL = W_SQL & ",tb1.H0001 as tb1_H0001"
        W_SQL = W_SQL & ",tb1.H0002 as tb1_H0002"
        W_SQL = W_SQL & ",tb1.H0003 as tb1_H0003"
        W_SQL = W_SQL & ",tb1.H0004 as tb1_H0004"
        W_SQL = W_SQL & ",tb1.H0010 as tb1_H0010"
        W_SQL = W_SQL & ",tb1.H0011 as tb1_H0011"
        W_SQL = W_SQL & ",tb1.H0014 as tb1_H0014"
        W_SQL = W_SQL & ",tb1.H0017 as tb1_H0017"
        W_SQL = W_SQL & " from HENY09F31 as tb1"
        ' gikbn1 = 0 keeps only InsurerNumber; gikbn1 = 1 keeps every insurer whose 保険者マスタ.SEL is
        ' 1; any other value matches nothing. Rows also need a non-empty H0010, HCD 300 to 887 and
        ' DIV 1 to 18. They also need a nonzero H0011 on themselves or on the companion row at
        ' DIV+18. For example, a DIV 5 row qualifies if either it or the DIV 23 row has H0011 <>
        ' 0.
        W_SQL = W_SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString() & "= 1)) " & " and  tb1.H0010<>'' " & " and  tb1.HCD between 300 and 887 " & " and  tb1.DIV between 01 and 18 " & " and  (tb1.H0011<>0 or ( (select H0011 from HENY09F31 where  NENDO = tb1.NENDO " & " and  TCD = tb1.TCD " & " and  HCD = tb1.HCD " & " and  DIV = tb1.DIV+18) <>0)) " & ""

        Try
            R = _database.ExecuteSql2(W_SQL)
            If R.HasRows Then
                Do While R.Read
                    W_SQL = "insert into HENY08WK("
                    W_SQL = W_SQL & "  NENDO"
                    W_SQL = W_SQL & " ,TUKI"
                    W_SQL = W_SQL & " ,TCD"
                    W_SQL = W_SQL & " ,HCD"
                    W_SQL = W_SQL & " ,DIV"
                    W_SQL = W_SQL & " ,GYO"
                    W_SQL = W_SQL & " ,CHKKEY"
                    W_SQL = W_SQL & " ,H0001"
                    W_SQL = W_SQL & " ,H0002"
                    W_SQL = W_SQL & " ,H0003"
                    W_SQL = W_SQL & " ,H0004"
                    W_SQL = W_SQL & " ,H0040"
                    W_SQL = W_SQL & " ,H0042"
                    W_SQL = W_SQL & " ,H0043"
                    W_SQL = W_SQL & " ,H0044"
                    W_SQL = W_SQL & " ,H0045"
                    W_SQL = W_SQL & " ,H0047"
                    W_SQL = W_SQL & " ,H0048"
                    W_SQL = W_SQL & ")"
                    W_SQL = W_SQL & " values("
                    W_SQL = W_SQL & " '" & R("tb1_NENDO") & "'"
                    ' TUKI is always stored as null, whatever the source row holds.
                    W_SQL = W_SQL & ",null"
                    W_SQL = W_SQL & "," & R("tb1_TCD").ToString
                    W_SQL = W_SQL & "," & R("tb1_HCD").ToString
                    ' DIV is written as a quoted literal.
                    W_SQL = W_SQL + ",'" & R("tb1_DIV") & "'"
                    ' GYO keeps DIV 1 to 9 unchanged and shifts DIV 10 to 18 up by 6. For example,
                    ' DIV 9 gives 9, DIV 10 gives 16 and DIV 18 gives 24, so GYO 10 to 15 never
                    ' come from this method.
                    W_SQL = W_SQL + "," & If(R("tb1_DIV") >= 10, R("tb1_DIV") + 6, R("tb1_DIV"))
                    ' Doubling single quotes keeps text values inside their SQL string literal.
                    W_SQL = W_SQL & ",'" & R("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL & ",'" & R("tb1_H0001").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL & ",'" & R("tb1_H0002").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL & ",'" & R("tb1_H0003").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL & ",'" & R("tb1_H0004").ToString.Replace("'", "''") & "'"
                    ' Source H0010 lands in work column H0040, the first of the seven trailing
                    ' columns.
                    W_SQL = W_SQL & ",'" & R("tb1_H0010").ToString.Replace("'", "''") & "'"
                    ' Goes to H0042: H0011 - H0014 of this row plus the same expression that
                    ' Refer2 evaluates on the DIV+18 companion row. Arithmetic binds tighter than
                    ' &, so the sum is computed before it is appended. For example, 500 - 100 plus
                    ' a companion 200 - 50 gives 550.
                    W_SQL = W_SQL & "," & R("tb1_H0011") - R("tb1_H0014") + Refer2("HENY09F31", "H0011-H0014", "NENDO = '" & R("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R("tb1_TCD") & " And " & "HCD" & " = " & R("tb1_HCD") & " And " & "DIV" & " = " & R("tb1_DIV") + 18, "") + 0
                    ' H0043, H0044 and H0045 are written as zero.
                    W_SQL = W_SQL & ",0"
                    W_SQL = W_SQL & ",0"
                    W_SQL = W_SQL & ",0"
                    ' Source H0017 goes to H0047 as a quoted value. H0048, which follows, is zero.
                    W_SQL = W_SQL & ",'" & R("tb1_H0017") + 0 & "'"
                    W_SQL = W_SQL & ",0"
                    W_SQL = W_SQL & ");"

                    ' One statement per reader row, issued while the reader is still open.
                    _database.ExecuteSql(W_SQL)
                Loop
            End If
            H0701更31 = True
            ' Exit Function inside the Try still runs the Finally block, so the reader is
            ' disposed.
            Exit Function
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner one.
            Throw New Exception("H0701更31 " & ex.Message, ex)
        Finally
            If R IsNot Nothing Then R.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Copies work rows from H0701更31 into the per-DIV slot columns of HENY08012 rows with the same
    ''' NENDO, TCD and HCD. Each work row produces one UPDATE, which fills the slot named by that
    ''' row's DIV.
    ''' </summary>
    Public Function H0701更32(ByVal gikbn1 As Integer) As Boolean

        ' Starts as False; True is set only after the loop finishes, and failures are rethrown.
        H0701更32 = Nothing

        Dim R As OdbcDataReader = Nothing
        Dim W_SQL As String

        W_SQL = "select "
        W_SQL = W_SQL & " tb1.PKSEQ as tb1_PKSEQ"
        W_SQL = W_SQL & ",tb1.NENDO as tb1_NENDO"
        W_SQL = W_SQL & ",tb1.TUKI as tb1_TUKI"
        W_SQL = W_SQL & ",tb1.TCD as tb1_TCD"
        W_SQL = W_SQL & ",tb1.HCD as tb1_HCD"
        W_SQL = W_SQL & ",tb1.DIV as tb1_DIV"
        W_SQL = W_SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        W_SQL = W_SQL & ",tb1.H3021 as tb1_H3021"
        W_SQL = W_SQL & ",tb1.H3022 as tb1_H3022"
        W_SQL = W_SQL & ",tb1.H3023 as tb1_H3023"
        W_SQL = W_SQL & ",tb1.H3031 as tb1_H3031"
        W_SQL = W_SQL & ",tb1.H3032 as tb1_H3032"
        W_SQL = W_SQL & ",tb1.H3033 as tb1_H3033"
        W_SQL = W_SQL & ",tb1.H300101 as tb1_H300101"
        W_SQL = W_SQL & ",tb1.H300102 as tb1_H300102"
        W_SQL = W_SQL & ",tb1.H300103 as tb1_H300103"
        W_SQL = W_SQL & ",tb1.H300104 as tb1_H300104"
        W_SQL = W_SQL & ",tb1.H300105 as tb1_H300105"
        W_SQL = W_SQL & ",tb1.H300106 as tb1_H300106"
        W_SQL = W_SQL & ",tb1.H300107 as tb1_H300107"
        W_SQL = W_SQL & ",tb1.H300201 as tb1_H300201"
        W_SQL = W_SQL & ",tb1.H300202 as tb1_H300202"
        W_SQL = W_SQL & ",tb1.H300203 as tb1_H300203"
        W_SQL = W_SQL & ",tb1.H300204 as tb1_H300204"
        W_SQL = W_SQL & ",tb1.H300205 as tb1_H300205"
        W_SQL = W_SQL & ",tb1.H300206 as tb1_H300206"
        W_SQL = W_SQL & ",tb1.H300207 as tb1_H300207"
        W_SQL = W_SQL & ",tb1.H300301 as tb1_H300301"
        W_SQL = W_SQL & ",tb1.H300302 as tb1_H300302"
        W_SQL = W_SQL & ",tb1.H300303 as tb1_H300303"
        W_SQL = W_SQL & ",tb1.H300304 as tb1_H300304"
        W_SQL = W_SQL & ",tb1.H300305 as tb1_H300305"
        W_SQL = W_SQL & ",tb1.H300306 as tb1_H300306"
        W_SQL = W_SQL & ",tb1.H300307 as tb1_H300307"
        W_SQL = W_SQL & ",tb1.H300401 as tb1_H300401"
        W_SQL = W_SQL & ",tb1.H300402 as tb1_H300402"
        W_SQL = W_SQL & ",tb1.H300403 as tb1_H300403"
        W_SQL = W_SQL & ",tb1.H300404 as tb1_H300404"
        W_SQL = W_SQL & ",tb1.H300405 as tb1_H300405"
        W_SQL = W_SQL & ",tb1.H300406 as tb1_H300406"
        W_SQL = W_SQL & ",tb1.H300407 as tb1_H300407"
        W_SQL = W_SQL & ",tb1.H304001 as tb1_H304001"
        W_SQL = W_SQL & ",tb1.H304002 as tb1_H304002"
        W_SQL = W_SQL & ",tb1.H304003 as tb1_H304003"
        W_SQL = W_SQL & ",tb1.H304004 as tb1_H304004"
        W_SQL = W_SQL & ",tb1.H304005 as tb1_H304005"
        W_SQL = W_SQL & ",tb1.H304006 as tb1_H304006"
        W_SQL = W_SQL & ",tb1.H304007 as tb1_H304007"
        W_SQL = W_SQL & ",tb1.HGYO301 as tb1_HGYO301"
        W_SQL = W_SQL & ",tb1.HGYO302 as tb1_HGYO302"
        W_SQL = W_SQL & ",tb1.HGYO303 as tb1_HGYO303"
        W_SQL = W_SQL & ",tb1.HGYO304 as tb1_HGYO304"
        W_SQL = W_SQL & ",tb1.HGYO305 as tb1_HGYO305"
        W_SQL = W_SQL & ",tb1.HGYO306 as tb1_HGYO306"
        W_SQL = W_SQL & ",tb1.HGYO307 as tb1_HGYO307"
        W_SQL = W_SQL & ",tb1.H304101 as tb1_H304101"
        W_SQL = W_SQL & ",tb1.H304102 as tb1_H304102"
        W_SQL = W_SQL & ",tb1.H304103 as tb1_H304103"
        W_SQL = W_SQL & ",tb1.H304104 as tb1_H304104"
        W_SQL = W_SQL & ",tb1.H304105 as tb1_H304105"
        W_SQL = W_SQL & ",tb1.H304106 as tb1_H304106"
        W_SQL = W_SQL & ",tb1.H304107 as tb1_H304107"
        W_SQL = W_SQL & ",tb1.H304201 as tb1_H304201"
        W_SQL = W_SQL & ",tb1.H304202 as tb1_H304202"
        W_SQL = W_SQL & ",tb1.H304203 as tb1_H304203"
        W_SQL = W_SQL & ",tb1.H304204 as tb1_H304204"
        W_SQL = W_SQL & ",tb1.H304205 as tb1_H304205"
        W_SQL = W_SQL & ",tb1.H304206 as tb1_H304206"
        W_SQL = W_SQL & ",tb1.H304207 as tb1_H304207"
        W_SQL = W_SQL & ",tb1.H304301 as tb1_H304301"
        W_SQL = W_SQL & ",tb1.H304302 as tb1_H304302"
        W_SQL = W_SQL & ",tb1.H304303 as tb1_H304303"
        W_SQL = W_SQL & ",tb1.H304304 as tb1_H304304"
        W_SQL = W_SQL & ",tb1.H304305 as tb1_H304305"
        W_SQL = W_SQL & ",tb1.H304306 as tb1_H304306"
        W_SQL = W_SQL & ",tb1.H304307 as tb1_H304307"
        W_SQL = W_SQL & ",tb1.H304601 as tb1_H304601"
        W_SQL = W_SQL & ",tb1.H304602 as tb1_H304602"
        W_SQL = W_SQL & ",tb1.H304603 as tb1_H304603"
        W_SQL = W_SQL & ",tb1.H304604 as tb1_H304604"
        W_SQL = W_SQL & ",tb1.H304605 as tb1_H304605"
        W_SQL = W_SQL & ",tb1.H304606 as tb1_H304606"
        W_SQL = W_SQL & ",tb1.H304607 as tb1_H304607"
        W_SQL = W_SQL & ",tb1.H304701 as tb1_H304701"
        W_SQL = W_SQL & ",tb1.H304702 as tb1_H304702"
        W_SQL = W_SQL & ",tb1.H304703 as tb1_H304703"
        W_SQL = W_SQL & ",tb1.H304704 as tb1_H304704"
        W_SQL = W_SQL & ",tb1.H304705 as tb1_H304705"
        W_SQL = W_SQL & ",tb1.H304706 as tb1_H304706"
        W_SQL = W_SQL & ",tb1.H304707 as tb1_H304707"
        W_SQL = W_SQL & ",tb1.H3171 as tb1_H3171"
        W_SQL = W_SQL & ",tb1.H3173 as tb1_H3173"
        W_SQL = W_SQL & ",tb1.H3177 as tb1_H3177"
        W_SQL = W_SQL & ",tb1.H3181 as tb1_H3181"
        W_SQL = W_SQL & ",tb1.H3183 as tb1_H3183"
        W_SQL = W_SQL & ",tb1.H3187 as tb1_H3187"
        W_SQL = W_SQL & ",tb2.DIV as tb2_DIV"
        W_SQL = W_SQL & ",tb2.H0001 as tb2_H0001"
        W_SQL = W_SQL & ",tb2.H0002 as tb2_H0002"
        W_SQL = W_SQL & ",tb2.H0003 as tb2_H0003"
        W_SQL = W_SQL & ",tb2.H0004 as tb2_H0004"
        W_SQL = W_SQL & ",tb2.H0040 as tb2_H0040"
        W_SQL = W_SQL & ",tb2.GYO as tb2_GYO"
        W_SQL = W_SQL & ",tb2.H0042 as tb2_H0042"
        W_SQL = W_SQL & ",tb2.H0047 as tb2_H0047"
        W_SQL = W_SQL & " from HENY08012 as tb1"
        W_SQL = W_SQL & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' Uses the same gikbn1 insurer filter as H0701更31. The HCD range needs no repeat because
        ' the join with HENY08WK already limits HCD to 300 to 887. tb2.DIV <= 7 keeps slot
        ' suffixes within 01 to 07, the only slot columns the table has in this select.
        W_SQL = W_SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString() & "= 1))" & " and  tb1.NENDO = tb2.NENDO " & " and  tb1.TCD = tb2.TCD " & " and  tb1.HCD = tb2.HCD" & " and tb2.DIV <= 7" & ""

        Try
            R = _database.ExecuteSql2(W_SQL)
            If R.HasRows Then
                ' A HENY08012 row appears once per matching work row, so the same PKSEQ can be
                ' updated several times. Each update writes a different slot, while the non-slot
                ' columns are rewritten with the values read by this select.
                Do While R.Read
                    W_SQL = "UPDATE HENY08012 SET "
                    W_SQL = W_SQL + " NENDO =  '" & R("tb1_NENDO") & "'"
                    W_SQL = W_SQL + ",TCD =  " & R("tb1_TCD")
                    W_SQL = W_SQL + ",HCD =  " & R("tb1_HCD")
                    W_SQL = W_SQL + ",DIV =  " & R("tb1_DIV")
                    W_SQL = W_SQL + ",CHKKEY =  '" & R("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL + ",H3021 =  " & R("tb1_H3021")
                    W_SQL = W_SQL + ",H3022 =  " & R("tb1_H3022")
                    W_SQL = W_SQL + ",H3023 =  " & R("tb1_H3023")
                    W_SQL = W_SQL + ",H3031 =  " & R("tb1_H3031")
                    W_SQL = W_SQL + ",H3032 =  " & R("tb1_H3032")
                    W_SQL = W_SQL + ",H3033 =  " & R("tb1_H3033")
                    ' c picks the slot, and "d2" pads it to two digits. For example, c = 3 targets
                    ' H300103, H300203, H300303, H300403, H304003, HGYO303, H304103 and H304603.
                    Dim c As Integer = R("tb2_DIV")
                    W_SQL = W_SQL + ",H3001" & c.ToString("d2") & "='" & R("tb2_H0001").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL + ",H3002" & c.ToString("d2") & "='" & R("tb2_H0002").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL + ",H3003" & c.ToString("d2") & "='" & R("tb2_H0003").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL + ",H3004" & c.ToString("d2") & "='" & R("tb2_H0004").ToString.Replace("'", "''") & "'"
                    W_SQL = W_SQL + ",H3040" & c.ToString("d2") & "='" & R("tb2_H0040").ToString.Replace("'", "''") & "'"
                    ' For DIV 1 to 7, the GYO from H0701更31 equals DIV, because no shift applies
                    ' below 10.
                    W_SQL = W_SQL + ",HGYO3" & c.ToString("d2") & "=" & R("tb2_GYO")
                    ' H3041nn receives the H0011 - H0014 total built in H0701更31, and H3046nn
                    ' receives H0017 by way of H0047. H0701更33 reads these slots as col1 to col7
                    ' and its seven 被者 to 高退職 counts, so it sees fresh values only after this
                    ' method runs.
                    W_SQL = W_SQL + ",H3041" & c.ToString("d2") & "=" & R("tb2_H0042")
                    W_SQL = W_SQL + ",H3046" & c.ToString("d2") & "=" & R("tb2_H0047")
                    W_SQL = W_SQL + ",H3171 =  " & R("tb1_H3171")
                    W_SQL = W_SQL + ",H3173 =  " & R("tb1_H3173")
                    W_SQL = W_SQL + ",H3177 =  " & R("tb1_H3177")
                    W_SQL = W_SQL + ",H3181 =  " & R("tb1_H3181")
                    W_SQL = W_SQL + ",H3183 =  " & R("tb1_H3183")
                    W_SQL = W_SQL + ",H3187 =  " & R("tb1_H3187")
                    ' The row is located by PKSEQ alone; the key columns above are simply written
                    ' back.
                    W_SQL = W_SQL + " where PKSEQ = " & R("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(W_SQL)
                Loop
            End If
            H0701更32 = True
            Exit Function
        Catch ex As Exception
            ' Same wrapping as in H0701更31: the method name is prefixed, and the cause is kept as
            ' the inner exception.
            Throw New Exception("H0701更32 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success, on failure and on the early Exit Function.
            If R IsNot Nothing Then R.Dispose()
        End Try

    End Function
End Class
