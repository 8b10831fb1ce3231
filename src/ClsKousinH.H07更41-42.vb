' Two update steps run against the fiscal year, prefecture and insurer held by the class. H07更41
' clears the work table HENY08WK and refills it from HENY09F41. H07更42 then joins HENY08WK to
' HENY08002 and copies each work row into the HENY08002 columns whose suffix is that row's DIV.
' Because of that join, H07更42 sees only what H07更41 last wrote, so it belongs after it. Both
' methods build SQL text by concatenation, read with an OdbcDataReader from _database.ExecuteSql2,
' run one statement per row through _database.ExecuteSql, and rethrow errors prefixed with the
' method name.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    'H07更41:ファイル更新処理
    Public Function H07更41(ByVal gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing

        ' False stays the result until every selected row has been inserted. A failure surfaces as
        ' an exception rather than as a False return.
        H07更41 = False

        ' The work table is emptied before the select, so it ends up holding only the rows
        ' inserted below. H07更42 reads it afterwards.
        _database.ExecuteSql("Delete From HENY08WK")

        Dim sql As String = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0001 as tb1_H0001"
        sql += ",tb1.H0002 as tb1_H0002"
        sql += ",tb1.H0003 as tb1_H0003"
        sql += ",tb1.H0004 as tb1_H0004"
        sql += ",tb1.H0010 as tb1_H0010"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0014 as tb1_H0014"
        sql += ",tb1.H0017 as tb1_H0017"
        sql += " from HENY09F41 as tb1"
        ' gikbn1 chooses the insurer filter. With 0 the test becomes "(HCD = InsurerNumber and 0 =
        ' 0) or (SEL = 1 and 0 = 1)", which keeps just the class's insurer. With 1 it becomes
        ' "(... and 1 = 0) or (SEL = 1 and 1 = 1)", which keeps every insurer with SEL = 1 in
        ' 保険者マスタ. Any other value matches nothing. A row with DIV between 01 and 18 also passes
        ' when only its companion row at DIV+18 (for example DIV 5 and DIV 23) has a nonzero
        ' H0011.
        sql += "  where tb1.NENDO =  '" & (FiscalYear) & "' " _
                   & " and  tb1.TCD =  " & (PrefectureNumber.ToString) & " " _
                   & " and  ((tb1.HCD =  " & (InsurerNumber.ToString) & "  and   " & (gikbn1.ToString) & " = 0) or ( " _
                   & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                   & " and   " & (gikbn1.ToString) & "= 1)) " _
                   & " and  tb1.H0010<>''" _
                   & "  and  tb1.HCD between 001 and 299" _
                   & "  and  tb1.DIV between 01 and 18 " _
                   & " and  (tb1.H0011<>0 or ( (select H0011 from HENY09F41 where " _
                   & " NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            rs = _database.ExecuteSql2(sql)
            ' An empty result inserts nothing and still returns True.
            If rs.HasRows Then
                While rs.Read
                    ' Each source row becomes one HENY08WK row. H0010 moves to H0040, the net
                    ' amount goes to H0042, H0017 goes to H0047, and H0043, H0044, H0045 and H0048
                    ' are set to 0.
                    sql = "insert into HENY08WK("
                    sql += "  NENDO"
                    sql += " ,TUKI"
                    sql += " ,TCD"
                    sql += " ,HCD"
                    sql += " ,DIV"
                    sql += " ,CHKKEY"
                    sql += " ,H0001"
                    sql += " ,H0002"
                    sql += " ,H0003"
                    sql += " ,H0004"
                    sql += " ,H0040"
                    sql += " ,H0042"
                    sql += " ,H0043"
                    sql += " ,H0044"
                    sql += " ,H0045"
                    sql += " ,H0047"
                    sql += " ,H0048"
                    sql += ")"
                    sql += " values("
                    sql += " '" & SqlText(rs("tb1_NENDO")) & "'"
                    ' TUKI is selected but never copied; the work row always gets null here.
                    sql += ",null"
                    sql += "," & rs("tb1_TCD").ToString
                    sql += "," & rs("tb1_HCD").ToString
                    sql += ",'" & SqlText(rs("tb1_DIV")) & "'"
                    sql += ",'" & SqlText(rs("tb1_CHKKEY")) & "'"
                    sql += ",'" & SqlText(rs("tb1_H0001")) & "'"
                    sql += ",'" & SqlText(rs("tb1_H0002")) & "'"
                    sql += ",'" & SqlText(rs("tb1_H0003")) & "'"
                    sql += ",'" & SqlText(rs("tb1_H0004")) & "'"
                    sql += ",'" & SqlText(rs("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 minus H0014, plus the same H0011-H0014 expression
                    ' that Refer2 looks up on the companion row at DIV+18. With H0011 = 100 and
                    ' H0014 = 30 here, and 20 on the companion row, the stored value is 90. The
                    ' result is written unquoted, as a number.
                    sql += "," & (rs("tb1_H0011") - rs("tb1_H0014") + Refer2("HENY09F41", "H0011-H0014", "NENDO = '" & SqlText(rs("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & (rs("tb1_DIV") + 18), "") + 0)
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    ' H0017 gets + 0 applied and is then written inside quotes.
                    sql += ",'" & (rs("tb1_H0017") + 0) & "'"
                    sql += ",0"
                    sql += ");"
                    ' Each insert runs at once while the reader is still open, one statement per
                    ' row.
                    _database.ExecuteSql(sql)
                End While
            End If
            H07更41 = True
        Catch ex As Exception
            ' The new exception keeps the original as InnerException and prefixes its message with
            ' the method name.
            Throw New Exception("H07更41 " & ex.Message, ex)
        Finally
            ' The reader is Nothing when ExecuteSql2 itself failed, so it is disposed only if it
            ' was obtained.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

    End Function

    'H07更42:高齢分更新処理
    Public Function H07更42(ByVal gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing

        ' As in H07更41, True is set only after every matched row has been updated.
        H07更42 = False

        ' Along with the HENY08002 row's key and its H40xx/H42xx values, this select reads the
        ' work row's DIV and the amounts that H07更41 stored in HENY08WK.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H4021 as tb1_H4021"
        sql += ",tb1.H4022 as tb1_H4022"
        sql += ",tb1.H4023 as tb1_H4023"
        sql += ",tb1.H4031 as tb1_H4031"
        sql += ",tb1.H4032 as tb1_H4032"
        sql += ",tb1.H4033 as tb1_H4033"
        sql += ",tb1.H400101 as tb1_H400101"
        sql += ",tb1.H400102 as tb1_H400102"
        sql += ",tb1.H400103 as tb1_H400103"
        sql += ",tb1.H400104 as tb1_H400104"
        sql += ",tb1.H400105 as tb1_H400105"
        sql += ",tb1.H400106 as tb1_H400106"
        sql += ",tb1.H400107 as tb1_H400107"
        sql += ",tb1.H400108 as tb1_H400108"
        sql += ",tb1.H400109 as tb1_H400109"
        sql += ",tb1.H400201 as tb1_H400201"
        sql += ",tb1.H400202 as tb1_H400202"
        sql += ",tb1.H400203 as tb1_H400203"
        sql += ",tb1.H400204 as tb1_H400204"
        sql += ",tb1.H400205 as tb1_H400205"
        sql += ",tb1.H400206 as tb1_H400206"
        sql += ",tb1.H400207 as tb1_H400207"
        sql += ",tb1.H400208 as tb1_H400208"
        sql += ",tb1.H400209 as tb1_H400209"
        sql += ",tb1.H400301 as tb1_H400301"
        sql += ",tb1.H400302 as tb1_H400302"
        sql += ",tb1.H400303 as tb1_H400303"
        sql += ",tb1.H400304 as tb1_H400304"
        sql += ",tb1.H400305 as tb1_H400305"
        sql += ",tb1.H400306 as tb1_H400306"
        sql += ",tb1.H400307 as tb1_H400307"
        sql += ",tb1.H400308 as tb1_H400308"
        sql += ",tb1.H400309 as tb1_H400309"
        sql += ",tb1.H400401 as tb1_H400401"
        sql += ",tb1.H400402 as tb1_H400402"
        sql += ",tb1.H400403 as tb1_H400403"
        sql += ",tb1.H400404 as tb1_H400404"
        sql += ",tb1.H400405 as tb1_H400405"
        sql += ",tb1.H400406 as tb1_H400406"
        sql += ",tb1.H400407 as tb1_H400407"
        sql += ",tb1.H400408 as tb1_H400408"
        sql += ",tb1.H400409 as tb1_H400409"
        sql += ",tb1.H404001 as tb1_H404001"
        sql += ",tb1.H404002 as tb1_H404002"
        sql += ",tb1.H404003 as tb1_H404003"
        sql += ",tb1.H404004 as tb1_H404004"
        sql += ",tb1.H404005 as tb1_H404005"
        sql += ",tb1.H404006 as tb1_H404006"
        sql += ",tb1.H404007 as tb1_H404007"
        sql += ",tb1.H404008 as tb1_H404008"
        sql += ",tb1.H404009 as tb1_H404009"
        sql += ",tb1.H404101 as tb1_H404101"
        sql += ",tb1.H404102 as tb1_H404102"
        sql += ",tb1.H404103 as tb1_H404103"
        sql += ",tb1.H404104 as tb1_H404104"
        sql += ",tb1.H404105 as tb1_H404105"
        sql += ",tb1.H404106 as tb1_H404106"
        sql += ",tb1.H404107 as tb1_H404107"
        sql += ",tb1.H404108 as tb1_H404108"
        sql += ",tb1.H404109 as tb1_H404109"
        sql += ",tb1.H404201 as tb1_H404201"
        sql += ",tb1.H404202 as tb1_H404202"
        sql += ",tb1.H404203 as tb1_H404203"
        sql += ",tb1.H404204 as tb1_H404204"
        sql += ",tb1.H404205 as tb1_H404205"
        sql += ",tb1.H404206 as tb1_H404206"
        sql += ",tb1.H404207 as tb1_H404207"
        sql += ",tb1.H404208 as tb1_H404208"
        sql += ",tb1.H404209 as tb1_H404209"
        sql += ",tb1.H404301 as tb1_H404301"
        sql += ",tb1.H404302 as tb1_H404302"
        sql += ",tb1.H404303 as tb1_H404303"
        sql += ",tb1.H404304 as tb1_H404304"
        sql += ",tb1.H404305 as tb1_H404305"
        sql += ",tb1.H404306 as tb1_H404306"
        sql += ",tb1.H404307 as tb1_H404307"
        sql += ",tb1.H404308 as tb1_H404308"
        sql += ",tb1.H404309 as tb1_H404309"
        sql += ",tb1.H404401 as tb1_H404401"
        sql += ",tb1.H404402 as tb1_H404402"
        sql += ",tb1.H404403 as tb1_H404403"
        sql += ",tb1.H404404 as tb1_H404404"
        sql += ",tb1.H404405 as tb1_H404405"
        sql += ",tb1.H404406 as tb1_H404406"
        sql += ",tb1.H404407 as tb1_H404407"
        sql += ",tb1.H404408 as tb1_H404408"
        sql += ",tb1.H404409 as tb1_H404409"
        sql += ",tb1.H404601 as tb1_H404601"
        sql += ",tb1.H404602 as tb1_H404602"
        sql += ",tb1.H404603 as tb1_H404603"
        sql += ",tb1.H404604 as tb1_H404604"
        sql += ",tb1.H404605 as tb1_H404605"
        sql += ",tb1.H404606 as tb1_H404606"
        sql += ",tb1.H404607 as tb1_H404607"
        sql += ",tb1.H404608 as tb1_H404608"
        sql += ",tb1.H404609 as tb1_H404609"
        sql += ",tb1.H404701 as tb1_H404701"
        sql += ",tb1.H404702 as tb1_H404702"
        sql += ",tb1.H404703 as tb1_H404703"
        sql += ",tb1.H404704 as tb1_H404704"
        sql += ",tb1.H404705 as tb1_H404705"
        sql += ",tb1.H404706 as tb1_H404706"
        sql += ",tb1.H404707 as tb1_H404707"
        sql += ",tb1.H404708 as tb1_H404708"
        sql += ",tb1.H404709 as tb1_H404709"
        sql += ",tb1.H404801 as tb1_H404801"
        sql += ",tb1.H404802 as tb1_H404802"
        sql += ",tb1.H404803 as tb1_H404803"
        sql += ",tb1.H404804 as tb1_H404804"
        sql += ",tb1.H404805 as tb1_H404805"
        sql += ",tb1.H404806 as tb1_H404806"
        sql += ",tb1.H404807 as tb1_H404807"
        sql += ",tb1.H404808 as tb1_H404808"
        sql += ",tb1.H404809 as tb1_H404809"
        sql += ",tb1.H404901 as tb1_H404901"
        sql += ",tb1.H404902 as tb1_H404902"
        sql += ",tb1.H404903 as tb1_H404903"
        sql += ",tb1.H404904 as tb1_H404904"
        sql += ",tb1.H404905 as tb1_H404905"
        sql += ",tb1.H404906 as tb1_H404906"
        sql += ",tb1.H404907 as tb1_H404907"
        sql += ",tb1.H404908 as tb1_H404908"
        sql += ",tb1.H404909 as tb1_H404909"
        sql += ",tb1.H4201 as tb1_H4201"
        sql += ",tb1.H4203 as tb1_H4203"
        sql += ",tb1.H4204 as tb1_H4204"
        sql += ",tb1.H4207 as tb1_H4207"
        sql += ",tb1.H4208 as tb1_H4208"
        sql += ",tb1.H4209 as tb1_H4209"
        sql += ",tb1.H4211 as tb1_H4211"
        sql += ",tb1.H4213 as tb1_H4213"
        sql += ",tb1.H4214 as tb1_H4214"
        sql += ",tb1.H4217 as tb1_H4217"
        sql += ",tb1.H4218 as tb1_H4218"
        sql += ",tb1.H4219 as tb1_H4219"
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.H0001 as tb2_H0001"
        sql += ",tb2.H0002 as tb2_H0002"
        sql += ",tb2.H0003 as tb2_H0003"
        sql += ",tb2.H0004 as tb2_H0004"
        sql += ",tb2.H0040 as tb2_H0040"
        sql += ",tb2.H0042 as tb2_H0042"
        sql += ",tb2.H0047 as tb2_H0047"
        sql += " from HENY08002 as tb1"
        ' The join ignores DIV, so one HENY08002 row pairs with each of its insurer's work rows.
        ' That row is therefore updated once per pair.
        sql += " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The insurer filter works as in H07更41. The tb2.DIV <= 9 condition keeps only work rows
        ' whose DIV maps to an existing column suffix 01 to 09.
        sql += "  where tb1.NENDO =  '" & (FiscalYear) & "' " _
                & " and  tb1.TCD =  " & (PrefectureNumber.ToString) & " " _
                & " and  ((tb1.HCD =  " & (InsurerNumber.ToString) & "  and   " & (gikbn1.ToString) & " = 0) or ( " _
                & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & (gikbn1.ToString) & "= 1)) " _
                & "and  tb1.NENDO = tb2.NENDO " _
                & " and  tb1.TCD = tb2.TCD " _
                & " and  tb1.HCD = tb2.HCD " _
                & "and tb2.DIV <= 9"

        Try
            rs = _database.ExecuteSql2(sql)
            If rs.HasRows Then
                While rs.Read
                    ' The update writes back the key fields and the H4021–H4033 and H4201–H4219
                    ' values read for this row. Only the DIV-suffixed columns take new data from
                    ' the work row.
                    sql = "UPDATE HENY08002 SET "
                    sql += " NENDO =  '" & SqlText(rs("tb1_NENDO")) & "'"
                    sql += ",TCD =  " & rs("tb1_TCD")
                    sql += ",HCD =  " & rs("tb1_HCD")
                    sql += ",DIV =  " & rs("tb1_DIV")
                    sql += ",CHKKEY =  '" & SqlText(rs("tb1_CHKKEY")) & "'"
                    sql += ",H4021 =  " & rs("tb1_H4021")
                    sql += ",H4022 =  " & rs("tb1_H4022")
                    sql += ",H4023 =  " & rs("tb1_H4023")
                    sql += ",H4031 =  " & rs("tb1_H4031")
                    sql += ",H4032 =  " & rs("tb1_H4032")
                    sql += ",H4033 =  " & rs("tb1_H4033")
                    '増変更：負担者割合識別（２００１～２００９）
                    Dim num As Integer = rs("tb2_DIV")
                    ' The work row's DIV, padded to two digits, picks the target column. DIV 3
                    ' yields "03", so H0001 lands in H400103, and H0042 lands in H404103.
                    sql += ",H4001" & num.ToString("d2") & "='" & SqlText(rs("tb2_H0001")) & "'"
                    sql += ",H4002" & num.ToString("d2") & "='" & SqlText(rs("tb2_H0002")) & "'"
                    sql += ",H4003" & num.ToString("d2") & "='" & SqlText(rs("tb2_H0003")) & "'"
                    sql += ",H4004" & num.ToString("d2") & "='" & SqlText(rs("tb2_H0004")) & "'"
                    'end
                    sql += ",H4040" & num.ToString("d2") & "='" & SqlText(rs("tb2_H0040")) & "'"
                    '増変更：負担区分１～９
                    sql += ",H4041" & num.ToString("d2") & "=" & rs("tb2_H0042")
                    'end
                    '増変更：入院（負担）
                    sql += ",H4046" & num.ToString("d2") & "=" & rs("tb2_H0047")
                    'end
                    sql += ",H4201 =  " & rs("tb1_H4201")
                    sql += ",H4203 =  " & rs("tb1_H4203")
                    sql += ",H4204 =  " & rs("tb1_H4204")
                    sql += ",H4207 =  " & rs("tb1_H4207")
                    sql += ",H4208 =  " & rs("tb1_H4208")
                    sql += ",H4209 =  " & rs("tb1_H4209")
                    sql += ",H4211 =  " & rs("tb1_H4211")
                    sql += ",H4213 =  " & rs("tb1_H4213")
                    sql += ",H4214 =  " & rs("tb1_H4214")
                    sql += ",H4217 =  " & rs("tb1_H4217")
                    sql += ",H4218 =  " & rs("tb1_H4218")
                    sql += ",H4219 =  " & rs("tb1_H4219")
                    ' PKSEQ identifies the single HENY08002 row that this statement changes.
                    sql += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    ' Successive pairs for the same PKSEQ each fill a different suffix. After the
                    ' loop, a row holds one set of columns per work DIV from 1 to 9.
                    _database.ExecuteSql(sql)
                End While
            End If
            H07更42 = True
        Catch ex As Exception
            ' The wrapping matches H07更41: the method name is prefixed to the message and the
            ' original is kept as InnerException.
            Throw New Exception("H07更42 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, provided the select returned
            ' one.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

    End Function

End Class
