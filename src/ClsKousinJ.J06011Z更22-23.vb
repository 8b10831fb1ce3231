' Resets and then refills the per-suffix columns of JISY07011 rows with DIV 02 for the current
' FiscalYear and PrefectureNumber. J06011Z更22 blanks the text columns and zeroes the numeric
' columns for suffixes 01 to 09. J06011Z更23 then copies values from JISY07WK rows with DIV 10 to
' 18 into the suffix given by DIV minus 9, and computes J2045xx from the decided amount and the
' unit price. Both methods select rows with the same gikbn1 rule, walk them through a reader from
' _database.ExecuteSql2, and issue one UPDATE per row keyed on PKSEQ through _database.ExecuteSql.
' When 更22 runs first, any suffix that has no JISY07WK row keeps the cleared values.
Partial Public Class ClsKousinJ


    ''' <summary>
    ''' Clears suffixes 01 to 09 of every selected row: J2001xx to J2004xx and J2040xx become empty
    ''' strings, and J2041xx, J2044xx and J2045xx become 0. With gikbn1 0 only InsurerNumber's rows
    ''' are touched, and with 1 only insurers whose 保険者マスタ SEL is 1. Any other value selects
    ''' nothing, so the method returns True without updating.
    ''' </summary>
    Function J06011Z更22(gikbn1 As Integer) As Boolean
        Dim dr As Data.Odbc.OdbcDataReader = Nothing
        ' This False is never returned, because the method ends either at the True assignment or
        ' by throwing.
        J06011Z更22 = False

        Dim SQL As String
        Dim SQL2 As String

        SQL = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"

        SQL &= ",tb1.J200101 as tb1_J200101"
        SQL &= ",tb1.J200102 as tb1_J200102"
        SQL &= ",tb1.J200103 as tb1_J200103"
        SQL &= ",tb1.J200104 as tb1_J200104"
        SQL &= ",tb1.J200105 as tb1_J200105"
        SQL &= ",tb1.J200106 as tb1_J200106"
        SQL &= ",tb1.J200107 as tb1_J200107"
        SQL &= ",tb1.J200108 as tb1_J200108"
        SQL &= ",tb1.J200109 as tb1_J200109"
        SQL &= ",tb1.J200201 as tb1_J200201"
        SQL &= ",tb1.J200202 as tb1_J200202"
        SQL &= ",tb1.J200203 as tb1_J200203"
        SQL &= ",tb1.J200204 as tb1_J200204"
        SQL &= ",tb1.J200205 as tb1_J200205"
        SQL &= ",tb1.J200206 as tb1_J200206"
        SQL &= ",tb1.J200207 as tb1_J200207"
        SQL &= ",tb1.J200208 as tb1_J200208"
        SQL &= ",tb1.J200209 as tb1_J200209"
        SQL &= ",tb1.J200301 as tb1_J200301"
        SQL &= ",tb1.J200302 as tb1_J200302"
        SQL &= ",tb1.J200303 as tb1_J200303"
        SQL &= ",tb1.J200304 as tb1_J200304"
        SQL &= ",tb1.J200305 as tb1_J200305"
        SQL &= ",tb1.J200306 as tb1_J200306"
        SQL &= ",tb1.J200307 as tb1_J200307"
        SQL &= ",tb1.J200308 as tb1_J200308"
        SQL &= ",tb1.J200309 as tb1_J200309"
        SQL &= ",tb1.J200401 as tb1_J200401"
        SQL &= ",tb1.J200402 as tb1_J200402"
        SQL &= ",tb1.J200403 as tb1_J200403"
        SQL &= ",tb1.J200404 as tb1_J200404"
        SQL &= ",tb1.J200405 as tb1_J200405"
        SQL &= ",tb1.J200406 as tb1_J200406"
        SQL &= ",tb1.J200407 as tb1_J200407"
        SQL &= ",tb1.J200408 as tb1_J200408"
        SQL &= ",tb1.J200409 as tb1_J200409"

        SQL &= ",tb1.J204001 as tb1_J204001"
        SQL &= ",tb1.J204002 as tb1_J204002"
        SQL &= ",tb1.J204003 as tb1_J204003"
        SQL &= ",tb1.J204004 as tb1_J204004"
        SQL &= ",tb1.J204005 as tb1_J204005"
        SQL &= ",tb1.J204006 as tb1_J204006"
        SQL &= ",tb1.J204007 as tb1_J204007"
        SQL &= ",tb1.J204008 as tb1_J204008"
        SQL &= ",tb1.J204009 as tb1_J204009"
        SQL &= ",tb1.J204101 as tb1_J204101"
        SQL &= ",tb1.J204102 as tb1_J204102"
        SQL &= ",tb1.J204103 as tb1_J204103"
        SQL &= ",tb1.J204104 as tb1_J204104"
        SQL &= ",tb1.J204105 as tb1_J204105"
        SQL &= ",tb1.J204106 as tb1_J204106"
        SQL &= ",tb1.J204107 as tb1_J204107"
        SQL &= ",tb1.J204108 as tb1_J204108"
        SQL &= ",tb1.J204109 as tb1_J204109"
        SQL &= ",tb1.J204401 as tb1_J204401"
        SQL &= ",tb1.J204402 as tb1_J204402"
        SQL &= ",tb1.J204403 as tb1_J204403"
        SQL &= ",tb1.J204404 as tb1_J204404"
        SQL &= ",tb1.J204405 as tb1_J204405"
        SQL &= ",tb1.J204406 as tb1_J204406"
        SQL &= ",tb1.J204407 as tb1_J204407"
        SQL &= ",tb1.J204408 as tb1_J204408"
        SQL &= ",tb1.J204409 as tb1_J204409"
        SQL &= ",tb1.J204501 as tb1_J204501"
        SQL &= ",tb1.J204502 as tb1_J204502"
        SQL &= ",tb1.J204503 as tb1_J204503"
        SQL &= ",tb1.J204504 as tb1_J204504"
        SQL &= ",tb1.J204505 as tb1_J204505"
        SQL &= ",tb1.J204506 as tb1_J204506"
        SQL &= ",tb1.J204507 as tb1_J204507"
        SQL &= ",tb1.J204508 as tb1_J204508"
        SQL &= ",tb1.J204509 as tb1_J204509"

        SQL &= " from JISY07011 as tb1"
        ' FiscalYear is compared as quoted text, while TCD and HCD are compared as unquoted
        ' numbers.
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        SQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is tested inside the SQL, so at most one branch can hold. With 0, HCD must equal
        ' InsurerNumber. With 1, HCD is free and the 保険者マスタ row for the same TCD and HCD must have
        ' SEL = 1. A missing master row gives NULL, which never equals 1, so that insurer is
        ' skipped.
        SQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or "
        SQL &= "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only DIV 02 rows are cleared, and these are the same rows that 更23 later fills.
        SQL &= "  and  tb1.DIV = 02 "

        Try
            dr = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the method still reports True.
            If dr.HasRows = True Then
                While dr.Read
                    'データ更新(データクリア＆計算項目再設定）
                    SQL2 = "UPDATE JISY07011 SET "
                    ' The key columns are written back with the values just read, so the row
                    ' identity and CHKKEY stay as they were. Text values pass through SqlText
                    ' before being quoted.
                    SQL2 &= " NENDO =  '" & SqlText(dr.Item("tb1_NENDO")) & "'"
                    SQL2 &= ",TCD =  " & dr.Item("tb1_TCD")
                    SQL2 &= ",HCD =  " & dr.Item("tb1_HCD")
                    SQL2 &= ",DIV =  " & dr.Item("tb1_DIV")
                    SQL2 &= ",CHKKEY =  '" & SqlText(dr.Item("tb1_CHKKEY")) & "'"

                    ' These 45 text columns are J2001 to J2004 and J2040, each with suffixes 01 to
                    ' 09. They are exactly the text columns that 更23 writes.
                    SQL2 &= ",J200101 =  ''"
                    SQL2 &= ",J200102 =  ''"
                    SQL2 &= ",J200103 =  ''"
                    SQL2 &= ",J200104 =  ''"
                    SQL2 &= ",J200105 =  ''"
                    SQL2 &= ",J200106 =  ''"
                    SQL2 &= ",J200107 =  ''"
                    SQL2 &= ",J200108 =  ''"
                    SQL2 &= ",J200109 =  ''"
                    SQL2 &= ",J200201 =  ''"
                    SQL2 &= ",J200202 =  ''"
                    SQL2 &= ",J200203 =  ''"
                    SQL2 &= ",J200204 =  ''"
                    SQL2 &= ",J200205 =  ''"
                    SQL2 &= ",J200206 =  ''"
                    SQL2 &= ",J200207 =  ''"
                    SQL2 &= ",J200208 =  ''"
                    SQL2 &= ",J200209 =  ''"
                    SQL2 &= ",J200301 =  ''"
                    SQL2 &= ",J200302 =  ''"
                    SQL2 &= ",J200303 =  ''"
                    SQL2 &= ",J200304 =  ''"
                    SQL2 &= ",J200305 =  ''"
                    SQL2 &= ",J200306 =  ''"
                    SQL2 &= ",J200307 =  ''"
                    SQL2 &= ",J200308 =  ''"
                    SQL2 &= ",J200309 =  ''"
                    SQL2 &= ",J200401 =  ''"
                    SQL2 &= ",J200402 =  ''"
                    SQL2 &= ",J200403 =  ''"
                    SQL2 &= ",J200404 =  ''"
                    SQL2 &= ",J200405 =  ''"
                    SQL2 &= ",J200406 =  ''"
                    SQL2 &= ",J200407 =  ''"
                    SQL2 &= ",J200408 =  ''"
                    SQL2 &= ",J200409 =  ''"

                    SQL2 &= ",J204001 =  ''"
                    SQL2 &= ",J204002 =  ''"
                    SQL2 &= ",J204003 =  ''"
                    SQL2 &= ",J204004 =  ''"
                    SQL2 &= ",J204005 =  ''"
                    SQL2 &= ",J204006 =  ''"
                    SQL2 &= ",J204007 =  ''"
                    SQL2 &= ",J204008 =  ''"
                    SQL2 &= ",J204009 =  ''"
                    ' The 27 numeric columns J2041, J2044 and J2045 for suffixes 01 to 09 are set
                    ' to 0. 更23 overwrites a suffix only when JISY07WK has a row whose DIV maps to
                    ' it.
                    SQL2 &= ",J204101 =  " & 0
                    SQL2 &= ",J204102 =  " & 0
                    SQL2 &= ",J204103 =  " & 0
                    SQL2 &= ",J204104 =  " & 0
                    SQL2 &= ",J204105 =  " & 0
                    SQL2 &= ",J204106 =  " & 0
                    SQL2 &= ",J204107 =  " & 0
                    SQL2 &= ",J204108 =  " & 0
                    SQL2 &= ",J204109 =  " & 0
                    SQL2 &= ",J204401 =  " & 0
                    SQL2 &= ",J204402 =  " & 0
                    SQL2 &= ",J204403 =  " & 0
                    SQL2 &= ",J204404 =  " & 0
                    SQL2 &= ",J204405 =  " & 0
                    SQL2 &= ",J204406 =  " & 0
                    SQL2 &= ",J204407 =  " & 0
                    SQL2 &= ",J204408 =  " & 0
                    SQL2 &= ",J204409 =  " & 0
                    SQL2 &= ",J204501 =  " & 0
                    SQL2 &= ",J204502 =  " & 0
                    SQL2 &= ",J204503 =  " & 0
                    SQL2 &= ",J204504 =  " & 0
                    SQL2 &= ",J204505 =  " & 0
                    SQL2 &= ",J204506 =  " & 0
                    SQL2 &= ",J204507 =  " & 0
                    SQL2 &= ",J204508 =  " & 0
                    SQL2 &= ",J204509 =  " & 0
                    ' PKSEQ alone picks the target row, so each reader row produces one single-row
                    ' UPDATE.
                    SQL2 &= " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs while the reader is still open on the select.
                    _database.ExecuteSql(SQL2)

                End While
            End If

            J06011Z更22 = True

        Catch ex As Exception
            ' Any failure, whether in the select or in an update, is rethrown with the method name
            ' prefixed and the original exception kept as the inner exception.
            Throw New Exception("J06011Z更22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It stays Nothing if ExecuteSql2
            ' itself threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Fills the same DIV 02 rows from JISY07WK. Each joined tb2 row with DIV 10 to 18 writes one
    ''' suffix. A JISY07011 row joined to several tb2 rows is updated once per tb2 row, and each
    ''' update writes the suffix of that row's DIV. The gikbn1 filter is the same as in 更22.
    ''' </summary>
    Function J06011Z更23(gikbn1 As Integer) As Boolean
        Dim dr As Data.Odbc.OdbcDataReader = Nothing
        J06011Z更23 = False

        Dim SQL As String
        Dim SQL2 As String

        SQL = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"

        SQL &= ",tb1.J200101 as tb1_J200101"
        SQL &= ",tb1.J200102 as tb1_J200102"
        SQL &= ",tb1.J200103 as tb1_J200103"
        SQL &= ",tb1.J200104 as tb1_J200104"
        SQL &= ",tb1.J200105 as tb1_J200105"
        SQL &= ",tb1.J200106 as tb1_J200106"
        SQL &= ",tb1.J200107 as tb1_J200107"
        SQL &= ",tb1.J200108 as tb1_J200108"
        SQL &= ",tb1.J200109 as tb1_J200109"
        SQL &= ",tb1.J200201 as tb1_J200201"
        SQL &= ",tb1.J200202 as tb1_J200202"
        SQL &= ",tb1.J200203 as tb1_J200203"
        SQL &= ",tb1.J200204 as tb1_J200204"
        SQL &= ",tb1.J200205 as tb1_J200205"
        SQL &= ",tb1.J200206 as tb1_J200206"
        SQL &= ",tb1.J200207 as tb1_J200207"
        SQL &= ",tb1.J200208 as tb1_J200208"
        SQL &= ",tb1.J200209 as tb1_J200209"
        SQL &= ",tb1.J200301 as tb1_J200301"
        SQL &= ",tb1.J200302 as tb1_J200302"
        SQL &= ",tb1.J200303 as tb1_J200303"
        SQL &= ",tb1.J200304 as tb1_J200304"
        SQL &= ",tb1.J200305 as tb1_J200305"
        SQL &= ",tb1.J200306 as tb1_J200306"
        SQL &= ",tb1.J200307 as tb1_J200307"
        SQL &= ",tb1.J200308 as tb1_J200308"
        SQL &= ",tb1.J200309 as tb1_J200309"
        SQL &= ",tb1.J200401 as tb1_J200401"
        SQL &= ",tb1.J200402 as tb1_J200402"
        SQL &= ",tb1.J200403 as tb1_J200403"
        SQL &= ",tb1.J200404 as tb1_J200404"
        SQL &= ",tb1.J200405 as tb1_J200405"
        SQL &= ",tb1.J200406 as tb1_J200406"
        SQL &= ",tb1.J200407 as tb1_J200407"
        SQL &= ",tb1.J200408 as tb1_J200408"
        SQL &= ",tb1.J200409 as tb1_J200409"

        SQL &= ",tb1.J204001 as tb1_J204001"
        SQL &= ",tb1.J204002 as tb1_J204002"
        SQL &= ",tb1.J204003 as tb1_J204003"
        SQL &= ",tb1.J204004 as tb1_J204004"
        SQL &= ",tb1.J204005 as tb1_J204005"
        SQL &= ",tb1.J204006 as tb1_J204006"
        SQL &= ",tb1.J204007 as tb1_J204007"
        SQL &= ",tb1.J204008 as tb1_J204008"
        SQL &= ",tb1.J204009 as tb1_J204009"
        SQL &= ",tb1.J204101 as tb1_J204101"
        SQL &= ",tb1.J204102 as tb1_J204102"
        SQL &= ",tb1.J204103 as tb1_J204103"
        SQL &= ",tb1.J204104 as tb1_J204104"
        SQL &= ",tb1.J204105 as tb1_J204105"
        SQL &= ",tb1.J204106 as tb1_J204106"
        SQL &= ",tb1.J204107 as tb1_J204107"
        SQL &= ",tb1.J204108 as tb1_J204108"
        SQL &= ",tb1.J204109 as tb1_J204109"
        SQL &= ",tb1.J204401 as tb1_J204401"
        SQL &= ",tb1.J204402 as tb1_J204402"
        SQL &= ",tb1.J204403 as tb1_J204403"
        SQL &= ",tb1.J204404 as tb1_J204404"
        SQL &= ",tb1.J204405 as tb1_J204405"
        SQL &= ",tb1.J204406 as tb1_J204406"
        SQL &= ",tb1.J204407 as tb1_J204407"
        SQL &= ",tb1.J204408 as tb1_J204408"
        SQL &= ",tb1.J204409 as tb1_J204409"
        SQL &= ",tb1.J204501 as tb1_J204501"
        SQL &= ",tb1.J204502 as tb1_J204502"
        SQL &= ",tb1.J204503 as tb1_J204503"
        SQL &= ",tb1.J204504 as tb1_J204504"
        SQL &= ",tb1.J204505 as tb1_J204505"
        SQL &= ",tb1.J204506 as tb1_J204506"
        SQL &= ",tb1.J204507 as tb1_J204507"
        SQL &= ",tb1.J204508 as tb1_J204508"
        SQL &= ",tb1.J204509 as tb1_J204509"

        SQL &= ",tb2.DIV as tb2_DIV"
        SQL &= ",tb2.J0001 as tb2_J0001"
        SQL &= ",tb2.J0002 as tb2_J0002"
        SQL &= ",tb2.J0003 as tb2_J0003"
        SQL &= ",tb2.J0004 as tb2_J0004"
        SQL &= ",tb2.J0040 as tb2_J0040"
        SQL &= ",tb2.J0041 as tb2_J0041"
        SQL &= ",tb2.J0044 as tb2_J0044"

        SQL &= " from JISY07011 as tb1"
        ' The join matches on NENDO, TCD and HCD only. DIV differs between the two tables, so
        ' tb2.DIV selects the target suffix instead of taking part in the join.
        SQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        SQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        SQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or "
        SQL &= "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' These repeat the join conditions inside WHERE and leave the result unchanged.
        SQL &= " and  tb1.NENDO = tb2.NENDO"
        SQL &= "  and  tb1.TCD = tb2.TCD"
        SQL &= "  and  tb1.HCD = tb2.HCD"
        ' DIV 10 to 18 maps to suffixes 01 to 09 below. tb2 rows outside this range are excluded
        ' by the query and never read.
        SQL &= "  and  tb2.DIV >= 10"
        SQL &= "  and  tb2.DIV <= 18"
        SQL &= "  and  tb1.DIV = 02"

        Try
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows = True Then
                While dr.Read
                    ' The implicit conversion to Decimal throws on DBNull, which ends the run
                    ' through the Catch below.
                    Dim 診療報酬決定額 As Decimal = dr.Item("tb2_J0041")
                    ' 点数単価 is rounded to four places with ROUND_OFF before use. J2044xx and the
                    ' J2045xx product therefore use the same rounded value.
                    Dim 点数単価 As Decimal
                    点数単価 = _common.Round(dr.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    'データ更新
                    SQL2 = "UPDATE JISY07011 SET "
                    SQL2 &= " NENDO =  '" & SqlText(dr.Item("tb1_NENDO")) & "'"
                    SQL2 &= ",TCD =  " & dr.Item("tb1_TCD")
                    SQL2 &= ",HCD =  " & dr.Item("tb1_HCD")
                    SQL2 &= ",DIV =  " & dr.Item("tb1_DIV")
                    SQL2 &= ",CHKKEY =  '" & SqlText(dr.Item("tb1_CHKKEY")) & "'"

                    ' tb2 DIV minus 9 gives the suffix, so DIV 10 gives 1 and DIV 18 gives 9.
                    ' ToString("d2") pads it to two digits, so DIV 12 gives "03" and targets
                    ' columns such as J200103 and J204503.
                    Dim 入院外 As Integer = dr.Item("tb2_DIV") - 9

                    ' Text columns are quoted after SqlText, while J2041, J2044 and J2045 below
                    ' are written unquoted as numbers.
                    SQL2 &= ",J2001" & 入院外.ToString("d2") & "='" & SqlText(dr.Item("tb2_J0001")) & "'"
                    SQL2 &= ",J2002" & 入院外.ToString("d2") & "='" & SqlText(dr.Item("tb2_J0002")) & "'"
                    SQL2 &= ",J2003" & 入院外.ToString("d2") & "='" & SqlText(dr.Item("tb2_J0003")) & "'"
                    SQL2 &= ",J2004" & 入院外.ToString("d2") & "='" & SqlText(dr.Item("tb2_J0004")) & "'"
                    SQL2 &= ",J2040" & 入院外.ToString("d2") & "='" & SqlText(dr.Item("tb2_J0040")) & "'"
                    SQL2 &= ",J2041" & 入院外.ToString("d2") & "=" & 診療報酬決定額
                    SQL2 &= ",J2044" & 入院外.ToString("d2") & "=" & 点数単価
                    ' J2045xx is the decided amount times the rounded unit price, passed to
                    ' _common.Round with zero places and ROUND_DOWN. For example, 1000 and 10.1234
                    ' give 10123.4 before rounding.
                    SQL2 &= ",J2045" & 入院外.ToString("d2") & "=" & _common.Round(診療報酬決定額 * 点数単価, 0, enmRoundType.ROUND_DOWN)
                    ' Because the target is chosen by PKSEQ, several tb2 rows for the same year,
                    ' prefecture and insurer fill different suffixes of one JISY07011 row across
                    ' iterations.
                    SQL2 &= " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SQL2)

                End While
            End If

            ' True is also returned when the join found no rows, and the suffix columns then stay
            ' as they were.
            J06011Z更23 = True

        Catch ex As Exception
            ' Errors are wrapped with this method's name and keep the original as the inner
            ' exception.
            Throw New Exception("J06011Z更23 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
