' Clears and then refills the per-slot J20xx columns of the DIV 00 rows in JISY07021 for the
' current FiscalYear and PrefectureNumber. The rows are either the single InsurerNumber row or
' every insurer whose 保険者マスタ SEL is 1, depending on gikbn1. J06021更22 blanks all nine slots
' (01–09) of every group, and J06021更23 copies JISY07WK values into the slot named by each work
' row's DIV. Both functions read rows through _database.ExecuteSql2 and send one UPDATE per row
' through _database.ExecuteSql, keyed by PKSEQ. Running 22 before 23 leaves slots that have no
' work row blank, because 23 writes only the slots it finds and leaves other slots as they were.
Partial Public Class ClsKousinJ



    ''' <summary>
    ''' Resets every slot column of the selected rows and returns True once every UPDATE has run,
    ''' including when no row matches. A caller receives either True or an exception, because any
    ''' error is rethrown rather than returned as False.
    ''' </summary>
    Function J06021更22(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes it.
        Dim dr As Odbc.OdbcDataReader = Nothing

        J06021更22 = False

        ' Of all the selected columns, the loop below reads only PKSEQ, NENDO, TCD, HCD, DIV and
        ' CHKKEY.
        Dim sql As String = "select "

        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"

        sql = sql & " from JISY07021 as tb1"

        ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber are spliced in as
        ' bare numbers.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ' The gikbn1 value is written into the SQL as a literal, so the database chooses the mode.
        ' With gikbn1 = 0 the first branch becomes "0 = 0" and matches only InsurerNumber's row.
        ' With 1, the second branch matches every HCD whose master SEL is 1. Any other value
        ' satisfies neither branch, so nothing is updated and True is still returned.
        sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)"
        sql = sql & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD)  = 1 "
        sql = sql & " and   " & gikbn1.ToString() & "= 1)) "
        ' Only rows whose DIV is zero are touched; the written form 00 is the same number.
        sql = sql & " and  tb1.DIV = 00 "

        Try
            dr = _database.ExecuteSql2(sql)

            ' On an empty result the loop is skipped and the function still reports success.
            If dr.HasRows = True Then
                While dr.Read = True

                    Dim sqlJ0702 As String = ""

                    sqlJ0702 = "UPDATE JISY07021 SET "

                    ' The key columns are written back with their own values; the text ones go
                    ' through SqlText, and the numeric ones are concatenated as they were read.
                    sqlJ0702 = sqlJ0702 & " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sqlJ0702 = sqlJ0702 & ",TCD =  " & dr("tb1_TCD")
                    sqlJ0702 = sqlJ0702 & ",HCD =  " & dr("tb1_HCD")
                    sqlJ0702 = sqlJ0702 & ",DIV =  " & dr("tb1_DIV")
                    sqlJ0702 = sqlJ0702 & ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    ' Sets the 45 text columns to empty strings: groups J2001 through J2004 and
                    ' J2040, each with slots 01 to 09.
                    sqlJ0702 = sqlJ0702 & ",J200101 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200102 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200103 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200104 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200105 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200106 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200107 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200108 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200109 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200201 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200202 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200203 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200204 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200205 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200206 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200207 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200208 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200209 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200301 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200302 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200303 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200304 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200305 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200306 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200307 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200308 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200309 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200401 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200402 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200403 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200404 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200405 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200406 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200407 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200408 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J200409 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204001 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204002 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204003 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204004 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204005 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204006 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204007 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204008 =  ''"
                    sqlJ0702 = sqlJ0702 & ",J204009 =  ''"

                    ' Sets the 27 numeric columns J2041, J2044 and J2045, slots 01 to 09, to zero;
                    ' concatenating the integer 0 produces the literal text 0.
                    sqlJ0702 = sqlJ0702 & ",J204101 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204102 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204103 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204104 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204105 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204106 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204107 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204108 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204109 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204401 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204402 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204403 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204404 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204405 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204406 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204407 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204408 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204409 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204501 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204502 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204503 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204504 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204505 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204506 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204507 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204508 =  " & 0
                    sqlJ0702 = sqlJ0702 & ",J204509 =  " & 0

                    ' PKSEQ from the read row limits each UPDATE to exactly that row.
                    sqlJ0702 = sqlJ0702 & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row gets its own statement while the reader is still open over the same
                    ' table.
                    _database.ExecuteSql(sqlJ0702)

                End While
            End If

            J06021更22 = True

        Catch ex As Exception
            ' Prefixes the function name to the message and keeps the original exception as the
            ' inner exception for diagnosis.
            Throw New Exception("J06021更22 " & ex.Message, ex)
        Finally

            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Uses the same row selection as J06021更22, joined to JISY07WK on NENDO, TCD and HCD. Each
    ''' joined row writes one slot, chosen by the work row's DIV. A JISY07021 row that matches
    ''' several work rows is updated once per work row, and each update fills a different slot when
    ''' the DIVs differ.
    ''' </summary>
    Function J06021更23(gikbn1 As Integer) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing

        J06021更23 = False

        Dim sql As String = "select "

        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb2.DIV as tb2_DIV"
        sql = sql & ",tb2.J0001 as tb2_J0001"
        sql = sql & ",tb2.J0002 as tb2_J0002"
        sql = sql & ",tb2.J0003 as tb2_J0003"
        sql = sql & ",tb2.J0004 as tb2_J0004"
        sql = sql & ",tb2.J0040 as tb2_J0040"
        sql = sql & ",tb2.J0041 as tb2_J0041"
        sql = sql & ",tb2.J0044 as tb2_J0044"

        ' The inner join means a JISY07021 row with no matching work row gets no UPDATE here and
        ' keeps whatever its slots already hold.
        sql = sql & " from JISY07021 as tb1"
        sql = sql & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO"
        sql = sql & " and tb1.TCD =  tb2.TCD"
        sql = sql & " and tb1.HCD =  tb2.HCD"

        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)"
        sql = sql & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD)  = 1 "
        sql = sql & " and   " & gikbn1.ToString() & "= 1))"

        ' Restates the ON conditions, so the result is the same as the join alone.
        sql = sql & " and  tb1.NENDO = tb2.NENDO"
        sql = sql & "  and  tb1.TCD = tb2.TCD"
        sql = sql & "  and  tb1.HCD = tb2.HCD"
        ' Keeps the slot number at 9 or below, because the column groups only go from 01 to 09.
        sql = sql & "  and  tb2.DIV <= 9"
        sql = sql & "  and  tb1.DIV = 00"

        Try
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows = True Then
                While dr.Read = True

                    Dim j0041 As Decimal
                    Dim j0044 As Decimal
                    ' The point value is converted implicitly to Decimal; a DBNull here fails that
                    ' conversion and ends up in the Catch.
                    j0041 = dr("tb2_J0041") '点数
                    j0044 = _common.Round(dr("tb2_J0044"), 4, enmRoundType.ROUND_OFF) '単価

                    Dim sqlJ0702 As String = ""

                    sqlJ0702 = "UPDATE JISY07021 SET "

                    sqlJ0702 = sqlJ0702 & " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sqlJ0702 = sqlJ0702 & ",TCD =  " & dr("tb1_TCD")
                    sqlJ0702 = sqlJ0702 & ",HCD =  " & dr("tb1_HCD")
                    sqlJ0702 = sqlJ0702 & ",DIV =  " & dr("tb1_DIV")
                    sqlJ0702 = sqlJ0702 & ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"

                    ' The DIV of the work row chooses the slot. Formatting with "d2" pads it to
                    ' two digits, so DIV 3 gives "03", and "J2001" & "03" addresses column
                    ' J200103.
                    Dim div As Integer = CInt(dr("tb2_DIV"))

                    ' Text values from the work table are quoted through SqlText, in the same way
                    ' as the key columns above.
                    sqlJ0702 = sqlJ0702 & ",J2001" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0001")) & "'"
                    sqlJ0702 = sqlJ0702 & ",J2002" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0002")) & "'"
                    sqlJ0702 = sqlJ0702 & ",J2003" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0003")) & "'"
                    sqlJ0702 = sqlJ0702 & ",J2004" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0004")) & "'"
                    sqlJ0702 = sqlJ0702 & ",J2040" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0040")) & "'"
                    ' The Decimal values are concatenated without quotes, so the numeric columns
                    ' receive them as numbers.
                    sqlJ0702 = sqlJ0702 & ",J2041" & div.ToString("d2") & "=" & j0041
                    sqlJ0702 = sqlJ0702 & ",J2044" & div.ToString("d2") & "=" & j0044
                    ' The amount is points times the rounded unit price, rounded to 0 decimal
                    ' places in ROUND_DOWN mode. For example, 123 points at 10.5 gives 1291.5,
                    ' which a truncating mode stores as 1291.
                    sqlJ0702 = sqlJ0702 & ",J2045" & div.ToString("d2") & "=" & _common.Round(j0041 * j0044, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ comes from tb1, so several work rows joined to one JISY07021 row all
                    ' update that same row, each one in its own slot.
                    sqlJ0702 = sqlJ0702 & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sqlJ0702)

                End While
            End If

            ' Reached only after every joined row has been written; an empty join also arrives
            ' here and returns True.
            J06021更23 = True

        Catch ex As Exception
            ' Wraps the error with this function's name, matching J06021更22, so the caller can
            ' tell which step failed.
            Throw New Exception("J06021更23 " & ex.Message, ex)
        Finally

            ' Disposes the reader on every path, including when ExecuteSql2 itself succeeded but a
            ' later UPDATE threw.
            If dr IsNot Nothing Then dr.Dispose()

        End Try
    End Function


End Class
