' Two data-update steps of ClsKousinJ that share one scope filter: rows for FiscalYear and
' PrefectureNumber, and either the single InsurerNumber (gikbn1 = 0) or every insurer whose SEL
' flag in 保険者マスタ is 1 (gikbn1 = 1). J06012更31 empties the work table JISY07WK and refills it from
' JISY08F111, pairing each DIV 1 to 18 row with its partner row at DIV+18. J06012更32 blanks the
' text fields and zeroes the numeric fields of the DIV 1 rows of JISY07012, one row at a time by
' PKSEQ. Both read through _database.ExecuteSql2 and write one statement per row through
' _database.ExecuteSql, and each either returns True or throws an exception prefixed with its own
' name.
Imports System.Data.Common
Imports System.Data.Odbc
Partial Public Class ClsKousinJ


#Region "データ更新31"
    ''' <summary>
    ''' Rebuilds JISY07WK for the current scope. With gikbn1 = 0 only InsurerNumber is read, and
    ''' with 1 only insurers flagged SEL = 1. Any other value makes both branches of the OR false,
    ''' so no rows are copied, yet the work table is still emptied and True is returned.
    ''' </summary>
    Public Function J06012更31(ByVal gikbn1 As Integer) As Boolean
        Dim rc As OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        Dim sql As String

        ' The whole work table is cleared, not just the current scope, so rows left by an earlier
        ' run for another year or insurer are lost too. This delete runs before the Try, so a
        ' failure here propagates without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        '個人データ・・・取得
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & " from JISY08F111 as tb1"
        ' Only DIV 1 to 18 are read, and the row at DIV+18 (19 to 36) with the same year,
        ' prefecture and insurer is treated as its partner. A row is kept when its own J0011 or
        ' its partner's J0011 is nonzero, e.g. DIV 5 with J0011 = 0 is still copied if DIV 23 has
        ' J0011 = 120. If the partner row is absent the subquery yields null, the comparison is
        ' not true, and the row then depends on its own J0011 alone.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ " _
            & "where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
            & "  and   " & gikbn1.ToString & "= 1)) " _
            & " and  tb1.J0010<>''" _
            & " and  tb1.HCD between 300 and 887" _
            & " and  tb1.DIV between 01 and 18 " _
            & " and  (tb1.J0011<>0 " _
            & " or  ( (select J0011 from JISY08F111 " _
            & "where  NENDO = tb1.NENDO  and  TCD = tb1.TCD" _
            & "  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            rc = _database.ExecuteSql2(sql)

            Dim insSql As String

            ' With no matching rows nothing is inserted, but the method still reports success.
            If rc.HasRows Then
                'ループ
                Do While rc.Read()
                    ' The column list and the value list are matched by position: J0010 goes into
                    ' J0040, the computed amount into J0041, J0017 into J0044, and a constant 0
                    ' into J0042 and J0045. Keep both lists in step when adding a column.
                    insSql = "insert into JISY07WK("
                    insSql = insSql & "  NENDO"
                    insSql = insSql & " ,TUKI"
                    insSql = insSql & " ,TCD"
                    insSql = insSql & " ,HCD"
                    insSql = insSql & " ,DIV"
                    insSql = insSql & " ,CHKKEY"
                    insSql = insSql & " ,J0001"
                    insSql = insSql & " ,J0002"
                    insSql = insSql & " ,J0003"
                    insSql = insSql & " ,J0004"
                    insSql = insSql & " ,J0040"
                    insSql = insSql & " ,J0041"
                    insSql = insSql & " ,J0042"
                    insSql = insSql & " ,J0044"
                    insSql = insSql & " ,J0045"
                    insSql = insSql & ")"

                    insSql = insSql & " values("
                    insSql = insSql & " '" & rc("tb1_NENDO") & "'"
                    ' TUKI may be null and is then written as SQL null rather than as a quoted
                    ' string.
                    insSql = insSql & "," & IIf(IsDBNull(rc("tb1_TUKI")), "null", "'" & rc("tb1_TUKI") & "'")
                    insSql = insSql & "," & rc("tb1_TCD").ToString
                    insSql = insSql & "," & rc("tb1_HCD").ToString
                    insSql = insSql & ",'" & rc("tb1_DIV") & "'"
                    ' Text fields double their single quotes so the value stays inside its SQL
                    ' literal.
                    insSql = insSql & ",'" & rc("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    insSql = insSql & ",'" & rc("tb1_J0001").ToString.Replace("'", "''") & "'"
                    insSql = insSql & ",'" & rc("tb1_J0002").ToString.Replace("'", "''") & "'"
                    insSql = insSql & ",'" & rc("tb1_J0003").ToString.Replace("'", "''") & "'"
                    insSql = insSql & ",'" & rc("tb1_J0004").ToString.Replace("'", "''") & "'"
                    insSql = insSql & ",'" & rc("tb1_J0010").ToString.Replace("'", "''") & "'"
                    ' Arithmetic binds tighter than &, so the sum is computed before it is
                    ' appended. J0041 is this row's J0011 - J0014 plus the same difference that
                    ' Refer2 fetches from the partner row at DIV+18, and the condition likewise
                    ' adds 18 before concatenating. Example: DIV 3 with J0011 = 500 and J0014 =
                    ' 200, whose partner DIV 21 has a difference of 100, builds the condition "DIV
                    ' = 21" and stores 400.
                    insSql = insSql & "," & rc("tb1_J0011") - rc("tb1_J0014") + Refer2("JISY08F111", "J0011-J0014", "NENDO = '" & rc("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rc("tb1_TCD") & " And " & "HCD" & " = " & rc("tb1_HCD") & " And " & "DIV" & " = " & rc("tb1_DIV") + 18, "") + 0
                    insSql = insSql & ",0"
                    ' J0017 passes through + 0 before it is quoted, and it is stored in J0044.
                    insSql = insSql & ",'" & rc("tb1_J0017") + 0 & "'"
                    insSql = insSql & ",0"
                    insSql = insSql & ");"

                    ' Each row is inserted with its own statement while the reader is still open.
                    ' This method opens no transaction, so a failure partway through leaves the
                    ' rows already inserted in JISY07WK.
                    _database.ExecuteSql(insSql)
                Loop
            End If

            blnRtn = True

        Catch ex As Exception
            ' The error is rethrown with the method name prefixed and the original kept as the
            ' inner exception, so a caller gets True or an exception from this method, never
            ' False.
            Throw New Exception("J06012更31 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike; it stays Nothing if
            ' ExecuteSql2 threw.
            If rc IsNot Nothing Then
                rc.Dispose()
            End If
        End Try

        Return blnRtn
    End Function
#End Region

#Region "データ更新32"
    ''' <summary>
    ''' Resets the DIV 1 rows of JISY07012 within the same gikbn1 scope as J06012更31 (0 for
    ''' InsurerNumber, 1 for insurers with SEL = 1). Rows are found by the select and rewritten one
    ''' at a time by their PKSEQ, and rows with any other DIV are left untouched.
    ''' </summary>
    Public Function J06012更32(ByVal gikbn1 As Integer) As Boolean
        Dim rc As OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        Dim sql As String

        '個人データ・・・取得
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J300101 as tb1_J300101"
        sql = sql & ",tb1.J300102 as tb1_J300102"
        sql = sql & ",tb1.J300103 as tb1_J300103"
        sql = sql & ",tb1.J300104 as tb1_J300104"
        sql = sql & ",tb1.J300105 as tb1_J300105"
        sql = sql & ",tb1.J300106 as tb1_J300106"
        sql = sql & ",tb1.J300107 as tb1_J300107"
        sql = sql & ",tb1.J300201 as tb1_J300201"
        sql = sql & ",tb1.J300202 as tb1_J300202"
        sql = sql & ",tb1.J300203 as tb1_J300203"
        sql = sql & ",tb1.J300204 as tb1_J300204"
        sql = sql & ",tb1.J300205 as tb1_J300205"
        sql = sql & ",tb1.J300206 as tb1_J300206"
        sql = sql & ",tb1.J300207 as tb1_J300207"
        sql = sql & ",tb1.J300301 as tb1_J300301"
        sql = sql & ",tb1.J300302 as tb1_J300302"
        sql = sql & ",tb1.J300303 as tb1_J300303"
        sql = sql & ",tb1.J300304 as tb1_J300304"
        sql = sql & ",tb1.J300305 as tb1_J300305"
        sql = sql & ",tb1.J300306 as tb1_J300306"
        sql = sql & ",tb1.J300307 as tb1_J300307"
        sql = sql & ",tb1.J300401 as tb1_J300401"
        sql = sql & ",tb1.J300402 as tb1_J300402"
        sql = sql & ",tb1.J300403 as tb1_J300403"
        sql = sql & ",tb1.J300404 as tb1_J300404"
        sql = sql & ",tb1.J300405 as tb1_J300405"
        sql = sql & ",tb1.J300406 as tb1_J300406"
        sql = sql & ",tb1.J300407 as tb1_J300407"
        sql = sql & ",tb1.J304001 as tb1_J304001"
        sql = sql & ",tb1.J304002 as tb1_J304002"
        sql = sql & ",tb1.J304003 as tb1_J304003"
        sql = sql & ",tb1.J304004 as tb1_J304004"
        sql = sql & ",tb1.J304005 as tb1_J304005"
        sql = sql & ",tb1.J304006 as tb1_J304006"
        sql = sql & ",tb1.J304007 as tb1_J304007"
        sql = sql & ",tb1.J304101 as tb1_J304101"
        sql = sql & ",tb1.J304102 as tb1_J304102"
        sql = sql & ",tb1.J304103 as tb1_J304103"
        sql = sql & ",tb1.J304104 as tb1_J304104"
        sql = sql & ",tb1.J304105 as tb1_J304105"
        sql = sql & ",tb1.J304106 as tb1_J304106"
        sql = sql & ",tb1.J304107 as tb1_J304107"
        sql = sql & ",tb1.J304401 as tb1_J304401"
        sql = sql & ",tb1.J304402 as tb1_J304402"
        sql = sql & ",tb1.J304403 as tb1_J304403"
        sql = sql & ",tb1.J304404 as tb1_J304404"
        sql = sql & ",tb1.J304405 as tb1_J304405"
        sql = sql & ",tb1.J304406 as tb1_J304406"
        sql = sql & ",tb1.J304407 as tb1_J304407"
        sql = sql & ",tb1.J304501 as tb1_J304501"
        sql = sql & ",tb1.J304502 as tb1_J304502"
        sql = sql & ",tb1.J304503 as tb1_J304503"
        sql = sql & ",tb1.J304504 as tb1_J304504"
        sql = sql & ",tb1.J304505 as tb1_J304505"
        sql = sql & ",tb1.J304506 as tb1_J304506"
        sql = sql & ",tb1.J304507 as tb1_J304507"
        sql = sql & " from JISY07012 as tb1"
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ " _
            & "where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
            & "  and   " & gikbn1.ToString & "= 1)) " _
            & " and  tb1.DIV = 01 "

        Try
            rc = _database.ExecuteSql2(sql)

            Dim insSql As String

            If rc.HasRows Then
                'ループ
                Do While rc.Read()
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so only the J3 fields actually change.
                    insSql = "UPDATE JISY07012 SET "

                    insSql = insSql & " NENDO =  '" & rc("tb1_NENDO") & "'"
                    insSql = insSql & ",TCD =  " & rc("tb1_TCD")
                    insSql = insSql & ",HCD =  " & rc("tb1_HCD")
                    insSql = insSql & ",DIV =  " & rc("tb1_DIV")
                    insSql = insSql & ",CHKKEY =  '" & rc("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The seven-field groups J3001xx through J3004xx and J3040xx are blanked to
                    ' empty strings.
                    insSql = insSql & ",J300101 =  ''"
                    insSql = insSql & ",J300102 =  ''"
                    insSql = insSql & ",J300103 =  ''"
                    insSql = insSql & ",J300104 =  ''"
                    insSql = insSql & ",J300105 =  ''"
                    insSql = insSql & ",J300106 =  ''"
                    insSql = insSql & ",J300107 =  ''"
                    insSql = insSql & ",J300201 =  ''"
                    insSql = insSql & ",J300202 =  ''"
                    insSql = insSql & ",J300203 =  ''"
                    insSql = insSql & ",J300204 =  ''"
                    insSql = insSql & ",J300205 =  ''"
                    insSql = insSql & ",J300206 =  ''"
                    insSql = insSql & ",J300207 =  ''"
                    insSql = insSql & ",J300301 =  ''"
                    insSql = insSql & ",J300302 =  ''"
                    insSql = insSql & ",J300303 =  ''"
                    insSql = insSql & ",J300304 =  ''"
                    insSql = insSql & ",J300305 =  ''"
                    insSql = insSql & ",J300306 =  ''"
                    insSql = insSql & ",J300307 =  ''"
                    insSql = insSql & ",J300401 =  ''"
                    insSql = insSql & ",J300402 =  ''"
                    insSql = insSql & ",J300403 =  ''"
                    insSql = insSql & ",J300404 =  ''"
                    insSql = insSql & ",J300405 =  ''"
                    insSql = insSql & ",J300406 =  ''"
                    insSql = insSql & ",J300407 =  ''"
                    insSql = insSql & ",J304001 =  ''"
                    insSql = insSql & ",J304002 =  ''"
                    insSql = insSql & ",J304003 =  ''"
                    insSql = insSql & ",J304004 =  ''"
                    insSql = insSql & ",J304005 =  ''"
                    insSql = insSql & ",J304006 =  ''"
                    insSql = insSql & ",J304007 =  ''"
                    ' The groups J3041xx, J3044xx and J3045xx are written as an unquoted 0 rather
                    ' than an empty string, so a new field must join the group whose form it
                    ' takes.
                    insSql = insSql & ",J304101 =  " & 0
                    insSql = insSql & ",J304102 =  " & 0
                    insSql = insSql & ",J304103 =  " & 0
                    insSql = insSql & ",J304104 =  " & 0
                    insSql = insSql & ",J304105 =  " & 0
                    insSql = insSql & ",J304106 =  " & 0
                    insSql = insSql & ",J304107 =  " & 0
                    insSql = insSql & ",J304401 =  " & 0
                    insSql = insSql & ",J304402 =  " & 0
                    insSql = insSql & ",J304403 =  " & 0
                    insSql = insSql & ",J304404 =  " & 0
                    insSql = insSql & ",J304405 =  " & 0
                    insSql = insSql & ",J304406 =  " & 0
                    insSql = insSql & ",J304407 =  " & 0
                    insSql = insSql & ",J304501 =  " & 0
                    insSql = insSql & ",J304502 =  " & 0
                    insSql = insSql & ",J304503 =  " & 0
                    insSql = insSql & ",J304504 =  " & 0
                    insSql = insSql & ",J304505 =  " & 0
                    insSql = insSql & ",J304506 =  " & 0
                    insSql = insSql & ",J304507 =  " & 0
                    ' The update is keyed only on PKSEQ, taken from the row just read.
                    insSql = insSql & " where PKSEQ = " & rc("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(insSql)
                Loop
            End If

            blnRtn = True

        Catch ex As Exception
            ' Same wrapping as in J06012更31: the caller sees the method name in the message and
            ' the original error as the inner exception.
            Throw New Exception("J06012更32 " & ex.Message, ex)
        Finally
            If rc IsNot Nothing Then
                rc.Dispose()
            End If
        End Try

        ' True once every selected row has been updated; an empty selection also gives True.
        Return blnRtn


    End Function
#End Region


End Class
