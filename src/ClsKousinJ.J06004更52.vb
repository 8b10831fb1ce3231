' Recomputes derived total columns on JISY07002 rows and writes them back one row at a time. A
' select picks rows for the class's FiscalYear and PrefectureNumber with DIV 03 and HCD from 001
' to 299. The gikbn1 argument decides whether those rows belong to one insurer or to every insurer
' flagged in 保険者マスタ. For each row, figures fetched through Refer2 from JISY0933 and JISY07001 are
' combined with sums of the row's own J3041xx and J3045xx columns, and one UPDATE keyed on PKSEQ
' is sent through _database.ExecuteSql. The reader from _database.ExecuteSql2 stays open while
' those updates run and is disposed in Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when none match. Any
    ''' failure is rethrown with the method name as prefix. gikbn1 picks the row set: 0 limits it to
    ''' InsurerNumber, 1 takes every insurer whose master SEL is 1, and any other value makes both
    ''' branches false, so nothing is selected.
    ''' </summary>
    Public Function J06004更52(ByVal gikbn1 As Integer) As Boolean
        ' Left unassigned so the Finally block can test it; it stays Nothing if ExecuteSql2 throws
        ' before assigning it.
        Dim dr As OdbcDataReader

        Dim flg As Boolean = False

        ' Every selected column is aliased with a tb1_ prefix, and the reader lookups in the loop
        ' use those aliases, so renaming one side alone breaks the lookup at run time.
        Dim strSQLstring As String
        strSQLstring = "select "
        strSQLstring = strSQLstring & " tb1.PKSEQ as tb1_PKSEQ" ' PKSEQ
        strSQLstring = strSQLstring & ",tb1.NENDO as tb1_NENDO" ' 年度
        strSQLstring = strSQLstring & ",tb1.TUKI as tb1_TUKI"
        strSQLstring = strSQLstring & ",tb1.TCD as tb1_TCD" ' 都道府県番号
        strSQLstring = strSQLstring & ",tb1.HCD as tb1_HCD" ' 保険者番号
        strSQLstring = strSQLstring & ",tb1.DIV as tb1_DIV"
        strSQLstring = strSQLstring & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQLstring = strSQLstring & ",tb1.J3021 as tb1_J3021"
        strSQLstring = strSQLstring & ",tb1.J3031 as tb1_J3031"
        strSQLstring = strSQLstring & ",tb1.J300101 as tb1_J300101"
        strSQLstring = strSQLstring & ",tb1.J300102 as tb1_J300102"
        strSQLstring = strSQLstring & ",tb1.J300103 as tb1_J300103"
        strSQLstring = strSQLstring & ",tb1.J300104 as tb1_J300104"
        strSQLstring = strSQLstring & ",tb1.J300105 as tb1_J300105"
        strSQLstring = strSQLstring & ",tb1.J300106 as tb1_J300106"
        strSQLstring = strSQLstring & ",tb1.J300107 as tb1_J300107"
        strSQLstring = strSQLstring & ",tb1.J300108 as tb1_J300108"
        strSQLstring = strSQLstring & ",tb1.J300109 as tb1_J300109"
        strSQLstring = strSQLstring & ",tb1.J300201 as tb1_J300201"
        strSQLstring = strSQLstring & ",tb1.J300202 as tb1_J300202"
        strSQLstring = strSQLstring & ",tb1.J300203 as tb1_J300203"
        strSQLstring = strSQLstring & ",tb1.J300204 as tb1_J300204"
        strSQLstring = strSQLstring & ",tb1.J300205 as tb1_J300205"
        strSQLstring = strSQLstring & ",tb1.J300206 as tb1_J300206"
        strSQLstring = strSQLstring & ",tb1.J300207 as tb1_J300207"
        strSQLstring = strSQLstring & ",tb1.J300208 as tb1_J300208"
        strSQLstring = strSQLstring & ",tb1.J300209 as tb1_J300209"
        strSQLstring = strSQLstring & ",tb1.J300301 as tb1_J300301"
        strSQLstring = strSQLstring & ",tb1.J300302 as tb1_J300302"
        strSQLstring = strSQLstring & ",tb1.J300303 as tb1_J300303"
        strSQLstring = strSQLstring & ",tb1.J300304 as tb1_J300304"
        strSQLstring = strSQLstring & ",tb1.J300305 as tb1_J300305"
        strSQLstring = strSQLstring & ",tb1.J300306 as tb1_J300306"
        strSQLstring = strSQLstring & ",tb1.J300307 as tb1_J300307"
        strSQLstring = strSQLstring & ",tb1.J300308 as tb1_J300308"
        strSQLstring = strSQLstring & ",tb1.J300309 as tb1_J300309"
        strSQLstring = strSQLstring & ",tb1.J300401 as tb1_J300401"
        strSQLstring = strSQLstring & ",tb1.J300402 as tb1_J300402"
        strSQLstring = strSQLstring & ",tb1.J300403 as tb1_J300403"
        strSQLstring = strSQLstring & ",tb1.J300404 as tb1_J300404"
        strSQLstring = strSQLstring & ",tb1.J300405 as tb1_J300405"
        strSQLstring = strSQLstring & ",tb1.J300406 as tb1_J300406"
        strSQLstring = strSQLstring & ",tb1.J300407 as tb1_J300407"
        strSQLstring = strSQLstring & ",tb1.J300408 as tb1_J300408"
        strSQLstring = strSQLstring & ",tb1.J300409 as tb1_J300409"
        strSQLstring = strSQLstring & ",tb1.J304001 as tb1_J304001"
        strSQLstring = strSQLstring & ",tb1.J304002 as tb1_J304002"
        strSQLstring = strSQLstring & ",tb1.J304003 as tb1_J304003"
        strSQLstring = strSQLstring & ",tb1.J304004 as tb1_J304004"
        strSQLstring = strSQLstring & ",tb1.J304005 as tb1_J304005"
        strSQLstring = strSQLstring & ",tb1.J304006 as tb1_J304006"
        strSQLstring = strSQLstring & ",tb1.J304007 as tb1_J304007"
        strSQLstring = strSQLstring & ",tb1.J304008 as tb1_J304008"
        strSQLstring = strSQLstring & ",tb1.J304009 as tb1_J304009"
        strSQLstring = strSQLstring & ",tb1.J304101 as tb1_J304101"
        strSQLstring = strSQLstring & ",tb1.J304102 as tb1_J304102"
        strSQLstring = strSQLstring & ",tb1.J304103 as tb1_J304103"
        strSQLstring = strSQLstring & ",tb1.J304104 as tb1_J304104"
        strSQLstring = strSQLstring & ",tb1.J304105 as tb1_J304105"
        strSQLstring = strSQLstring & ",tb1.J304106 as tb1_J304106"
        strSQLstring = strSQLstring & ",tb1.J304107 as tb1_J304107"
        strSQLstring = strSQLstring & ",tb1.J304108 as tb1_J304108"
        strSQLstring = strSQLstring & ",tb1.J304109 as tb1_J304109"
        strSQLstring = strSQLstring & ",tb1.J304401 as tb1_J304401"
        strSQLstring = strSQLstring & ",tb1.J304402 as tb1_J304402"
        strSQLstring = strSQLstring & ",tb1.J304403 as tb1_J304403"
        strSQLstring = strSQLstring & ",tb1.J304404 as tb1_J304404"
        strSQLstring = strSQLstring & ",tb1.J304405 as tb1_J304405"
        strSQLstring = strSQLstring & ",tb1.J304406 as tb1_J304406"
        strSQLstring = strSQLstring & ",tb1.J304407 as tb1_J304407"
        strSQLstring = strSQLstring & ",tb1.J304408 as tb1_J304408"
        strSQLstring = strSQLstring & ",tb1.J304409 as tb1_J304409"
        strSQLstring = strSQLstring & ",tb1.J304501 as tb1_J304501"
        strSQLstring = strSQLstring & ",tb1.J304502 as tb1_J304502"
        strSQLstring = strSQLstring & ",tb1.J304503 as tb1_J304503"
        strSQLstring = strSQLstring & ",tb1.J304504 as tb1_J304504"
        strSQLstring = strSQLstring & ",tb1.J304505 as tb1_J304505"
        strSQLstring = strSQLstring & ",tb1.J304506 as tb1_J304506"
        strSQLstring = strSQLstring & ",tb1.J304507 as tb1_J304507"
        strSQLstring = strSQLstring & ",tb1.J304508 as tb1_J304508"
        strSQLstring = strSQLstring & ",tb1.J304509 as tb1_J304509"
        strSQLstring = strSQLstring & ",tb1.J3201 as tb1_J3201"
        strSQLstring = strSQLstring & ",tb1.J3205 as tb1_J3205"
        strSQLstring = strSQLstring & ",tb1.J3211 as tb1_J3211"
        strSQLstring = strSQLstring & ",tb1.J3215 as tb1_J3215"
        strSQLstring = strSQLstring & ",tb1.J5211 as tb1_J5211"
        strSQLstring = strSQLstring & ",tb1.J5215 as tb1_J5215"
        strSQLstring = strSQLstring & ",tb1.J2191 as tb1_J2191"
        strSQLstring = strSQLstring & ",tb1.J3191 as tb1_J3191"
        strSQLstring = strSQLstring & ",tb1.J5191 as tb1_J5191"
        strSQLstring = strSQLstring & " from JISY07002 as tb1"
        ' FiscalYear is wrapped in quotes as a string literal, while PrefectureNumber below is
        ' compared unquoted; both are concatenated directly into the statement text.
        strSQLstring = strSQLstring & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQLstring = strSQLstring & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        strSQLstring = strSQLstring & "  and " & " ("
        ' gikbn1 is written into the SQL as a literal, turning each branch into a constant test.
        ' With 0, the first branch becomes HCD = InsurerNumber and 0 = 0, while the second ends in
        ' 0= 1 and drops out; with 1 the reverse happens.
        strSQLstring = strSQLstring & "(" & "tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0"
        strSQLstring = strSQLstring & ")"
        strSQLstring = strSQLstring & " or"
        strSQLstring = strSQLstring & " ( "
        ' A scalar subquery fetches the master SEL flag for the row's own TCD and HCD. If the
        ' master has no such row, the subquery gives NULL, the comparison with 1 is not true, and
        ' the row is left out.
        strSQLstring = strSQLstring & "(" & "select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) "
        strSQLstring = strSQLstring & " = 1  and   " & gikbn1.ToString & "= 1"
        strSQLstring = strSQLstring & ")"
        strSQLstring = strSQLstring & ")"

        ' Applies in both modes, so even with gikbn1 = 0 an InsurerNumber outside 001 to 299
        ' selects nothing; BETWEEN includes both bounds.
        strSQLstring = strSQLstring & "  and " & " tb1.HCD between " & "001 and 299"
        ' Only DIV 03 rows are touched; the JISY07001 lookups for J5211 and J5215 filter on the
        ' same DIV value.
        strSQLstring = strSQLstring & "  and " & " tb1.DIV = " & "03 "

        Try
            Dim str As String

            ' Opens the reader that drives the loop; the UPDATE statements inside the loop are
            ' issued while this reader is still open.
            dr = _database.ExecuteSql2(strSQLstring)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows Then
                Do While dr.Read

                    Dim temp0 As Date
                    temp0 = dr("tb1_NENDO")
                    Dim w7_J0011_0411 As Decimal
                    ' Refer2 is given JISY0933, this column expression and a filter on the current
                    ' row's NENDO, TCD and HCD. The value it returns is written as J3021 and is
                    ' also added into both J3211 and J3215.
                    w7_J0011_0411 = Refer2("JISY0933", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w7_J0031_0413 As Decimal
                    ' Uses the same filter as above with a five-pair difference expression; the
                    ' result is written as J3031 and also feeds J3211 and J3215.
                    w7_J0031_0413 = Refer2("JISY0933", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w7_J3001_0101 As String
                    w7_J3001_0101 = dr("tb1_J300101")
                    Dim w7_J3001_0102 As String
                    w7_J3001_0102 = dr("tb1_J300102")
                    Dim w7_J3001_0103 As String
                    w7_J3001_0103 = dr("tb1_J300103")
                    Dim w7_J3001_0104 As String
                    w7_J3001_0104 = dr("tb1_J300104")
                    Dim w7_J3001_0105 As String
                    w7_J3001_0105 = dr("tb1_J300105")
                    Dim w7_J3001_0106 As String
                    w7_J3001_0106 = dr("tb1_J300106")
                    Dim w7_J3001_0107 As String
                    w7_J3001_0107 = dr("tb1_J300107")
                    Dim w7_J3001_0108 As String
                    w7_J3001_0108 = dr("tb1_J300108")
                    Dim w7_J3001_0109 As String
                    w7_J3001_0109 = dr("tb1_J300109")
                    ' Each read converts the column value to Decimal, so a NULL in any of these
                    ' columns raises an exception that ends the loop and the method.
                    Dim w7_J3041_0101 As Decimal
                    w7_J3041_0101 = dr("tb1_J304101")
                    Dim w7_J3041_0102 As Decimal
                    w7_J3041_0102 = dr("tb1_J304102")
                    Dim w7_J3041_0103 As Decimal
                    w7_J3041_0103 = dr("tb1_J304103")
                    Dim w7_J3041_0104 As Decimal
                    w7_J3041_0104 = dr("tb1_J304104")
                    Dim w7_J3041_0105 As Decimal
                    w7_J3041_0105 = dr("tb1_J304105")
                    Dim w7_J3041_0106 As Decimal
                    w7_J3041_0106 = dr("tb1_J304106")
                    Dim w7_J3041_0107 As Decimal
                    w7_J3041_0107 = dr("tb1_J304107")
                    Dim w7_J3041_0108 As Decimal
                    w7_J3041_0108 = dr("tb1_J304108")
                    Dim w7_J3041_0109 As Decimal
                    w7_J3041_0109 = dr("tb1_J304109")
                    Dim w7_J3044_0101 As Decimal
                    w7_J3044_0101 = dr("tb1_J304401")
                    Dim w7_J3044_0102 As Decimal
                    w7_J3044_0102 = dr("tb1_J304402")
                    Dim w7_J3044_0103 As Decimal
                    w7_J3044_0103 = dr("tb1_J304403")
                    Dim w7_J3044_0104 As Decimal
                    w7_J3044_0104 = dr("tb1_J304404")
                    Dim w7_J3044_0105 As Decimal
                    w7_J3044_0105 = dr("tb1_J304405")
                    Dim w7_J3044_0106 As Decimal
                    w7_J3044_0106 = dr("tb1_J304406")
                    Dim w7_J3044_0107 As Decimal
                    w7_J3044_0107 = dr("tb1_J304407")
                    Dim w7_J3044_0108 As Decimal
                    w7_J3044_0108 = dr("tb1_J304408")
                    Dim w7_J3044_0109 As Decimal
                    w7_J3044_0109 = dr("tb1_J304409")
                    Dim w7_J3045_0101 As Decimal
                    w7_J3045_0101 = dr("tb1_J304501")
                    Dim w7_J3045_0102 As Decimal
                    w7_J3045_0102 = dr("tb1_J304502")
                    Dim w7_J3045_0103 As Decimal
                    w7_J3045_0103 = dr("tb1_J304503")
                    Dim w7_J3045_0104 As Decimal
                    w7_J3045_0104 = dr("tb1_J304504")
                    Dim w7_J3045_0105 As Decimal
                    w7_J3045_0105 = dr("tb1_J304505")
                    Dim w7_J3045_0106 As Decimal
                    w7_J3045_0106 = dr("tb1_J304506")
                    Dim w7_J3045_0107 As Decimal
                    w7_J3045_0107 = dr("tb1_J304507")
                    Dim w7_J3045_0108 As Decimal
                    w7_J3045_0108 = dr("tb1_J304508")
                    Dim w7_J3045_0109 As Decimal
                    w7_J3045_0109 = dr("tb1_J304509")
                    Dim w7_J3201 As Decimal
                    ' The nine J3041 columns are added into J3201; for example, values 1 through 9
                    ' give 45. J3205 below sums the nine J3045 columns the same way.
                    w7_J3201 = w7_J3041_0101 + w7_J3041_0102 + w7_J3041_0103 + w7_J3041_0104 + w7_J3041_0105 + w7_J3041_0106 + w7_J3041_0107 + w7_J3041_0108 + w7_J3041_0109
                    Dim w7_J3205 As Decimal
                    w7_J3205 = w7_J3045_0101 + w7_J3045_0102 + w7_J3045_0103 + w7_J3045_0104 + w7_J3045_0105 + w7_J3045_0106 + w7_J3045_0107 + w7_J3045_0108 + w7_J3045_0109
                    Dim w7_J3211 As Decimal
                    ' J3211 and J3215 share the two JISY0933 figures and differ only in which
                    ' nine-column sum they add. For example, 153 and 40 with J3201 = 45 give J3211
                    ' = 238.
                    w7_J3211 = w7_J0011_0411 + w7_J0031_0413 + w7_J3201
                    Dim w7_J3215 As Decimal
                    w7_J3215 = w7_J0011_0411 + w7_J0031_0413 + w7_J3205
                    Dim w7_J2191 As Decimal
                    ' J2191 and J3191 are used only as the two addends of J5191.
                    w7_J2191 = dr("tb1_J2191")
                    Dim w7_J3191 As Decimal
                    w7_J3191 = dr("tb1_J3191")

                    ' Builds one UPDATE per row, with every value appended as text by
                    ' concatenation.
                    str = "UPDATE JISY07002 SET "
                    str = str & " J3021 =  " & w7_J0011_0411
                    str = str & ",J3031 =  " & w7_J0031_0413
                    ' In VB, + binds tighter than &, so the nine terms are added as Decimals first
                    ' and only the total is appended; the same holds for the sums on the following
                    ' lines. This expression repeats the one that built w7_J3201, so the two must
                    ' change together.
                    str = str & ",J3201 =  " & w7_J3041_0101 + w7_J3041_0102 + w7_J3041_0103 + w7_J3041_0104 + w7_J3041_0105 + w7_J3041_0106 + w7_J3041_0107 + w7_J3041_0108 + w7_J3041_0109
                    str = str & ",J3205 =  " & w7_J3045_0101 + w7_J3045_0102 + w7_J3045_0103 + w7_J3045_0104 + w7_J3045_0105 + w7_J3045_0106 + w7_J3045_0107 + w7_J3045_0108 + w7_J3045_0109
                    str = str & ",J3211 =  " & w7_J0011_0411 + w7_J0031_0413 + w7_J3201
                    str = str & ",J3215 =  " & w7_J0011_0411 + w7_J0031_0413 + w7_J3205
                    ' J5211 is the value Refer2 returns for J2211 of JISY07001 under the row's
                    ' NENDO, TCD, HCD and DIV 03, plus w7_J3211. For example, 500 + 238 writes
                    ' 738. J5215 below does the same with J2215 and w7_J3215.
                    str = str & ",J5211 =  " & Refer2("JISY07001", "J2211", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "03", "") + w7_J3211
                    str = str & ",J5215 =  " & Refer2("JISY07001", "J2215", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "03", "") + w7_J3215
                    ' J5191 is the sum of the row's own J2191 and J3191; for example, 10 + 20
                    ' writes 30.
                    str = str & ",J5191 =  " & w7_J2191 + w7_J3191
                    ' The current row's PKSEQ targets exactly that row, so each selected row gets
                    ' its own statement.
                    str += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Runs immediately inside the read loop, so rows processed before a failure
                    ' have already been written when the exception surfaces.
                    _database.ExecuteSql(str)
                Loop
            End If
            ' Reached only after every row's UPDATE has run, or straight away when there were no
            ' rows.
            flg = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the caller receives an exception rather than a False return.
            Throw New Exception("J06004更52 " & ex.Message, ex)
        Finally
            ' The guard is needed because dr is still Nothing when ExecuteSql2 itself fails.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Always True at this point, since every failing path leaves through the Throw above.
        Return flg
    End Function

End Class
