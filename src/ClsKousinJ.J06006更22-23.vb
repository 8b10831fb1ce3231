' Both methods select JISY07001B rows for the current FiscalYear and PrefectureNumber, narrowed
' either to InsurerNumber or to every insurer whose 保険者マスタ SEL is 1, and then issue one UPDATE per
' selected row keyed by PKSEQ. J06006更22 resets every column of the J2001–J2004, J2040, J2041,
' J2044 and J2045 groups, suffixes 01 to 09: the text groups become empty strings and the numeric
' groups become 0. J06006更23 joins JISY07WK on NENDO/TCD/HCD and writes each work row's values
' into the single suffix chosen by that row's DIV, leaving the other suffixes as they were.
' Running J06006更22 before J06006更23 therefore leaves any suffix with no matching work row empty
' rather than holding older values. Both methods use the shared FiscalYear, PrefectureNumber,
' InsurerNumber and _database, J06006更23 also uses _common, and both report failure by throwing
' rather than by returning False.
Partial Public Class ClsKousinJ

#Region "差額更新"

    ''' <summary>
    ''' 差額更新
    ''' </summary>
    Public Function J06006更22(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes it.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' The result stays False until every selected row has been updated. Any error is rethrown
        ' from the Catch block, so a caller gets either True or an exception.
        J06006更22 = False

        Dim strSQL As String
        Dim wkSQL As String

        '*************************************************
        '****  基本情報  ****
        '*************************************************
        strSQL = "select "
        ' Of all the selected columns, the loop below reads only tb1_PKSEQ, which it uses to
        ' target each UPDATE.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' Each column name is a group number followed by a two-digit suffix from 01 to 09.
        ' J06006更23 builds these same suffixes from the work table's DIV.
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200108 as tb1_J200108"
        strSQL += ",tb1.J200109 as tb1_J200109"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200208 as tb1_J200208"
        strSQL += ",tb1.J200209 as tb1_J200209"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200308 as tb1_J200308"
        strSQL += ",tb1.J200309 as tb1_J200309"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J200408 as tb1_J200408"
        strSQL += ",tb1.J200409 as tb1_J200409"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204008 as tb1_J204008"
        strSQL += ",tb1.J204009 as tb1_J204009"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204108 as tb1_J204108"
        strSQL += ",tb1.J204109 as tb1_J204109"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204408 as tb1_J204408"
        strSQL += ",tb1.J204409 as tb1_J204409"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J204508 as tb1_J204508"
        strSQL += ",tb1.J204509 as tb1_J204509"
        strSQL += " from JISY07001B as tb1"

        ' gikbn1 is placed into the SQL as a literal, so the database picks the branch. With 0 the
        ' clause reduces to "HCD = InsurerNumber". With 1 it keeps every row whose insurer has SEL
        ' = 1 in 保険者マスタ. Any other value matches no rows. Example: gikbn1 = 0 gives "(tb1.HCD = n
        ' and 0 = 0) or (... and 0= 1)", which reduces to HCD = n. FiscalYear is quoted as text,
        ' while TCD and HCD are compared unquoted as numbers.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                               " and  tb1.TCD =  " & PrefectureNumber.ToString & _
                               "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
                                " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "

        Try
            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still reports True.
            If dr.HasRows Then

                ' One UPDATE is sent per row while the reader is still open, so rows already
                ' processed stay changed if a later statement throws.
                Do While dr.Read()
                    '***** ###更新### SQL発行 *****
                    wkSQL = "UPDATE JISY07001B SET "
                    ' The 45 text columns (five groups times nine suffixes) are set to empty
                    ' strings. The 27 columns in the J2041, J2044 and J2045 groups get the numeric
                    ' literal 0 below.
                    wkSQL += " J200101 = ''"
                    wkSQL += ",J200102 = ''"
                    wkSQL += ",J200103 = ''"
                    wkSQL += ",J200104 = ''"
                    wkSQL += ",J200105 = ''"
                    wkSQL += ",J200106 = ''"
                    wkSQL += ",J200107 = ''"
                    wkSQL += ",J200108 = ''"
                    wkSQL += ",J200109 = ''"
                    wkSQL += ",J200201 = ''"
                    wkSQL += ",J200202 = ''"
                    wkSQL += ",J200203 = ''"
                    wkSQL += ",J200204 = ''"
                    wkSQL += ",J200205 = ''"
                    wkSQL += ",J200206 = ''"
                    wkSQL += ",J200207 = ''"
                    wkSQL += ",J200208 = ''"
                    wkSQL += ",J200209 = ''"
                    wkSQL += ",J200301 = ''"
                    wkSQL += ",J200302 = ''"
                    wkSQL += ",J200303 = ''"
                    wkSQL += ",J200304 = ''"
                    wkSQL += ",J200305 = ''"
                    wkSQL += ",J200306 = ''"
                    wkSQL += ",J200307 = ''"
                    wkSQL += ",J200308 = ''"
                    wkSQL += ",J200309 = ''"
                    wkSQL += ",J200401 = ''"
                    wkSQL += ",J200402 = ''"
                    wkSQL += ",J200403 = ''"
                    wkSQL += ",J200404 = ''"
                    wkSQL += ",J200405 = ''"
                    wkSQL += ",J200406 = ''"
                    wkSQL += ",J200407 = ''"
                    wkSQL += ",J200408 = ''"
                    wkSQL += ",J200409 = ''"
                    wkSQL += ",J204001 = ''"
                    wkSQL += ",J204002 = ''"
                    wkSQL += ",J204003 = ''"
                    wkSQL += ",J204004 = ''"
                    wkSQL += ",J204005 = ''"
                    wkSQL += ",J204006 = ''"
                    wkSQL += ",J204007 = ''"
                    wkSQL += ",J204008 = ''"
                    wkSQL += ",J204009 = ''"
                    ' Concatenating the integer 0 writes an unquoted 0 into the statement,
                    ' matching the numeric treatment that J06006更23 gives these groups.
                    wkSQL += ",J204101 =  " & 0
                    wkSQL += ",J204102 =  " & 0
                    wkSQL += ",J204103 =  " & 0
                    wkSQL += ",J204104 =  " & 0
                    wkSQL += ",J204105 =  " & 0
                    wkSQL += ",J204106 =  " & 0
                    wkSQL += ",J204107 =  " & 0
                    wkSQL += ",J204108 =  " & 0
                    wkSQL += ",J204109 =  " & 0
                    wkSQL += ",J204401 =  " & 0
                    wkSQL += ",J204402 =  " & 0
                    wkSQL += ",J204403 =  " & 0
                    wkSQL += ",J204404 =  " & 0
                    wkSQL += ",J204405 =  " & 0
                    wkSQL += ",J204406 =  " & 0
                    wkSQL += ",J204407 =  " & 0
                    wkSQL += ",J204408 =  " & 0
                    wkSQL += ",J204409 =  " & 0
                    wkSQL += ",J204501 =  " & 0
                    wkSQL += ",J204502 =  " & 0
                    wkSQL += ",J204503 =  " & 0
                    wkSQL += ",J204504 =  " & 0
                    wkSQL += ",J204505 =  " & 0
                    wkSQL += ",J204506 =  " & 0
                    wkSQL += ",J204507 =  " & 0
                    wkSQL += ",J204508 =  " & 0
                    wkSQL += ",J204509 =  " & 0
                    ' PKSEQ is appended unquoted, so the statement depends on its value rendering
                    ' as a plain number.
                    wkSQL += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wkSQL)
                Loop

            End If

            ' Reached only after the reader is exhausted, meaning every selected row has been sent
            ' its UPDATE.
            J06006更22 = True

        Catch ex As Exception
            ' The new message is prefixed with the method name so the failing step can be
            ' identified, and the original exception is kept as InnerException.
            Throw New Exception("J06006更22 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws mid-loop.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

#End Region


#Region "差額更新"

    ''' <summary>
    ''' 差額更新
    ''' </summary>
    Public Function J06006更23(ByVal gikbn1 As Integer) As Boolean

        ' Declared Nothing so the Finally block can safely skip Dispose when the query itself
        ' fails.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' As in J06006更22, a caller sees True or an exception, never False.
        J06006更23 = False
        ' Holds the work row's DIV, which becomes the two-digit suffix naming which column set
        ' this row overwrites.
        Dim lngDIV As Integer
        Dim strSQL As String
        Dim wkSQL As String

        '*************************************************
        '****  基本情報  ****
        '*************************************************
        strSQL = "select "
        ' The tb1 columns repeat the list in J06006更22, but only tb1_PKSEQ is read in the loop;
        ' the values themselves come from the tb2 columns.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200108 as tb1_J200108"
        strSQL += ",tb1.J200109 as tb1_J200109"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200208 as tb1_J200208"
        strSQL += ",tb1.J200209 as tb1_J200209"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200308 as tb1_J200308"
        strSQL += ",tb1.J200309 as tb1_J200309"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J200408 as tb1_J200408"
        strSQL += ",tb1.J200409 as tb1_J200409"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204008 as tb1_J204008"
        strSQL += ",tb1.J204009 as tb1_J204009"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204108 as tb1_J204108"
        strSQL += ",tb1.J204109 as tb1_J204109"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204408 as tb1_J204408"
        strSQL += ",tb1.J204409 as tb1_J204409"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J204508 as tb1_J204508"
        strSQL += ",tb1.J204509 as tb1_J204509"
        ' J0001–J0004 and J0040 feed the text groups J2001–J2004 and J2040, while J0041 and J0044
        ' feed the numeric groups and are multiplied to form J2045.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += " from JISY07001B as tb1"
        ' An inner join, so a JISY07001B row with no JISY07WK row for the same NENDO/TCD/HCD is
        ' not updated. A row with several work rows comes back once per work row. Example: work
        ' rows with DIV 1 and DIV 3 for one key produce two UPDATEs on the same PKSEQ, the first
        ' writing the 01 columns and the second the 03 columns.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"


        ' The insurer filter is the same as in J06006更22. The join conditions repeated here do not
        ' change the result. "tb2.DIV <= 9" caps the suffix at 09, so the built column names stay
        ' within the nine suffixes that J06006更22 resets.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                               " and  tb1.TCD =  " & PrefectureNumber.ToString & _
                               "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
                                " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and " & _
                                " tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD " & _
                                " and  tb2.DIV <= 9"

        Try
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then

                Do While dr.Read()
                    ' DIV is converted to Integer when assigned, and the whole column set written
                    ' below depends on this one value.
                    lngDIV = dr.Item("tb2_DIV")
                    '***** ###更新### SQL発行 *****
                    wkSQL = "UPDATE JISY07001B SET "
                    ' "d2" left-pads with zeros, so DIV 3 produces "03" and the column J200103.
                    ' Doubling single quotes keeps a text value containing an apostrophe inside
                    ' its SQL literal.
                    wkSQL += " J2001" & lngDIV.ToString("d2") & "='" + dr.Item("tb2_J0001").ToString().Replace("'", "''") + "'"
                    wkSQL += ",J2002" & lngDIV.ToString("d2") & "='" + dr.Item("tb2_J0002").ToString().Replace("'", "''") + "'"
                    wkSQL += ",J2003" & lngDIV.ToString("d2") & "='" + dr.Item("tb2_J0003").ToString().Replace("'", "''") + "'"
                    wkSQL += ",J2004" & lngDIV.ToString("d2") & "='" + dr.Item("tb2_J0004").ToString().Replace("'", "''") + "'"
                    wkSQL += ",J2040" & lngDIV.ToString("d2") & "='" + dr.Item("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 are appended without quotes, so they are written exactly as
                    ' the reader's values render as strings.
                    wkSQL += ",J2041" & lngDIV.ToString("d2") & "=" & dr.Item("tb2_J0041")
                    wkSQL += ",J2044" & lngDIV.ToString("d2") & "=" & dr.Item("tb2_J0044")
                    ' The product of J0041 and J0044 goes to _common.Round with 0 digits and
                    ' ROUND_DOWN. The pattern "###########0" then renders the result with no
                    ' grouping separators and at least one digit, so a result of 0 is written as
                    ' "0".
                    wkSQL += ",J2045" & lngDIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr.Item("tb2_J0041") * dr.Item("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Targets the JISY07001B row by its PKSEQ. When several work rows share one
                    ' key, each pass changes only its own suffix columns on that same row.
                    wkSQL += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wkSQL)
                Loop

            End If

            ' Set only after every joined row has been written.
            J06006更23 = True

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException.
            Throw New Exception("J06006更23 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop completed or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

#End Region

End Class
