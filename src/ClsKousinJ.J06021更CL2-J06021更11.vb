' Two routines reset and rebuild claim data for the current fiscal year and prefecture, covering
' either one insurer or every insurer whose master record has SEL = 1, as chosen by the gikbn1
' flag. J06021更CL2 finds the JISY07022 rows with DIV 0 for insurer numbers 300 to 887 and sends
' one UPDATE per row, keyed on PKSEQ, that clears the J30 and J40 item columns to empty strings or
' zero. J06021更11 empties the work table JISY07WK and refills it from JISY09F11 rows with DIV 1 to
' 30, combining each row's amounts with those of its companion row at DIV + 30. Both build SQL
' text by concatenation, read rows through an OdbcDataReader from _database.ExecuteSql2 and write
' each row through _database.ExecuteSql. Option Strict Off lets reader values, typed Object, be
' concatenated and, in J06021更11, added and subtracted without casts.
Option Strict Off
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '現在のデータを更新CL　（仮請求）
    Function J06021更CL2(ByVal gikbn1 As Integer) As Boolean

        ' Returns True once every matching row has been updated, including when no row matches.
        ' Any failure in the query or in an update is rethrown with the method name prefixed, so a
        ' normal return never yields False.
        Dim reader As OdbcDataReader = Nothing
        J06021更CL2 = False
        Dim strSQL As String
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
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
        strSQL = strSQL & ",tb1.J400101 as tb1_J400101"
        strSQL = strSQL & ",tb1.J400102 as tb1_J400102"
        strSQL = strSQL & ",tb1.J400103 as tb1_J400103"
        strSQL = strSQL & ",tb1.J400104 as tb1_J400104"
        strSQL = strSQL & ",tb1.J400105 as tb1_J400105"
        strSQL = strSQL & ",tb1.J400106 as tb1_J400106"
        strSQL = strSQL & ",tb1.J400107 as tb1_J400107"
        strSQL = strSQL & ",tb1.J400201 as tb1_J400201"
        strSQL = strSQL & ",tb1.J400202 as tb1_J400202"
        strSQL = strSQL & ",tb1.J400203 as tb1_J400203"
        strSQL = strSQL & ",tb1.J400204 as tb1_J400204"
        strSQL = strSQL & ",tb1.J400205 as tb1_J400205"
        strSQL = strSQL & ",tb1.J400206 as tb1_J400206"
        strSQL = strSQL & ",tb1.J400207 as tb1_J400207"
        strSQL = strSQL & ",tb1.J400301 as tb1_J400301"
        strSQL = strSQL & ",tb1.J400302 as tb1_J400302"
        strSQL = strSQL & ",tb1.J400303 as tb1_J400303"
        strSQL = strSQL & ",tb1.J400304 as tb1_J400304"
        strSQL = strSQL & ",tb1.J400305 as tb1_J400305"
        strSQL = strSQL & ",tb1.J400306 as tb1_J400306"
        strSQL = strSQL & ",tb1.J400307 as tb1_J400307"
        strSQL = strSQL & ",tb1.J400401 as tb1_J400401"
        strSQL = strSQL & ",tb1.J400402 as tb1_J400402"
        strSQL = strSQL & ",tb1.J400403 as tb1_J400403"
        strSQL = strSQL & ",tb1.J400404 as tb1_J400404"
        strSQL = strSQL & ",tb1.J400405 as tb1_J400405"
        strSQL = strSQL & ",tb1.J400406 as tb1_J400406"
        strSQL = strSQL & ",tb1.J400407 as tb1_J400407"
        strSQL = strSQL & ",tb1.J404001 as tb1_J404001"
        strSQL = strSQL & ",tb1.J404002 as tb1_J404002"
        strSQL = strSQL & ",tb1.J404003 as tb1_J404003"
        strSQL = strSQL & ",tb1.J404004 as tb1_J404004"
        strSQL = strSQL & ",tb1.J404005 as tb1_J404005"
        strSQL = strSQL & ",tb1.J404006 as tb1_J404006"
        strSQL = strSQL & ",tb1.J404007 as tb1_J404007"
        strSQL = strSQL & ",tb1.J404101 as tb1_J404101"
        strSQL = strSQL & ",tb1.J404102 as tb1_J404102"
        strSQL = strSQL & ",tb1.J404103 as tb1_J404103"
        strSQL = strSQL & ",tb1.J404104 as tb1_J404104"
        strSQL = strSQL & ",tb1.J404105 as tb1_J404105"
        strSQL = strSQL & ",tb1.J404106 as tb1_J404106"
        strSQL = strSQL & ",tb1.J404107 as tb1_J404107"
        strSQL = strSQL & ",tb1.J404401 as tb1_J404401"
        strSQL = strSQL & ",tb1.J404402 as tb1_J404402"
        strSQL = strSQL & ",tb1.J404403 as tb1_J404403"
        strSQL = strSQL & ",tb1.J404404 as tb1_J404404"
        strSQL = strSQL & ",tb1.J404405 as tb1_J404405"
        strSQL = strSQL & ",tb1.J404406 as tb1_J404406"
        strSQL = strSQL & ",tb1.J404407 as tb1_J404407"
        strSQL = strSQL & ",tb1.J404501 as tb1_J404501"
        strSQL = strSQL & ",tb1.J404502 as tb1_J404502"
        strSQL = strSQL & ",tb1.J404503 as tb1_J404503"
        strSQL = strSQL & ",tb1.J404504 as tb1_J404504"
        strSQL = strSQL & ",tb1.J404505 as tb1_J404505"
        strSQL = strSQL & ",tb1.J404506 as tb1_J404506"
        strSQL = strSQL & ",tb1.J404507 as tb1_J404507"
        strSQL = strSQL & " from JISY07022 as tb1"
        ' The fiscal year is quoted as text, while the prefecture and insurer numbers are inserted
        ' as bare numbers.
        strSQL = strSQL & " " & " where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL = strSQL & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so each branch of the OR reduces to a
        ' constant test. With gikbn1 = 0 the text reads "(tb1.HCD = InsurerNumber and 0 = 0) or
        ' (... and 0= 1)", which keeps only the current insurer. With gikbn1 = 1 it keeps every
        ' insurer whose 保険者マスタ row has SEL = 1. Any other value makes both branches false, so
        ' nothing is selected, yet the method still returns True.
        strSQL = strSQL & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString
        strSQL = strSQL & " " & " and   " & gikbn1.ToString & " = 0)"
        strSQL = strSQL & " " & "or ( "
        ' The subquery is correlated on tb1's TCD and HCD. If no master row exists it yields NULL,
        ' which never equals 1, so that insurer is skipped when gikbn1 = 1.
        strSQL = strSQL & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL = strSQL & " " & "and  HCD = tb1.HCD)"
        strSQL = strSQL & " " & " = 1"
        strSQL = strSQL & " " & " and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive, so insurer numbers 300 and 887 are both included.
        strSQL = strSQL & " " & " and  tb1.HCD between 300 and 887"
        ' 00 is a numeric literal equal to 0, so only the DIV 0 rows are touched; J06021更11 reads
        ' DIV 1 to 30 instead.
        strSQL = strSQL & " " & " and  tb1.DIV = 00 "

        Try
            ' ExecuteSql2 returns an open reader over the selection. It is held in reader so that
            ' the Finally block can dispose it whatever happens.
            reader = _database.ExecuteSql2(strSQL)
            ' With no rows the loop is skipped and the method still reports success.
            If reader.HasRows = True Then
                While reader.Read = True
                    Dim strsql2 As String
                    ' Each row gets its own UPDATE statement, sent while the reader is still
                    ' positioned on that row.
                    strsql2 = "UPDATE JISY07022 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read.
                    ' Text values pass through SqlText before being quoted, while TCD, HCD and DIV
                    ' are inserted unquoted.
                    strsql2 += " NENDO =  '" & SqlText(reader("tb1_NENDO")) & "'"
                    strsql2 += "," & "TCD =  " & reader("tb1_TCD")
                    strsql2 += "," & "HCD =  " & reader("tb1_HCD")
                    strsql2 += "," & "DIV =  " & reader("tb1_DIV")
                    strsql2 += "," & "CHKKEY =  '" & SqlText(reader("tb1_CHKKEY")) & "'"
                    ' Text item columns in the J3000xx and J3040xx groups are cleared to empty
                    ' strings rather than to NULL.
                    strsql2 += "," & "J300101 =  ''"
                    strsql2 += "," & "J300102 =  ''"
                    strsql2 += "," & "J300103 =  ''"
                    strsql2 += "," & "J300104 =  ''"
                    strsql2 += "," & "J300105 =  ''"
                    strsql2 += "," & "J300106 =  ''"
                    strsql2 += "," & "J300107 =  ''"
                    strsql2 += "," & "J300201 =  ''"
                    strsql2 += "," & "J300202 =  ''"
                    strsql2 += "," & "J300203 =  ''"
                    strsql2 += "," & "J300204 =  ''"
                    strsql2 += "," & "J300205 =  ''"
                    strsql2 += "," & "J300206 =  ''"
                    strsql2 += "," & "J300207 =  ''"
                    strsql2 += "," & "J300301 =  ''"
                    strsql2 += "," & "J300302 =  ''"
                    strsql2 += "," & "J300303 =  ''"
                    strsql2 += "," & "J300304 =  ''"
                    strsql2 += "," & "J300305 =  ''"
                    strsql2 += "," & "J300306 =  ''"
                    strsql2 += "," & "J300307 =  ''"
                    strsql2 += "," & "J300401 =  ''"
                    strsql2 += "," & "J300402 =  ''"
                    strsql2 += "," & "J300403 =  ''"
                    strsql2 += "," & "J300404 =  ''"
                    strsql2 += "," & "J300405 =  ''"
                    strsql2 += "," & "J300406 =  ''"
                    strsql2 += "," & "J300407 =  ''"
                    strsql2 += "," & "J304001 =  ''"
                    strsql2 += "," & "J304002 =  ''"
                    strsql2 += "," & "J304003 =  ''"
                    strsql2 += "," & "J304004 =  ''"
                    strsql2 += "," & "J304005 =  ''"
                    strsql2 += "," & "J304006 =  ''"
                    strsql2 += "," & "J304007 =  ''"
                    ' The J3041xx, J3044xx and J3045xx columns are numeric. Here & 0 appends the
                    ' digit, giving text such as "J304101 =  0".
                    strsql2 += "," & "J304101 =  " & 0
                    strsql2 += "," & "J304102 =  " & 0
                    strsql2 += "," & "J304103 =  " & 0
                    strsql2 += "," & "J304104 =  " & 0
                    strsql2 += "," & "J304105 =  " & 0
                    strsql2 += "," & "J304106 =  " & 0
                    strsql2 += "," & "J304107 =  " & 0
                    strsql2 += "," & "J304401 =  " & 0
                    strsql2 += "," & "J304402 =  " & 0
                    strsql2 += "," & "J304403 =  " & 0
                    strsql2 += "," & "J304404 =  " & 0
                    strsql2 += "," & "J304405 =  " & 0
                    strsql2 += "," & "J304406 =  " & 0
                    strsql2 += "," & "J304407 =  " & 0
                    strsql2 += "," & "J304501 =  " & 0
                    strsql2 += "," & "J304502 =  " & 0
                    strsql2 += "," & "J304503 =  " & 0
                    strsql2 += "," & "J304504 =  " & 0
                    strsql2 += "," & "J304505 =  " & 0
                    strsql2 += "," & "J304506 =  " & 0
                    strsql2 += "," & "J304507 =  " & 0
                    ' The J40 groups follow the same column pattern as the J30 groups and are
                    ' cleared the same way, with text columns set to empty strings.
                    strsql2 += "," & "J400101 =  ''"
                    strsql2 += "," & "J400102 =  ''"
                    strsql2 += "," & "J400103 =  ''"
                    strsql2 += "," & "J400104 =  ''"
                    strsql2 += "," & "J400105 =  ''"
                    strsql2 += "," & "J400106 =  ''"
                    strsql2 += "," & "J400107 =  ''"
                    strsql2 += "," & "J400201 =  ''"
                    strsql2 += "," & "J400202 =  ''"
                    strsql2 += "," & "J400203 =  ''"
                    strsql2 += "," & "J400204 =  ''"
                    strsql2 += "," & "J400205 =  ''"
                    strsql2 += "," & "J400206 =  ''"
                    strsql2 += "," & "J400207 =  ''"
                    strsql2 += "," & "J400301 =  ''"
                    strsql2 += "," & "J400302 =  ''"
                    strsql2 += "," & "J400303 =  ''"
                    strsql2 += "," & "J400304 =  ''"
                    strsql2 += "," & "J400305 =  ''"
                    strsql2 += "," & "J400306 =  ''"
                    strsql2 += "," & "J400307 =  ''"
                    strsql2 += "," & "J400401 =  ''"
                    strsql2 += "," & "J400402 =  ''"
                    strsql2 += "," & "J400403 =  ''"
                    strsql2 += "," & "J400404 =  ''"
                    strsql2 += "," & "J400405 =  ''"
                    strsql2 += "," & "J400406 =  ''"
                    strsql2 += "," & "J400407 =  ''"
                    strsql2 += "," & "J404001 =  ''"
                    strsql2 += "," & "J404002 =  ''"
                    strsql2 += "," & "J404003 =  ''"
                    strsql2 += "," & "J404004 =  ''"
                    strsql2 += "," & "J404005 =  ''"
                    strsql2 += "," & "J404006 =  ''"
                    strsql2 += "," & "J404007 =  ''"
                    ' As in the J30 block, the J4041xx, J4044xx and J4045xx columns take 0 instead
                    ' of an empty string.
                    strsql2 += "," & "J404101 =  " & 0
                    strsql2 += "," & "J404102 =  " & 0
                    strsql2 += "," & "J404103 =  " & 0
                    strsql2 += "," & "J404104 =  " & 0
                    strsql2 += "," & "J404105 =  " & 0
                    strsql2 += "," & "J404106 =  " & 0
                    strsql2 += "," & "J404107 =  " & 0
                    strsql2 += "," & "J404401 =  " & 0
                    strsql2 += "," & "J404402 =  " & 0
                    strsql2 += "," & "J404403 =  " & 0
                    strsql2 += "," & "J404404 =  " & 0
                    strsql2 += "," & "J404405 =  " & 0
                    strsql2 += "," & "J404406 =  " & 0
                    strsql2 += "," & "J404407 =  " & 0
                    strsql2 += "," & "J404501 =  " & 0
                    strsql2 += "," & "J404502 =  " & 0
                    strsql2 += "," & "J404503 =  " & 0
                    strsql2 += "," & "J404504 =  " & 0
                    strsql2 += "," & "J404505 =  " & 0
                    strsql2 += "," & "J404506 =  " & 0
                    strsql2 += "," & "J404507 =  " & 0
                    ' The WHERE clause uses only the PKSEQ of the current reader row to pick the
                    ' row to change.
                    strsql2 += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strsql2)
                End While
            End If
            '処理済みの場合はTrueを返す
            J06021更CL2 = True
        Catch ex As Exception
            ' The new exception carries the method name plus the original message and keeps the
            ' original as InnerException, so callers can tell which routine failed.
            Throw New Exception("J06021更CL2 " & ex.Message, ex)
        Finally
            ' reader is still Nothing if ExecuteSql2 threw before returning, so the check must
            ' come before Dispose.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds JISY07WK from scratch. After every row is deleted, each qualifying JISY09F11 row is
    ''' copied in, with its J0010 text stored in J0040, a combined amount in J0041, J0017 in J0044,
    ''' and zero in J0042 and J0045. Returns True once all inserts are done, even when nothing
    ''' qualified; otherwise it rethrows with the method name prefixed.
    ''' </summary>
    Function J06021更11(ByVal gikbn1 As Integer) As Boolean

        Dim reader As OdbcDataReader = Nothing
        J06021更11 = False

        ' The delete runs before the Try, so a failure here escapes without the method-name
        ' prefix. A failure later leaves the work table empty or only partly refilled.
        Call _database.ExecuteSql("Delete From JISY07WK")

        Dim strSQL As String
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & " from JISY09F11 as tb1"
        ' The year, prefecture and insurer filter works as in J06021更CL2. gikbn1 is inlined, so 0
        ' selects InsurerNumber alone and 1 selects every insurer with SEL = 1 in 保険者マスタ.
        strSQL = strSQL & " " & " where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL = strSQL & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        strSQL = strSQL & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString
        strSQL = strSQL & " " & " and   " & gikbn1.ToString & " = 0)"
        strSQL = strSQL & " " & "or ( "
        strSQL = strSQL & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL = strSQL & " " & "and  HCD = tb1.HCD)"
        strSQL = strSQL & " " & " = 1"
        strSQL = strSQL & " " & " and   " & gikbn1.ToString & "= 1))"
        ' Rows whose J0010 is empty are excluded. A NULL J0010 also fails the <> comparison, so
        ' those rows are dropped too.
        strSQL = strSQL & " " & " and  tb1.J0010<>''"
        strSQL = strSQL & " " & " and  tb1.HCD between 300 and 887"
        ' DIV 1 to 30 are the base rows. Each may have a companion row at DIV + 30 (31 to 60);
        ' companions are never copied themselves but feed the amount computed below.
        strSQL = strSQL & " " & " and  tb1.DIV between 01 and 30"
        strSQL = strSQL & " " & " and  ("
        ' A row qualifies if its own J0011 is nonzero or its companion's J0011 is nonzero. For
        ' example, DIV 5 with J0011 = 0 is still copied when the DIV 35 row has J0011 = 400. If no
        ' DIV 35 row exists, the subquery yields NULL and the row's own J0011 alone decides.
        strSQL = strSQL & "tb1.J0011<>0"
        strSQL = strSQL & " " & " or  "
        strSQL = strSQL & "(" & " (select J0011 from JISY09F11 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) " & "<>0" & ")"
        strSQL = strSQL & ")" & " "

        Try
            ' The reader is held the same way as in J06021更CL2, so the Finally block can dispose
            ' it on every path.
            reader = _database.ExecuteSql2(strSQL)
            If reader.HasRows = True Then
                While reader.Read = True
                    Dim strsql2 As String
                    ' One INSERT is built per source row. The column list is in the same order as
                    ' the values appended below, so the two lists must be changed together.
                    strsql2 = "insert into JISY07WK("
                    strsql2 += "" & "  NENDO"
                    strsql2 += "" & " ,TUKI"
                    strsql2 += "" & " ,TCD"
                    strsql2 += "" & " ,HCD"
                    strsql2 += "" & " ,DIV"
                    strsql2 += "" & " ,CHKKEY"
                    strsql2 += "" & " ,J0001"
                    strsql2 += "" & " ,J0002"
                    strsql2 += "" & " ,J0003"
                    strsql2 += "" & " ,J0004"
                    strsql2 += "" & " ,J0040"
                    strsql2 += "" & " ,J0041"
                    strsql2 += "" & " ,J0042"
                    strsql2 += "" & " ,J0044"
                    strsql2 += "" & " ,J0045"
                    strsql2 += "" & ")"
                    strsql2 += "" & " values("
                    strsql2 += "" & " '" & SqlText(reader("tb1_NENDO")) & "'"
                    ' A NULL TUKI is written as the SQL keyword null rather than a quoted value.
                    ' IIf evaluates both branches, so SqlText is also called when TUKI is DBNull.
                    strsql2 += "" & "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & SqlText(reader("tb1_TUKI")) & "'")
                    strsql2 += "" & "," & reader("tb1_TCD").ToString()
                    strsql2 += "" & "," & reader("tb1_HCD").ToString()
                    ' DIV is stored as quoted text here, although the selection compared it as a
                    ' number.
                    strsql2 += "" & ",'" & SqlText(reader("tb1_DIV")) & "'"
                    strsql2 += "" & ",'" & SqlText(reader("tb1_CHKKEY")) & "'"
                    strsql2 += "" & ",'" & SqlText(reader("tb1_J0001")) & "'"
                    strsql2 += "" & ",'" & SqlText(reader("tb1_J0002")) & "'"
                    strsql2 += "" & ",'" & SqlText(reader("tb1_J0003")) & "'"
                    strsql2 += "" & ",'" & SqlText(reader("tb1_J0004")) & "'"
                    ' The source's J0010 text becomes J0040 in the work table.
                    strsql2 += "" & ",'" & SqlText(reader("tb1_J0010")) & "'"
                    ' VB evaluates + and - before &, so the amount is computed as a number first
                    ' and then appended. It is this row's J0011 minus J0014, plus what Refer2
                    ' returns for J0011-J0014 on the companion row with the same NENDO, TCD and
                    ' HCD and with DIV + 30. That DIV sum is also computed before concatenation,
                    ' so DIV 5 asks for DIV = 35. Example: J0011 = 1000 and J0014 = 200, with a
                    ' Refer2 result of 250, give 1050.
                    strsql2 += "" & "," & reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY09F11", "J0011-J0014", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 30, "") + 0
                    ' J0042 starts at zero.
                    strsql2 += "" & ",0"
                    ' J0017 goes through numeric addition with 0 before being quoted, so J0044
                    ' receives the resulting number as text; a J0017 of 15 is written as '15'.
                    strsql2 += "" & ",'" & reader("tb1_J0017") + 0 & "'"
                    ' J0045 also starts at zero.
                    strsql2 += "" & ",0"
                    strsql2 += "" & ");"
                    ' Each insert is sent as soon as it is built, while the reader still holds the
                    ' source selection open.
                    _database.ExecuteSql(strsql2)
                End While
            End If
            '処理済みの場合はTrueを返す
            J06021更11 = True
        Catch ex As Exception
            ' The method name is prefixed and the original exception is kept as InnerException,
            ' matching J06021更CL2.
            Throw New Exception("J06021更11 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw, and the check skips
            ' disposal when ExecuteSql2 never returned one.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function
End Class
