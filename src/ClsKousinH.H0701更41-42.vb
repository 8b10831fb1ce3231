' Copies yearly amounts from HENY09F41 into the work table HENY08WK, then spreads those work rows
' into numbered column slots of HENY08012. H0701更41 must run before H0701更42, because H0701更42
' reads only what H0701更41 has just written to HENY08WK. Both methods use the same row filter:
' FiscalYear and PrefectureNumber, plus either one insurer or every insurer flagged in 保険者マスタ.
' Both read with ExecuteSql2 and write one statement per row with ExecuteSql. SQL is built by
' string concatenation, and text values read back from the database go through SqlText.
Imports System.Data.Odbc

Partial Public Class ClsKousinH


    ''' <summary>
    ''' 国保他法４１条（H0701更41）
    ''' </summary>
    Public Function H0701更41(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' Returns True once every matching row has been copied. Any failure is thrown instead of
        ' returned.
        H0701更41 = False

        Dim buf As String

        ' The work table is emptied first, so each run rebuilds it from scratch. H0701更42 then
        ' joins against exactly this run's rows.
        _database.ExecuteSql("Delete From HENY08WK")

        buf = "select "
        buf = buf & " tb1.NENDO as tb1_NENDO"
        buf = buf & ",tb1.TUKI as tb1_TUKI"
        buf = buf & ",tb1.TCD as tb1_TCD"
        buf = buf & ",tb1.HCD as tb1_HCD"
        buf = buf & ",tb1.DIV as tb1_DIV"
        buf = buf & ",tb1.CHKKEY as tb1_CHKKEY"
        buf = buf & ",tb1.H0001 as tb1_H0001"
        buf = buf & ",tb1.H0002 as tb1_H0002"
        buf = buf & ",tb1.H0003 as tb1_H0003"
        buf = buf & ",tb1.H0004 as tb1_H0004"
        buf = buf & ",tb1.H0010 as tb1_H0010"
        buf = buf & ",tb1.H0011 as tb1_H0011"
        buf = buf & ",tb1.H0014 as tb1_H0014"
        buf = buf & ",tb1.H0017 as tb1_H0017"
        buf = buf & " from HENY09F41 as tb1"
        ' gikbn1 picks the scope. When it is 0, only HCD = InsurerNumber matches. When it is 1,
        ' every HCD whose 保険者マスタ row has SEL = 1 matches. Any other value satisfies neither branch
        ' and selects no rows.
        buf = buf & "  where tb1.NENDO =  '" & FiscalYear & "' "
        buf = buf & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        buf = buf & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        buf = buf & " and   " & gikbn1.ToString & " = 0) or"
        buf = buf & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        buf = buf & " and  HCD = tb1.HCD)  = 1 "
        buf = buf & " and   " & gikbn1.ToString & "= 1))"
        ' Rows with an empty H0010 are skipped, so every work row gets a non-empty H0040.
        buf = buf & "  and  tb1.H0010<>''"
        buf = buf & "  and  tb1.HCD between 300 and 887"
        ' DIV is limited to 1–18. Each such row pairs with a partner row whose DIV is 18 higher
        ' (19–36) for the same year, prefecture and insurer.
        buf = buf & "  and  tb1.DIV between 01 and 18"
        ' A row is kept when its own H0011 is nonzero or its partner row's H0011 is nonzero, so a
        ' pair with both zero yields no work row.
        buf = buf & "  and  (tb1.H0011<>0 or"
        buf = buf & " ( (select H0011 from HENY09F41 where  NENDO = tb1.NENDO "
        buf = buf & " and  TCD = tb1.TCD "
        buf = buf & " and  HCD = tb1.HCD "
        buf = buf & " and  DIV = tb1.DIV+18) <>0)) "

        Try
            Dim sqlstr As String
            dr = _database.ExecuteSql2(buf)

            If dr.HasRows = True Then
                ' Loops while Read returns True, producing one INSERT per selected row.
                Do Until dr.Read <> True

                    '追加
                    sqlstr = "insert into HENY08WK("
                    sqlstr = sqlstr & "  NENDO"
                    sqlstr = sqlstr & " ,TUKI"
                    sqlstr = sqlstr & " ,TCD"
                    sqlstr = sqlstr & " ,HCD"
                    sqlstr = sqlstr & " ,DIV"
                    sqlstr = sqlstr & " ,GYO"
                    sqlstr = sqlstr & " ,CHKKEY"
                    sqlstr = sqlstr & " ,H0001"
                    sqlstr = sqlstr & " ,H0002"
                    sqlstr = sqlstr & " ,H0003"
                    sqlstr = sqlstr & " ,H0004"
                    sqlstr = sqlstr & " ,H0040"
                    sqlstr = sqlstr & " ,H0042"
                    sqlstr = sqlstr & " ,H0043"
                    sqlstr = sqlstr & " ,H0044"
                    sqlstr = sqlstr & " ,H0045"
                    sqlstr = sqlstr & " ,H0047"
                    sqlstr = sqlstr & " ,H0048"
                    sqlstr = sqlstr & ")"
                    sqlstr = sqlstr & " values("
                    sqlstr = sqlstr & " '" & SqlText(dr("tb1_NENDO")) & "'"
                    ' TUKI is always written as null, even though tb1_TUKI is selected.
                    sqlstr = sqlstr & ",null"
                    sqlstr = sqlstr & "," & dr("tb1_TCD").ToString
                    sqlstr = sqlstr & "," & dr("tb1_HCD").ToString
                    ' DIV is written as quoted text. H0701更42 converts it back with CInt.
                    sqlstr = sqlstr & ",'" & dr("tb1_DIV") & "'"
                    ' GYO leaves DIV 1–9 unchanged and shifts DIV 10–18 up by 6, giving 1–9 and
                    ' 16–24. For example, DIV 12 gives GYO 18, and DIV 9 gives GYO 9.
                    sqlstr = sqlstr & "," & If(dr("tb1_DIV") >= 10, dr("tb1_DIV") + 6, dr("tb1_DIV"))
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_CHKKEY")) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_H0001")) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_H0002")) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_H0003")) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_H0004")) & "'"
                    ' H0040 takes the H0010 text.
                    sqlstr = sqlstr & ",'" & SqlText(dr("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 − H0014 plus the same difference that Refer2 looks
                    ' up on the partner row (DIV + 18). Because & binds more loosely than + and −,
                    ' the sum is computed before it is appended. For example, 500 − 100 on this
                    ' row plus 30 from the partner gives ",430".
                    sqlstr = sqlstr & "," & (dr("tb1_H0011") - dr("tb1_H0014")) + Refer2("HENY09F41", "H0011-H0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "") + 0
                    ' H0043, H0044, H0045 and H0048 are written as 0.
                    sqlstr = sqlstr & ",0"
                    sqlstr = sqlstr & ",0"
                    sqlstr = sqlstr & ",0"
                    ' Adding 0 forces H0017 to a number before it is appended as a quoted value
                    ' for H0047.
                    sqlstr = sqlstr & ",'" & dr("tb1_H0017") + 0 & "'"
                    sqlstr = sqlstr & ",0"
                    sqlstr = sqlstr & ");"
                    _database.ExecuteSql(sqlstr)

                Loop
            End If
            ' Reached only after the whole reader has been consumed. An empty result still returns
            ' True and leaves HENY08WK empty.
            H0701更41 = True
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0701更41 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released before the exception
            ' propagates.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' 国保他法４１条（H0701更42）
    ''' </summary>
    Public Function H0701更42(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' Works from HENY08WK as filled by H0701更41. If that table is empty, the join yields
        ' nothing and the method returns True without updating anything.
        H0701更42 = False

        Dim buf As String

        buf = "select "
        buf = buf & " tb1.PKSEQ as tb1_PKSEQ"
        buf = buf & ",tb1.NENDO as tb1_NENDO"
        buf = buf & ",tb1.TUKI as tb1_TUKI"
        buf = buf & ",tb1.TCD as tb1_TCD"
        buf = buf & ",tb1.HCD as tb1_HCD"
        buf = buf & ",tb1.DIV as tb1_DIV"
        buf = buf & ",tb1.CHKKEY as tb1_CHKKEY"
        buf = buf & ",tb1.H4021 as tb1_H4021"
        buf = buf & ",tb1.H4022 as tb1_H4022"
        buf = buf & ",tb1.H4023 as tb1_H4023"
        buf = buf & ",tb1.H4031 as tb1_H4031"
        buf = buf & ",tb1.H4032 as tb1_H4032"
        buf = buf & ",tb1.H4033 as tb1_H4033"
        buf = buf & ",tb1.H400101 as tb1_H400101"
        buf = buf & ",tb1.H400102 as tb1_H400102"
        buf = buf & ",tb1.H400103 as tb1_H400103"
        buf = buf & ",tb1.H400104 as tb1_H400104"
        buf = buf & ",tb1.H400105 as tb1_H400105"
        buf = buf & ",tb1.H400106 as tb1_H400106"
        buf = buf & ",tb1.H400107 as tb1_H400107"
        buf = buf & ",tb1.H400201 as tb1_H400201"
        buf = buf & ",tb1.H400202 as tb1_H400202"
        buf = buf & ",tb1.H400203 as tb1_H400203"
        buf = buf & ",tb1.H400204 as tb1_H400204"
        buf = buf & ",tb1.H400205 as tb1_H400205"
        buf = buf & ",tb1.H400206 as tb1_H400206"
        buf = buf & ",tb1.H400207 as tb1_H400207"
        buf = buf & ",tb1.H400301 as tb1_H400301"
        buf = buf & ",tb1.H400302 as tb1_H400302"
        buf = buf & ",tb1.H400303 as tb1_H400303"
        buf = buf & ",tb1.H400304 as tb1_H400304"
        buf = buf & ",tb1.H400305 as tb1_H400305"
        buf = buf & ",tb1.H400306 as tb1_H400306"
        buf = buf & ",tb1.H400307 as tb1_H400307"
        buf = buf & ",tb1.H400401 as tb1_H400401"
        buf = buf & ",tb1.H400402 as tb1_H400402"
        buf = buf & ",tb1.H400403 as tb1_H400403"
        buf = buf & ",tb1.H400404 as tb1_H400404"
        buf = buf & ",tb1.H400405 as tb1_H400405"
        buf = buf & ",tb1.H400406 as tb1_H400406"
        buf = buf & ",tb1.H400407 as tb1_H400407"
        buf = buf & ",tb1.H404001 as tb1_H404001"
        buf = buf & ",tb1.H404002 as tb1_H404002"
        buf = buf & ",tb1.H404003 as tb1_H404003"
        buf = buf & ",tb1.H404004 as tb1_H404004"
        buf = buf & ",tb1.H404005 as tb1_H404005"
        buf = buf & ",tb1.H404006 as tb1_H404006"
        buf = buf & ",tb1.H404007 as tb1_H404007"
        buf = buf & ",tb1.HGYO401 as tb1_HGYO401"
        buf = buf & ",tb1.HGYO402 as tb1_HGYO402"
        buf = buf & ",tb1.HGYO403 as tb1_HGYO403"
        buf = buf & ",tb1.HGYO404 as tb1_HGYO404"
        buf = buf & ",tb1.HGYO405 as tb1_HGYO405"
        buf = buf & ",tb1.HGYO406 as tb1_HGYO406"
        buf = buf & ",tb1.HGYO407 as tb1_HGYO407"
        buf = buf & ",tb1.H404101 as tb1_H404101"
        buf = buf & ",tb1.H404102 as tb1_H404102"
        buf = buf & ",tb1.H404103 as tb1_H404103"
        buf = buf & ",tb1.H404104 as tb1_H404104"
        buf = buf & ",tb1.H404105 as tb1_H404105"
        buf = buf & ",tb1.H404106 as tb1_H404106"
        buf = buf & ",tb1.H404107 as tb1_H404107"
        buf = buf & ",tb1.H404201 as tb1_H404201"
        buf = buf & ",tb1.H404202 as tb1_H404202"
        buf = buf & ",tb1.H404203 as tb1_H404203"
        buf = buf & ",tb1.H404204 as tb1_H404204"
        buf = buf & ",tb1.H404205 as tb1_H404205"
        buf = buf & ",tb1.H404206 as tb1_H404206"
        buf = buf & ",tb1.H404207 as tb1_H404207"
        buf = buf & ",tb1.H404301 as tb1_H404301"
        buf = buf & ",tb1.H404302 as tb1_H404302"
        buf = buf & ",tb1.H404303 as tb1_H404303"
        buf = buf & ",tb1.H404304 as tb1_H404304"
        buf = buf & ",tb1.H404305 as tb1_H404305"
        buf = buf & ",tb1.H404306 as tb1_H404306"
        buf = buf & ",tb1.H404307 as tb1_H404307"
        buf = buf & ",tb1.H404601 as tb1_H404601"
        buf = buf & ",tb1.H404602 as tb1_H404602"
        buf = buf & ",tb1.H404603 as tb1_H404603"
        buf = buf & ",tb1.H404604 as tb1_H404604"
        buf = buf & ",tb1.H404605 as tb1_H404605"
        buf = buf & ",tb1.H404606 as tb1_H404606"
        buf = buf & ",tb1.H404607 as tb1_H404607"
        buf = buf & ",tb1.H404701 as tb1_H404701"
        buf = buf & ",tb1.H404702 as tb1_H404702"
        buf = buf & ",tb1.H404703 as tb1_H404703"
        buf = buf & ",tb1.H404704 as tb1_H404704"
        buf = buf & ",tb1.H404705 as tb1_H404705"
        buf = buf & ",tb1.H404706 as tb1_H404706"
        buf = buf & ",tb1.H404707 as tb1_H404707"
        buf = buf & ",tb1.H4171 as tb1_H4171"
        buf = buf & ",tb1.H4173 as tb1_H4173"
        buf = buf & ",tb1.H4177 as tb1_H4177"
        buf = buf & ",tb1.H4181 as tb1_H4181"
        buf = buf & ",tb1.H4183 as tb1_H4183"
        buf = buf & ",tb1.H4187 as tb1_H4187"
        buf = buf & ",tb2.DIV as tb2_DIV"
        buf = buf & ",tb2.H0001 as tb2_H0001"
        buf = buf & ",tb2.H0002 as tb2_H0002"
        buf = buf & ",tb2.H0003 as tb2_H0003"
        buf = buf & ",tb2.H0004 as tb2_H0004"
        buf = buf & ",tb2.H0040 as tb2_H0040"
        buf = buf & ",tb2.GYO as tb2_GYO"
        buf = buf & ",tb2.H0042 as tb2_H0042"
        buf = buf & ",tb2.H0047 as tb2_H0047"
        buf = buf & " from HENY08012 as tb1"
        ' Each HENY08012 row joins to every work row with the same year, prefecture and insurer,
        ' so one target row can come back several times, once per DIV.
        buf = buf & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        buf = buf & "  where tb1.NENDO =  '" & FiscalYear & "' "
        buf = buf & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        buf = buf & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        buf = buf & " and   " & gikbn1.ToString & " = 0) or"
        buf = buf & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        buf = buf & " and  HCD = tb1.HCD)  = 1 "
        buf = buf & " and   " & gikbn1.ToString & "= 1))"
        ' Only work rows with DIV 1–7 are used, matching the seven numbered slots 01–07 that exist
        ' for each column group.
        buf = buf & " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD and tb2.DIV <= 7"

        Try
            Dim sqlstr As String
            dr = _database.ExecuteSql2(buf)


            If dr.HasRows = True Then
                Do Until dr.Read <> True

                    ' NENDO, TCD, HCD, DIV, CHKKEY, H4021–H4033 and H4171–H4187 are written back
                    ' with the values just read from the same row. Only the slot columns for tDiv
                    ' receive new data.
                    sqlstr = "UPDATE HENY08012 SET "
                    sqlstr = sqlstr & " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sqlstr = sqlstr & ",TCD =  " & dr("tb1_TCD")
                    sqlstr = sqlstr & ",HCD =  " & dr("tb1_HCD")
                    sqlstr = sqlstr & ",DIV =  " & dr("tb1_DIV")
                    sqlstr = sqlstr & ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    sqlstr = sqlstr & ",H4021 =  " & dr("tb1_H4021")
                    sqlstr = sqlstr & ",H4022 =  " & dr("tb1_H4022")
                    sqlstr = sqlstr & ",H4023 =  " & dr("tb1_H4023")
                    sqlstr = sqlstr & ",H4031 =  " & dr("tb1_H4031")
                    sqlstr = sqlstr & ",H4032 =  " & dr("tb1_H4032")
                    sqlstr = sqlstr & ",H4033 =  " & dr("tb1_H4033")

                    ' The work row's DIV picks the two-digit column suffix. For example, DIV 3
                    ' writes H400103, H400203, H400303, H400403, H404003, HGYO403, H404103 and
                    ' H404603.
                    Dim tDiv As Integer = CInt(dr("tb2_DIV"))
                    sqlstr = sqlstr & ",H4001" & tDiv.ToString("d2") & "='" & SqlText(dr("tb2_H0001")) & "'"
                    sqlstr = sqlstr & ",H4002" & tDiv.ToString("d2") & "='" & SqlText(dr("tb2_H0002")) & "'"
                    sqlstr = sqlstr & ",H4003" & tDiv.ToString("d2") & "='" & SqlText(dr("tb2_H0003")) & "'"
                    sqlstr = sqlstr & ",H4004" & tDiv.ToString("d2") & "='" & SqlText(dr("tb2_H0004")) & "'"
                    ' Work columns map to slots as follows: H0040 goes to H4040xx, GYO to HGYO4xx,
                    ' H0042 to H4041xx, and H0047 to H4046xx.
                    sqlstr = sqlstr & ",H4040" & tDiv.ToString("d2") & "='" & SqlText(dr("tb2_H0040")) & "'"
                    sqlstr = sqlstr & ",HGYO4" & tDiv.ToString("d2") & "=" & dr("tb2_GYO")
                    sqlstr = sqlstr & ",H4041" & tDiv.ToString("d2") & "=" & dr("tb2_H0042")
                    sqlstr = sqlstr & ",H4046" & tDiv.ToString("d2") & "=" & dr("tb2_H0047")
                    sqlstr = sqlstr & ",H4171 =  " & dr("tb1_H4171")
                    sqlstr = sqlstr & ",H4173 =  " & dr("tb1_H4173")
                    sqlstr = sqlstr & ",H4177 =  " & dr("tb1_H4177")
                    sqlstr = sqlstr & ",H4181 =  " & dr("tb1_H4181")
                    sqlstr = sqlstr & ",H4183 =  " & dr("tb1_H4183")
                    sqlstr = sqlstr & ",H4187 =  " & dr("tb1_H4187")
                    ' PKSEQ targets the single HENY08012 row. When several work DIVs join to it,
                    ' each one issues its own UPDATE filling a different slot.
                    sqlstr = sqlstr & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sqlstr)

                Loop
            End If
            ' Reached only after every joined row has been written.
            H0701更42 = True
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0701更42 " & ex.Message, ex)
        Finally
            ' Releases the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
