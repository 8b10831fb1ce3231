Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Doubles every single quote so the value stays a single SQL literal. The result is always
    ''' quoted, even for numeric columns, and Nothing becomes ''.
    ''' </summary>
    Private Shared Function ToSqlLiteral(value As Object) As String
        ' Joining with empty text turns the value into a string through VB's & operator, so a
        ' number read from the reader, such as 5, comes out as the text 5 and the result below is
        ' '5'.
        Dim text As String = value & ""
        ' Each quote inside is doubled before the outer quotes are added; for example the text
        ' ab'c becomes 'ab''c', which the database reads back as ab'c.
        Return "'" & text.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Blanks the text columns and zeroes the count columns of the JISY07022 records that match the
    ''' year, prefecture and insurer choice. Only HCD 300 to 887 and DIV 1 are touched. Returns True
    ''' when done, also when nothing matched; any failure is thrown instead.
    ''' </summary>
    Public Function J06022更CL2(gikbn1 As Integer) As Boolean
        ' Declared before the Try so the Finally block can see it; it stays Nothing when
        ' ExecuteSql2 throws, and the Finally check then skips Dispose.
        Dim myReader As OdbcDataReader = Nothing
        ' Set to True only after the whole loop; the Catch always rethrows, so a caller gets True
        ' or an exception and never False.
        Dim flg_ret As Boolean = False
        ' Every column gets a tb1_ alias, and the loop below reads values by those alias names, so
        ' renaming an alias here means changing the matching myReader lookup too.
        Dim StrSql As String = "select "
        ' PKSEQ is read so each UPDATE can name the row it came from in its where clause.
        StrSql = StrSql & " tb1.PKSEQ as tb1_PKSEQ"
        StrSql = StrSql & ",tb1.NENDO as tb1_NENDO"
        StrSql = StrSql & ",tb1.TUKI as tb1_TUKI"
        StrSql = StrSql & ",tb1.TCD as tb1_TCD"
        StrSql = StrSql & ",tb1.HCD as tb1_HCD"
        StrSql = StrSql & ",tb1.DIV as tb1_DIV"
        ' NENDO and CHKKEY are quoted through ToSqlLiteral when written back, while TCD, HCD and
        ' DIV are written as bare values.
        StrSql = StrSql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J3 columns come in groups of seven, suffixes 01 to 07: the four groups 3001 to 3004
        ' and then 3040, 3041, 3044 and 3045, 56 columns in all.
        StrSql = StrSql & ",tb1.J300101 as tb1_J300101"
        StrSql = StrSql & ",tb1.J300102 as tb1_J300102"
        StrSql = StrSql & ",tb1.J300103 as tb1_J300103"
        StrSql = StrSql & ",tb1.J300104 as tb1_J300104"
        StrSql = StrSql & ",tb1.J300105 as tb1_J300105"
        StrSql = StrSql & ",tb1.J300106 as tb1_J300106"
        StrSql = StrSql & ",tb1.J300107 as tb1_J300107"
        StrSql = StrSql & ",tb1.J300201 as tb1_J300201"
        StrSql = StrSql & ",tb1.J300202 as tb1_J300202"
        StrSql = StrSql & ",tb1.J300203 as tb1_J300203"
        StrSql = StrSql & ",tb1.J300204 as tb1_J300204"
        StrSql = StrSql & ",tb1.J300205 as tb1_J300205"
        StrSql = StrSql & ",tb1.J300206 as tb1_J300206"
        StrSql = StrSql & ",tb1.J300207 as tb1_J300207"
        StrSql = StrSql & ",tb1.J300301 as tb1_J300301"
        StrSql = StrSql & ",tb1.J300302 as tb1_J300302"
        StrSql = StrSql & ",tb1.J300303 as tb1_J300303"
        StrSql = StrSql & ",tb1.J300304 as tb1_J300304"
        StrSql = StrSql & ",tb1.J300305 as tb1_J300305"
        StrSql = StrSql & ",tb1.J300306 as tb1_J300306"
        StrSql = StrSql & ",tb1.J300307 as tb1_J300307"
        StrSql = StrSql & ",tb1.J300401 as tb1_J300401"
        StrSql = StrSql & ",tb1.J300402 as tb1_J300402"
        StrSql = StrSql & ",tb1.J300403 as tb1_J300403"
        StrSql = StrSql & ",tb1.J300404 as tb1_J300404"
        StrSql = StrSql & ",tb1.J300405 as tb1_J300405"
        StrSql = StrSql & ",tb1.J300406 as tb1_J300406"
        StrSql = StrSql & ",tb1.J300407 as tb1_J300407"
        ' Of the four 304x groups only 3040 holds text; 3041, 3044 and 3045 are the ones the loop
        ' sets to 0.
        StrSql = StrSql & ",tb1.J304001 as tb1_J304001"
        StrSql = StrSql & ",tb1.J304002 as tb1_J304002"
        StrSql = StrSql & ",tb1.J304003 as tb1_J304003"
        StrSql = StrSql & ",tb1.J304004 as tb1_J304004"
        StrSql = StrSql & ",tb1.J304005 as tb1_J304005"
        StrSql = StrSql & ",tb1.J304006 as tb1_J304006"
        StrSql = StrSql & ",tb1.J304007 as tb1_J304007"
        StrSql = StrSql & ",tb1.J304101 as tb1_J304101"
        StrSql = StrSql & ",tb1.J304102 as tb1_J304102"
        StrSql = StrSql & ",tb1.J304103 as tb1_J304103"
        StrSql = StrSql & ",tb1.J304104 as tb1_J304104"
        StrSql = StrSql & ",tb1.J304105 as tb1_J304105"
        StrSql = StrSql & ",tb1.J304106 as tb1_J304106"
        StrSql = StrSql & ",tb1.J304107 as tb1_J304107"
        StrSql = StrSql & ",tb1.J304401 as tb1_J304401"
        StrSql = StrSql & ",tb1.J304402 as tb1_J304402"
        StrSql = StrSql & ",tb1.J304403 as tb1_J304403"
        StrSql = StrSql & ",tb1.J304404 as tb1_J304404"
        StrSql = StrSql & ",tb1.J304405 as tb1_J304405"
        StrSql = StrSql & ",tb1.J304406 as tb1_J304406"
        StrSql = StrSql & ",tb1.J304407 as tb1_J304407"
        StrSql = StrSql & ",tb1.J304501 as tb1_J304501"
        StrSql = StrSql & ",tb1.J304502 as tb1_J304502"
        StrSql = StrSql & ",tb1.J304503 as tb1_J304503"
        StrSql = StrSql & ",tb1.J304504 as tb1_J304504"
        StrSql = StrSql & ",tb1.J304505 as tb1_J304505"
        StrSql = StrSql & ",tb1.J304506 as tb1_J304506"
        StrSql = StrSql & ",tb1.J304507 as tb1_J304507"
        ' The J4 columns repeat the same eight groups with 4 in place of 3, suffix for suffix,
        ' another 56 columns.
        StrSql = StrSql & ",tb1.J400101 as tb1_J400101"
        StrSql = StrSql & ",tb1.J400102 as tb1_J400102"
        StrSql = StrSql & ",tb1.J400103 as tb1_J400103"
        StrSql = StrSql & ",tb1.J400104 as tb1_J400104"
        StrSql = StrSql & ",tb1.J400105 as tb1_J400105"
        StrSql = StrSql & ",tb1.J400106 as tb1_J400106"
        StrSql = StrSql & ",tb1.J400107 as tb1_J400107"
        StrSql = StrSql & ",tb1.J400201 as tb1_J400201"
        StrSql = StrSql & ",tb1.J400202 as tb1_J400202"
        StrSql = StrSql & ",tb1.J400203 as tb1_J400203"
        StrSql = StrSql & ",tb1.J400204 as tb1_J400204"
        StrSql = StrSql & ",tb1.J400205 as tb1_J400205"
        StrSql = StrSql & ",tb1.J400206 as tb1_J400206"
        StrSql = StrSql & ",tb1.J400207 as tb1_J400207"
        StrSql = StrSql & ",tb1.J400301 as tb1_J400301"
        StrSql = StrSql & ",tb1.J400302 as tb1_J400302"
        StrSql = StrSql & ",tb1.J400303 as tb1_J400303"
        StrSql = StrSql & ",tb1.J400304 as tb1_J400304"
        StrSql = StrSql & ",tb1.J400305 as tb1_J400305"
        StrSql = StrSql & ",tb1.J400306 as tb1_J400306"
        StrSql = StrSql & ",tb1.J400307 as tb1_J400307"
        StrSql = StrSql & ",tb1.J400401 as tb1_J400401"
        StrSql = StrSql & ",tb1.J400402 as tb1_J400402"
        StrSql = StrSql & ",tb1.J400403 as tb1_J400403"
        StrSql = StrSql & ",tb1.J400404 as tb1_J400404"
        StrSql = StrSql & ",tb1.J400405 as tb1_J400405"
        StrSql = StrSql & ",tb1.J400406 as tb1_J400406"
        StrSql = StrSql & ",tb1.J400407 as tb1_J400407"
        StrSql = StrSql & ",tb1.J404001 as tb1_J404001"
        StrSql = StrSql & ",tb1.J404002 as tb1_J404002"
        StrSql = StrSql & ",tb1.J404003 as tb1_J404003"
        StrSql = StrSql & ",tb1.J404004 as tb1_J404004"
        StrSql = StrSql & ",tb1.J404005 as tb1_J404005"
        StrSql = StrSql & ",tb1.J404006 as tb1_J404006"
        StrSql = StrSql & ",tb1.J404007 as tb1_J404007"
        StrSql = StrSql & ",tb1.J404101 as tb1_J404101"
        StrSql = StrSql & ",tb1.J404102 as tb1_J404102"
        StrSql = StrSql & ",tb1.J404103 as tb1_J404103"
        StrSql = StrSql & ",tb1.J404104 as tb1_J404104"
        StrSql = StrSql & ",tb1.J404105 as tb1_J404105"
        StrSql = StrSql & ",tb1.J404106 as tb1_J404106"
        StrSql = StrSql & ",tb1.J404107 as tb1_J404107"
        StrSql = StrSql & ",tb1.J404401 as tb1_J404401"
        StrSql = StrSql & ",tb1.J404402 as tb1_J404402"
        StrSql = StrSql & ",tb1.J404403 as tb1_J404403"
        StrSql = StrSql & ",tb1.J404404 as tb1_J404404"
        StrSql = StrSql & ",tb1.J404405 as tb1_J404405"
        StrSql = StrSql & ",tb1.J404406 as tb1_J404406"
        StrSql = StrSql & ",tb1.J404407 as tb1_J404407"
        StrSql = StrSql & ",tb1.J404501 as tb1_J404501"
        StrSql = StrSql & ",tb1.J404502 as tb1_J404502"
        StrSql = StrSql & ",tb1.J404503 as tb1_J404503"
        StrSql = StrSql & ",tb1.J404504 as tb1_J404504"
        StrSql = StrSql & ",tb1.J404505 as tb1_J404505"
        StrSql = StrSql & ",tb1.J404506 as tb1_J404506"
        StrSql = StrSql & ",tb1.J404507 as tb1_J404507"
        ' The alias tb1 is also what the correlated subquery on 保険者マスタ below refers to, so it
        ' cannot change without that text changing too.
        StrSql = StrSql & " from JISY07022 as tb1"
        ' gikbn1 picks the insurers. With 0, only InsurerNumber matches. With 1, every insurer
        ' whose 保険者マスタ row has SEL = 1 matches. Any other value matches nothing. An insurer with
        ' no master row gets NULL from the subquery and is left out.
        StrSql +=
            "  where " &
            "tb1.NENDO = " & " '" & FiscalYear & "' " &
            " and " &
            " tb1.TCD = " & " " & PrefectureNumber.ToString & " " &
            " and " &
            " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " &
            "  " & gikbn1.ToString & " = 0) " &
            "or ( " &
            "(select SEL from 保険者マスタ where " &
            " TCD = tb1.TCD " &
            " and " &
            " HCD = tb1.HCD" &
            ") " &
            " = 1 " &
            " and " &
            "  " & gikbn1.ToString & "= 1" &
            ")" &
            ") " &
            " and " &
            " tb1.HCD between 300 and 887 " &
            " and " &
            " tb1.DIV = 01 "


        ' Only the database calls and the loop sit inside the Try, so only errors from running the
        ' statements get the method-name prefix in the Catch below.
        Try
            'SELECT(１レコード毎)
            myReader = _database.ExecuteSql2(StrSql)
            ' Each UPDATE runs on its own as its row is read. If one fails part way through, the
            ' rows already done stay changed.
            If myReader.HasRows = True Then
                'ループ処理
                Do While myReader.Read
                    'レセプト全カラムを更新
                    Dim UpdateSql As String = "UPDATE JISY07022 SET "
                    ' The key columns are set back to the values just read, so they keep their
                    ' contents. PKSEQ alone picks the row, and TUKI is left untouched.
                    UpdateSql += " NENDO =  " & ToSqlLiteral(myReader("tb1_NENDO"))
                    ' TCD, HCD and DIV go in unquoted, as the text of the values just read.
                    UpdateSql += ",TCD =  " & myReader("tb1_TCD")
                    UpdateSql += ",HCD =  " & myReader("tb1_HCD")
                    ' The select only passes rows with DIV = 01, so this only ever rewrites the
                    ' DIV 1 rows with their own value.
                    UpdateSql += ",DIV =  " & myReader("tb1_DIV")
                    ' CHKKEY passes through ToSqlLiteral, so a quote inside the key is doubled and
                    ' the statement stays one well-formed UPDATE.
                    UpdateSql += ",CHKKEY =  " & ToSqlLiteral(myReader("tb1_CHKKEY"))
                    ' Columns in the 3000 to 3004 and 3040 groups, and the matching 4000 to 4004
                    ' and 4040 groups, are set to empty text.
                    UpdateSql += ",J300101 =  ''"
                    ' Every assignment after NENDO begins with a comma, so a column added to this
                    ' list needs the same leading comma.
                    UpdateSql += ",J300102 =  ''"
                    UpdateSql += ",J300103 =  ''"
                    UpdateSql += ",J300104 =  ''"
                    UpdateSql += ",J300105 =  ''"
                    UpdateSql += ",J300106 =  ''"
                    UpdateSql += ",J300107 =  ''"
                    UpdateSql += ",J300201 =  ''"
                    UpdateSql += ",J300202 =  ''"
                    UpdateSql += ",J300203 =  ''"
                    UpdateSql += ",J300204 =  ''"
                    UpdateSql += ",J300205 =  ''"
                    UpdateSql += ",J300206 =  ''"
                    UpdateSql += ",J300207 =  ''"
                    ' All seven suffixes of each group are written, so no column set of a matched
                    ' row keeps its old text.
                    UpdateSql += ",J300301 =  ''"
                    UpdateSql += ",J300302 =  ''"
                    UpdateSql += ",J300303 =  ''"
                    UpdateSql += ",J300304 =  ''"
                    UpdateSql += ",J300305 =  ''"
                    UpdateSql += ",J300306 =  ''"
                    UpdateSql += ",J300307 =  ''"
                    UpdateSql += ",J300401 =  ''"
                    UpdateSql += ",J300402 =  ''"
                    UpdateSql += ",J300403 =  ''"
                    UpdateSql += ",J300404 =  ''"
                    UpdateSql += ",J300405 =  ''"
                    UpdateSql += ",J300406 =  ''"
                    UpdateSql += ",J300407 =  ''"
                    ' The 3040 group is the last text group of the J3 block; the three groups
                    ' after it are written as numbers.
                    UpdateSql += ",J304001 =  ''"
                    UpdateSql += ",J304002 =  ''"
                    UpdateSql += ",J304003 =  ''"
                    UpdateSql += ",J304004 =  ''"
                    UpdateSql += ",J304005 =  ''"
                    UpdateSql += ",J304006 =  ''"
                    UpdateSql += ",J304007 =  ''"
                    ' Columns in the 3041, 3044 and 3045 groups, and their 4041, 4044 and 4045
                    ' counterparts, are set to 0 rather than to empty text.
                    UpdateSql += ",J304101 =  " & 0
                    ' Each & 0 appends the digit 0 as text, exactly as if 0 had been typed into
                    ' the string, so these columns receive the number zero, not empty text.
                    UpdateSql += ",J304102 =  " & 0
                    UpdateSql += ",J304103 =  " & 0
                    UpdateSql += ",J304104 =  " & 0
                    UpdateSql += ",J304105 =  " & 0
                    UpdateSql += ",J304106 =  " & 0
                    UpdateSql += ",J304107 =  " & 0
                    ' Three numeric groups of seven give 21 zeroed columns in the J3 block and 21
                    ' more in the J4 block, 42 per row.
                    UpdateSql += ",J304401 =  " & 0
                    UpdateSql += ",J304402 =  " & 0
                    UpdateSql += ",J304403 =  " & 0
                    UpdateSql += ",J304404 =  " & 0
                    UpdateSql += ",J304405 =  " & 0
                    UpdateSql += ",J304406 =  " & 0
                    UpdateSql += ",J304407 =  " & 0
                    UpdateSql += ",J304501 =  " & 0
                    UpdateSql += ",J304502 =  " & 0
                    UpdateSql += ",J304503 =  " & 0
                    UpdateSql += ",J304504 =  " & 0
                    UpdateSql += ",J304505 =  " & 0
                    UpdateSql += ",J304506 =  " & 0
                    UpdateSql += ",J304507 =  " & 0
                    ' The J4 text block follows the same order as the J3 block above: 4001 to
                    ' 4004, then 4040.
                    UpdateSql += ",J400101 =  ''"
                    UpdateSql += ",J400102 =  ''"
                    UpdateSql += ",J400103 =  ''"
                    UpdateSql += ",J400104 =  ''"
                    UpdateSql += ",J400105 =  ''"
                    UpdateSql += ",J400106 =  ''"
                    UpdateSql += ",J400107 =  ''"
                    UpdateSql += ",J400201 =  ''"
                    UpdateSql += ",J400202 =  ''"
                    UpdateSql += ",J400203 =  ''"
                    UpdateSql += ",J400204 =  ''"
                    UpdateSql += ",J400205 =  ''"
                    UpdateSql += ",J400206 =  ''"
                    UpdateSql += ",J400207 =  ''"
                    UpdateSql += ",J400301 =  ''"
                    UpdateSql += ",J400302 =  ''"
                    UpdateSql += ",J400303 =  ''"
                    UpdateSql += ",J400304 =  ''"
                    UpdateSql += ",J400305 =  ''"
                    UpdateSql += ",J400306 =  ''"
                    UpdateSql += ",J400307 =  ''"
                    UpdateSql += ",J400401 =  ''"
                    UpdateSql += ",J400402 =  ''"
                    UpdateSql += ",J400403 =  ''"
                    UpdateSql += ",J400404 =  ''"
                    UpdateSql += ",J400405 =  ''"
                    UpdateSql += ",J400406 =  ''"
                    UpdateSql += ",J400407 =  ''"
                    ' The 4040 group ends the text part of the J4 block; the next three groups are
                    ' numeric.
                    UpdateSql += ",J404001 =  ''"
                    UpdateSql += ",J404002 =  ''"
                    UpdateSql += ",J404003 =  ''"
                    UpdateSql += ",J404004 =  ''"
                    UpdateSql += ",J404005 =  ''"
                    UpdateSql += ",J404006 =  ''"
                    UpdateSql += ",J404007 =  ''"
                    UpdateSql += ",J404101 =  " & 0
                    UpdateSql += ",J404102 =  " & 0
                    UpdateSql += ",J404103 =  " & 0
                    UpdateSql += ",J404104 =  " & 0
                    UpdateSql += ",J404105 =  " & 0
                    UpdateSql += ",J404106 =  " & 0
                    UpdateSql += ",J404107 =  " & 0
                    UpdateSql += ",J404401 =  " & 0
                    UpdateSql += ",J404402 =  " & 0
                    UpdateSql += ",J404403 =  " & 0
                    UpdateSql += ",J404404 =  " & 0
                    UpdateSql += ",J404405 =  " & 0
                    UpdateSql += ",J404406 =  " & 0
                    UpdateSql += ",J404407 =  " & 0
                    ' J4045 is the last column set; the where clause that follows begins with a
                    ' leading space so it does not run into the final value.
                    UpdateSql += ",J404501 =  " & 0
                    UpdateSql += ",J404502 =  " & 0
                    UpdateSql += ",J404503 =  " & 0
                    UpdateSql += ",J404504 =  " & 0
                    UpdateSql += ",J404505 =  " & 0
                    UpdateSql += ",J404506 =  " & 0
                    UpdateSql += ",J404507 =  " & 0
                    ' PKSEQ is joined in unquoted as the text of the value read, and the statement
                    ' is closed with a semicolon.
                    UpdateSql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    ' With N matching rows the method makes N + 1 database calls: one select, then
                    ' one UPDATE per row, each run as soon as its row is read.
                    _database.ExecuteSql(UpdateSql)
                Loop
            End If
            ' Also reached when the select returns no rows; then nothing is changed and the result
            ' is still True.
            flg_ret = True
        Catch ex As Exception
            ' The method name is put in front of the message, and the original error is kept as
            ' the inner exception.
            Throw New Exception("J06022更CL2 " & ex.Message, ex)
        Finally
            ' Runs after success and after the rethrow alike, so the reader is closed on both
            ' paths.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        ' Only reached on success, so the value returned here is True.
        Return flg_ret
    End Function

    ''' <summary>
    ''' Refills JISY07WK with one row per matching JISY09F21A record for the year, prefecture and
    ''' insurer choice. Returns True when done, also when nothing matched.
    ''' </summary>
    Public Function J06022更21(gikbn1 As Integer) As Boolean
        ' Declared outside the Try for the same reason as in J06022更CL2: the Finally needs it, and
        ' it stays Nothing if the select throws.
        Dim myReader As OdbcDataReader = Nothing
        ' As in J06022更CL2, set True only after the loop; failures are rethrown, so False is never
        ' returned.
        Dim flg_ret As Boolean = False
        'ワークテーブルクリア
        _database.ExecuteSql("Delete From JISY07WK")
        ' The delete just above runs outside the Try, so its errors reach the caller without the
        ' J06022更21 prefix; once it has run, the work table stays empty even if the select below
        ' fails.
        Dim StrSql As String = "select "
        StrSql = StrSql & " tb1.NENDO as tb1_NENDO"
        StrSql = StrSql & ",tb1.TUKI as tb1_TUKI"
        StrSql = StrSql & ",tb1.TCD as tb1_TCD"
        StrSql = StrSql & ",tb1.HCD as tb1_HCD"
        StrSql = StrSql & ",tb1.DIV as tb1_DIV"
        StrSql = StrSql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J0001 to J0004 are copied into the same-named work columns.
        StrSql = StrSql & ",tb1.J0001 as tb1_J0001"
        StrSql = StrSql & ",tb1.J0002 as tb1_J0002"
        StrSql = StrSql & ",tb1.J0003 as tb1_J0003"
        StrSql = StrSql & ",tb1.J0004 as tb1_J0004"
        ' J0010 is copied into the work column J0040; the where clause keeps only rows where it is
        ' not empty.
        StrSql = StrSql & ",tb1.J0010 as tb1_J0010"
        ' J0011 and J0014 feed the computed J0041 value, and J0017 is copied into J0044.
        StrSql = StrSql & ",tb1.J0011 as tb1_J0011"
        StrSql = StrSql & ",tb1.J0014 as tb1_J0014"
        StrSql = StrSql & ",tb1.J0017 as tb1_J0017"
        ' tb1 is also the name the correlated subqueries below use, both for the 保険者マスタ lookup and
        ' for the DIV + 18 pair lookup.
        StrSql = StrSql & " from JISY09F21A as tb1"
        ' DIV runs from 1 to 18, and each row is paired with the row at DIV + 18 (5 with 23). A
        ' row is kept when J0011 is nonzero on either row of the pair, so a pair with counts only
        ' in the upper DIV is still listed.
        StrSql +=
            "  where " &
            "tb1.NENDO = " & " '" & FiscalYear & "' " &
            " and " &
            " tb1.TCD = " & " " & PrefectureNumber.ToString & " " &
            " and " &
            " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " &
            "  " & gikbn1.ToString & " = 0) " &
            "or ( " &
            "(select SEL from 保険者マスタ where " &
            " TCD = tb1.TCD " &
            " and " &
            " HCD = tb1.HCD" &
            ") " &
            " = 1 " &
            " and " &
            "  " & gikbn1.ToString & "= 1" &
            ")" &
            ") " &
            " and " &
            " tb1.J0010<>'' " &
            " and " &
            " tb1.HCD between 300 and 887 " &
            " and " &
            " tb1.DIV between 01 and 18 " &
            " and " &
            " (tb1.J0011<>0 " &
            " or " &
            " ( " &
            "(select J0011 from JISY09F21A where " &
            " NENDO = tb1.NENDO " &
            " and " &
            " TCD = tb1.TCD " &
            " and " &
            " HCD = tb1.HCD " &
            " and " &
            " DIV = tb1.DIV+18" &
            ") " &
            "<>0)" &
            ")" &
            " "
        ' As in J06022更CL2, only the select, the loop and the inserts are wrapped by the Try.
        Try
            'SELECT(１レコード毎)
            myReader = _database.ExecuteSql2(StrSql)
            ' With no matching rows the work table is left empty by the delete above, and the
            ' method still returns True.
            If myReader.HasRows = True Then
                'ループ処理
                Do While myReader.Read
                    'ワークテーブルに書込
                    Dim InsertSql As String = "insert into JISY07WK("
                    ' The 15 columns listed here must stay in the same order as the 15 values
                    ' appended below; adding a column means adding its value at the matching
                    ' place.
                    InsertSql += "  NENDO"
                    InsertSql += " ,TUKI"
                    InsertSql += " ,TCD"
                    InsertSql += " ,HCD"
                    ' DIV is copied from the source, a value from 1 to 18; J06022更ST later
                    ' overwrites it with the row's rank within its insurer.
                    InsertSql += " ,DIV"
                    ' J06022更ST finds each work row by CHKKEY alone, so the key copied here is
                    ' what ties a row to the rank written later.
                    InsertSql += " ,CHKKEY"
                    InsertSql += " ,J0001"
                    InsertSql += " ,J0002"
                    InsertSql += " ,J0003"
                    InsertSql += " ,J0004"
                    ' J0040 to J0045 do not take same-named source columns; each one is filled
                    ' from another source column or a constant, as the values below show.
                    InsertSql += " ,J0040"
                    InsertSql += " ,J0041"
                    InsertSql += " ,J0042"
                    InsertSql += " ,J0044"
                    InsertSql += " ,J0045"
                    InsertSql += ")"
                    InsertSql += " values("
                    ' NENDO is written quoted through ToSqlLiteral, as read.
                    InsertSql += " " & ToSqlLiteral(myReader("tb1_NENDO"))
                    ' A null TUKI is written as SQL null. Passed through ToSqlLiteral it would
                    ' become empty text instead.
                    InsertSql += "," & IIf(IsDBNull(myReader("tb1_TUKI")), "null", ToSqlLiteral(myReader("tb1_TUKI")))
                    ' TCD and HCD are written unquoted, as the numbers that were read.
                    InsertSql += "," & myReader("tb1_TCD").ToString
                    InsertSql += "," & myReader("tb1_HCD").ToString
                    ' DIV and CHKKEY are written quoted, unlike TCD and HCD just above.
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_DIV"))
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_CHKKEY"))
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_J0001"))
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_J0002"))
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_J0003"))
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_J0004"))
                    ' This source J0010 value fills the work column J0040.
                    InsertSql += "," & ToSqlLiteral(myReader("tb1_J0010"))
                    ' J0041 gets this row's J0011 minus J0014 plus the same difference from the
                    ' paired row whose DIV is 18 higher. For example, 10 − 3 on DIV 5 and 6 − 1 on
                    ' DIV 23 store 12. Because + binds tighter than &, the DIV + 18 inside the
                    ' condition is computed before it is joined into the text.
                    InsertSql += "," & myReader("tb1_J0011") - myReader("tb1_J0014") + Refer2("JISY09F21A", "J0011-J0014",
                                                                                               "NENDO" & " = " & ToSqlLiteral(myReader("tb1_NENDO")) & " And " &
                                                                                               "TCD" & " = " & myReader("tb1_TCD") & " And " &
                                                                                               "HCD" & " = " & myReader("tb1_HCD") & " And " &
                                                                                               "DIV" & " = " & myReader("tb1_DIV") + 18, "") + 0
                    ' J0042 is always set to 0.
                    InsertSql += ",0"
                    ' Adding 0 makes the value a number before it is written back inside quotes.
                    InsertSql += ",'" & myReader("tb1_J0017") + 0 & "'"
                    ' J0045 is always set to 0; J06022更23 computes J2045 from J0041 and J0044 and
                    ' does not read this column.
                    InsertSql += ",0"
                    ' Closes the values list and ends the statement with a semicolon.
                    InsertSql += ");"
                    ' One INSERT runs per source row, as soon as that row is read.
                    _database.ExecuteSql(InsertSql)
                Loop
            End If
            ' Reached only after every selected row has been inserted.
            flg_ret = True
        Catch ex As Exception
            ' An insert that fails part way through leaves the rows inserted so far in the work
            ' table.
            Throw New Exception("J06022更21 " & ex.Message, ex)
        Finally
            ' Closes the reader after success and after the rethrow alike.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        Return flg_ret
    End Function
End Class
