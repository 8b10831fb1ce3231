' Recomputes the derived total columns of JISY07022 rows for the current fiscal year and
' prefecture, for either one insurer or every insurer flagged in 保険者マスタ. For each selected row, it
' gets two aggregate expressions from JISY0913 and two from JISY0914 through Refer2. It adds these
' to seven-column sums read from the row itself. It then adds sums fetched from JISY07021 to build
' the grand totals. Each row is rewritten by PKSEQ with an UPDATE issued while the reader is still
' being iterated, and the Finally block disposes the reader whether the loop finishes or fails.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 picks the filter mode: 0 matches only the row whose HCD is InsurerNumber, and 1
    ''' matches every insurer whose 保険者マスタ SEL flag is 1. Any other value matches neither branch, so
    ''' nothing is updated and True is still returned. Callers see either True or an exception,
    ''' never False.
    ''' </summary>
    Public Function J06021更52(gikbn1 As Integer) As Boolean
        'JISY07022(入院外レセプト合計)更新処理(@40項目)
        J06021更52 = False

        Dim dr As OdbcDataReader = Nothing
        ' The tb1_ aliases are the names the loop reads by, so an alias change must be mirrored in
        ' the matching dr(...) lookup below.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J3021 as tb1_J3021"
        sql &= ",tb1.J3031 as tb1_J3031"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"
        sql &= ",tb1.J3201 as tb1_J3201"
        sql &= ",tb1.J3205 as tb1_J3205"
        sql &= ",tb1.J3211 as tb1_J3211"
        sql &= ",tb1.J3215 as tb1_J3215"
        sql &= ",tb1.J4021 as tb1_J4021"
        sql &= ",tb1.J4031 as tb1_J4031"
        sql &= ",tb1.J400101 as tb1_J400101"
        sql &= ",tb1.J400102 as tb1_J400102"
        sql &= ",tb1.J400103 as tb1_J400103"
        sql &= ",tb1.J400104 as tb1_J400104"
        sql &= ",tb1.J400105 as tb1_J400105"
        sql &= ",tb1.J400106 as tb1_J400106"
        sql &= ",tb1.J400107 as tb1_J400107"
        sql &= ",tb1.J400201 as tb1_J400201"
        sql &= ",tb1.J400202 as tb1_J400202"
        sql &= ",tb1.J400203 as tb1_J400203"
        sql &= ",tb1.J400204 as tb1_J400204"
        sql &= ",tb1.J400205 as tb1_J400205"
        sql &= ",tb1.J400206 as tb1_J400206"
        sql &= ",tb1.J400207 as tb1_J400207"
        sql &= ",tb1.J400301 as tb1_J400301"
        sql &= ",tb1.J400302 as tb1_J400302"
        sql &= ",tb1.J400303 as tb1_J400303"
        sql &= ",tb1.J400304 as tb1_J400304"
        sql &= ",tb1.J400305 as tb1_J400305"
        sql &= ",tb1.J400306 as tb1_J400306"
        sql &= ",tb1.J400307 as tb1_J400307"
        sql &= ",tb1.J400401 as tb1_J400401"
        sql &= ",tb1.J400402 as tb1_J400402"
        sql &= ",tb1.J400403 as tb1_J400403"
        sql &= ",tb1.J400404 as tb1_J400404"
        sql &= ",tb1.J400405 as tb1_J400405"
        sql &= ",tb1.J400406 as tb1_J400406"
        sql &= ",tb1.J400407 as tb1_J400407"
        sql &= ",tb1.J404001 as tb1_J404001"
        sql &= ",tb1.J404002 as tb1_J404002"
        sql &= ",tb1.J404003 as tb1_J404003"
        sql &= ",tb1.J404004 as tb1_J404004"
        sql &= ",tb1.J404005 as tb1_J404005"
        sql &= ",tb1.J404006 as tb1_J404006"
        sql &= ",tb1.J404007 as tb1_J404007"
        sql &= ",tb1.J404101 as tb1_J404101"
        sql &= ",tb1.J404102 as tb1_J404102"
        sql &= ",tb1.J404103 as tb1_J404103"
        sql &= ",tb1.J404104 as tb1_J404104"
        sql &= ",tb1.J404105 as tb1_J404105"
        sql &= ",tb1.J404106 as tb1_J404106"
        sql &= ",tb1.J404107 as tb1_J404107"
        sql &= ",tb1.J404401 as tb1_J404401"
        sql &= ",tb1.J404402 as tb1_J404402"
        sql &= ",tb1.J404403 as tb1_J404403"
        sql &= ",tb1.J404404 as tb1_J404404"
        sql &= ",tb1.J404405 as tb1_J404405"
        sql &= ",tb1.J404406 as tb1_J404406"
        sql &= ",tb1.J404407 as tb1_J404407"
        sql &= ",tb1.J404501 as tb1_J404501"
        sql &= ",tb1.J404502 as tb1_J404502"
        sql &= ",tb1.J404503 as tb1_J404503"
        sql &= ",tb1.J404504 as tb1_J404504"
        sql &= ",tb1.J404505 as tb1_J404505"
        sql &= ",tb1.J404506 as tb1_J404506"
        sql &= ",tb1.J404507 as tb1_J404507"
        sql &= ",tb1.J4201 as tb1_J4201"
        sql &= ",tb1.J4205 as tb1_J4205"
        sql &= ",tb1.J4211 as tb1_J4211"
        sql &= ",tb1.J4215 as tb1_J4215"
        sql &= ",tb1.J5211 as tb1_J5211"
        sql &= ",tb1.J5215 as tb1_J5215"
        sql &= ",tb1.J1191 as tb1_J1191"
        sql &= ",tb1.J2191 as tb1_J2191"
        sql &= ",tb1.J3191 as tb1_J3191"
        sql &= ",tb1.J4191 as tb1_J4191"
        sql &= ",tb1.J5191 as tb1_J5191"

        sql &= " from JISY07022 as tb1"
        ' FiscalYear is quoted as a string literal, while PrefectureNumber and InsurerNumber are
        ' inserted unquoted as numbers.
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is embedded as a constant, so the database evaluates "0 = 0" or "1 = 1" to enable
        ' exactly one branch. The correlated subquery reads the SEL flag for the row's own TCD and
        ' HCD. With gikbn1 = 1, InsurerNumber is ignored entirely.
        sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
                " or" & _
                    " ( (select SEL from 保険者マスタ where " & _
                       " TCD = tb1.TCD  and  HCD = tb1.HCD)" & _
                    "  = 1  and   " & gikbn1.ToString & "= 1))"

        ' This inclusive 300–887 HCD range applies on top of either branch, so with gikbn1 = 0 an
        ' InsurerNumber outside it yields no rows.
        sql &= "  and  tb1.HCD between 300 and 887"
        sql &= "  and  tb1.DIV = " & "00 "
        Try
            ' The reader returned here is the one disposed in Finally.
            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows = True Then
                While (dr.Read())
                    Dim wNendo As Date = dr("tb1_NENDO")

                    ' Refer2 is given a table, an arithmetic column expression and a WHERE
                    ' condition built from this row's NENDO, TCD and HCD, and its result becomes
                    ' wJ3021. These JISY0913 lookups do not filter on DIV, unlike the JISY07021
                    ' lookups further down.
                    Dim wJ3021 As Decimal = Refer2("JISY0913", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' The keys are the same as above, with a longer expression of paired column
                    ' differences, giving wJ3031.
                    Dim wJ3031 As Decimal = Refer2("JISY0913", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' The J3041xx and J3045xx columns (suffixes 01–07) are only read; they are
                    ' inputs to the sums and are not themselves updated.
                    Dim wJ30401 As Decimal = dr("tb1_J304101")
                    Dim wJ30402 As Decimal = dr("tb1_J304102")
                    Dim wJ30403 As Decimal = dr("tb1_J304103")
                    Dim wJ30404 As Decimal = dr("tb1_J304104")
                    Dim wJ30405 As Decimal = dr("tb1_J304105")
                    Dim wJ30406 As Decimal = dr("tb1_J304106")
                    Dim wJ30407 As Decimal = dr("tb1_J304107")
                    Dim wJ30451 As Decimal = dr("tb1_J304501")
                    Dim wJ30452 As Decimal = dr("tb1_J304502")
                    Dim wJ30453 As Decimal = dr("tb1_J304503")
                    Dim wJ30454 As Decimal = dr("tb1_J304504")
                    Dim wJ30455 As Decimal = dr("tb1_J304505")
                    Dim wJ30456 As Decimal = dr("tb1_J304506")
                    Dim wJ30457 As Decimal = dr("tb1_J304507")

                    Dim wJ30491 As Decimal = wJ30401 + wJ30402 + wJ30403 + wJ30404 + wJ30405 + wJ30406 + wJ30407
                    Dim wJ30495 As Decimal = wJ30451 + wJ30452 + wJ30453 + wJ30454 + wJ30455 + wJ30456 + wJ30457

                    ' wJ30496 and wJ30497 share wJ3021 + wJ3031 and differ only in which
                    ' seven-column sum is added. They feed J3211/J3215 and also the J5211/J5215
                    ' grand totals.
                    Dim wJ30496 As Decimal = wJ3021 + wJ3031 + wJ30491
                    Dim wJ30497 As Decimal = wJ3021 + wJ3031 + wJ30495

                    ' This mirrors the 3xxx block using JISY0914 and the J404 columns. The Refer2
                    ' expressions are identical to the JISY0913 ones, and only the source table
                    ' changes.
                    Dim wJ4021 As Decimal = Refer2("JISY0914", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wJ4031 As Decimal = Refer2("JISY0914", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wJ40401 As Decimal = dr("tb1_J404101")
                    Dim wJ40402 As Decimal = dr("tb1_J404102")
                    Dim wJ40403 As Decimal = dr("tb1_J404103")
                    Dim wJ40404 As Decimal = dr("tb1_J404104")
                    Dim wJ40405 As Decimal = dr("tb1_J404105")
                    Dim wJ40406 As Decimal = dr("tb1_J404106")
                    Dim wJ40407 As Decimal = dr("tb1_J404107")
                    Dim wJ40451 As Decimal = dr("tb1_J404501")
                    Dim wJ40452 As Decimal = dr("tb1_J404502")
                    Dim wJ40453 As Decimal = dr("tb1_J404503")
                    Dim wJ40454 As Decimal = dr("tb1_J404504")
                    Dim wJ40455 As Decimal = dr("tb1_J404505")
                    Dim wJ40456 As Decimal = dr("tb1_J404506")
                    Dim wJ40457 As Decimal = dr("tb1_J404507")

                    ' Same pattern as the 3xxx sums: the J4041xx columns give wJ40491, and the
                    ' J4045xx columns give wJ40495.
                    Dim wJ40491 As Decimal = wJ40401 + wJ40402 + wJ40403 + wJ40404 + wJ40405 + wJ40406 + wJ40407
                    Dim wJ40495 As Decimal = wJ40451 + wJ40452 + wJ40453 + wJ40454 + wJ40455 + wJ40456 + wJ40457

                    Dim wJ40496 As Decimal = wJ4021 + wJ4031 + wJ40491
                    Dim wJ40497 As Decimal = wJ4021 + wJ4031 + wJ40495

                    ' J1191–J4191 are written back unchanged; only J5191 is derived from them.
                    Dim mS30111 As Decimal = dr("tb1_J1191")
                    Dim mS30211 As Decimal = dr("tb1_J2191")
                    Dim mS30311 As Decimal = dr("tb1_J3191")
                    Dim mS30411 As Decimal = dr("tb1_J4191")

                    'UPDATE処理
                    Dim sSQL1 As String = "UPDATE JISY07022 SET "
                    ' The key columns are set back to the values just read, so they stay the same
                    ' and only the computed columns actually change.
                    sSQL1 += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    sSQL1 += ",TCD =  " & dr("tb1_TCD")
                    sSQL1 += ",HCD =  " & dr("tb1_HCD")
                    sSQL1 += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled so the value stays a single SQL string
                    ' literal.
                    sSQL1 += ",CHKKEY =  " & "'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sSQL1 &= ",J3021 =  " & wJ3021
                    sSQL1 &= ",J3031 =  " & wJ3031
                    sSQL1 &= ",J3201 =  " & wJ30491
                    sSQL1 &= ",J3205 =  " & wJ30495
                    sSQL1 &= ",J3211 =  " & wJ30496
                    sSQL1 &= ",J3215 =  " & wJ30497
                    sSQL1 &= ",J4021 =  " & wJ4021
                    sSQL1 &= ",J4031 =  " & wJ4031
                    sSQL1 &= ",J4201 =  " & wJ40491
                    sSQL1 &= ",J4205 =  " & wJ40495
                    sSQL1 &= ",J4211 =  " & wJ40496
                    sSQL1 &= ",J4215 =  " & wJ40497
                    ' Because + binds tighter than &, the JISY07021 result (J1211+J2211 for DIV
                    ' 00) is added to wJ30496 and wJ40496 before concatenation. For example, 100 +
                    ' 22 + 30 writes 152.
                    sSQL1 &= ",J5211 =  " & Refer2("JISY07021", "J1211+J2211", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + wJ30496 + wJ40496
                    ' Same shape as J5211, but built from J1215+J2215 plus the 95-based totals
                    ' wJ30497 and wJ40497.
                    sSQL1 &= ",J5215 =  " & Refer2("JISY07021", "J1215+J2215", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + wJ30497 + wJ40497
                    sSQL1 &= ",J1191 =  " & mS30111
                    sSQL1 &= ",J2191 =  " & mS30211
                    sSQL1 &= ",J3191 =  " & mS30311
                    sSQL1 &= ",J4191 =  " & mS30411
                    ' Precedence again sums before concatenating: values 1, 2, 3 and 4 write 10,
                    ' not the text 1234.
                    sSQL1 &= ",J5191 =  " & mS30111 + mS30211 + mS30311 + mS30411

                    ' PKSEQ identifies the row, so each UPDATE touches only the row currently
                    ' under the reader.
                    sSQL1 += " where" & " PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' This runs once per row while the reader is still open, so each update goes
                    ' through _database alongside the open reader.
                    _database.ExecuteSql(sSQL1)
                End While
            End If
            ' This line is reached only after every row has been updated. If an exception occurs
            ' on a later row, the UPDATEs for earlier rows have already been issued.
            J06021更52 = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06021更52 " & ex.Message, ex)
        Finally
            ' The Nothing check covers a failure inside ExecuteSql2, before dr has been assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
