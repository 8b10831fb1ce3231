' Runs three batch updates over database tables. Each public function opens a reader with
' _database.ExecuteSql2, loops over the rows it returns, and sends one UPDATE per row through
' _database.ExecuteSql. J06006更CL2 and J0600B更 pick their rows with the same filter, built from
' the class's FiscalYear, PrefectureNumber and InsurerNumber plus the gikbn1 argument. J06006更CL2
' blanks or zeroes a block of JISY07002B columns, J0600B更 recomputes seven derived columns of
' JISY07001C, and J06006更ST renumbers DIV within each HCD group of JISY07WK. Each function either
' returns True after its loop or throws an exception prefixed with its own name, and its reader is
' disposed on both paths.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.Common
Imports System.Web
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Clears the J300/J304/J400/J404 column families of each JISY07002B row selected by the shared
    ''' filter. The J30xx0x and J40xx0x text columns are set to '' and the J3041xx, J3044xx,
    ''' J3045xx, J4041xx, J4044xx and J4045xx columns are set to 0. The gikbn1 argument chooses
    ''' between a single insurer and every insurer flagged in 保険者マスタ.
    ''' </summary>
    Public Function J06006更CL2(ByVal gikbn1 As Integer) As Boolean
        Dim dr2 As OdbcDataReader = Nothing
        ' This False is only a default: every failure below is rethrown, so a caller never sees
        ' False, only True or an exception.
        J06006更CL2 = False

        Dim StrSql As String = ""
        ' Many columns are selected, but the loop reads only tb1_PKSEQ from each row, to key its
        ' UPDATE.
        StrSql = "select "
        StrSql &= " tb1.PKSEQ as tb1_PKSEQ"
        StrSql &= ",tb1.NENDO as tb1_NENDO"
        StrSql &= ",tb1.TUKI as tb1_TUKI"
        StrSql &= ",tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= ",tb1.DIV as tb1_DIV"
        StrSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        StrSql &= ",tb1.J300101 as tb1_J300101"
        StrSql &= ",tb1.J300102 as tb1_J300102"
        StrSql &= ",tb1.J300103 as tb1_J300103"
        StrSql &= ",tb1.J300104 as tb1_J300104"
        StrSql &= ",tb1.J300105 as tb1_J300105"
        StrSql &= ",tb1.J300106 as tb1_J300106"
        StrSql &= ",tb1.J300107 as tb1_J300107"
        StrSql &= ",tb1.J300108 as tb1_J300108"
        StrSql &= ",tb1.J300109 as tb1_J300109"
        StrSql &= ",tb1.J300201 as tb1_J300201"
        StrSql &= ",tb1.J300202 as tb1_J300202"
        StrSql &= ",tb1.J300203 as tb1_J300203"
        StrSql &= ",tb1.J300204 as tb1_J300204"
        StrSql &= ",tb1.J300205 as tb1_J300205"
        StrSql &= ",tb1.J300206 as tb1_J300206"
        StrSql &= ",tb1.J300207 as tb1_J300207"
        StrSql &= ",tb1.J300208 as tb1_J300208"
        StrSql &= ",tb1.J300209 as tb1_J300209"
        StrSql &= ",tb1.J300301 as tb1_J300301"
        StrSql &= ",tb1.J300302 as tb1_J300302"
        StrSql &= ",tb1.J300303 as tb1_J300303"
        StrSql &= ",tb1.J300304 as tb1_J300304"
        StrSql &= ",tb1.J300305 as tb1_J300305"
        StrSql &= ",tb1.J300306 as tb1_J300306"
        StrSql &= ",tb1.J300307 as tb1_J300307"
        StrSql &= ",tb1.J300308 as tb1_J300308"
        StrSql &= ",tb1.J300309 as tb1_J300309"
        StrSql &= ",tb1.J300401 as tb1_J300401"
        StrSql &= ",tb1.J300402 as tb1_J300402"
        StrSql &= ",tb1.J300403 as tb1_J300403"
        StrSql &= ",tb1.J300404 as tb1_J300404"
        StrSql &= ",tb1.J300405 as tb1_J300405"
        StrSql &= ",tb1.J300406 as tb1_J300406"
        StrSql &= ",tb1.J300407 as tb1_J300407"
        StrSql &= ",tb1.J300408 as tb1_J300408"
        StrSql &= ",tb1.J300409 as tb1_J300409"
        StrSql &= ",tb1.J304001 as tb1_J304001"
        StrSql &= ",tb1.J304002 as tb1_J304002"
        StrSql &= ",tb1.J304003 as tb1_J304003"
        StrSql &= ",tb1.J304004 as tb1_J304004"
        StrSql &= ",tb1.J304005 as tb1_J304005"
        StrSql &= ",tb1.J304006 as tb1_J304006"
        StrSql &= ",tb1.J304007 as tb1_J304007"
        StrSql &= ",tb1.J304008 as tb1_J304008"
        StrSql &= ",tb1.J304009 as tb1_J304009"
        StrSql &= ",tb1.J304101 as tb1_J304101"
        StrSql &= ",tb1.J304102 as tb1_J304102"
        StrSql &= ",tb1.J304103 as tb1_J304103"
        StrSql &= ",tb1.J304104 as tb1_J304104"
        StrSql &= ",tb1.J304105 as tb1_J304105"
        StrSql &= ",tb1.J304106 as tb1_J304106"
        StrSql &= ",tb1.J304107 as tb1_J304107"
        StrSql &= ",tb1.J304108 as tb1_J304108"
        StrSql &= ",tb1.J304109 as tb1_J304109"
        StrSql &= ",tb1.J304401 as tb1_J304401"
        StrSql &= ",tb1.J304402 as tb1_J304402"
        StrSql &= ",tb1.J304403 as tb1_J304403"
        StrSql &= ",tb1.J304404 as tb1_J304404"
        StrSql &= ",tb1.J304405 as tb1_J304405"
        StrSql &= ",tb1.J304406 as tb1_J304406"
        StrSql &= ",tb1.J304407 as tb1_J304407"
        StrSql &= ",tb1.J304408 as tb1_J304408"
        StrSql &= ",tb1.J304409 as tb1_J304409"
        StrSql &= ",tb1.J304501 as tb1_J304501"
        StrSql &= ",tb1.J304502 as tb1_J304502"
        StrSql &= ",tb1.J304503 as tb1_J304503"
        StrSql &= ",tb1.J304504 as tb1_J304504"
        StrSql &= ",tb1.J304505 as tb1_J304505"
        StrSql &= ",tb1.J304506 as tb1_J304506"
        StrSql &= ",tb1.J304507 as tb1_J304507"
        StrSql &= ",tb1.J304508 as tb1_J304508"
        StrSql &= ",tb1.J304509 as tb1_J304509"
        StrSql &= ",tb1.J400101 as tb1_J400101"
        StrSql &= ",tb1.J400102 as tb1_J400102"
        StrSql &= ",tb1.J400103 as tb1_J400103"
        StrSql &= ",tb1.J400104 as tb1_J400104"
        StrSql &= ",tb1.J400105 as tb1_J400105"
        StrSql &= ",tb1.J400106 as tb1_J400106"
        StrSql &= ",tb1.J400107 as tb1_J400107"
        StrSql &= ",tb1.J400108 as tb1_J400108"
        StrSql &= ",tb1.J400109 as tb1_J400109"
        StrSql &= ",tb1.J400201 as tb1_J400201"
        StrSql &= ",tb1.J400202 as tb1_J400202"
        StrSql &= ",tb1.J400203 as tb1_J400203"
        StrSql &= ",tb1.J400204 as tb1_J400204"
        StrSql &= ",tb1.J400205 as tb1_J400205"
        StrSql &= ",tb1.J400206 as tb1_J400206"
        StrSql &= ",tb1.J400207 as tb1_J400207"
        StrSql &= ",tb1.J400208 as tb1_J400208"
        StrSql &= ",tb1.J400209 as tb1_J400209"
        StrSql &= ",tb1.J400301 as tb1_J400301"
        StrSql &= ",tb1.J400302 as tb1_J400302"
        StrSql &= ",tb1.J400303 as tb1_J400303"
        StrSql &= ",tb1.J400304 as tb1_J400304"
        StrSql &= ",tb1.J400305 as tb1_J400305"
        StrSql &= ",tb1.J400306 as tb1_J400306"
        StrSql &= ",tb1.J400307 as tb1_J400307"
        StrSql &= ",tb1.J400308 as tb1_J400308"
        StrSql &= ",tb1.J400309 as tb1_J400309"
        StrSql &= ",tb1.J400401 as tb1_J400401"
        StrSql &= ",tb1.J400402 as tb1_J400402"
        StrSql &= ",tb1.J400403 as tb1_J400403"
        StrSql &= ",tb1.J400404 as tb1_J400404"
        StrSql &= ",tb1.J400405 as tb1_J400405"
        StrSql &= ",tb1.J400406 as tb1_J400406"
        StrSql &= ",tb1.J400407 as tb1_J400407"
        StrSql &= ",tb1.J400408 as tb1_J400408"
        StrSql &= ",tb1.J400409 as tb1_J400409"
        StrSql &= ",tb1.J404001 as tb1_J404001"
        StrSql &= ",tb1.J404002 as tb1_J404002"
        StrSql &= ",tb1.J404003 as tb1_J404003"
        StrSql &= ",tb1.J404004 as tb1_J404004"
        StrSql &= ",tb1.J404005 as tb1_J404005"
        StrSql &= ",tb1.J404006 as tb1_J404006"
        StrSql &= ",tb1.J404007 as tb1_J404007"
        StrSql &= ",tb1.J404008 as tb1_J404008"
        StrSql &= ",tb1.J404009 as tb1_J404009"
        StrSql &= ",tb1.J404101 as tb1_J404101"
        StrSql &= ",tb1.J404102 as tb1_J404102"
        StrSql &= ",tb1.J404103 as tb1_J404103"
        StrSql &= ",tb1.J404104 as tb1_J404104"
        StrSql &= ",tb1.J404105 as tb1_J404105"
        StrSql &= ",tb1.J404106 as tb1_J404106"
        StrSql &= ",tb1.J404107 as tb1_J404107"
        StrSql &= ",tb1.J404108 as tb1_J404108"
        StrSql &= ",tb1.J404109 as tb1_J404109"
        StrSql &= ",tb1.J404401 as tb1_J404401"
        StrSql &= ",tb1.J404402 as tb1_J404402"
        StrSql &= ",tb1.J404403 as tb1_J404403"
        StrSql &= ",tb1.J404404 as tb1_J404404"
        StrSql &= ",tb1.J404405 as tb1_J404405"
        StrSql &= ",tb1.J404406 as tb1_J404406"
        StrSql &= ",tb1.J404407 as tb1_J404407"
        StrSql &= ",tb1.J404408 as tb1_J404408"
        StrSql &= ",tb1.J404409 as tb1_J404409"
        StrSql &= ",tb1.J404501 as tb1_J404501"
        StrSql &= ",tb1.J404502 as tb1_J404502"
        StrSql &= ",tb1.J404503 as tb1_J404503"
        StrSql &= ",tb1.J404504 as tb1_J404504"
        StrSql &= ",tb1.J404505 as tb1_J404505"
        StrSql &= ",tb1.J404506 as tb1_J404506"
        StrSql &= ",tb1.J404507 as tb1_J404507"
        StrSql &= ",tb1.J404508 as tb1_J404508"
        StrSql &= ",tb1.J404509 as tb1_J404509"
        StrSql &= " from JISY07002B as tb1"
        ' The values are concatenated into the SQL text. FiscalYear is quoted and the other values
        ' are not, and gikbn1 becomes a literal, so each branch reduces to a constant test. With
        ' gikbn1 = 0 the text reads "0 = 0", and rows match only when tb1.HCD equals
        ' InsurerNumber. With gikbn1 = 1, rows match when the 保険者マスタ entry with the same TCD and
        ' HCD has SEL = 1. Any other gikbn1 value matches no rows, so nothing is updated and the
        ' function still returns True. HCD must also fall between 1 and 299.
        StrSql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and " & " tb1.HCD between 001 and 299 "
        Try
            dr2 = _database.ExecuteSql2(StrSql)
            ' An empty result skips the loop entirely and still counts as success.
            If dr2.HasRows Then
                Dim updateSql As String
                While dr2.Read
                    ' The statement is rebuilt from scratch for every row. Only the WHERE part
                    ' differs between rows, because every value it sets is a constant.
                    updateSql = "UPDATE JISY07002B SET "
                    updateSql &= " J300101 = ''"
                    updateSql &= ",J300102 = ''"
                    updateSql &= ",J300103 = ''"
                    updateSql &= ",J300104 = ''"
                    updateSql &= ",J300105 = ''"
                    updateSql &= ",J300106 = ''"
                    updateSql &= ",J300107 = ''"
                    updateSql &= ",J300108 = ''"
                    updateSql &= ",J300109 = ''"
                    updateSql &= ",J300201 = ''"
                    updateSql &= ",J300202 = ''"
                    updateSql &= ",J300203 = ''"
                    updateSql &= ",J300204 = ''"
                    updateSql &= ",J300205 = ''"
                    updateSql &= ",J300206 = ''"
                    updateSql &= ",J300207 = ''"
                    updateSql &= ",J300208 = ''"
                    updateSql &= ",J300209 = ''"
                    updateSql &= ",J300301 = ''"
                    updateSql &= ",J300302 = ''"
                    updateSql &= ",J300303 = ''"
                    updateSql &= ",J300304 = ''"
                    updateSql &= ",J300305 = ''"
                    updateSql &= ",J300306 = ''"
                    updateSql &= ",J300307 = ''"
                    updateSql &= ",J300308 = ''"
                    updateSql &= ",J300309 = ''"
                    updateSql &= ",J300401 = ''"
                    updateSql &= ",J300402 = ''"
                    updateSql &= ",J300403 = ''"
                    updateSql &= ",J300404 = ''"
                    updateSql &= ",J300405 = ''"
                    updateSql &= ",J300406 = ''"
                    updateSql &= ",J300407 = ''"
                    updateSql &= ",J300408 = ''"
                    updateSql &= ",J300409 = ''"
                    updateSql &= ",J304001 = ''"
                    updateSql &= ",J304002 = ''"
                    updateSql &= ",J304003 = ''"
                    updateSql &= ",J304004 = ''"
                    updateSql &= ",J304005 = ''"
                    updateSql &= ",J304006 = ''"
                    updateSql &= ",J304007 = ''"
                    updateSql &= ",J304008 = ''"
                    updateSql &= ",J304009 = ''"
                    ' Concatenating the integer 0 appends the text "0", so these columns get a
                    ' numeric zero rather than the empty string used for the columns above.
                    updateSql &= ",J304101 =  " & 0
                    updateSql &= ",J304102 =  " & 0
                    updateSql &= ",J304103 =  " & 0
                    updateSql &= ",J304104 =  " & 0
                    updateSql &= ",J304105 =  " & 0
                    updateSql &= ",J304106 =  " & 0
                    updateSql &= ",J304107 =  " & 0
                    updateSql &= ",J304108 =  " & 0
                    updateSql &= ",J304109 =  " & 0
                    updateSql &= ",J304401 =  " & 0
                    updateSql &= ",J304402 =  " & 0
                    updateSql &= ",J304403 =  " & 0
                    updateSql &= ",J304404 =  " & 0
                    updateSql &= ",J304405 =  " & 0
                    updateSql &= ",J304406 =  " & 0
                    updateSql &= ",J304407 =  " & 0
                    updateSql &= ",J304408 =  " & 0
                    updateSql &= ",J304409 =  " & 0
                    updateSql &= ",J304501 =  " & 0
                    updateSql &= ",J304502 =  " & 0
                    updateSql &= ",J304503 =  " & 0
                    updateSql &= ",J304504 =  " & 0
                    updateSql &= ",J304505 =  " & 0
                    updateSql &= ",J304506 =  " & 0
                    updateSql &= ",J304507 =  " & 0
                    updateSql &= ",J304508 =  " & 0
                    updateSql &= ",J304509 =  " & 0
                    ' The J400 family mirrors the J300 family above: the same sub-numbers 01–09
                    ' within groups 01–04 are all set to ''.
                    updateSql &= ",J400101 = ''"
                    updateSql &= ",J400102 = ''"
                    updateSql &= ",J400103 = ''"
                    updateSql &= ",J400104 = ''"
                    updateSql &= ",J400105 = ''"
                    updateSql &= ",J400106 = ''"
                    updateSql &= ",J400107 = ''"
                    updateSql &= ",J400108 = ''"
                    updateSql &= ",J400109 = ''"
                    updateSql &= ",J400201 = ''"
                    updateSql &= ",J400202 = ''"
                    updateSql &= ",J400203 = ''"
                    updateSql &= ",J400204 = ''"
                    updateSql &= ",J400205 = ''"
                    updateSql &= ",J400206 = ''"
                    updateSql &= ",J400207 = ''"
                    updateSql &= ",J400208 = ''"
                    updateSql &= ",J400209 = ''"
                    updateSql &= ",J400301 = ''"
                    updateSql &= ",J400302 = ''"
                    updateSql &= ",J400303 = ''"
                    updateSql &= ",J400304 = ''"
                    updateSql &= ",J400305 = ''"
                    updateSql &= ",J400306 = ''"
                    updateSql &= ",J400307 = ''"
                    updateSql &= ",J400308 = ''"
                    updateSql &= ",J400309 = ''"
                    updateSql &= ",J400401 = ''"
                    updateSql &= ",J400402 = ''"
                    updateSql &= ",J400403 = ''"
                    updateSql &= ",J400404 = ''"
                    updateSql &= ",J400405 = ''"
                    updateSql &= ",J400406 = ''"
                    updateSql &= ",J400407 = ''"
                    updateSql &= ",J400408 = ''"
                    updateSql &= ",J400409 = ''"
                    ' J4040xx is cleared to '' like J3040xx, while the J4041xx, J4044xx and
                    ' J4045xx groups below are zeroed, matching the J304 pattern.
                    updateSql &= ",J404001 = ''"
                    updateSql &= ",J404002 = ''"
                    updateSql &= ",J404003 = ''"
                    updateSql &= ",J404004 = ''"
                    updateSql &= ",J404005 = ''"
                    updateSql &= ",J404006 = ''"
                    updateSql &= ",J404007 = ''"
                    updateSql &= ",J404008 = ''"
                    updateSql &= ",J404009 = ''"
                    updateSql &= ",J404101 =  " & 0
                    updateSql &= ",J404102 =  " & 0
                    updateSql &= ",J404103 =  " & 0
                    updateSql &= ",J404104 =  " & 0
                    updateSql &= ",J404105 =  " & 0
                    updateSql &= ",J404106 =  " & 0
                    updateSql &= ",J404107 =  " & 0
                    updateSql &= ",J404108 =  " & 0
                    updateSql &= ",J404109 =  " & 0
                    updateSql &= ",J404401 =  " & 0
                    updateSql &= ",J404402 =  " & 0
                    updateSql &= ",J404403 =  " & 0
                    updateSql &= ",J404404 =  " & 0
                    updateSql &= ",J404405 =  " & 0
                    updateSql &= ",J404406 =  " & 0
                    updateSql &= ",J404407 =  " & 0
                    updateSql &= ",J404408 =  " & 0
                    updateSql &= ",J404409 =  " & 0
                    updateSql &= ",J404501 =  " & 0
                    updateSql &= ",J404502 =  " & 0
                    updateSql &= ",J404503 =  " & 0
                    updateSql &= ",J404504 =  " & 0
                    updateSql &= ",J404505 =  " & 0
                    updateSql &= ",J404506 =  " & 0
                    updateSql &= ",J404507 =  " & 0
                    updateSql &= ",J404508 =  " & 0
                    updateSql &= ",J404509 =  " & 0
                    ' PKSEQ is inserted without quotes, so the statement relies on it being a
                    ' numeric key. Each UPDATE touches only the row that was just read.
                    updateSql += " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"
                    ' One statement runs per row, and no transaction is opened in this method. If
                    ' a later row fails, the rows already updated are not rolled back here.
                    _database.ExecuteSql(updateSql)
                End While
            End If
            J06006更CL2 = True
        Catch ex As Exception
            ' The inner exception is kept, and the method name is prefixed so the caller can tell
            ' which batch step failed.
            Throw New Exception("J06006更CL2 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw, so its resources are
            ' released even when an UPDATE fails.
            If dr2 IsNot Nothing Then dr2.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Numbers the rows of JISY07WK within each HCD, writing 1, 2, 3… into DIV. The order is HCD
    ''' ascending, then J0041 descending, then J0001 ascending. For example, rows read with HCD 101,
    ''' 101, 102 receive DIV 1, 2, 1. There is no WHERE clause, so every row in the table is
    ''' renumbered.
    ''' </summary>
    Public Function J06006更ST() As Boolean
        Dim dr2 As OdbcDataReader = Nothing
        J06006更ST = False

        Dim StrSql As String = ""
        StrSql = "select "
        ' Of these columns, only HCD and CHKKEY are read in the loop. The others play no part in
        ' the numbering beyond the ORDER BY.
        StrSql &= " tb1.NENDO as tb1_NENDO"
        StrSql &= ",tb1.TUKI as tb1_TUKI"
        StrSql &= ",tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= ",tb1.DIV as tb1_DIV"
        StrSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        StrSql &= ",tb1.J0001 as tb1_J0001"
        StrSql &= ",tb1.J0002 as tb1_J0002"
        StrSql &= ",tb1.J0003 as tb1_J0003"
        StrSql &= ",tb1.J0004 as tb1_J0004"
        StrSql &= ",tb1.J0040 as tb1_J0040"
        StrSql &= ",tb1.J0041 as tb1_J0041"
        StrSql &= ",tb1.J0042 as tb1_J0042"
        StrSql &= ",tb1.J0044 as tb1_J0044"
        StrSql &= ",tb1.J0045 as tb1_J0045"
        StrSql &= " from JISY07WK as tb1"
        ' The ORDER BY decides the numbering. It keeps equal HCD values adjacent, so the
        ' group-change test below sees each HCD as one run. Within a run, it sets which row gets
        ' 1, which gets 2, and so on.
        StrSql &= " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;"
        Dim updateSql As String
        ' Div holds the sequence number of the current row within its HCD run, and befor_hcd holds
        ' the HCD of the previous row.
        Dim Div As Integer = 0
        ' Starting at 0 still works when the first HCD happens to be 0: the Else branch then
        ' raises Div from 0 to 1, the same value a group change would set.
        Dim befor_hcd As Integer = 0
        Try
            dr2 = _database.ExecuteSql2(StrSql)
            If dr2.HasRows Then
                While dr2.Read
                    ' A new HCD restarts the counter at 1 and records that HCD. A repeated HCD
                    ' takes the next number.
                    If befor_hcd <> dr2("tb1_HCD") Then '保険者が変わった
                        befor_hcd = dr2("tb1_HCD")
                        Div = 1
                    Else
                        Div += 1
                    End If
                    updateSql = "UPDATE JISY07WK SET "
                    updateSql += " DIV =  " & Div.ToString
                    ' The row is located by CHKKEY, with any single quote doubled so the literal
                    ' stays intact. If several rows share a CHKKEY, each UPDATE rewrites all of
                    ' them. They all end with the DIV computed for the last of them in read order.
                    updateSql += " where CHKKEY ='" & dr2("tb1_CHKKEY").ToString().Replace("'", "''") & "';"
                    _database.ExecuteSql(updateSql)
                End While
            End If
            ' Like the other functions, this one reaches True only after every row has been
            ' updated. Any failure is rethrown below instead of returning False.
            J06006更ST = True
        Catch ex As Exception
            ' The original exception is passed as the inner exception, and its message is prefixed
            ' with this method's name.
            Throw New Exception("J06006更ST " & ex.Message, ex)
        Finally
            If dr2 IsNot Nothing Then dr2.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Recomputes seven derived columns of each JISY07001C row selected by the same filter as
    ''' J06006更CL2, with gikbn1 choosing between a single insurer and the insurers flagged in
    ''' 保険者マスタ. J5225 becomes a difference and the other six become sums of two source columns each.
    ''' The new values are computed in Visual Basic from the row just read and written back by
    ''' PKSEQ.
    ''' </summary>
    Public Function J0600B更(ByVal gikbn1 As Integer) As Boolean
        Dim dr2 As OdbcDataReader = Nothing
        J0600B更 = False

        Dim StrSql As String = ""
        StrSql = "select "
        StrSql &= " tb1.PKSEQ as tb1_PKSEQ"
        StrSql &= ",tb1.NENDO as tb1_NENDO"
        StrSql &= ",tb1.TUKI as tb1_TUKI"
        StrSql &= ",tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= ",tb1.DIV as tb1_DIV"
        StrSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' The derived columns J5225, J5264, J5214, J5323, J5333, J5303 and J5313 are selected too,
        ' but their current values are never read. They are simply overwritten.
        StrSql &= ",tb1.J5222 as tb1_J5222"
        StrSql &= ",tb1.J5223 as tb1_J5223"
        StrSql &= ",tb1.J5225 as tb1_J5225"
        StrSql &= ",tb1.J5241 as tb1_J5241"
        StrSql &= ",tb1.J5252 as tb1_J5252"
        StrSql &= ",tb1.J5264 as tb1_J5264"
        StrSql &= ",tb1.J5211 as tb1_J5211"
        StrSql &= ",tb1.J5212 as tb1_J5212"
        StrSql &= ",tb1.J5214 as tb1_J5214"
        StrSql &= ",tb1.J5321 as tb1_J5321"
        StrSql &= ",tb1.J5322 as tb1_J5322"
        StrSql &= ",tb1.J5323 as tb1_J5323"
        StrSql &= ",tb1.J5331 as tb1_J5331"
        StrSql &= ",tb1.J5332 as tb1_J5332"
        StrSql &= ",tb1.J5333 as tb1_J5333"
        StrSql &= ",tb1.J5301 as tb1_J5301"
        StrSql &= ",tb1.J5302 as tb1_J5302"
        StrSql &= ",tb1.J5303 as tb1_J5303"
        StrSql &= ",tb1.J5311 as tb1_J5311"
        StrSql &= ",tb1.J5312 as tb1_J5312"
        StrSql &= ",tb1.J5313 as tb1_J5313"
        StrSql &= " from JISY07001C as tb1"
        ' The filter is the same as in J06006更CL2. gikbn1 = 0 limits rows to InsurerNumber, gikbn1
        ' = 1 limits them to insurers whose 保険者マスタ SEL is 1, any other value matches nothing, and
        ' HCD must lie between 1 and 299.
        StrSql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and " & " tb1.HCD between 001 and 299 "
        Try
            dr2 = _database.ExecuteSql2(StrSql)
            If dr2.HasRows Then
                Dim updateSql As String
                While dr2.Read
                    ' Each source value is converted to Decimal. A NULL column arrives as DBNull
                    ' and fails this conversion, which ends the whole batch through the Catch
                    ' below.
                    Dim J5222 As Decimal = dr2("tb1_J5222")
                    Dim J5223 As Decimal = dr2("tb1_J5223")
                    Dim J5241 As Decimal = dr2("tb1_J5241")
                    Dim J5252 As Decimal = dr2("tb1_J5252")
                    Dim J5211 As Decimal = dr2("tb1_J5211")
                    Dim J5212 As Decimal = dr2("tb1_J5212")
                    Dim J5321 As Decimal = dr2("tb1_J5321")
                    Dim J5322 As Decimal = dr2("tb1_J5322")
                    Dim J5331 As Decimal = dr2("tb1_J5331")
                    Dim J5332 As Decimal = dr2("tb1_J5332")
                    Dim J5301 As Decimal = dr2("tb1_J5301")
                    Dim J5302 As Decimal = dr2("tb1_J5302")
                    Dim J5311 As Decimal = dr2("tb1_J5311")
                    Dim J5312 As Decimal = dr2("tb1_J5312")

                    ' The computed Decimals are turned into text by concatenation and placed
                    ' unquoted in the statement.
                    updateSql = "UPDATE JISY07001C SET "
                    ' This is the only difference, taken in the order J5222 minus J5223. For
                    ' example, J5222 = 500 and J5223 = 120 give J5225 = 380, and J5222 = 100 with
                    ' J5223 = 250 gives a negative J5225 of -150.
                    updateSql += " J5225 =  " & (J5222 - J5223)
                    ' Each remaining pair adds two columns. For example, J5241 = 30 and J5252 = 12
                    ' give J5264 = 42.
                    updateSql += ",J5264 =  " & (J5241 + J5252)
                    updateSql += ",J5214 =  " & (J5211 + J5212)
                    updateSql += ",J5323 =  " & (J5321 + J5322)
                    updateSql += ",J5333 =  " & (J5331 + J5332)
                    updateSql += ",J5303 =  " & (J5301 + J5302)
                    updateSql += ",J5313 =  " & (J5311 + J5312)
                    ' PKSEQ keys the update to the single row that supplied the values. It is
                    ' inserted unquoted, as in J06006更CL2.
                    updateSql += " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"
                    ' Every row gets its own statement, with no transaction opened in this method.
                    ' Rows updated before a failure keep their new totals here.
                    _database.ExecuteSql(updateSql)
                End While
            End If
            J0600B更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the cause is kept as the inner
            ' exception.
            Throw New Exception("J0600B更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on error alike.
            If dr2 IsNot Nothing Then dr2.Dispose()
        End Try
    End Function
End Class
