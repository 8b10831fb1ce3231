' Recalculates derived totals on selected JISY07012 rows for one fiscal year and prefecture, and
' writes them back one row at a time. The function selects the rows, then for each one pulls
' figures from JISY0813 and JISY0814 through Refer2 and sums seven-column groups read from the row
' itself. It combines these into subtotals and adds figures from JISY07011 for the same year,
' prefecture, insurer and DIV 00 to form J5211 and J5215. It then issues an UPDATE keyed on PKSEQ.
' FiscalYear, PrefectureNumber, InsurerNumber, _database and Refer2 are not declared here and must
' be ready before the call.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks which insurers are processed: 0 means only InsurerNumber, and 1 means every
    ''' insurer whose master row has SEL = 1. The method returns True when it finishes and otherwise
    ''' throws, so callers never see False.
    ''' </summary>
    Public Function J06011更52(ByVal gikbn1 As Integer) As Boolean
        Dim OdrLocal As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim strSql As String
        Dim J3021, J3031 As Decimal
        Dim updSQL As String

        ' Every column is aliased with a tb1_ prefix, and the OdrLocal("tb1_...") lookups below
        ' depend on those exact names, so renaming an alias here means renaming its lookup as
        ' well.
        strSql = "select "
        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J3021 as tb1_J3021"
        strSql = strSql & ",tb1.J3031 as tb1_J3031"
        strSql = strSql & ",tb1.J300101 as tb1_J300101"
        strSql = strSql & ",tb1.J300102 as tb1_J300102"
        strSql = strSql & ",tb1.J300103 as tb1_J300103"
        strSql = strSql & ",tb1.J300104 as tb1_J300104"
        strSql = strSql & ",tb1.J300105 as tb1_J300105"
        strSql = strSql & ",tb1.J300106 as tb1_J300106"
        strSql = strSql & ",tb1.J300107 as tb1_J300107"
        strSql = strSql & ",tb1.J300201 as tb1_J300201"
        strSql = strSql & ",tb1.J300202 as tb1_J300202"
        strSql = strSql & ",tb1.J300203 as tb1_J300203"
        strSql = strSql & ",tb1.J300204 as tb1_J300204"
        strSql = strSql & ",tb1.J300205 as tb1_J300205"
        strSql = strSql & ",tb1.J300206 as tb1_J300206"
        strSql = strSql & ",tb1.J300207 as tb1_J300207"
        strSql = strSql & ",tb1.J300301 as tb1_J300301"
        strSql = strSql & ",tb1.J300302 as tb1_J300302"
        strSql = strSql & ",tb1.J300303 as tb1_J300303"
        strSql = strSql & ",tb1.J300304 as tb1_J300304"
        strSql = strSql & ",tb1.J300305 as tb1_J300305"
        strSql = strSql & ",tb1.J300306 as tb1_J300306"
        strSql = strSql & ",tb1.J300307 as tb1_J300307"
        strSql = strSql & ",tb1.J300401 as tb1_J300401"
        strSql = strSql & ",tb1.J300402 as tb1_J300402"
        strSql = strSql & ",tb1.J300403 as tb1_J300403"
        strSql = strSql & ",tb1.J300404 as tb1_J300404"
        strSql = strSql & ",tb1.J300405 as tb1_J300405"
        strSql = strSql & ",tb1.J300406 as tb1_J300406"
        strSql = strSql & ",tb1.J300407 as tb1_J300407"
        strSql = strSql & ",tb1.J304001 as tb1_J304001"
        strSql = strSql & ",tb1.J304002 as tb1_J304002"
        strSql = strSql & ",tb1.J304003 as tb1_J304003"
        strSql = strSql & ",tb1.J304004 as tb1_J304004"
        strSql = strSql & ",tb1.J304005 as tb1_J304005"
        strSql = strSql & ",tb1.J304006 as tb1_J304006"
        strSql = strSql & ",tb1.J304007 as tb1_J304007"
        strSql = strSql & ",tb1.J304101 as tb1_J304101"
        strSql = strSql & ",tb1.J304102 as tb1_J304102"
        strSql = strSql & ",tb1.J304103 as tb1_J304103"
        strSql = strSql & ",tb1.J304104 as tb1_J304104"
        strSql = strSql & ",tb1.J304105 as tb1_J304105"
        strSql = strSql & ",tb1.J304106 as tb1_J304106"
        strSql = strSql & ",tb1.J304107 as tb1_J304107"
        strSql = strSql & ",tb1.J304401 as tb1_J304401"
        strSql = strSql & ",tb1.J304402 as tb1_J304402"
        strSql = strSql & ",tb1.J304403 as tb1_J304403"
        strSql = strSql & ",tb1.J304404 as tb1_J304404"
        strSql = strSql & ",tb1.J304405 as tb1_J304405"
        strSql = strSql & ",tb1.J304406 as tb1_J304406"
        strSql = strSql & ",tb1.J304407 as tb1_J304407"
        strSql = strSql & ",tb1.J304501 as tb1_J304501"
        strSql = strSql & ",tb1.J304502 as tb1_J304502"
        strSql = strSql & ",tb1.J304503 as tb1_J304503"
        strSql = strSql & ",tb1.J304504 as tb1_J304504"
        strSql = strSql & ",tb1.J304505 as tb1_J304505"
        strSql = strSql & ",tb1.J304506 as tb1_J304506"
        strSql = strSql & ",tb1.J304507 as tb1_J304507"
        strSql = strSql & ",tb1.J3201 as tb1_J3201"
        strSql = strSql & ",tb1.J3205 as tb1_J3205"
        strSql = strSql & ",tb1.J3211 as tb1_J3211"
        strSql = strSql & ",tb1.J3215 as tb1_J3215"
        strSql = strSql & ",tb1.J4021 as tb1_J4021"
        strSql = strSql & ",tb1.J4031 as tb1_J4031"
        strSql = strSql & ",tb1.J400101 as tb1_J400101"
        strSql = strSql & ",tb1.J400102 as tb1_J400102"
        strSql = strSql & ",tb1.J400103 as tb1_J400103"
        strSql = strSql & ",tb1.J400104 as tb1_J400104"
        strSql = strSql & ",tb1.J400105 as tb1_J400105"
        strSql = strSql & ",tb1.J400106 as tb1_J400106"
        strSql = strSql & ",tb1.J400107 as tb1_J400107"
        strSql = strSql & ",tb1.J400201 as tb1_J400201"
        strSql = strSql & ",tb1.J400202 as tb1_J400202"
        strSql = strSql & ",tb1.J400203 as tb1_J400203"
        strSql = strSql & ",tb1.J400204 as tb1_J400204"
        strSql = strSql & ",tb1.J400205 as tb1_J400205"
        strSql = strSql & ",tb1.J400206 as tb1_J400206"
        strSql = strSql & ",tb1.J400207 as tb1_J400207"
        strSql = strSql & ",tb1.J400301 as tb1_J400301"
        strSql = strSql & ",tb1.J400302 as tb1_J400302"
        strSql = strSql & ",tb1.J400303 as tb1_J400303"
        strSql = strSql & ",tb1.J400304 as tb1_J400304"
        strSql = strSql & ",tb1.J400305 as tb1_J400305"
        strSql = strSql & ",tb1.J400306 as tb1_J400306"
        strSql = strSql & ",tb1.J400307 as tb1_J400307"
        strSql = strSql & ",tb1.J400401 as tb1_J400401"
        strSql = strSql & ",tb1.J400402 as tb1_J400402"
        strSql = strSql & ",tb1.J400403 as tb1_J400403"
        strSql = strSql & ",tb1.J400404 as tb1_J400404"
        strSql = strSql & ",tb1.J400405 as tb1_J400405"
        strSql = strSql & ",tb1.J400406 as tb1_J400406"
        strSql = strSql & ",tb1.J400407 as tb1_J400407"
        strSql = strSql & ",tb1.J404001 as tb1_J404001"
        strSql = strSql & ",tb1.J404002 as tb1_J404002"
        strSql = strSql & ",tb1.J404003 as tb1_J404003"
        strSql = strSql & ",tb1.J404004 as tb1_J404004"
        strSql = strSql & ",tb1.J404005 as tb1_J404005"
        strSql = strSql & ",tb1.J404006 as tb1_J404006"
        strSql = strSql & ",tb1.J404007 as tb1_J404007"
        strSql = strSql & ",tb1.J404101 as tb1_J404101"
        strSql = strSql & ",tb1.J404102 as tb1_J404102"
        strSql = strSql & ",tb1.J404103 as tb1_J404103"
        strSql = strSql & ",tb1.J404104 as tb1_J404104"
        strSql = strSql & ",tb1.J404105 as tb1_J404105"
        strSql = strSql & ",tb1.J404106 as tb1_J404106"
        strSql = strSql & ",tb1.J404107 as tb1_J404107"
        strSql = strSql & ",tb1.J404401 as tb1_J404401"
        strSql = strSql & ",tb1.J404402 as tb1_J404402"
        strSql = strSql & ",tb1.J404403 as tb1_J404403"
        strSql = strSql & ",tb1.J404404 as tb1_J404404"
        strSql = strSql & ",tb1.J404405 as tb1_J404405"
        strSql = strSql & ",tb1.J404406 as tb1_J404406"
        strSql = strSql & ",tb1.J404407 as tb1_J404407"
        strSql = strSql & ",tb1.J404501 as tb1_J404501"
        strSql = strSql & ",tb1.J404502 as tb1_J404502"
        strSql = strSql & ",tb1.J404503 as tb1_J404503"
        strSql = strSql & ",tb1.J404504 as tb1_J404504"
        strSql = strSql & ",tb1.J404505 as tb1_J404505"
        strSql = strSql & ",tb1.J404506 as tb1_J404506"
        strSql = strSql & ",tb1.J404507 as tb1_J404507"
        strSql = strSql & ",tb1.J4201 as tb1_J4201"
        strSql = strSql & ",tb1.J4205 as tb1_J4205"
        strSql = strSql & ",tb1.J4211 as tb1_J4211"
        strSql = strSql & ",tb1.J4215 as tb1_J4215"
        strSql = strSql & ",tb1.J5211 as tb1_J5211"
        strSql = strSql & ",tb1.J5215 as tb1_J5215"
        strSql = strSql & ",tb1.J1191 as tb1_J1191"
        strSql = strSql & ",tb1.J2191 as tb1_J2191"
        strSql = strSql & ",tb1.J3191 as tb1_J3191"
        strSql = strSql & ",tb1.J4191 as tb1_J4191"
        strSql = strSql & ",tb1.J5191 as tb1_J5191"
        strSql = strSql & " from JISY07012 as tb1"
        ' The filter values are concatenated straight into the SQL: FiscalYear inside quotes, and
        ' the prefecture and insurer numbers as bare numbers.
        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSql = strSql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        strSql = strSql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' gikbn1 is compared as a literal inside the SQL, so only one branch of the OR can match.
        ' For example, with gikbn1 = 0 the text becomes "0 = 0" and the HCD = InsurerNumber branch
        ' applies. With gikbn1 = 1 the master-flag branch applies instead. Any other value matches
        ' no rows, and the method returns True without updating anything.
        strSql = strSql & " and   " & gikbn1.ToString & " = 0) or "
        ' The subquery reads SEL from 保険者マスタ for the row's own TCD and HCD. If no master row
        ' exists it yields null, the "= 1" test is not true, and the row is left out.
        strSql = strSql & "( (select SEL from 保険者マスタ where "
        strSql = strSql & " TCD = tb1.TCD "
        strSql = strSql & " and  HCD = tb1.HCD)  = 1 "
        strSql = strSql & " and   " & gikbn1.ToString & "= 1)) "
        ' The HCD range is applied in both modes, so with gikbn1 = 0 an InsurerNumber outside 300
        ' to 887 selects nothing.
        strSql = strSql & " and  tb1.HCD between 300 and 887 "
        ' Only DIV 00 rows are recalculated, and the same DIV value is used for the JISY07011
        ' lookup further down.
        strSql = strSql & " and  tb1.DIV = 00 "
        Try
            OdrLocal = _database.ExecuteSql2(strSql)

            ' With an empty result the loop is skipped and the method still reports success.
            If OdrLocal.HasRows = True Then
                Do While OdrLocal.Read
                    Dim nendo As Date = OdrLocal("tb1_NENDO")
                    ' Each Refer2 call passes a table, an arithmetic expression over that table's
                    ' columns, and a filter rebuilt from the current row's NENDO, TCD and HCD, so
                    ' every selected row gets its own lookup. J3021 and J3031 are declared at
                    ' method level but are reassigned on every row before use.
                    J3021 = Refer2("JISY0813", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD"), "")
                    J3031 = Refer2("JISY0813", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD"), "")
                    '3,5
                    Dim J304101 As Decimal = OdrLocal("tb1_J304101")
                    ' The reads convert the column values to Decimal implicitly. A null in any of
                    ' these columns makes the conversion throw, and the Catch below reports it
                    ' with the method name.
                    Dim J304102 As Decimal = OdrLocal("tb1_J304102")
                    Dim J304103 As Decimal = OdrLocal("tb1_J304103")
                    Dim J304104 As Decimal = OdrLocal("tb1_J304104")
                    Dim J304105 As Decimal = OdrLocal("tb1_J304105")
                    Dim J304106 As Decimal = OdrLocal("tb1_J304106")
                    Dim J304107 As Decimal = OdrLocal("tb1_J304107")
                    Dim J304501 As Decimal = OdrLocal("tb1_J304501")
                    Dim J304502 As Decimal = OdrLocal("tb1_J304502")
                    Dim J304503 As Decimal = OdrLocal("tb1_J304503")
                    Dim J304504 As Decimal = OdrLocal("tb1_J304504")
                    Dim J304505 As Decimal = OdrLocal("tb1_J304505")
                    Dim J304506 As Decimal = OdrLocal("tb1_J304506")
                    Dim J304507 As Decimal = OdrLocal("tb1_J304507")
                    ' Each subtotal is the plain sum of its seven numbered columns. For example,
                    ' J304101 to J304107 holding 5, 0, 10, 0, 0, 15 and 0 give J3201 = 30.
                    Dim J3201 As Decimal = J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107
                    Dim J3205 As Decimal = J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507
                    ' J3211 and J3215 share the same J3021 + J3031 base and differ only in the
                    ' row-sum part. For example, J3021 = 100, J3031 = 50 and J3201 = 30 give J3211
                    ' = 180.
                    Dim J3211 As Decimal = J3021 + J3031 + J3201
                    Dim J3215 As Decimal = J3021 + J3031 + J3205
                    '4,6
                    Dim J4021 As Decimal = Refer2("JISY0814", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD"), "")
                    ' This block follows the same pattern as the one above, using JISY0814 and the
                    ' J404 columns. The Refer2 expressions are identical, so only the source table
                    ' differs.
                    Dim J4031 As Decimal = Refer2("JISY0814", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD"), "")
                    Dim J404101 As Decimal = OdrLocal("tb1_J404101")
                    Dim J404102 As Decimal = OdrLocal("tb1_J404102")
                    Dim J404103 As Decimal = OdrLocal("tb1_J404103")
                    Dim J404104 As Decimal = OdrLocal("tb1_J404104")
                    Dim J404105 As Decimal = OdrLocal("tb1_J404105")
                    Dim J404106 As Decimal = OdrLocal("tb1_J404106")
                    Dim J404107 As Decimal = OdrLocal("tb1_J404107")
                    Dim J404501 As Decimal = OdrLocal("tb1_J404501")
                    Dim J404502 As Decimal = OdrLocal("tb1_J404502")
                    Dim J404503 As Decimal = OdrLocal("tb1_J404503")
                    Dim J404504 As Decimal = OdrLocal("tb1_J404504")
                    Dim J404505 As Decimal = OdrLocal("tb1_J404505")
                    Dim J404506 As Decimal = OdrLocal("tb1_J404506")
                    Dim J404507 As Decimal = OdrLocal("tb1_J404507")
                    Dim J4201 As Decimal = J404101 + J404102 + J404103 + J404104 + J404105 + J404106 + J404107
                    Dim J4205 As Decimal = J404501 + J404502 + J404503 + J404504 + J404505 + J404506 + J404507
                    ' As with J3211, for example, J4021 = 40, J4031 = 10 and J4201 = 25 give J4211
                    ' = 75.
                    Dim J4211 As Decimal = J4021 + J4031 + J4201
                    Dim J4215 As Decimal = J4021 + J4031 + J4205
                    '5
                    Dim J1191 As Decimal = OdrLocal("tb1_J1191")
                    ' These four values are written back unchanged, and only J5191 is derived from
                    ' them.
                    Dim J2191 As Decimal = OdrLocal("tb1_J2191")
                    Dim J3191 As Decimal = OdrLocal("tb1_J3191")
                    Dim J4191 As Decimal = OdrLocal("tb1_J4191")

                    'Update -------------------------------------------------------------------
                    updSQL = "UPDATE JISY07012 SET "
                    ' The key columns NENDO, TCD, HCD and DIV are set to the values just read, so
                    ' the row's identity stays the same.
                    updSQL = updSQL & " NENDO =  '" & OdrLocal("tb1_NENDO") & "'"
                    updSQL = updSQL & ",TCD =  " & OdrLocal("tb1_TCD")
                    updSQL = updSQL & ",HCD =  " & OdrLocal("tb1_HCD")
                    updSQL = updSQL & ",DIV =  " & OdrLocal("tb1_DIV")
                    ' Appending an empty string turns a null CHKKEY into an empty string. Doubling
                    ' single quotes keeps the literal intact, so a value O'X is written as 'O''X'.
                    updSQL = updSQL & ",CHKKEY =  '" & Replace(OdrLocal("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' Each Decimal is turned into text by implicit string conversion when it is
                    ' concatenated.
                    updSQL = updSQL & ",J3021 =  " & J3021
                    updSQL = updSQL & ",J3031 =  " & J3031
                    updSQL = updSQL & ",J3201 =  " & J3201
                    updSQL = updSQL & ",J3205 =  " & J3205
                    updSQL = updSQL & ",J3211 =  " & J3211
                    updSQL = updSQL & ",J3215 =  " & J3215
                    updSQL = updSQL & ",J4021 =  " & J4021
                    updSQL = updSQL & ",J4031 =  " & J4031
                    updSQL = updSQL & ",J4201 =  " & J4201
                    updSQL = updSQL & ",J4205 =  " & J4205
                    updSQL = updSQL & ",J4211 =  " & J4211
                    updSQL = updSQL & ",J4215 =  " & J4215

                    ' Unlike the JISY0813 and JISY0814 lookups, this filter also restricts
                    ' JISY07011 to DIV 00. Because + binds tighter than &, the three numbers are
                    ' added before the text is appended. For example, a Refer2 result of 200 with
                    ' J3211 = 180 and J4211 = 75 writes J5211 = 455.
                    updSQL = updSQL & ",J5211 =  " & Refer2("JISY07011", "J1211+J2211", "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + J3211 + J4211
                    ' J5215 mirrors J5211, using the J1215 + J2215 figure together with J3215 and
                    ' J4215.
                    updSQL = updSQL & ",J5215 =  " & Refer2("JISY07011", "J1215+J2215", "NENDO = '" & OdrLocal("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrLocal("tb1_TCD") & " And " & "HCD" & " = " & OdrLocal("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + J3215 + J4215

                    updSQL = updSQL & ",J1191 =  " & J1191
                    updSQL = updSQL & ",J2191 =  " & J2191
                    updSQL = updSQL & ",J3191 =  " & J3191
                    updSQL = updSQL & ",J4191 =  " & J4191
                    ' The operator precedence here also makes the four values add up before
                    ' concatenation. For example, 10, 20, 5 and 0 write J5191 = 35, not the digits
                    ' run together.
                    updSQL = updSQL & ",J5191 =  " & J1191 + J2191 + J3191 + J4191

                    ' PKSEQ from the selected row targets exactly that row, so each loop pass
                    ' updates one record.
                    updSQL = updSQL & " where PKSEQ = " & OdrLocal("tb1_PKSEQ") & ";"
                    ' Each update runs immediately while the reader is still iterating, so one
                    ' UPDATE is issued per selected row.
                    _database.ExecuteSql(updSQL)
                Loop
            End If
            ' This is reached only when the select and every per-row update finished without an
            ' exception.
            ret = True
        Catch ex As Exception
            ' The new exception prefixes the method name to the message and keeps the original as
            ' its inner exception.
            Throw New Exception("J06011更52 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader on both success and failure, including when
            ' the select itself threw and OdrLocal is still Nothing.
            If OdrLocal IsNot Nothing Then
                OdrLocal.Dispose()
            End If
        End Try
        ' The Catch always rethrows, so this line is only reached with ret set to True.
        Return ret
    End Function

End Class
