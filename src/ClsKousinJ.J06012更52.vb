' Recalculates derived totals in the JISY07012 rows selected for the current fiscal year,
' prefecture and insurer scope, and writes each result back to the same row. Each selected row is
' read, two amounts are fetched through Refer2 from JISY08A, two groups of seven columns are
' summed, and JISY07011 supplies the amounts to which these totals are added. One UPDATE runs per
' row, keyed by PKSEQ, while the reader is still open. Any error is rethrown with the method name
' in front of its message.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 医療分計算関数
    ''' 第07-02表　医療に要した費用の一部負担金等の額の
    ''' 目的区分別、点数区分別一覧表
    ''' </summary>
    Public Function J06012更52(gikbn1 As Integer) As Boolean
        ' The reader is created inside Try and disposed in Finally, on success or failure.
        Dim dt1 As OdbcDataReader = Nothing
        Dim blnOK As Boolean = False
        Dim strSQL As String = ""
        Dim strSQL2 As String = ""
        Dim Dt As Date

        ' Each column is aliased with a tb1_ prefix, and the loop reads values by these aliases,
        ' so renaming an alias breaks the matching dt1(...) lookup.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J3021 as tb1_J3021"
        strSQL = strSQL & ",tb1.J3031 as tb1_J3031"
        strSQL = strSQL & ",tb1.J300101 as tb1_J300101"
        strSQL = strSQL & ",tb1.J300102 as tb1_J300102"
        strSQL = strSQL & ",tb1.J300103 as tb1_J300103"
        strSQL = strSQL & ",tb1.J300104 as tb1_J300104"
        strSQL = strSQL & ",tb1.J300105 as tb1_J300105"
        strSQL = strSQL & ",tb1.J300106 as tb1_J300106"
        strSQL = strSQL & ",tb1.J300107 as tb1_J300107"
        strSQL = strSQL & ",tb1.J300201 as tb1_J300201"
        strSQL = strSQL & ",tb1.J300202 as tb1_J300202"
        strSQL = strSQL & ",tb1.J300203 as tb1_J300203"
        strSQL = strSQL & ",tb1.J300204 as tb1_J300204"
        strSQL = strSQL & ",tb1.J300205 as tb1_J300205"
        strSQL = strSQL & ",tb1.J300206 as tb1_J300206"
        strSQL = strSQL & ",tb1.J300207 as tb1_J300207"
        strSQL = strSQL & ",tb1.J300301 as tb1_J300301"
        strSQL = strSQL & ",tb1.J300302 as tb1_J300302"
        strSQL = strSQL & ",tb1.J300303 as tb1_J300303"
        strSQL = strSQL & ",tb1.J300304 as tb1_J300304"
        strSQL = strSQL & ",tb1.J300305 as tb1_J300305"
        strSQL = strSQL & ",tb1.J300306 as tb1_J300306"
        strSQL = strSQL & ",tb1.J300307 as tb1_J300307"
        strSQL = strSQL & ",tb1.J300401 as tb1_J300401"
        strSQL = strSQL & ",tb1.J300402 as tb1_J300402"
        strSQL = strSQL & ",tb1.J300403 as tb1_J300403"
        strSQL = strSQL & ",tb1.J300404 as tb1_J300404"
        strSQL = strSQL & ",tb1.J300405 as tb1_J300405"
        strSQL = strSQL & ",tb1.J300406 as tb1_J300406"
        strSQL = strSQL & ",tb1.J300407 as tb1_J300407"
        strSQL = strSQL & ",tb1.J304001 as tb1_J304001"
        strSQL = strSQL & ",tb1.J304002 as tb1_J304002"
        strSQL = strSQL & ",tb1.J304003 as tb1_J304003"
        strSQL = strSQL & ",tb1.J304004 as tb1_J304004"
        strSQL = strSQL & ",tb1.J304005 as tb1_J304005"
        strSQL = strSQL & ",tb1.J304006 as tb1_J304006"
        strSQL = strSQL & ",tb1.J304007 as tb1_J304007"
        strSQL = strSQL & ",tb1.J304101 as tb1_J304101"
        strSQL = strSQL & ",tb1.J304102 as tb1_J304102"
        strSQL = strSQL & ",tb1.J304103 as tb1_J304103"
        strSQL = strSQL & ",tb1.J304104 as tb1_J304104"
        strSQL = strSQL & ",tb1.J304105 as tb1_J304105"
        strSQL = strSQL & ",tb1.J304106 as tb1_J304106"
        strSQL = strSQL & ",tb1.J304107 as tb1_J304107"
        strSQL = strSQL & ",tb1.J304401 as tb1_J304401"
        strSQL = strSQL & ",tb1.J304402 as tb1_J304402"
        strSQL = strSQL & ",tb1.J304403 as tb1_J304403"
        strSQL = strSQL & ",tb1.J304404 as tb1_J304404"
        strSQL = strSQL & ",tb1.J304405 as tb1_J304405"
        strSQL = strSQL & ",tb1.J304406 as tb1_J304406"
        strSQL = strSQL & ",tb1.J304407 as tb1_J304407"
        strSQL = strSQL & ",tb1.J304501 as tb1_J304501"
        strSQL = strSQL & ",tb1.J304502 as tb1_J304502"
        strSQL = strSQL & ",tb1.J304503 as tb1_J304503"
        strSQL = strSQL & ",tb1.J304504 as tb1_J304504"
        strSQL = strSQL & ",tb1.J304505 as tb1_J304505"
        strSQL = strSQL & ",tb1.J304506 as tb1_J304506"
        strSQL = strSQL & ",tb1.J304507 as tb1_J304507"

        strSQL = strSQL & ",tb1.J3201 as tb1_J3201"
        strSQL = strSQL & ",tb1.J3205 as tb1_J3205"
        strSQL = strSQL & ",tb1.J3211 as tb1_J3211"
        strSQL = strSQL & ",tb1.J3215 as tb1_J3215"
        strSQL = strSQL & ",tb1.J5211 as tb1_J5211"
        strSQL = strSQL & ",tb1.J5215 as tb1_J5215"
        strSQL = strSQL & ",tb1.J2191 as tb1_J2191"
        strSQL = strSQL & ",tb1.J3191 as tb1_J3191"
        strSQL = strSQL & ",tb1.J5191 as tb1_J5191"

        strSQL = strSQL & " from JISY07012 as tb1"
        ' FiscalYear is compared as a quoted string, while PrefectureNumber and InsurerNumber are
        ' inserted as bare numbers.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQL = strSQL & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 = 0 limits the scan to the single InsurerNumber. gikbn1 = 1 takes every insurer
        ' whose 保険者マスタ row has SEL = 1. Any other value fails both branches, so no rows match and
        ' the method returns True without updating anything.
        strSQL = strSQL & " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString
        strSQL = strSQL & "  and " & "  " & gikbn1.ToString & " = 0)"
        strSQL = strSQL & " or "
        strSQL = strSQL & "( " & "(select SEL from 保険者マスタ where " & " TCD = " & "tb1.TCD"
        strSQL = strSQL & "  and " & " HCD = tb1.HCD)" & " " & " = 1"
        strSQL = strSQL & "  and " & "  " & gikbn1.ToString & "= 1))"
        ' Only HCD values from 300 to 887 with DIV 01 are processed, on top of the scope filter
        ' above.
        strSQL = strSQL & " " & " and " & " tb1.HCD between 300 and 887"
        strSQL = strSQL & " " & " and " & " tb1.DIV = " & "01" & " "
        Try
            dt1 = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dt1.HasRows Then
                Do While dt1.Read
                    Dt = dt1("tb1_NENDO")

                    ' Refer2 evaluates the given column expression against the JISY08A row with
                    ' the same NENDO, TCD and HCD. The result becomes both the J3021 value and
                    ' part of J3211 and J3215.
                    Dim Ｊ0011_J0075 As Decimal = Refer2("JISY08A", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dt1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt1("tb1_TCD") & " And " & "HCD" & " = " & dt1("tb1_HCD"), "")
                    Dim Ｊ0091_J0115 As Decimal = Refer2("JISY08A", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dt1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt1("tb1_TCD") & " And " & "HCD" & " = " & dt1("tb1_HCD"), "")
                    ' The conversion to Decimal throws on a DBNull column, and the Catch below
                    ' reports it as a failure of the whole run.
                    Dim Ｊ304101 As Decimal = dt1("tb1_J304101")
                    Dim Ｊ304102 As Decimal = dt1("tb1_J304102")
                    Dim Ｊ304103 As Decimal = dt1("tb1_J304103")
                    Dim Ｊ304104 As Decimal = dt1("tb1_J304104")
                    Dim Ｊ304105 As Decimal = dt1("tb1_J304105")
                    Dim Ｊ304106 As Decimal = dt1("tb1_J304106")
                    Dim Ｊ304107 As Decimal = dt1("tb1_J304107")

                    Dim Ｊ304501 As Decimal = dt1("tb1_J304501")
                    Dim Ｊ304502 As Decimal = dt1("tb1_J304502")
                    Dim Ｊ304503 As Decimal = dt1("tb1_J304503")
                    Dim Ｊ304504 As Decimal = dt1("tb1_J304504")
                    Dim Ｊ304505 As Decimal = dt1("tb1_J304505")
                    Dim Ｊ304506 As Decimal = dt1("tb1_J304506")
                    Dim Ｊ304507 As Decimal = dt1("tb1_J304507")

                    ' Example: if J304101 to J304107 hold 1 to 7, this sum is 28.
                    Dim Ｊ3201_J5215口 As Decimal = Ｊ304101 + Ｊ304102 + Ｊ304103 + Ｊ304104 + Ｊ304105 + Ｊ304106 + Ｊ304107
                    Dim Ｊ5201_J5215口 As Decimal = Ｊ304501 + Ｊ304502 + Ｊ304503 + Ｊ304504 + Ｊ304505 + Ｊ304506 + Ｊ304507

                    ' Continuing the example, with the two Refer2 amounts at 100 and 50, J3211 =
                    ' 100 + 50 + 28 = 178. J3215 uses the same two amounts with the J3045xx sum
                    ' instead.
                    Dim Ｊ3211 As Decimal = Ｊ0011_J0075 + Ｊ0091_J0115 + Ｊ3201_J5215口
                    Dim Ｊ3215 As Decimal = Ｊ0011_J0075 + Ｊ0091_J0115 + Ｊ5201_J5215口

                    Dim Ｊ2191 As Decimal = dt1("tb1_J2191")
                    Dim Ｊ3191 As Decimal = dt1("tb1_J3191")

                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so only the computed columns actually change.
                    strSQL2 = "UPDATE JISY07012 SET "
                    strSQL2 = strSQL2 & " NENDO = " & " '" & dt1("tb1_NENDO") & "'"
                    strSQL2 = strSQL2 & "," & "TCD" & " = " & " " & dt1("tb1_TCD")
                    strSQL2 = strSQL2 & "," & "HCD" & " = " & " " & dt1("tb1_HCD")
                    strSQL2 = strSQL2 & "," & "DIV" & " = " & " " & dt1("tb1_DIV")
                    ' Single quotes are doubled so that a CHKKEY containing a quote still forms a
                    ' valid SQL string literal.
                    strSQL2 = strSQL2 & "," & "CHKKEY" & " = " & " '" & dt1("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    strSQL2 = strSQL2 & "," & "J3021" & " = " & " " & Ｊ0011_J0075
                    strSQL2 = strSQL2 & "," & "J3031" & " = " & " " & Ｊ0091_J0115
                    strSQL2 = strSQL2 & "," & "J3201" & " = " & " " & Ｊ3201_J5215口
                    strSQL2 = strSQL2 & "," & "J3205" & " = " & " " & Ｊ5201_J5215口
                    strSQL2 = strSQL2 & "," & "J3211" & " = " & " " & Ｊ3211
                    strSQL2 = strSQL2 & "," & "J3215" & " = " & " " & Ｊ3215
                    ' The J2211 value from the matching JISY07011 DIV 01 row is added to J3211. If
                    ' J2211 is 1000 and J3211 is 178, J5211 becomes 1178. J5215 does the same with
                    ' J2215 and J3215.
                    strSQL2 = strSQL2 & "," & "J5211" & " = " & " " & Refer2("JISY07011", "J2211", "NENDO = '" & dt1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt1("tb1_TCD") & " And " & "HCD" & " = " & dt1("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Ｊ3211
                    strSQL2 = strSQL2 & "," & "J5215" & " = " & " " & Refer2("JISY07011", "J2215", "NENDO = '" & dt1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dt1("tb1_TCD") & " And " & "HCD" & " = " & dt1("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Ｊ3215
                    strSQL2 = strSQL2 & "," & "J2191" & " = " & " " & Ｊ2191
                    strSQL2 = strSQL2 & "," & "J3191" & " = " & " " & Ｊ3191
                    ' In VB, + binds tighter than &, so the two Decimals are added first and their
                    ' sum is appended to the SQL text.
                    strSQL2 = strSQL2 & "," & "J5191" & " = " & " " & Ｊ2191 + Ｊ3191

                    ' PKSEQ picks the single row that was read, so each loop pass updates exactly
                    ' that row.
                    strSQL2 = strSQL2 & " where PKSEQ = " & dt1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL2)

                Loop

            End If
            ' This is reached only after every row has been updated.
            blnOK = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, so the caller sees both the method
            ' name and the underlying cause.
            Throw New Exception("J06012更52 " & ex.Message, ex)
        Finally
            If dt1 IsNot Nothing Then dt1.Dispose()
        End Try
        ' Because failures are rethrown, a returned value is always True.
        Return blnOK
    End Function


End Class
