' Builds work rows in HENY08WK from HENY101F31, then copies them into numbered slot columns of
' HENY08022. H0702更31 empties HENY08WK and refills it with one row per qualifying DIV, adding in
' the amounts of each row's DIV+18 partner. H0702更32 reads HENY08WK back through a join and runs
' one UPDATE of HENY08022 per matched work row, so H0702更31 must run first for the same fiscal
' year, prefecture and insurer selection. Both take the same gikbn1 switch: 0 limits rows to
' InsurerNumber, and 1 limits them to insurers whose SEL in 保険者マスタ is 1. Each returns True on
' success and otherwise throws an exception whose message starts with the method name.
Partial Public Class ClsKousinH

    ''' <summary>
    ''' Returns True once every qualifying row has been copied. It never returns False, because any
    ''' failure inside the Try is rethrown.
    ''' </summary>
    Public Function H0702更31(ByVal gikbn1 As Integer) As Boolean

        Const ProcName As String = "H0702更31"

        Dim rtn As Boolean = False
        Dim objDrPay As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strINSSQL As String = ""

        ' Emptied first so the work table holds only this run's rows. H0702更32 joins on NENDO, TCD
        ' and HCD alone, so leftover rows with the same keys would be copied too. This delete sits
        ' before the Try, so a failure here is not prefixed with ProcName.
        _database.ExecuteSql("Delete From HENY08WK")

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H0001 as tb1_H0001"
        strSQL &= ",tb1.H0002 as tb1_H0002"
        strSQL &= ",tb1.H0003 as tb1_H0003"
        strSQL &= ",tb1.H0004 as tb1_H0004"
        strSQL &= ",tb1.H0010 as tb1_H0010"
        strSQL &= ",tb1.H0011 as tb1_H0011"
        strSQL &= ",tb1.H0014 as tb1_H0014"
        strSQL &= ",tb1.H0017 as tb1_H0017"
        strSQL &= " from HENY101F31 as tb1"
        ' gikbn1 is spliced in as a literal, so only one OR branch can hold: 0 keeps just HCD =
        ' InsurerNumber, and 1 keeps every HCD whose 保険者マスタ SEL is 1. A row passes if its own
        ' H0011 is non-zero or the DIV+18 row with the same keys has non-zero H0011. For example,
        ' DIV 4 is kept when only DIV 22 carries an amount.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.H0010<>'' " _
                & " and  tb1.HCD between 300 and 887 " _
                & " and  tb1.DIV between 01 and 18 " _
                & " and  (tb1.H0011<>0 or ( (select H0011 from HENY101F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try

            ' ExecuteSql2 returns an open reader. The Finally block disposes it whether or not the
            ' loop completes.
            objDrPay = _database.ExecuteSql2(strSQL)

            ' With no matching rows, HENY08WK stays empty and the method still returns True.
            If objDrPay.HasRows Then
                Do While objDrPay.Read

                    ' One INSERT is built and sent per source row. The column list order must
                    ' match the values list below.
                    strINSSQL = "insert into HENY08WK("
                    strINSSQL &= "  NENDO"
                    strINSSQL &= " ,TUKI"
                    strINSSQL &= " ,TCD"
                    strINSSQL &= " ,HCD"
                    strINSSQL &= " ,DIV"
                    strINSSQL &= " ,GYO"
                    strINSSQL &= " ,CHKKEY"
                    strINSSQL &= " ,H0001"
                    strINSSQL &= " ,H0002"
                    strINSSQL &= " ,H0003"
                    strINSSQL &= " ,H0004"
                    strINSSQL &= " ,H0040"
                    strINSSQL &= " ,H0042"
                    strINSSQL &= " ,H0043"
                    strINSSQL &= " ,H0044"
                    strINSSQL &= " ,H0045"
                    strINSSQL &= " ,H0047"
                    strINSSQL &= " ,H0048"
                    strINSSQL &= ")"

                    strINSSQL &= " values("
                    strINSSQL &= " '" & SqlText(objDrPay.Item("tb1_NENDO")) & "'"
                    ' TUKI is always stored as null rather than copied from the source row.
                    strINSSQL &= ",null"
                    strINSSQL &= "," & objDrPay.Item("tb1_TCD").ToString
                    strINSSQL &= "," & objDrPay.Item("tb1_HCD").ToString
                    ' DIV is written as a quoted literal. H0702更32 converts it back with CInt.
                    strINSSQL &= ",'" & objDrPay.Item("tb1_DIV") & "'"
                    ' GYO equals DIV up to 9 and DIV + 6 from 10 upward. So DIV 9 gives 9 and DIV
                    ' 10 gives 16, and line numbers 10 to 15 are never produced.
                    strINSSQL &= "," & If(objDrPay.Item("tb1_DIV") >= 10, objDrPay.Item("tb1_DIV") + 6, objDrPay.Item("tb1_DIV"))
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_CHKKEY")) & "'"
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_H0001")) & "'"
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_H0002")) & "'"
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_H0003")) & "'"
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_H0004")) & "'"
                    ' H0010 goes into H0040. The WHERE clause has already excluded empty values.
                    strINSSQL &= ",'" & SqlText(objDrPay.Item("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 minus H0014, plus the same difference that Refer2
                    ' reads from the DIV+18 row of the same NENDO, TCD and HCD. For example, DIV 3
                    ' with H0011 100 and H0014 20, and DIV 21 giving 30, stores 110.
                    strINSSQL &= "," & (objDrPay.Item("tb1_H0011") - objDrPay.Item("tb1_H0014") + Refer2("HENY101F31", "H0011-H0014", "NENDO = '" & SqlText(objDrPay.Item("tb1_NENDO")) & "'" _
                                                                               & " And " & "TCD" & " = " & objDrPay.Item("tb1_TCD") _
                                                                               & " And " & "HCD" & " = " & objDrPay.Item("tb1_HCD") _
                                                                               & " And " & "DIV" & " = " & (objDrPay.Item("tb1_DIV") + 18), "") + 0)
                    ' H0043, H0044 and H0045 all start at zero.
                    strINSSQL &= ",0"
                    strINSSQL &= ",0"
                    strINSSQL &= ",0"
                    ' H0017 is copied into H0047 as a quoted value, and H0048 after it is set to
                    ' zero.
                    strINSSQL &= ",'" & objDrPay.Item("tb1_H0017") + 0 & "'"
                    strINSSQL &= ",0"
                    strINSSQL &= ");"

                    ' Each insert is sent as soon as it is built, while the reader is still open.
                    Call _database.ExecuteSql(strINSSQL)

                Loop
            End If

            ' Reached only when every row was inserted without an exception.
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception(ProcName & " " & ex.Message, ex)
        Finally
            If objDrPay IsNot Nothing Then objDrPay.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Needs HENY08WK as filled by H0702更31. With an empty work table the join finds nothing, and
    ''' the method returns True without changing HENY08022.
    ''' </summary>
    Public Function H0702更32(ByVal gikbn1 As Integer) As Boolean

        Const ProcName As String = "H0702更32"

        Dim rtn As Boolean = False
        Dim objDrPay As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wkgyo As Integer

        ' Reads the whole HENY08022 row together with the joined work row's values. Only the
        ' columns named in the UPDATE below are written back.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H3021 as tb1_H3021"
        strSQL &= ",tb1.H3022 as tb1_H3022"
        strSQL &= ",tb1.H3023 as tb1_H3023"
        strSQL &= ",tb1.H3031 as tb1_H3031"
        strSQL &= ",tb1.H3032 as tb1_H3032"
        strSQL &= ",tb1.H3033 as tb1_H3033"
        strSQL &= ",tb1.H300101 as tb1_H300101"
        strSQL &= ",tb1.H300102 as tb1_H300102"
        strSQL &= ",tb1.H300103 as tb1_H300103"
        strSQL &= ",tb1.H300104 as tb1_H300104"
        strSQL &= ",tb1.H300105 as tb1_H300105"
        strSQL &= ",tb1.H300106 as tb1_H300106"
        strSQL &= ",tb1.H300107 as tb1_H300107"
        strSQL &= ",tb1.H300201 as tb1_H300201"
        strSQL &= ",tb1.H300202 as tb1_H300202"
        strSQL &= ",tb1.H300203 as tb1_H300203"
        strSQL &= ",tb1.H300204 as tb1_H300204"
        strSQL &= ",tb1.H300205 as tb1_H300205"
        strSQL &= ",tb1.H300206 as tb1_H300206"
        strSQL &= ",tb1.H300207 as tb1_H300207"
        strSQL &= ",tb1.H300301 as tb1_H300301"
        strSQL &= ",tb1.H300302 as tb1_H300302"
        strSQL &= ",tb1.H300303 as tb1_H300303"
        strSQL &= ",tb1.H300304 as tb1_H300304"
        strSQL &= ",tb1.H300305 as tb1_H300305"
        strSQL &= ",tb1.H300306 as tb1_H300306"
        strSQL &= ",tb1.H300307 as tb1_H300307"
        strSQL &= ",tb1.H300401 as tb1_H300401"
        strSQL &= ",tb1.H300402 as tb1_H300402"
        strSQL &= ",tb1.H300403 as tb1_H300403"
        strSQL &= ",tb1.H300404 as tb1_H300404"
        strSQL &= ",tb1.H300405 as tb1_H300405"
        strSQL &= ",tb1.H300406 as tb1_H300406"
        strSQL &= ",tb1.H300407 as tb1_H300407"
        strSQL &= ",tb1.H304001 as tb1_H304001"
        strSQL &= ",tb1.H304002 as tb1_H304002"
        strSQL &= ",tb1.H304003 as tb1_H304003"
        strSQL &= ",tb1.H304004 as tb1_H304004"
        strSQL &= ",tb1.H304005 as tb1_H304005"
        strSQL &= ",tb1.H304006 as tb1_H304006"
        strSQL &= ",tb1.H304007 as tb1_H304007"
        strSQL &= ",tb1.H304101 as tb1_H304101"
        strSQL &= ",tb1.H304102 as tb1_H304102"
        strSQL &= ",tb1.H304103 as tb1_H304103"
        strSQL &= ",tb1.H304104 as tb1_H304104"
        strSQL &= ",tb1.H304105 as tb1_H304105"
        strSQL &= ",tb1.H304106 as tb1_H304106"
        strSQL &= ",tb1.H304107 as tb1_H304107"
        strSQL &= ",tb1.HGYO301 as tb1_HGYO301"
        strSQL &= ",tb1.HGYO302 as tb1_HGYO302"
        strSQL &= ",tb1.HGYO303 as tb1_HGYO303"
        strSQL &= ",tb1.HGYO304 as tb1_HGYO304"
        strSQL &= ",tb1.HGYO305 as tb1_HGYO305"
        strSQL &= ",tb1.HGYO306 as tb1_HGYO306"
        strSQL &= ",tb1.HGYO307 as tb1_HGYO307"
        strSQL &= ",tb1.H304201 as tb1_H304201"
        strSQL &= ",tb1.H304202 as tb1_H304202"
        strSQL &= ",tb1.H304203 as tb1_H304203"
        strSQL &= ",tb1.H304204 as tb1_H304204"
        strSQL &= ",tb1.H304205 as tb1_H304205"
        strSQL &= ",tb1.H304206 as tb1_H304206"
        strSQL &= ",tb1.H304207 as tb1_H304207"
        strSQL &= ",tb1.H304301 as tb1_H304301"
        strSQL &= ",tb1.H304302 as tb1_H304302"
        strSQL &= ",tb1.H304303 as tb1_H304303"
        strSQL &= ",tb1.H304304 as tb1_H304304"
        strSQL &= ",tb1.H304305 as tb1_H304305"
        strSQL &= ",tb1.H304306 as tb1_H304306"
        strSQL &= ",tb1.H304307 as tb1_H304307"
        strSQL &= ",tb1.H304601 as tb1_H304601"
        strSQL &= ",tb1.H304602 as tb1_H304602"
        strSQL &= ",tb1.H304603 as tb1_H304603"
        strSQL &= ",tb1.H304604 as tb1_H304604"
        strSQL &= ",tb1.H304605 as tb1_H304605"
        strSQL &= ",tb1.H304606 as tb1_H304606"
        strSQL &= ",tb1.H304607 as tb1_H304607"
        strSQL &= ",tb1.H304701 as tb1_H304701"
        strSQL &= ",tb1.H304702 as tb1_H304702"
        strSQL &= ",tb1.H304703 as tb1_H304703"
        strSQL &= ",tb1.H304704 as tb1_H304704"
        strSQL &= ",tb1.H304705 as tb1_H304705"
        strSQL &= ",tb1.H304706 as tb1_H304706"
        strSQL &= ",tb1.H304707 as tb1_H304707"
        strSQL &= ",tb1.H3171 as tb1_H3171"
        strSQL &= ",tb1.H3173 as tb1_H3173"
        strSQL &= ",tb1.H3177 as tb1_H3177"
        strSQL &= ",tb1.H3181 as tb1_H3181"
        strSQL &= ",tb1.H3183 as tb1_H3183"
        strSQL &= ",tb1.H3187 as tb1_H3187"
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.H0001 as tb2_H0001"
        strSQL &= ",tb2.H0002 as tb2_H0002"
        strSQL &= ",tb2.H0003 as tb2_H0003"
        strSQL &= ",tb2.H0004 as tb2_H0004"
        strSQL &= ",tb2.H0040 as tb2_H0040"
        strSQL &= ",tb2.H0042 as tb2_H0042"
        strSQL &= ",tb2.GYO as tb2_GYO"
        strSQL &= ",tb2.H0047 as tb2_H0047"
        strSQL &= " from HENY08022 as tb1"
        ' The join uses NENDO, TCD and HCD only. Each HENY08022 row therefore pairs with every
        ' work row of its insurer, and each pairing produces its own UPDATE.
        strSQL &= " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The insurer filter mirrors H0702更31. tb2.DIV <= 7 keeps only work rows 1 to 7, matching
        ' the slot columns 01 to 07 selected above.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & " and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD" _
                & " and tb2.DIV <= 7"

        Try

            objDrPay = _database.ExecuteSql2(strSQL)

            If objDrPay.HasRows Then
                Do While objDrPay.Read

                    ' Key and header columns are written back with the values just read, so they
                    ' stay as they were. Only the slot columns and the H31xx totals are set from
                    ' the query.
                    strSQL = "UPDATE HENY08022 SET "
                    strSQL &= " NENDO =  '" & SqlText(objDrPay.Item("tb1_NENDO")) & "'"
                    strSQL &= ",TCD =  " & objDrPay.Item("tb1_TCD")
                    strSQL &= ",HCD =  " & objDrPay.Item("tb1_HCD")
                    strSQL &= ",DIV =  " & objDrPay.Item("tb1_DIV")
                    strSQL &= ",CHKKEY =  '" & SqlText(objDrPay.Item("tb1_CHKKEY")) & "'"
                    strSQL &= ",H3021 =  " & objDrPay.Item("tb1_H3021")
                    strSQL &= ",H3022 =  " & objDrPay.Item("tb1_H3022")
                    strSQL &= ",H3023 =  " & objDrPay.Item("tb1_H3023")
                    strSQL &= ",H3031 =  " & objDrPay.Item("tb1_H3031")
                    strSQL &= ",H3032 =  " & objDrPay.Item("tb1_H3032")
                    strSQL &= ",H3033 =  " & objDrPay.Item("tb1_H3033")

                    ' The work row's DIV picks the slot, formatted to two digits with d2. For
                    ' example, DIV 3 gives suffix 03, so H0001 goes to H300103, H0040 to H304003
                    ' and GYO to HGYO303.
                    wkgyo = CInt(objDrPay.Item("tb2_DIV"))
                    strSQL &= ",H3001" & wkgyo.ToString("d2") & "='" & SqlText(objDrPay.Item("tb2_H0001")) & "'"
                    strSQL &= ",H3002" & wkgyo.ToString("d2") & "='" & SqlText(objDrPay.Item("tb2_H0002")) & "'"
                    strSQL &= ",H3003" & wkgyo.ToString("d2") & "='" & SqlText(objDrPay.Item("tb2_H0003")) & "'"
                    strSQL &= ",H3004" & wkgyo.ToString("d2") & "='" & SqlText(objDrPay.Item("tb2_H0004")) & "'"
                    strSQL &= ",H3040" & wkgyo.ToString("d2") & "='" & SqlText(objDrPay.Item("tb2_H0040")) & "'"
                    ' HGYO3nn receives GYO, which equals DIV here because DIV is at most 7.
                    strSQL &= ",HGYO3" & wkgyo.ToString("d2") & "=" & objDrPay.Item("tb2_GYO")
                    ' H0042 and H0047 land in H3041nn and H3046nn, not in columns numbered after
                    ' their own names.
                    strSQL &= ",H3041" & wkgyo.ToString("d2") & "=" & objDrPay.Item("tb2_H0042")
                    strSQL &= ",H3046" & wkgyo.ToString("d2") & "=" & objDrPay.Item("tb2_H0047")

                    strSQL &= ",H3171 =  " & objDrPay.Item("tb1_H3171")
                    strSQL &= ",H3173 =  " & objDrPay.Item("tb1_H3173")
                    strSQL &= ",H3177 =  " & objDrPay.Item("tb1_H3177")
                    strSQL &= ",H3181 =  " & objDrPay.Item("tb1_H3181")
                    strSQL &= ",H3183 =  " & objDrPay.Item("tb1_H3183")
                    strSQL &= ",H3187 =  " & objDrPay.Item("tb1_H3187")
                    ' PKSEQ targets exactly the row that was read. Repeated updates for one row
                    ' each fill the slot of their own DIV and leave the other slots untouched.
                    strSQL &= " where PKSEQ = " & objDrPay.Item("tb1_PKSEQ") & ";"

                    Call _database.ExecuteSql(strSQL)

                Loop
            End If

            ' Reached only when every joined row was updated without an exception.
            rtn = True
        Catch ex As Exception
            ' The message gains the method name and the cause stays as InnerException, the same as
            ' in H0702更31.
            Throw New Exception(ProcName & " " & ex.Message, ex)
        Finally
            If objDrPay IsNot Nothing Then objDrPay.Dispose()
        End Try

        Return rtn

    End Function

End Class
