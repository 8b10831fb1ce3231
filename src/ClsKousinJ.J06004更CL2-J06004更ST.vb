' Two batch routines that each run a SELECT through _database.ExecuteSql2, walk the returned
' OdbcDataReader row by row, and send one UPDATE per row through _database.ExecuteSql. J06004更CL2
' picks JISY07002 rows using FiscalYear, PrefectureNumber, InsurerNumber and a mode flag, then
' blanks or zeroes a fixed block of J3/J4 columns on each row, keyed by PKSEQ. J06004更ST renumbers
' DIV in JISY07WK as a running sequence inside each HCD group, keyed by CHKKEY. Both build their
' SQL by string concatenation. Both dispose the reader in Finally and rethrow any failure with the
' method name prefixed.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears the selected JISY07002 rows. gikbn1 chooses the filter. With 0, only rows whose HCD
    ''' equals InsurerNumber match. With 1, rows match when their 保険者マスタ entry (same TCD and HCD)
    ''' has SEL = 1. Any other value satisfies neither branch, so no rows are touched and the method
    ''' still returns True. It returns True on success; failures come back as exceptions, never as
    ''' False.
    ''' </summary>
    Public Function J06004更CL2(gikbn1 As Integer) As Boolean
        ' Declared outside Try so that Finally can dispose the reader even when ExecuteSql2 or a
        ' row update throws.
        Dim DR As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Try

            Dim SQL As String = ""
            ' Of this select list, the loop below reads back only tb1_PKSEQ, which becomes the key
            ' of each UPDATE.
            SQL += "select "
            SQL += " tb1.PKSEQ as tb1_PKSEQ"               '###001
            SQL += ",tb1.NENDO as tb1_NENDO"
            SQL += ",tb1.TUKI as tb1_TUKI"
            SQL += ",tb1.TCD as tb1_TCD"
            SQL += ",tb1.HCD as tb1_HCD"
            SQL += ",tb1.DIV as tb1_DIV"
            SQL += ",tb1.CHKKEY as tb1_CHKKEY"
            SQL += ",tb1.J300101 as tb1_J300101"
            SQL += ",tb1.J300102 as tb1_J300102"
            SQL += ",tb1.J300103 as tb1_J300103"
            SQL += ",tb1.J300104 as tb1_J300104"
            SQL += ",tb1.J300105 as tb1_J300105"
            SQL += ",tb1.J300106 as tb1_J300106"
            SQL += ",tb1.J300107 as tb1_J300107"
            SQL += ",tb1.J300108 as tb1_J300108"
            SQL += ",tb1.J300109 as tb1_J300109"
            SQL += ",tb1.J300201 as tb1_J300201"
            SQL += ",tb1.J300202 as tb1_J300202"
            SQL += ",tb1.J300203 as tb1_J300203"
            SQL += ",tb1.J300204 as tb1_J300204"
            SQL += ",tb1.J300205 as tb1_J300205"
            SQL += ",tb1.J300206 as tb1_J300206"
            SQL += ",tb1.J300207 as tb1_J300207"
            SQL += ",tb1.J300208 as tb1_J300208"
            SQL += ",tb1.J300209 as tb1_J300209"
            SQL += ",tb1.J300301 as tb1_J300301"
            SQL += ",tb1.J300302 as tb1_J300302"
            SQL += ",tb1.J300303 as tb1_J300303"
            SQL += ",tb1.J300304 as tb1_J300304"
            SQL += ",tb1.J300305 as tb1_J300305"
            SQL += ",tb1.J300306 as tb1_J300306"
            SQL += ",tb1.J300307 as tb1_J300307"
            SQL += ",tb1.J300308 as tb1_J300308"
            SQL += ",tb1.J300309 as tb1_J300309"
            SQL += ",tb1.J300401 as tb1_J300401"
            SQL += ",tb1.J300402 as tb1_J300402"
            SQL += ",tb1.J300403 as tb1_J300403"
            SQL += ",tb1.J300404 as tb1_J300404"
            SQL += ",tb1.J300405 as tb1_J300405"
            SQL += ",tb1.J300406 as tb1_J300406"
            SQL += ",tb1.J300407 as tb1_J300407"
            SQL += ",tb1.J300408 as tb1_J300408"
            SQL += ",tb1.J300409 as tb1_J300409"
            SQL += ",tb1.J304001 as tb1_J304001"
            SQL += ",tb1.J304002 as tb1_J304002"
            SQL += ",tb1.J304003 as tb1_J304003"
            SQL += ",tb1.J304004 as tb1_J304004"
            SQL += ",tb1.J304005 as tb1_J304005"
            SQL += ",tb1.J304006 as tb1_J304006"
            SQL += ",tb1.J304007 as tb1_J304007"
            SQL += ",tb1.J304008 as tb1_J304008"
            SQL += ",tb1.J304009 as tb1_J304009"
            SQL += ",tb1.J304101 as tb1_J304101"
            SQL += ",tb1.J304102 as tb1_J304102"
            SQL += ",tb1.J304103 as tb1_J304103"
            SQL += ",tb1.J304104 as tb1_J304104"
            SQL += ",tb1.J304105 as tb1_J304105"
            SQL += ",tb1.J304106 as tb1_J304106"
            SQL += ",tb1.J304107 as tb1_J304107"
            SQL += ",tb1.J304108 as tb1_J304108"
            SQL += ",tb1.J304109 as tb1_J304109"
            SQL += ",tb1.J304401 as tb1_J304401"
            SQL += ",tb1.J304402 as tb1_J304402"
            SQL += ",tb1.J304403 as tb1_J304403"
            SQL += ",tb1.J304404 as tb1_J304404"
            SQL += ",tb1.J304405 as tb1_J304405"
            SQL += ",tb1.J304406 as tb1_J304406"
            SQL += ",tb1.J304407 as tb1_J304407"
            SQL += ",tb1.J304408 as tb1_J304408"
            SQL += ",tb1.J304409 as tb1_J304409"
            SQL += ",tb1.J304501 as tb1_J304501"
            SQL += ",tb1.J304502 as tb1_J304502"
            SQL += ",tb1.J304503 as tb1_J304503"
            SQL += ",tb1.J304504 as tb1_J304504"
            SQL += ",tb1.J304505 as tb1_J304505"
            SQL += ",tb1.J304506 as tb1_J304506"
            SQL += ",tb1.J304507 as tb1_J304507"
            SQL += ",tb1.J304508 as tb1_J304508"
            SQL += ",tb1.J304509 as tb1_J304509"
            SQL += ",tb1.J400101 as tb1_J400101"
            SQL += ",tb1.J400102 as tb1_J400102"
            SQL += ",tb1.J400103 as tb1_J400103"
            SQL += ",tb1.J400104 as tb1_J400104"
            SQL += ",tb1.J400105 as tb1_J400105"
            SQL += ",tb1.J400106 as tb1_J400106"
            SQL += ",tb1.J400107 as tb1_J400107"
            SQL += ",tb1.J400108 as tb1_J400108"
            SQL += ",tb1.J400109 as tb1_J400109"
            SQL += ",tb1.J400201 as tb1_J400201"
            SQL += ",tb1.J400202 as tb1_J400202"
            SQL += ",tb1.J400203 as tb1_J400203"
            SQL += ",tb1.J400204 as tb1_J400204"
            SQL += ",tb1.J400205 as tb1_J400205"
            SQL += ",tb1.J400206 as tb1_J400206"
            SQL += ",tb1.J400207 as tb1_J400207"
            SQL += ",tb1.J400208 as tb1_J400208"
            SQL += ",tb1.J400209 as tb1_J400209"
            SQL += ",tb1.J400301 as tb1_J400301"
            SQL += ",tb1.J400302 as tb1_J400302"
            SQL += ",tb1.J400303 as tb1_J400303"
            SQL += ",tb1.J400304 as tb1_J400304"
            SQL += ",tb1.J400305 as tb1_J400305"
            SQL += ",tb1.J400306 as tb1_J400306"
            SQL += ",tb1.J400307 as tb1_J400307"
            SQL += ",tb1.J400308 as tb1_J400308"
            SQL += ",tb1.J400309 as tb1_J400309"
            SQL += ",tb1.J400401 as tb1_J400401"
            SQL += ",tb1.J400402 as tb1_J400402"
            SQL += ",tb1.J400403 as tb1_J400403"
            SQL += ",tb1.J400404 as tb1_J400404"
            SQL += ",tb1.J400405 as tb1_J400405"
            SQL += ",tb1.J400406 as tb1_J400406"
            SQL += ",tb1.J400407 as tb1_J400407"
            SQL += ",tb1.J400408 as tb1_J400408"
            SQL += ",tb1.J400409 as tb1_J400409"
            SQL += ",tb1.J404001 as tb1_J404001"
            SQL += ",tb1.J404002 as tb1_J404002"
            SQL += ",tb1.J404003 as tb1_J404003"
            SQL += ",tb1.J404004 as tb1_J404004"
            SQL += ",tb1.J404005 as tb1_J404005"
            SQL += ",tb1.J404006 as tb1_J404006"
            SQL += ",tb1.J404007 as tb1_J404007"
            SQL += ",tb1.J404008 as tb1_J404008"
            SQL += ",tb1.J404009 as tb1_J404009"
            SQL += ",tb1.J404101 as tb1_J404101"
            SQL += ",tb1.J404102 as tb1_J404102"
            SQL += ",tb1.J404103 as tb1_J404103"
            SQL += ",tb1.J404104 as tb1_J404104"
            SQL += ",tb1.J404105 as tb1_J404105"
            SQL += ",tb1.J404106 as tb1_J404106"
            SQL += ",tb1.J404107 as tb1_J404107"
            SQL += ",tb1.J404108 as tb1_J404108"
            SQL += ",tb1.J404109 as tb1_J404109"
            SQL += ",tb1.J404401 as tb1_J404401"
            SQL += ",tb1.J404402 as tb1_J404402"
            SQL += ",tb1.J404403 as tb1_J404403"
            SQL += ",tb1.J404404 as tb1_J404404"
            SQL += ",tb1.J404405 as tb1_J404405"
            SQL += ",tb1.J404406 as tb1_J404406"
            SQL += ",tb1.J404407 as tb1_J404407"
            SQL += ",tb1.J404408 as tb1_J404408"
            SQL += ",tb1.J404409 as tb1_J404409"
            SQL += ",tb1.J404501 as tb1_J404501"
            SQL += ",tb1.J404502 as tb1_J404502"
            SQL += ",tb1.J404503 as tb1_J404503"
            SQL += ",tb1.J404504 as tb1_J404504"
            SQL += ",tb1.J404505 as tb1_J404505"
            SQL += ",tb1.J404506 as tb1_J404506"
            SQL += ",tb1.J404507 as tb1_J404507"
            SQL += ",tb1.J404508 as tb1_J404508"
            SQL += ",tb1.J404509 as tb1_J404509"
            ' The PKSEQ values come from JISY07002, and the UPDATE below writes to the same table.
            SQL += " from JISY07002 as tb1"
            ' FiscalYear is quoted as a string, while PrefectureNumber and InsurerNumber are
            ' inserted as bare numbers. gikbn1 is inlined into both branches, so each branch tests
            ' a literal. With gikbn1 = 0 and InsurerNumber = 5, the filter reduces to "(tb1.HCD =
            ' 5 and 0 = 0) or (... and 0= 1)", which is just HCD = 5. If the 保険者マスタ subquery finds
            ' no row, it yields null and that branch is false. The literals 001/299 and 03 are
            ' numeric, so the filter means HCD 1..299 inclusive and DIV 3.
            SQL += " " & " where " & "tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " ((" & "tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.HCD between 001 and 299 " & " and " & " tb1.DIV = 03 "

            ' The reader stays open while the per-row UPDATEs run through _database.ExecuteSql.
            DR = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the method goes straight to returning
            ' True.
            If DR.HasRows Then
                While DR.Read = True
                    Dim SQL2 As String
                    ' A fresh statement is built for every row. "''" & "" yields the two-character
                    ' SQL literal '', an empty string, so each column in this first run is set to
                    ' empty text rather than NULL.
                    SQL2 = "UPDATE JISY07002 SET "
                    SQL2 &= " J300101 = " & "''" & ""
                    SQL2 &= ",J300102 = " & "''" & ""
                    SQL2 &= ",J300103 = " & "''" & ""
                    SQL2 &= ",J300104 = " & "''" & ""
                    SQL2 &= ",J300105 = " & "''" & ""
                    SQL2 &= ",J300106 = " & "''" & ""
                    SQL2 &= ",J300107 = " & "''" & ""
                    SQL2 &= ",J300108 = " & "''" & ""
                    SQL2 &= ",J300109 = " & "''" & ""
                    SQL2 &= ",J300201 = " & "''" & ""
                    SQL2 &= ",J300202 = " & "''" & ""
                    SQL2 &= ",J300203 = " & "''" & ""
                    SQL2 &= ",J300204 = " & "''" & ""
                    SQL2 &= ",J300205 = " & "''" & ""
                    SQL2 &= ",J300206 = " & "''" & ""
                    SQL2 &= ",J300207 = " & "''" & ""
                    SQL2 &= ",J300208 = " & "''" & ""
                    SQL2 &= ",J300209 = " & "''" & ""
                    SQL2 &= ",J300301 = " & "''" & ""
                    SQL2 &= ",J300302 = " & "''" & ""
                    SQL2 &= ",J300303 = " & "''" & ""
                    SQL2 &= ",J300304 = " & "''" & ""
                    SQL2 &= ",J300305 = " & "''" & ""
                    SQL2 &= ",J300306 = " & "''" & ""
                    SQL2 &= ",J300307 = " & "''" & ""
                    SQL2 &= ",J300308 = " & "''" & ""
                    SQL2 &= ",J300309 = " & "''" & ""
                    SQL2 &= ",J300401 = " & "''" & ""
                    SQL2 &= ",J300402 = " & "''" & ""
                    SQL2 &= ",J300403 = " & "''" & ""
                    SQL2 &= ",J300404 = " & "''" & ""
                    SQL2 &= ",J300405 = " & "''" & ""
                    SQL2 &= ",J300406 = " & "''" & ""
                    SQL2 &= ",J300407 = " & "''" & ""
                    SQL2 &= ",J300408 = " & "''" & ""
                    SQL2 &= ",J300409 = " & "''" & ""
                    SQL2 &= ",J304001 = " & "''" & ""
                    SQL2 &= ",J304002 = " & "''" & ""
                    SQL2 &= ",J304003 = " & "''" & ""
                    SQL2 &= ",J304004 = " & "''" & ""
                    SQL2 &= ",J304005 = " & "''" & ""
                    SQL2 &= ",J304006 = " & "''" & ""
                    SQL2 &= ",J304007 = " & "''" & ""
                    SQL2 &= ",J304008 = " & "''" & ""
                    SQL2 &= ",J304009 = " & "''" & ""
                    ' The J3041, J3044 and J3045 groups are set to the numeric literal 0 instead;
                    ' " " & 0 concatenates to " 0".
                    SQL2 &= ",J304101 = " & " " & 0
                    SQL2 &= ",J304102 = " & " " & 0
                    SQL2 &= ",J304103 = " & " " & 0
                    SQL2 &= ",J304104 = " & " " & 0
                    SQL2 &= ",J304105 = " & " " & 0
                    SQL2 &= ",J304106 = " & " " & 0
                    SQL2 &= ",J304107 = " & " " & 0
                    SQL2 &= ",J304108 = " & " " & 0
                    SQL2 &= ",J304109 = " & " " & 0
                    SQL2 &= ",J304401 = " & " " & 0
                    SQL2 &= ",J304402 = " & " " & 0
                    SQL2 &= ",J304403 = " & " " & 0
                    SQL2 &= ",J304404 = " & " " & 0
                    SQL2 &= ",J304405 = " & " " & 0
                    SQL2 &= ",J304406 = " & " " & 0
                    SQL2 &= ",J304407 = " & " " & 0
                    SQL2 &= ",J304408 = " & " " & 0
                    SQL2 &= ",J304409 = " & " " & 0
                    SQL2 &= ",J304501 = " & " " & 0
                    SQL2 &= ",J304502 = " & " " & 0
                    SQL2 &= ",J304503 = " & " " & 0
                    SQL2 &= ",J304504 = " & " " & 0
                    SQL2 &= ",J304505 = " & " " & 0
                    SQL2 &= ",J304506 = " & " " & 0
                    SQL2 &= ",J304507 = " & " " & 0
                    SQL2 &= ",J304508 = " & " " & 0
                    SQL2 &= ",J304509 = " & " " & 0
                    ' The J4 side repeats the J3 pattern: empty strings for the J4001 to J4004 and
                    ' J4040 groups, zero for J4041, J4044 and J4045.
                    SQL2 &= ",J400101 = " & "''" & ""
                    SQL2 &= ",J400102 = " & "''" & ""
                    SQL2 &= ",J400103 = " & "''" & ""
                    SQL2 &= ",J400104 = " & "''" & ""
                    SQL2 &= ",J400105 = " & "''" & ""
                    SQL2 &= ",J400106 = " & "''" & ""
                    SQL2 &= ",J400107 = " & "''" & ""
                    SQL2 &= ",J400108 = " & "''" & ""
                    SQL2 &= ",J400109 = " & "''" & ""
                    SQL2 &= ",J400201 = " & "''" & ""
                    SQL2 &= ",J400202 = " & "''" & ""
                    SQL2 &= ",J400203 = " & "''" & ""
                    SQL2 &= ",J400204 = " & "''" & ""
                    SQL2 &= ",J400205 = " & "''" & ""
                    SQL2 &= ",J400206 = " & "''" & ""
                    SQL2 &= ",J400207 = " & "''" & ""
                    SQL2 &= ",J400208 = " & "''" & ""
                    SQL2 &= ",J400209 = " & "''" & ""
                    SQL2 &= ",J400301 = " & "''" & ""
                    SQL2 &= ",J400302 = " & "''" & ""
                    SQL2 &= ",J400303 = " & "''" & ""
                    SQL2 &= ",J400304 = " & "''" & ""
                    SQL2 &= ",J400305 = " & "''" & ""
                    SQL2 &= ",J400306 = " & "''" & ""
                    SQL2 &= ",J400307 = " & "''" & ""
                    SQL2 &= ",J400308 = " & "''" & ""
                    SQL2 &= ",J400309 = " & "''" & ""
                    SQL2 &= ",J400401 = " & "''" & ""
                    SQL2 &= ",J400402 = " & "''" & ""
                    SQL2 &= ",J400403 = " & "''" & ""
                    SQL2 &= ",J400404 = " & "''" & ""
                    SQL2 &= ",J400405 = " & "''" & ""
                    SQL2 &= ",J400406 = " & "''" & ""
                    SQL2 &= ",J400407 = " & "''" & ""
                    SQL2 &= ",J400408 = " & "''" & ""
                    SQL2 &= ",J400409 = " & "''" & ""
                    SQL2 &= ",J404001 = " & "''" & ""
                    SQL2 &= ",J404002 = " & "''" & ""
                    SQL2 &= ",J404003 = " & "''" & ""
                    SQL2 &= ",J404004 = " & "''" & ""
                    SQL2 &= ",J404005 = " & "''" & ""
                    SQL2 &= ",J404006 = " & "''" & ""
                    SQL2 &= ",J404007 = " & "''" & ""
                    SQL2 &= ",J404008 = " & "''" & ""
                    SQL2 &= ",J404009 = " & "''" & ""
                    SQL2 &= ",J404101 = " & " " & 0
                    SQL2 &= ",J404102 = " & " " & 0
                    SQL2 &= ",J404103 = " & " " & 0
                    SQL2 &= ",J404104 = " & " " & 0
                    SQL2 &= ",J404105 = " & " " & 0
                    SQL2 &= ",J404106 = " & " " & 0
                    SQL2 &= ",J404107 = " & " " & 0
                    SQL2 &= ",J404108 = " & " " & 0
                    SQL2 &= ",J404109 = " & " " & 0
                    SQL2 &= ",J404401 = " & " " & 0
                    SQL2 &= ",J404402 = " & " " & 0
                    SQL2 &= ",J404403 = " & " " & 0
                    SQL2 &= ",J404404 = " & " " & 0
                    SQL2 &= ",J404405 = " & " " & 0
                    SQL2 &= ",J404406 = " & " " & 0
                    SQL2 &= ",J404407 = " & " " & 0
                    SQL2 &= ",J404408 = " & " " & 0
                    SQL2 &= ",J404409 = " & " " & 0
                    SQL2 &= ",J404501 = " & " " & 0
                    SQL2 &= ",J404502 = " & " " & 0
                    SQL2 &= ",J404503 = " & " " & 0
                    SQL2 &= ",J404504 = " & " " & 0
                    SQL2 &= ",J404505 = " & " " & 0
                    SQL2 &= ",J404506 = " & " " & 0
                    SQL2 &= ",J404507 = " & " " & 0
                    SQL2 &= ",J404508 = " & " " & 0
                    SQL2 &= ",J404509 = " & " " & 0
                    ' PKSEQ is concatenated without quotes, so it is written as a numeric literal,
                    ' and each statement touches only the row just read.
                    SQL2 += " where PKSEQ = " & DR("tb1_PKSEQ") & ";" '###001 where条件に主キー追加

                    ' A failure here leaves the loop immediately. Rows already updated keep their
                    ' new values as far as this method is concerned, and the exception is wrapped
                    ' below.
                    _database.ExecuteSql(SQL2)

                End While
            End If

            ' This line is reached only after every matching row has had its UPDATE executed.
            ret = True
            ' Exit Try passes through Finally, so the reader is disposed before ret is returned.
            Exit Try
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can tell which step failed.
            Throw New Exception("J06004更CL2 " & ex.Message, ex)
        Finally
            ' This runs on success and failure alike. The null check covers ExecuteSql2 throwing
            ' before DR was assigned.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Renumbers DIV across the whole of JISY07WK; it takes no parameters and applies no filter.
    ''' Rows are numbered 1, 2, 3… within each HCD in the read order. For example, HCD 7 rows with
    ''' J0041 values 9 and 4, followed by a single HCD 8 row, get DIV 1, 2 and then 1.
    ''' </summary>
    Public Function J06004更ST() As Boolean
        Dim DR As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Try
            ' Of these columns, only tb1_HCD and tb1_CHKKEY are used below.
            Dim SQL As String = ""
            SQL += "select "
            SQL += " tb1.NENDO as tb1_NENDO"
            SQL += ",tb1.TUKI as tb1_TUKI"
            SQL += ",tb1.TCD as tb1_TCD"
            SQL += ",tb1.HCD as tb1_HCD"
            SQL += ",tb1.DIV as tb1_DIV"
            SQL += ",tb1.CHKKEY as tb1_CHKKEY"
            SQL += ",tb1.J0001 as tb1_J0001"
            SQL += ",tb1.J0002 as tb1_J0002"
            SQL += ",tb1.J0003 as tb1_J0003"
            SQL += ",tb1.J0004 as tb1_J0004"
            SQL += ",tb1.J0040 as tb1_J0040"
            SQL += ",tb1.J0041 as tb1_J0041"
            SQL += ",tb1.J0044 as tb1_J0044"
            SQL += ",tb1.J0045 as tb1_J0045"
            SQL += " from JISY07WK as tb1"
            ' The sort is what makes the numbering work. Rows with equal HCD must arrive adjacent
            ' for the group-change test to reset DIV. Within a group, higher J0041 comes first and
            ' J0001 breaks ties, so that order decides which row gets 1.
            SQL += " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;" '###021

            DR = _database.ExecuteSql2(SQL)
            ' Both counters start at 0. If the first row's HCD is also 0, the Else branch gives 0
            ' + 1 = 1, the same DIV as a detected group start.
            Dim DIV = 0
            Dim hcd = 0
            If DR.HasRows Then
                While DR.Read = True
                    ' A change of HCD from the previous row starts a new group at 1; otherwise the
                    ' running count is incremented. This relies on the sort above; unsorted input
                    ' would restart numbering each time an HCD reappeared.
                    If (hcd <> DR("tb1_HCD")) Then
                        hcd = DR("tb1_HCD")
                        DIV = 1
                    Else
                        DIV += 1
                    End If
                    Dim SQL2 As String
                    SQL2 = "UPDATE JISY07WK SET "
                    ' DIV is written as an unquoted integer.
                    SQL2 &= " DIV = " & " " & DIV
                    ' Single quotes in CHKKEY are doubled so the value stays inside the SQL string
                    ' literal. Every row sharing a CHKKEY is updated, so duplicates end up with
                    ' the DIV of the last one read.
                    SQL2 += " where CHKKEY ='" & DR("tb1_CHKKEY").ToString().Replace("'", "''") & "';"

                    ' Each row is written as soon as it is read, and any failure drops out to the
                    ' Catch below.
                    _database.ExecuteSql(SQL2)

                End While
            End If

            ' This line is reached only after every row in JISY07WK has been renumbered.
            ret = True
            Exit Try
        Catch ex As Exception
            ' As in J06004更CL2, the method name is prefixed to the message and the original
            ' exception is kept as InnerException.
            Throw New Exception("J06004更ST " & ex.Message, ex)
        Finally
            ' The reader is always released here, including when ExecuteSql2 itself threw and DR
            ' is still Nothing.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        Return ret
    End Function

End Class
