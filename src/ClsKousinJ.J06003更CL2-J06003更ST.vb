' Clears result columns in JISY07002 and renumbers DIV in JISY07WK, as two methods of ClsKousinJ.
' J06003更CL2 reads JISY07002 rows chosen by the class-level FiscalYear, PrefectureNumber and
' InsurerNumber values and by a gikbn1 switch. It then blanks or zeroes a fixed block of J3/J4
' columns on each row, keyed by PKSEQ. J06003更ST reads every JISY07WK row in a fixed order and
' writes a running 1-based position within each HCD group into DIV, keyed by CHKKEY. Both methods
' open a reader through _database.ExecuteSql2 and issue one UPDATE per row through
' _database.ExecuteSql before the next Read. Both dispose the reader in Finally and rethrow
' failures with the method name prefixed.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    'グローバル変数の宣言

    Public Function J06003更CL2(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dbReader As OdbcDataReader = Nothing
        ' Only set to True after the loop finishes, and the Catch always rethrows, so callers get
        ' either True or an exception, never False.
        Dim ret As Boolean = False
        Dim SQL As String

        'テーブル読込
        SQL = "select "                                         'ＳＱＬ文の設定
        ' Of the selected columns, the loop reads back only tb1_PKSEQ, which keys each UPDATE. The
        ' J-column groups listed here are the same groups the UPDATE below clears.
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J300101 as tb1_J300101"
        SQL = SQL & ",tb1.J300102 as tb1_J300102"
        SQL = SQL & ",tb1.J300103 as tb1_J300103"
        SQL = SQL & ",tb1.J300104 as tb1_J300104"
        SQL = SQL & ",tb1.J300105 as tb1_J300105"
        SQL = SQL & ",tb1.J300106 as tb1_J300106"
        SQL = SQL & ",tb1.J300107 as tb1_J300107"
        SQL = SQL & ",tb1.J300108 as tb1_J300108"
        SQL = SQL & ",tb1.J300109 as tb1_J300109"

        SQL = SQL & ",tb1.J300201 as tb1_J300201"
        SQL = SQL & ",tb1.J300202 as tb1_J300202"
        SQL = SQL & ",tb1.J300203 as tb1_J300203"
        SQL = SQL & ",tb1.J300204 as tb1_J300204"
        SQL = SQL & ",tb1.J300205 as tb1_J300205"
        SQL = SQL & ",tb1.J300206 as tb1_J300206"
        SQL = SQL & ",tb1.J300207 as tb1_J300207"
        SQL = SQL & ",tb1.J300208 as tb1_J300208"
        SQL = SQL & ",tb1.J300209 as tb1_J300209"

        SQL = SQL & ",tb1.J300301 as tb1_J300301"
        SQL = SQL & ",tb1.J300302 as tb1_J300302"
        SQL = SQL & ",tb1.J300303 as tb1_J300303"
        SQL = SQL & ",tb1.J300304 as tb1_J300304"
        SQL = SQL & ",tb1.J300305 as tb1_J300305"
        SQL = SQL & ",tb1.J300306 as tb1_J300306"
        SQL = SQL & ",tb1.J300307 as tb1_J300307"
        SQL = SQL & ",tb1.J300308 as tb1_J300308"
        SQL = SQL & ",tb1.J300309 as tb1_J300309"

        SQL = SQL & ",tb1.J300401 as tb1_J300401"
        SQL = SQL & ",tb1.J300402 as tb1_J300402"
        SQL = SQL & ",tb1.J300403 as tb1_J300403"
        SQL = SQL & ",tb1.J300404 as tb1_J300404"
        SQL = SQL & ",tb1.J300405 as tb1_J300405"
        SQL = SQL & ",tb1.J300406 as tb1_J300406"
        SQL = SQL & ",tb1.J300407 as tb1_J300407"
        SQL = SQL & ",tb1.J300408 as tb1_J300408"
        SQL = SQL & ",tb1.J300409 as tb1_J300409"

        SQL = SQL & ",tb1.J304001 as tb1_J304001"
        SQL = SQL & ",tb1.J304002 as tb1_J304002"
        SQL = SQL & ",tb1.J304003 as tb1_J304003"
        SQL = SQL & ",tb1.J304004 as tb1_J304004"
        SQL = SQL & ",tb1.J304005 as tb1_J304005"
        SQL = SQL & ",tb1.J304006 as tb1_J304006"
        SQL = SQL & ",tb1.J304007 as tb1_J304007"
        SQL = SQL & ",tb1.J304008 as tb1_J304008"
        SQL = SQL & ",tb1.J304009 as tb1_J304009"
        SQL = SQL & ",tb1.J304101 as tb1_J304101"
        SQL = SQL & ",tb1.J304102 as tb1_J304102"
        SQL = SQL & ",tb1.J304103 as tb1_J304103"
        SQL = SQL & ",tb1.J304104 as tb1_J304104"
        SQL = SQL & ",tb1.J304105 as tb1_J304105"
        SQL = SQL & ",tb1.J304106 as tb1_J304106"
        SQL = SQL & ",tb1.J304107 as tb1_J304107"
        SQL = SQL & ",tb1.J304108 as tb1_J304108"
        SQL = SQL & ",tb1.J304109 as tb1_J304109"
        SQL = SQL & ",tb1.J304401 as tb1_J304401"
        SQL = SQL & ",tb1.J304402 as tb1_J304402"
        SQL = SQL & ",tb1.J304403 as tb1_J304403"
        SQL = SQL & ",tb1.J304404 as tb1_J304404"
        SQL = SQL & ",tb1.J304405 as tb1_J304405"
        SQL = SQL & ",tb1.J304406 as tb1_J304406"
        SQL = SQL & ",tb1.J304407 as tb1_J304407"
        SQL = SQL & ",tb1.J304408 as tb1_J304408"
        SQL = SQL & ",tb1.J304409 as tb1_J304409"
        SQL = SQL & ",tb1.J304501 as tb1_J304501"
        SQL = SQL & ",tb1.J304502 as tb1_J304502"
        SQL = SQL & ",tb1.J304503 as tb1_J304503"
        SQL = SQL & ",tb1.J304504 as tb1_J304504"
        SQL = SQL & ",tb1.J304505 as tb1_J304505"
        SQL = SQL & ",tb1.J304506 as tb1_J304506"
        SQL = SQL & ",tb1.J304507 as tb1_J304507"
        SQL = SQL & ",tb1.J304508 as tb1_J304508"
        SQL = SQL & ",tb1.J304509 as tb1_J304509"

        SQL = SQL & ",tb1.J400101 as tb1_J400101"
        SQL = SQL & ",tb1.J400102 as tb1_J400102"
        SQL = SQL & ",tb1.J400103 as tb1_J400103"
        SQL = SQL & ",tb1.J400104 as tb1_J400104"
        SQL = SQL & ",tb1.J400105 as tb1_J400105"
        SQL = SQL & ",tb1.J400106 as tb1_J400106"
        SQL = SQL & ",tb1.J400107 as tb1_J400107"
        SQL = SQL & ",tb1.J400108 as tb1_J400108"
        SQL = SQL & ",tb1.J400109 as tb1_J400109"

        SQL = SQL & ",tb1.J400201 as tb1_J400201"
        SQL = SQL & ",tb1.J400202 as tb1_J400202"
        SQL = SQL & ",tb1.J400203 as tb1_J400203"
        SQL = SQL & ",tb1.J400204 as tb1_J400204"
        SQL = SQL & ",tb1.J400205 as tb1_J400205"
        SQL = SQL & ",tb1.J400206 as tb1_J400206"
        SQL = SQL & ",tb1.J400207 as tb1_J400207"
        SQL = SQL & ",tb1.J400208 as tb1_J400208"
        SQL = SQL & ",tb1.J400209 as tb1_J400209"

        SQL = SQL & ",tb1.J400301 as tb1_J400301"
        SQL = SQL & ",tb1.J400302 as tb1_J400302"
        SQL = SQL & ",tb1.J400303 as tb1_J400303"
        SQL = SQL & ",tb1.J400304 as tb1_J400304"
        SQL = SQL & ",tb1.J400305 as tb1_J400305"
        SQL = SQL & ",tb1.J400306 as tb1_J400306"
        SQL = SQL & ",tb1.J400307 as tb1_J400307"
        SQL = SQL & ",tb1.J400308 as tb1_J400308"
        SQL = SQL & ",tb1.J400309 as tb1_J400309"

        SQL = SQL & ",tb1.J400401 as tb1_J400401"
        SQL = SQL & ",tb1.J400402 as tb1_J400402"
        SQL = SQL & ",tb1.J400403 as tb1_J400403"
        SQL = SQL & ",tb1.J400404 as tb1_J400404"
        SQL = SQL & ",tb1.J400405 as tb1_J400405"
        SQL = SQL & ",tb1.J400406 as tb1_J400406"
        SQL = SQL & ",tb1.J400407 as tb1_J400407"
        SQL = SQL & ",tb1.J400408 as tb1_J400408"
        SQL = SQL & ",tb1.J400409 as tb1_J400409"

        SQL = SQL & ",tb1.J404001 as tb1_J404001"
        SQL = SQL & ",tb1.J404002 as tb1_J404002"
        SQL = SQL & ",tb1.J404003 as tb1_J404003"
        SQL = SQL & ",tb1.J404004 as tb1_J404004"
        SQL = SQL & ",tb1.J404005 as tb1_J404005"
        SQL = SQL & ",tb1.J404006 as tb1_J404006"
        SQL = SQL & ",tb1.J404007 as tb1_J404007"
        SQL = SQL & ",tb1.J404008 as tb1_J404008"
        SQL = SQL & ",tb1.J404009 as tb1_J404009"
        SQL = SQL & ",tb1.J404101 as tb1_J404101"
        SQL = SQL & ",tb1.J404102 as tb1_J404102"
        SQL = SQL & ",tb1.J404103 as tb1_J404103"
        SQL = SQL & ",tb1.J404104 as tb1_J404104"
        SQL = SQL & ",tb1.J404105 as tb1_J404105"
        SQL = SQL & ",tb1.J404106 as tb1_J404106"
        SQL = SQL & ",tb1.J404107 as tb1_J404107"
        SQL = SQL & ",tb1.J404108 as tb1_J404108"
        SQL = SQL & ",tb1.J404109 as tb1_J404109"
        SQL = SQL & ",tb1.J404401 as tb1_J404401"
        SQL = SQL & ",tb1.J404402 as tb1_J404402"
        SQL = SQL & ",tb1.J404403 as tb1_J404403"
        SQL = SQL & ",tb1.J404404 as tb1_J404404"
        SQL = SQL & ",tb1.J404405 as tb1_J404405"
        SQL = SQL & ",tb1.J404406 as tb1_J404406"
        SQL = SQL & ",tb1.J404407 as tb1_J404407"
        SQL = SQL & ",tb1.J404408 as tb1_J404408"
        SQL = SQL & ",tb1.J404409 as tb1_J404409"
        SQL = SQL & ",tb1.J404501 as tb1_J404501"
        SQL = SQL & ",tb1.J404502 as tb1_J404502"
        SQL = SQL & ",tb1.J404503 as tb1_J404503"
        SQL = SQL & ",tb1.J404504 as tb1_J404504"
        SQL = SQL & ",tb1.J404505 as tb1_J404505"
        SQL = SQL & ",tb1.J404506 as tb1_J404506"
        SQL = SQL & ",tb1.J404507 as tb1_J404507"
        SQL = SQL & ",tb1.J404508 as tb1_J404508"
        SQL = SQL & ",tb1.J404509 as tb1_J404509"

        SQL = SQL & " from JISY07002 as tb1"
        ' NENDO is compared as a quoted string literal built from FiscalYear. TCD and HCD are
        ' concatenated unquoted, so they are compared as numbers.
        SQL = SQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and"
        SQL = SQL & "  tb1.TCD = " & " " & PrefectureNumber.toString() & " " & " and" '都道府県
        ' gikbn1 is written into the SQL as a literal to pick one of two branches. With gikbn1 = 0
        ' the first branch reads "HCD = InsurerNumber and 0 = 0", matching one insurer, while the
        ' second ends in "0= 1" and is false. With gikbn1 = 1 only the master-selection branch can
        ' match. Any other value makes both branches false, so nothing is selected and the method
        ' returns True without changing data.
        SQL = SQL & "  ((tb1.HCD = " & " " & InsurerNumber.toString() & " " & " and"
        SQL = SQL & "  " & " " & gikbn1.toString() & " = 0) "
        SQL = SQL & "or "
        SQL = SQL & "( "
        ' Scalar subquery against 保険者マスタ on the same TCD and HCD as the row. If no master row
        ' exists it yields NULL, the "= 1" test is not true, and the row is excluded. It must
        ' return at most one row per TCD/HCD pair for the comparison to be valid.
        SQL = SQL & "(select SEL from 保険者マスタ where " '保険者マスタのセットした選択チェックがある
        SQL = SQL & " TCD = tb1.TCD  and  HCD = tb1.HCD)"    'キー都道府県　保険者
        SQL = SQL & "  = 1 "
        SQL = SQL & " and "
        SQL = SQL & "  " & gikbn1.toString() & "= 1"
        SQL = SQL & ")) "
        SQL = SQL & " and"
        ' Numeric literals, so 001 is 1 and the range is 1 to 299 inclusive. DIV = 02 likewise
        ' matches the number 2.
        SQL = SQL & "  tb1.HCD between 001 and 299 "
        SQL = SQL & " and"
        SQL = SQL & "  tb1.DIV = 02 "

        Try
            ' The returned OdbcDataReader stays open for the whole loop below and is released only
            ' in Finally.
            dbReader = _database.ExecuteSql2(SQL)          'ＳＱＬ実行

            '対象データがあればUPDATE
            If dbReader.HasRows Then

                ' Each row read produces and runs its own UPDATE before the next Read, so the
                ' number of statements equals the number of selected rows.
                While dbReader.Read()

                    ' SQL is reused from the SELECT and reset here for each row, so no text from a
                    ' previous row's UPDATE carries over.
                    SQL = "UPDATE JISY07002 SET "
                    'データSET

                    SQL = SQL & " J300101 = ''"
                    SQL = SQL & ",J300102 = ''"
                    SQL = SQL & ",J300103 = ''"
                    SQL = SQL & ",J300104 = ''"
                    SQL = SQL & ",J300105 = ''"
                    SQL = SQL & ",J300106 = ''"
                    SQL = SQL & ",J300107 = ''"
                    SQL = SQL & ",J300108 = ''"
                    SQL = SQL & ",J300109 = ''"

                    SQL = SQL & ",J300201 = ''"
                    SQL = SQL & ",J300202 = ''"
                    SQL = SQL & ",J300203 = ''"
                    SQL = SQL & ",J300204 = ''"
                    SQL = SQL & ",J300205 = ''"
                    SQL = SQL & ",J300206 = ''"
                    SQL = SQL & ",J300207 = ''"
                    SQL = SQL & ",J300208 = ''"
                    SQL = SQL & ",J300209 = ''"

                    SQL = SQL & ",J300301 = ''"
                    SQL = SQL & ",J300302 = ''"
                    SQL = SQL & ",J300303 = ''"
                    SQL = SQL & ",J300304 = ''"
                    SQL = SQL & ",J300305 = ''"
                    SQL = SQL & ",J300306 = ''"
                    SQL = SQL & ",J300307 = ''"
                    SQL = SQL & ",J300308 = ''"
                    SQL = SQL & ",J300309 = ''"

                    SQL = SQL & ",J300401 = ''"
                    SQL = SQL & ",J300402 = ''"
                    SQL = SQL & ",J300403 = ''"
                    SQL = SQL & ",J300404 = ''"
                    SQL = SQL & ",J300405 = ''"
                    SQL = SQL & ",J300406 = ''"
                    SQL = SQL & ",J300407 = ''"
                    SQL = SQL & ",J300408 = ''"
                    SQL = SQL & ",J300409 = ''"

                    SQL = SQL & ",J304001 = ''"
                    SQL = SQL & ",J304002 = ''"
                    SQL = SQL & ",J304003 = ''"
                    SQL = SQL & ",J304004 = ''"
                    SQL = SQL & ",J304005 = ''"
                    SQL = SQL & ",J304006 = ''"
                    SQL = SQL & ",J304007 = ''"
                    SQL = SQL & ",J304008 = ''"
                    SQL = SQL & ",J304009 = ''"

                    ' From here the J3041, J3044 and J3045 groups are set to the number 0 ("& 0"
                    ' appends the character 0), while the J3001 to J3004 and J3040 groups above
                    ' are set to an empty string.
                    SQL = SQL & ",J304101 =  " & 0
                    SQL = SQL & ",J304102 =  " & 0
                    SQL = SQL & ",J304103 =  " & 0
                    SQL = SQL & ",J304104 =  " & 0
                    SQL = SQL & ",J304105 =  " & 0
                    SQL = SQL & ",J304106 =  " & 0
                    SQL = SQL & ",J304107 =  " & 0
                    SQL = SQL & ",J304108 =  " & 0
                    SQL = SQL & ",J304109 =  " & 0

                    SQL = SQL & ",J304401 =  " & 0
                    SQL = SQL & ",J304402 =  " & 0
                    SQL = SQL & ",J304403 =  " & 0
                    SQL = SQL & ",J304404 =  " & 0
                    SQL = SQL & ",J304405 =  " & 0
                    SQL = SQL & ",J304406 =  " & 0
                    SQL = SQL & ",J304407 =  " & 0
                    SQL = SQL & ",J304408 =  " & 0
                    SQL = SQL & ",J304409 =  " & 0

                    SQL = SQL & ",J304501 =  " & 0
                    SQL = SQL & ",J304502 =  " & 0
                    SQL = SQL & ",J304503 =  " & 0
                    SQL = SQL & ",J304504 =  " & 0
                    SQL = SQL & ",J304505 =  " & 0
                    SQL = SQL & ",J304506 =  " & 0
                    SQL = SQL & ",J304507 =  " & 0
                    SQL = SQL & ",J304508 =  " & 0
                    SQL = SQL & ",J304509 =  " & 0

                    ' The J4 groups repeat the J3 pattern: J4001 to J4004 and J4040 become empty
                    ' strings, and J4041, J4044 and J4045 become 0.
                    SQL = SQL & ",J400101 = ''"
                    SQL = SQL & ",J400102 = ''"
                    SQL = SQL & ",J400103 = ''"
                    SQL = SQL & ",J400104 = ''"
                    SQL = SQL & ",J400105 = ''"
                    SQL = SQL & ",J400106 = ''"
                    SQL = SQL & ",J400107 = ''"
                    SQL = SQL & ",J400108 = ''"
                    SQL = SQL & ",J400109 = ''"

                    SQL = SQL & ",J400201 = ''"
                    SQL = SQL & ",J400202 = ''"
                    SQL = SQL & ",J400203 = ''"
                    SQL = SQL & ",J400204 = ''"
                    SQL = SQL & ",J400205 = ''"
                    SQL = SQL & ",J400206 = ''"
                    SQL = SQL & ",J400207 = ''"
                    SQL = SQL & ",J400208 = ''"
                    SQL = SQL & ",J400209 = ''"

                    SQL = SQL & ",J400301 = ''"
                    SQL = SQL & ",J400302 = ''"
                    SQL = SQL & ",J400303 = ''"
                    SQL = SQL & ",J400304 = ''"
                    SQL = SQL & ",J400305 = ''"
                    SQL = SQL & ",J400306 = ''"
                    SQL = SQL & ",J400307 = ''"
                    SQL = SQL & ",J400308 = ''"
                    SQL = SQL & ",J400309 = ''"

                    SQL = SQL & ",J400401 = ''"
                    SQL = SQL & ",J400402 = ''"
                    SQL = SQL & ",J400403 = ''"
                    SQL = SQL & ",J400404 = ''"
                    SQL = SQL & ",J400405 = ''"
                    SQL = SQL & ",J400406 = ''"
                    SQL = SQL & ",J400407 = ''"
                    SQL = SQL & ",J400408 = ''"
                    SQL = SQL & ",J400409 = ''"

                    SQL = SQL & ",J404001 = ''"
                    SQL = SQL & ",J404002 = ''"
                    SQL = SQL & ",J404003 = ''"
                    SQL = SQL & ",J404004 = ''"
                    SQL = SQL & ",J404005 = ''"
                    SQL = SQL & ",J404006 = ''"
                    SQL = SQL & ",J404007 = ''"
                    SQL = SQL & ",J404008 = ''"
                    SQL = SQL & ",J404009 = ''"

                    SQL = SQL & ",J404101 =  " & 0
                    SQL = SQL & ",J404102 =  " & 0
                    SQL = SQL & ",J404103 =  " & 0
                    SQL = SQL & ",J404104 =  " & 0
                    SQL = SQL & ",J404105 =  " & 0
                    SQL = SQL & ",J404106 =  " & 0
                    SQL = SQL & ",J404107 =  " & 0
                    SQL = SQL & ",J404108 =  " & 0
                    SQL = SQL & ",J404109 =  " & 0

                    SQL = SQL & ",J404401 =  " & 0
                    SQL = SQL & ",J404402 =  " & 0
                    SQL = SQL & ",J404403 =  " & 0
                    SQL = SQL & ",J404404 =  " & 0
                    SQL = SQL & ",J404405 =  " & 0
                    SQL = SQL & ",J404406 =  " & 0
                    SQL = SQL & ",J404407 =  " & 0
                    SQL = SQL & ",J404408 =  " & 0
                    SQL = SQL & ",J404409 =  " & 0

                    SQL = SQL & ",J404501 =  " & 0
                    SQL = SQL & ",J404502 =  " & 0
                    SQL = SQL & ",J404503 =  " & 0
                    SQL = SQL & ",J404504 =  " & 0
                    SQL = SQL & ",J404505 =  " & 0
                    SQL = SQL & ",J404506 =  " & 0
                    SQL = SQL & ",J404507 =  " & 0
                    SQL = SQL & ",J404508 =  " & 0
                    SQL = SQL & ",J404509 =  " & 0

                    ' PKSEQ is appended unquoted as a numeric key, so each UPDATE targets only the
                    ' row just read.
                    SQL += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    'UPDATEを実行
                    _database.ExecuteSql(SQL)          'ＳＱＬ実行

                End While

            End If
            ' Also reached when the SELECT found no rows, so an empty selection counts as success.
            ret = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J06003更CL2 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when an UPDATE throws
            ' mid-loop.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Renumbers DIV in JISY07WK so that, within each HCD value, rows get 1, 2, 3 and so on in the
    ''' order fixed by the SELECT's ORDER BY. Every row in the table is touched, because the SELECT
    ''' has no WHERE clause.
    ''' </summary>
    Public Function J06003更ST() As Boolean

        Dim dbReader As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim SQL As String

        'テーブル読込
        SQL = "select "                                         'ＳＱＬ文の設定
        ' Of these columns, the loop reads back only tb1_HCD, for grouping, and tb1_CHKKEY, to key
        ' the UPDATE. J0041 and J0001 matter only through the ORDER BY.
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0040 as tb1_J0040"
        SQL = SQL & ",tb1.J0041 as tb1_J0041"
        SQL = SQL & ",tb1.J0044 as tb1_J0044"
        SQL = SQL & ",tb1.J0045 as tb1_J0045"

        SQL = SQL & " from JISY07WK as tb1"
        ' The sort order decides the numbering. Rows are grouped by ascending HCD, and within a
        ' group the highest J0041 comes first, with ties broken by ascending J0001. For example,
        ' two rows with HCD 5 and J0041 values 10 and 30 get DIV 2 and DIV 1 respectively.
        SQL = SQL & " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;"

        ' index_ is the running position inside the current HCD group, and hcd_ is the HCD of the
        ' previous row. Both start at 0 before the first Read.
        Dim index_ As Integer = 0
        Dim hcd_ As Integer = 0
        Try
            dbReader = _database.ExecuteSql2(SQL)          'ＳＱＬ実行

            '対象データがあればUPDATE
            If dbReader.HasRows Then

                While dbReader.Read()


                    ' A new HCD value restarts the count at 1; the same value adds 1. Rows with
                    ' HCDs 5, 5, 7 therefore get DIV 1, 2, 1. If the first row's HCD is 0 it
                    ' equals the initial hcd_, so the Else branch runs, but 0 + 1 still gives 1.
                    ' The reader value is an Object compared and assigned to an Integer through
                    ' implicit conversion.
                    If hcd_ <> dbReader("tb1_HCD") Then
                        hcd_ = dbReader("tb1_HCD")
                        index_ = 1
                    Else
                        index_ += 1
                    End If

                    ' Only DIV is changed. HCD, J0041 and J0001 are left alone, so the grouping
                    ' and order that produced the numbers are not disturbed.
                    SQL = "UPDATE JISY07WK SET "
                    SQL = SQL & " DIV = " & " " & index_.ToString()
                    ' Single quotes inside CHKKEY are doubled so the value stays inside the SQL
                    ' string literal. Every row sharing that CHKKEY gets the same DIV, so if keys
                    ' repeat, the number from the last matching row read wins.
                    SQL += " where CHKKEY =" & "'" & dbReader("tb1_CHKKEY").ToString().Replace("'", "''") & "'" & ";"

                    'UPDATEを実行
                    _database.ExecuteSql(SQL)          'ＳＱＬ実行

                End While


            End If
            ' Reached also when JISY07WK is empty, in which case nothing is updated and True is
            ' returned.
            ret = True
        Catch ex As Exception
            ' Same wrapping as in J06003更CL2: the method name is prefixed and the cause is kept as
            ' InnerException.
            Throw New Exception("J06003更ST " & ex.Message, ex)
        Finally
            ' Releases the reader whether the loop completed or an UPDATE threw.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        Return ret


    End Function

End Class
