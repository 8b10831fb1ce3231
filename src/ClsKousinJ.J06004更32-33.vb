' Two steps rework the rows of JISY07002 with DIV = 03 for the current FiscalYear and
' PrefectureNumber, chosen by gikbn1 either for InsurerNumber alone or for every insurer whose
' 保険者マスタ row has SEL = 1. J06004更32 blanks the text cells and zeroes the numeric cells of the
' J3001–J3004 and J3040–J3045 groups for suffixes 01–09. J06004更33 then joins JISY07WK and, for
' each work row, writes the cells whose suffix equals that work row's DIV. If 更32 runs before 更33,
' suffixes with no work row end up cleared rather than keeping old values. Both read with a data
' reader while sending one UPDATE per row through _database, return True once the loop ends, and
' rethrow any failure prefixed with the step name.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J06004更32 医療費(40歳～74歳の方)　附属統計票
    ''' </summary>
    Public Function J06004更32(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader to dispose.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        ' r is never set to False on a later path: a failure leaves through the Catch as an
        ' exception instead of a False return.
        Dim r As Boolean = False
        Dim strSQL As String = ""

        ' The select list is aliased with a tb1_ prefix, and the loop reads the row key back by
        ' the alias tb1_PKSEQ.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300108 as tb1_J300108"
        strSQL += ",tb1.J300109 as tb1_J300109"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300208 as tb1_J300208"
        strSQL += ",tb1.J300209 as tb1_J300209"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300308 as tb1_J300308"
        strSQL += ",tb1.J300309 as tb1_J300309"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J300408 as tb1_J300408"
        strSQL += ",tb1.J300409 as tb1_J300409"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304008 as tb1_J304008"
        strSQL += ",tb1.J304009 as tb1_J304009"
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304108 as tb1_J304108"
        strSQL += ",tb1.J304109 as tb1_J304109"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304408 as tb1_J304408"
        strSQL += ",tb1.J304409 as tb1_J304409"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304508 as tb1_J304508"
        strSQL += ",tb1.J304509 as tb1_J304509"
        strSQL += " from JISY07002 as tb1"
        ' gikbn1 is spliced in as a literal, so it acts as a switch inside the SQL. With 0, "0 =
        ' 0" holds and "0= 1" fails, so only HCD = InsurerNumber qualifies. With 1, only insurers
        ' whose master SEL is 1 qualify. Any other value matches nothing, and the function returns
        ' True after changing nothing. An insurer with no master row yields NULL from the
        ' subquery, which never equals 1. FiscalYear is quoted as text, while TCD and HCD are
        ' compared unquoted.
        strSQL += "  where " _
                            & "tb1.NENDO = " & " '" & FiscalYear & "' " _
                            & " and " _
                            & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
                            & " and " _
                            & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " _
                            & " and " _
                            & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                            & " TCD = tb1.TCD " _
                            & " and " _
                            & " HCD = tb1.HCD) " _
                            & " = 1 " _
                            & " and " _
                            & "  " & gikbn1.ToString & "= 1))" _
                            & " and " _
                            & " tb1.DIV = 03 "

        Try
            myReader = CType(_database.ExecuteSql2(strSQL), Odbc.OdbcDataReader)

            ' An empty result skips the loop, and the function still reports success.
            If myReader.HasRows() = True Then
                While myReader.Read
                    ' Each matched row gets 45 text cells set to '' (J3001–J3004 and J3040,
                    ' suffixes 01–09) and 27 numeric cells set to 0 (J3041, J3044 and J3045,
                    ' suffixes 01–09). These are the same cells J06004更33 can write for any DIV
                    ' from 1 to 9.
                    Dim strSQL2 As String = "UPDATE JISY07002 SET "
                    strSQL2 += " J300101 = ''"
                    strSQL2 += ",J300102 = ''"
                    strSQL2 += ",J300103 = ''"
                    strSQL2 += ",J300104 = ''"
                    strSQL2 += ",J300105 = ''"
                    strSQL2 += ",J300106 = ''"
                    strSQL2 += ",J300107 = ''"
                    strSQL2 += ",J300108 = ''"
                    strSQL2 += ",J300109 = ''"
                    strSQL2 += ",J300201 = ''"
                    strSQL2 += ",J300202 = ''"
                    strSQL2 += ",J300203 = ''"
                    strSQL2 += ",J300204 = ''"
                    strSQL2 += ",J300205 = ''"
                    strSQL2 += ",J300206 = ''"
                    strSQL2 += ",J300207 = ''"
                    strSQL2 += ",J300208 = ''"
                    strSQL2 += ",J300209 = ''"
                    strSQL2 += ",J300301 = ''"
                    strSQL2 += ",J300302 = ''"
                    strSQL2 += ",J300303 = ''"
                    strSQL2 += ",J300304 = ''"
                    strSQL2 += ",J300305 = ''"
                    strSQL2 += ",J300306 = ''"
                    strSQL2 += ",J300307 = ''"
                    strSQL2 += ",J300308 = ''"
                    strSQL2 += ",J300309 = ''"
                    strSQL2 += ",J300401 = ''"
                    strSQL2 += ",J300402 = ''"
                    strSQL2 += ",J300403 = ''"
                    strSQL2 += ",J300404 = ''"
                    strSQL2 += ",J300405 = ''"
                    strSQL2 += ",J300406 = ''"
                    strSQL2 += ",J300407 = ''"
                    strSQL2 += ",J300408 = ''"
                    strSQL2 += ",J300409 = ''"
                    strSQL2 += ",J304001 = ''"
                    strSQL2 += ",J304002 = ''"
                    strSQL2 += ",J304003 = ''"
                    strSQL2 += ",J304004 = ''"
                    strSQL2 += ",J304005 = ''"
                    strSQL2 += ",J304006 = ''"
                    strSQL2 += ",J304007 = ''"
                    strSQL2 += ",J304008 = ''"
                    strSQL2 += ",J304009 = ''"
                    ' Concatenating the integer 0 yields the unquoted literal 0, so these columns
                    ' get a number rather than a string.
                    strSQL2 += ",J304101 =  " & 0
                    strSQL2 += ",J304102 =  " & 0
                    strSQL2 += ",J304103 =  " & 0
                    strSQL2 += ",J304104 =  " & 0
                    strSQL2 += ",J304105 =  " & 0
                    strSQL2 += ",J304106 =  " & 0
                    strSQL2 += ",J304107 =  " & 0
                    strSQL2 += ",J304108 =  " & 0
                    strSQL2 += ",J304109 =  " & 0
                    strSQL2 += ",J304401 =  " & 0
                    strSQL2 += ",J304402 =  " & 0
                    strSQL2 += ",J304403 =  " & 0
                    strSQL2 += ",J304404 =  " & 0
                    strSQL2 += ",J304405 =  " & 0
                    strSQL2 += ",J304406 =  " & 0
                    strSQL2 += ",J304407 =  " & 0
                    strSQL2 += ",J304408 =  " & 0
                    strSQL2 += ",J304409 =  " & 0
                    strSQL2 += ",J304501 =  " & 0
                    strSQL2 += ",J304502 =  " & 0
                    strSQL2 += ",J304503 =  " & 0
                    strSQL2 += ",J304504 =  " & 0
                    strSQL2 += ",J304505 =  " & 0
                    strSQL2 += ",J304506 =  " & 0
                    strSQL2 += ",J304507 =  " & 0
                    strSQL2 += ",J304508 =  " & 0
                    strSQL2 += ",J304509 =  " & 0
                    ' The UPDATE targets exactly one row by its PKSEQ, taken from the row the
                    ' reader is on. The key is appended unquoted.
                    strSQL2 += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' SQL作成＆出力
                    _database.ExecuteSql(strSQL2)

                End While
            End If

            ' r is set only after every selected row has been updated.
            r = True

            Return r
        Catch ex As Exception
            ' Prefixing the step name tells the caller which step failed, and the original
            ' exception is kept as the InnerException.
            Throw New Exception("J06004更32 " & ex.Message, ex)
        Finally
            ' The Finally block runs on both the return and the rethrow, so the reader is released
            ' either way.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' J06004更33 医療費(40歳～74歳の方)　附属統計票
    ''' </summary>
    Public Function J06004更33(ByVal gikbn1 As Integer) As Boolean
        ' Same reader, result and SQL variables as in J06004更32, with the same Finally cleanup.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        Dim r As Boolean = False
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300108 as tb1_J300108"
        strSQL += ",tb1.J300109 as tb1_J300109"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300208 as tb1_J300208"
        strSQL += ",tb1.J300209 as tb1_J300209"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300308 as tb1_J300308"
        strSQL += ",tb1.J300309 as tb1_J300309"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J300408 as tb1_J300408"
        strSQL += ",tb1.J300409 as tb1_J300409"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304008 as tb1_J304008"
        strSQL += ",tb1.J304009 as tb1_J304009"
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304108 as tb1_J304108"
        strSQL += ",tb1.J304109 as tb1_J304109"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304408 as tb1_J304408"
        strSQL += ",tb1.J304409 as tb1_J304409"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304508 as tb1_J304508"
        strSQL += ",tb1.J304509 as tb1_J304509"
        ' From the work table, DIV selects the target suffix; J0001–J0004 and J0040 are written as
        ' text, and J0041 and J0044 are written as numbers.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += " from JISY07002 as tb1"
        ' The inner join on NENDO, TCD and HCD leaves statistics rows with no work row untouched.
        ' A statistics row that has several work rows comes back once per work row, so it receives
        ' one UPDATE per DIV.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO = " _
                & " tb2.NENDO" _
                & " and " _
                & "tb1.TCD = " _
                & " tb2.TCD" _
                & " and " _
                & "tb1.HCD = " _
                & " tb2.HCD"
        ' The insurer filter is the same as in J06004更32. The extra tb2.DIV <= 9 bound keeps the
        ' suffix at two digits, within the 01–09 range that J06004更32 clears.
        strSQL += "  where " _
                    & "tb1.NENDO = " & " '" & FiscalYear & "' " _
                    & " and " _
                    & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
                    & " and " _
                    & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " _
                    & " and " _
                    & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.TCD " _
                    & " and " _
                    & " HCD = tb1.HCD) " _
                    & " = 1 " _
                    & " and " _
                    & "  " & gikbn1.ToString & "= 1)) and " _
                    & " tb1.NENDO" _
                    & " = " _
                    & "tb2.NENDO " _
                    & " and " _
                    & " tb1.TCD" _
                    & " = " _
                      & "tb2.TCD " _
                      & " and " _
                      & " tb1.HCD = " _
                      & "tb2.HCD " _
                      & " and " _
                      & " tb1.DIV = 03 " _
                      & " and " _
                      & " tb2.DIV" _
                      & " <= " _
                      & "9"

        Try
            myReader = CType(_database.ExecuteSql2(strSQL), Odbc.OdbcDataReader)

            If myReader.HasRows = True Then
                While myReader.Read
                    ' CInt expects a non-null numeric DIV. Its "d2" format builds the column
                    ' suffix, so DIV 3 gives "03" and J3001 becomes J300103.
                    Dim iDIV As Integer = CInt(myReader("tb2_DIV"))
                    'データ更新のSQL
                    Dim strSQL2 As String = "UPDATE JISY07002 SET "
                    ' Text values are wrapped in single quotes, with each embedded quote doubled
                    ' so it stays literal; for example, O'K is written as 'O''K'.
                    strSQL2 += " J3001" & iDIV.ToString("d2") & "='" & myReader("tb2_J0001").ToString().Replace("'", "''") & "'"
                    strSQL2 += ",J3002" & iDIV.ToString("d2") & "='" & myReader("tb2_J0002").ToString().Replace("'", "''") & "'"
                    strSQL2 += ",J3003" & iDIV.ToString("d2") & "='" & myReader("tb2_J0003").ToString().Replace("'", "''") & "'"
                    strSQL2 += ",J3004" & iDIV.ToString("d2") & "='" & myReader("tb2_J0004").ToString().Replace("'", "''") & "'"
                    strSQL2 += ",J3040" & iDIV.ToString("d2") & "='" & myReader("tb2_J0040").ToString().Replace("'", "''") & "'"
                    ' J0041 and J0044 go in unquoted, using their ToString form, so they must
                    ' already be numeric text for the SQL to parse.
                    strSQL2 += ",J3041" & iDIV.ToString("d2") & "=" & myReader("tb2_J0041")
                    strSQL2 += ",J3044" & iDIV.ToString("d2") & "=" & myReader("tb2_J0044")
                    ' J3045 is the product J0041 × J0044, passed to _common.Round with 0 digits
                    ' and ROUND_DOWN, then formatted with "###########0". That format prints the
                    ' whole number without group separators and prints at least one digit. For
                    ' example, 7 × 3 = 21 is written as 21, and a zero product is written as 0.
                    ' The two reader values are multiplied as Object, so VB decides their numeric
                    ' type at run time.
                    strSQL2 += ",J3045" & iDIV.ToString("d2") & "=" _
                                       & String.Format("{0:###########0}", _common.Round(CDec(myReader("tb2_J0041") * myReader("tb2_J0044")), 0, enmRoundType.ROUND_DOWN))
                    ' The UPDATE is keyed by the statistics row's PKSEQ, so a row joined to
                    ' several work rows is updated once per DIV.
                    strSQL2 += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' SQL作成＆出力
                    _database.ExecuteSql(strSQL2)

                End While
            End If

            ' r is reached only when every joined row has been written.
            r = True

            Return r
        Catch ex As Exception
            ' The step name is prefixed for the caller, and the original error is kept as the
            ' InnerException.
            Throw New Exception("J06004更33 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or an exception is being rethrown.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function


End Class
