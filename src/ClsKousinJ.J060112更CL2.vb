Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' レコードの更新処理　J060112 対象レコードの項目を初期化
    ''' </summary>
    ''' <param name="gikbn1">J060112処理区分</param>
    ''' <returns>True:処理OK（異常時は例外）</returns>
    Public Function J060112更CL2(gikbn1 As Integer) As Boolean
        ' Starting as Nothing is what lets the Finally block tell whether a reader was ever
        ' opened.
        Dim OdbcReader As OdbcDataReader = Nothing
        ' Ret stays False until the whole select-and-update loop has finished. The Catch always
        ' throws, so no path returns it while it is still False.
        Dim Ret As Boolean = False
        ' strSQL holds the single SELECT that decides which rows of JISY07012 are reset. It is
        ' built once, before any database call.
        Dim strSQL As String
        ' strSQL1 is rebuilt from scratch for each row read, and holds one complete UPDATE
        ' statement at a time.
        Dim strSQL1 As String

        ' Every column is aliased with the tb1_ prefix, and the loop reads values by these alias
        ' names. Renaming an alias here breaks the OdbcReader lookups below.
        strSQL = "select "
        ' PKSEQ is later concatenated unquoted into the UPDATE's where clause, so its text form is
        ' inserted into the SQL exactly as read.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is read so it can be written back inside quotes, in the same quoted form the where
        ' clause uses for FiscalYear.
        strSQL += ",tb1.NENDO as tb1_NENDO"
        ' TUKI is selected but has no place in the SET list below, so the UPDATE leaves it
        ' unchanged.
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        ' CHKKEY is read so it can be written back with its single quotes doubled.
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' Item columns come in runs of seven, numbered 01 to 07. For example, J3001 gives J300101
        ' to J300107, then J3002, J3003 and J3004 follow. The text-reset group of the J30 block is
        ' these four runs plus J3040, 35 columns in all.
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        ' J3040 is the fifth and last run of the J30 block that the UPDATE writes as empty
        ' strings.
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        ' From here the J30 block switches to the columns the UPDATE writes as 0. They are seven
        ' runs (J3041, J3044, J3045, J3341, J3345, J3641, J3645), 49 columns in all.
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        ' The J334 runs follow the J304 runs, using the same 41 and 45 middle digits.
        strSQL += ",tb1.J334101 as tb1_J334101"
        strSQL += ",tb1.J334102 as tb1_J334102"
        strSQL += ",tb1.J334103 as tb1_J334103"
        strSQL += ",tb1.J334104 as tb1_J334104"
        strSQL += ",tb1.J334105 as tb1_J334105"
        strSQL += ",tb1.J334106 as tb1_J334106"
        strSQL += ",tb1.J334107 as tb1_J334107"
        strSQL += ",tb1.J334501 as tb1_J334501"
        strSQL += ",tb1.J334502 as tb1_J334502"
        strSQL += ",tb1.J334503 as tb1_J334503"
        strSQL += ",tb1.J334504 as tb1_J334504"
        strSQL += ",tb1.J334505 as tb1_J334505"
        strSQL += ",tb1.J334506 as tb1_J334506"
        strSQL += ",tb1.J334507 as tb1_J334507"
        ' J3641 and J3645 close the numeric group of the J30 block.
        strSQL += ",tb1.J364101 as tb1_J364101"
        strSQL += ",tb1.J364102 as tb1_J364102"
        strSQL += ",tb1.J364103 as tb1_J364103"
        strSQL += ",tb1.J364104 as tb1_J364104"
        strSQL += ",tb1.J364105 as tb1_J364105"
        strSQL += ",tb1.J364106 as tb1_J364106"
        strSQL += ",tb1.J364107 as tb1_J364107"
        strSQL += ",tb1.J364501 as tb1_J364501"
        strSQL += ",tb1.J364502 as tb1_J364502"
        strSQL += ",tb1.J364503 as tb1_J364503"
        strSQL += ",tb1.J364504 as tb1_J364504"
        strSQL += ",tb1.J364505 as tb1_J364505"
        strSQL += ",tb1.J364506 as tb1_J364506"
        strSQL += ",tb1.J364507 as tb1_J364507"
        ' The J40 block repeats the J30 layout with 4 in place of 3. For example, J400101 matches
        ' J300101 and J464507 matches J364507, so both blocks have 84 columns.
        strSQL += ",tb1.J400101 as tb1_J400101"
        strSQL += ",tb1.J400102 as tb1_J400102"
        strSQL += ",tb1.J400103 as tb1_J400103"
        strSQL += ",tb1.J400104 as tb1_J400104"
        strSQL += ",tb1.J400105 as tb1_J400105"
        strSQL += ",tb1.J400106 as tb1_J400106"
        strSQL += ",tb1.J400107 as tb1_J400107"
        strSQL += ",tb1.J400201 as tb1_J400201"
        strSQL += ",tb1.J400202 as tb1_J400202"
        strSQL += ",tb1.J400203 as tb1_J400203"
        strSQL += ",tb1.J400204 as tb1_J400204"
        strSQL += ",tb1.J400205 as tb1_J400205"
        strSQL += ",tb1.J400206 as tb1_J400206"
        strSQL += ",tb1.J400207 as tb1_J400207"
        strSQL += ",tb1.J400301 as tb1_J400301"
        strSQL += ",tb1.J400302 as tb1_J400302"
        strSQL += ",tb1.J400303 as tb1_J400303"
        strSQL += ",tb1.J400304 as tb1_J400304"
        strSQL += ",tb1.J400305 as tb1_J400305"
        strSQL += ",tb1.J400306 as tb1_J400306"
        strSQL += ",tb1.J400307 as tb1_J400307"
        strSQL += ",tb1.J400401 as tb1_J400401"
        strSQL += ",tb1.J400402 as tb1_J400402"
        strSQL += ",tb1.J400403 as tb1_J400403"
        strSQL += ",tb1.J400404 as tb1_J400404"
        strSQL += ",tb1.J400405 as tb1_J400405"
        strSQL += ",tb1.J400406 as tb1_J400406"
        strSQL += ",tb1.J400407 as tb1_J400407"
        ' J4040 is the last run of the J40 block written as empty strings, matching J3040.
        strSQL += ",tb1.J404001 as tb1_J404001"
        strSQL += ",tb1.J404002 as tb1_J404002"
        strSQL += ",tb1.J404003 as tb1_J404003"
        strSQL += ",tb1.J404004 as tb1_J404004"
        strSQL += ",tb1.J404005 as tb1_J404005"
        strSQL += ",tb1.J404006 as tb1_J404006"
        strSQL += ",tb1.J404007 as tb1_J404007"
        ' J404101 opens the numeric group of the J40 block, matching J304101.
        strSQL += ",tb1.J404101 as tb1_J404101"
        strSQL += ",tb1.J404102 as tb1_J404102"
        strSQL += ",tb1.J404103 as tb1_J404103"
        strSQL += ",tb1.J404104 as tb1_J404104"
        strSQL += ",tb1.J404105 as tb1_J404105"
        strSQL += ",tb1.J404106 as tb1_J404106"
        strSQL += ",tb1.J404107 as tb1_J404107"
        strSQL += ",tb1.J404401 as tb1_J404401"
        strSQL += ",tb1.J404402 as tb1_J404402"
        strSQL += ",tb1.J404403 as tb1_J404403"
        strSQL += ",tb1.J404404 as tb1_J404404"
        strSQL += ",tb1.J404405 as tb1_J404405"
        strSQL += ",tb1.J404406 as tb1_J404406"
        strSQL += ",tb1.J404407 as tb1_J404407"
        strSQL += ",tb1.J404501 as tb1_J404501"
        strSQL += ",tb1.J404502 as tb1_J404502"
        strSQL += ",tb1.J404503 as tb1_J404503"
        strSQL += ",tb1.J404504 as tb1_J404504"
        strSQL += ",tb1.J404505 as tb1_J404505"
        strSQL += ",tb1.J404506 as tb1_J404506"
        strSQL += ",tb1.J404507 as tb1_J404507"
        ' J4341 and J4345 mirror J3341 and J3345.
        strSQL += ",tb1.J434101 as tb1_J434101"
        strSQL += ",tb1.J434102 as tb1_J434102"
        strSQL += ",tb1.J434103 as tb1_J434103"
        strSQL += ",tb1.J434104 as tb1_J434104"
        strSQL += ",tb1.J434105 as tb1_J434105"
        strSQL += ",tb1.J434106 as tb1_J434106"
        strSQL += ",tb1.J434107 as tb1_J434107"
        strSQL += ",tb1.J434501 as tb1_J434501"
        strSQL += ",tb1.J434502 as tb1_J434502"
        strSQL += ",tb1.J434503 as tb1_J434503"
        strSQL += ",tb1.J434504 as tb1_J434504"
        strSQL += ",tb1.J434505 as tb1_J434505"
        strSQL += ",tb1.J434506 as tb1_J434506"
        strSQL += ",tb1.J434507 as tb1_J434507"
        ' J4641 and J4645 end the select list. A column added after this line must keep the comma
        ' prefix and the tb1_ alias pattern.
        strSQL += ",tb1.J464101 as tb1_J464101"
        strSQL += ",tb1.J464102 as tb1_J464102"
        strSQL += ",tb1.J464103 as tb1_J464103"
        strSQL += ",tb1.J464104 as tb1_J464104"
        strSQL += ",tb1.J464105 as tb1_J464105"
        strSQL += ",tb1.J464106 as tb1_J464106"
        strSQL += ",tb1.J464107 as tb1_J464107"
        strSQL += ",tb1.J464501 as tb1_J464501"
        strSQL += ",tb1.J464502 as tb1_J464502"
        strSQL += ",tb1.J464503 as tb1_J464503"
        strSQL += ",tb1.J464504 as tb1_J464504"
        strSQL += ",tb1.J464505 as tb1_J464505"
        strSQL += ",tb1.J464506 as tb1_J464506"
        strSQL += ",tb1.J464507 as tb1_J464507"
        ' The alias tb1 is also used by the correlated subquery in the where clause (TCD = tb1.TCD
        ' and HCD = tb1.HCD). Renaming it here would break both the column list and that subquery.
        strSQL += " from JISY07012 as tb1"
        ' With gikbn1 = 0 only the row whose HCD equals InsurerNumber matches. With gikbn1 = 1
        ' every insurer whose master row has SEL = 1 matches, and InsurerNumber is ignored. Any
        ' other value makes both branches false, so nothing is selected or updated and the method
        ' still returns True.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
          & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
          & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() _
          & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " _
          & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) " _
          & " and  tb1.HCD between 300 and 887 " _
          & " and  tb1.DIV = 06 "

        ' The Try covers both the SELECT and every per-row UPDATE, so a failure in either is
        ' wrapped by the same Catch and reaches the same Finally.
        Try
            ' _database is typed Object and Option Strict is Off, so ExecuteSql2 and ExecuteSql
            ' are bound at run time. A missing or mismatched member fails only when this line
            ' runs, and it ends up in the Catch below.
            OdbcReader = _database.ExecuteSql2(strSQL)
            'DBから抽出した内容を１レコードずつ更新処理
            If (OdbcReader.HasRows) Then
                ' Each pass reads one selected row and sends one UPDATE for it. The loop ends when
                ' Read returns False after the last row.
                Do While OdbcReader.Read() = True
                    ' Assigning rather than appending resets strSQL1, so no text from the previous
                    ' row's statement carries over.
                    strSQL1 = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row's keys stay as they were and only the report items change. The
                    ' row is located by PKSEQ alone.
                    strSQL1 += " NENDO =  '" & OdbcReader("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are written without quotes, so their text form goes into
                    ' the SQL as it comes from the reader, matching the unquoted comparisons in
                    ' the select.
                    strSQL1 += ",TCD =  " & OdbcReader("tb1_TCD")
                    strSQL1 += ",HCD =  " & OdbcReader("tb1_HCD")
                    strSQL1 += ",DIV =  " & OdbcReader("tb1_DIV")
                    ' Doubling quotes keeps the key a single literal. For example, a key A'B is
                    ' written as 'A''B'. If CHKKEY is DBNull, ToString gives an empty string, so
                    ' the column is written as ''.
                    strSQL1 += ",CHKKEY =  '" & OdbcReader("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    ' Items J300101 through J304007 are written as quoted empty strings, not as 0
                    ' or NULL.
                    strSQL1 += ",J300101 =  ''"
                    ' The rest of the J3001 run (02 to 07) follows the same empty-string pattern.
                    strSQL1 += ",J300102 =  ''"
                    strSQL1 += ",J300103 =  ''"
                    strSQL1 += ",J300104 =  ''"
                    strSQL1 += ",J300105 =  ''"
                    strSQL1 += ",J300106 =  ''"
                    strSQL1 += ",J300107 =  ''"
                    ' The J3002 run, then J3003 and J3004, follow in the same order as the select
                    ' list.
                    strSQL1 += ",J300201 =  ''"
                    strSQL1 += ",J300202 =  ''"
                    strSQL1 += ",J300203 =  ''"
                    strSQL1 += ",J300204 =  ''"
                    strSQL1 += ",J300205 =  ''"
                    strSQL1 += ",J300206 =  ''"
                    strSQL1 += ",J300207 =  ''"
                    strSQL1 += ",J300301 =  ''"
                    strSQL1 += ",J300302 =  ''"
                    strSQL1 += ",J300303 =  ''"
                    strSQL1 += ",J300304 =  ''"
                    strSQL1 += ",J300305 =  ''"
                    strSQL1 += ",J300306 =  ''"
                    strSQL1 += ",J300307 =  ''"
                    strSQL1 += ",J300401 =  ''"
                    strSQL1 += ",J300402 =  ''"
                    strSQL1 += ",J300403 =  ''"
                    strSQL1 += ",J300404 =  ''"
                    strSQL1 += ",J300405 =  ''"
                    strSQL1 += ",J300406 =  ''"
                    strSQL1 += ",J300407 =  ''"
                    ' J3040 is the last run in the J30 block to get ''. The numeric zeros start
                    ' after it.
                    strSQL1 += ",J304001 =  ''"
                    strSQL1 += ",J304002 =  ''"
                    strSQL1 += ",J304003 =  ''"
                    strSQL1 += ",J304004 =  ''"
                    strSQL1 += ",J304005 =  ''"
                    strSQL1 += ",J304006 =  ''"
                    strSQL1 += ",J304007 =  ''"
                    ' From J304101 through J364507 the items are set to the unquoted number 0. "&
                    ' 0" appends the text "0".
                    strSQL1 += ",J304101 =  " & 0
                    ' Each J3041 column gets the literal 0. J3044 and J3045 follow in the same
                    ' form.
                    strSQL1 += ",J304102 =  " & 0
                    strSQL1 += ",J304103 =  " & 0
                    strSQL1 += ",J304104 =  " & 0
                    strSQL1 += ",J304105 =  " & 0
                    strSQL1 += ",J304106 =  " & 0
                    strSQL1 += ",J304107 =  " & 0
                    strSQL1 += ",J304401 =  " & 0
                    strSQL1 += ",J304402 =  " & 0
                    strSQL1 += ",J304403 =  " & 0
                    strSQL1 += ",J304404 =  " & 0
                    strSQL1 += ",J304405 =  " & 0
                    strSQL1 += ",J304406 =  " & 0
                    strSQL1 += ",J304407 =  " & 0
                    ' The J3045 run ends the J304 part of the numeric group.
                    strSQL1 += ",J304501 =  " & 0
                    strSQL1 += ",J304502 =  " & 0
                    strSQL1 += ",J304503 =  " & 0
                    strSQL1 += ",J304504 =  " & 0
                    strSQL1 += ",J304505 =  " & 0
                    strSQL1 += ",J304506 =  " & 0
                    strSQL1 += ",J304507 =  " & 0
                    ' The J3341 and J3345 runs are zeroed the same way.
                    strSQL1 += ",J334101 =  " & 0
                    strSQL1 += ",J334102 =  " & 0
                    strSQL1 += ",J334103 =  " & 0
                    strSQL1 += ",J334104 =  " & 0
                    strSQL1 += ",J334105 =  " & 0
                    strSQL1 += ",J334106 =  " & 0
                    strSQL1 += ",J334107 =  " & 0
                    strSQL1 += ",J334501 =  " & 0
                    strSQL1 += ",J334502 =  " & 0
                    strSQL1 += ",J334503 =  " & 0
                    strSQL1 += ",J334504 =  " & 0
                    strSQL1 += ",J334505 =  " & 0
                    strSQL1 += ",J334506 =  " & 0
                    strSQL1 += ",J334507 =  " & 0
                    ' J3641 and J3645 are the last numeric runs of the J30 block. After J364507,
                    ' the statement moves on to the J40 block.
                    strSQL1 += ",J364101 =  " & 0
                    strSQL1 += ",J364102 =  " & 0
                    strSQL1 += ",J364103 =  " & 0
                    strSQL1 += ",J364104 =  " & 0
                    strSQL1 += ",J364105 =  " & 0
                    strSQL1 += ",J364106 =  " & 0
                    strSQL1 += ",J364107 =  " & 0
                    strSQL1 += ",J364501 =  " & 0
                    strSQL1 += ",J364502 =  " & 0
                    strSQL1 += ",J364503 =  " & 0
                    strSQL1 += ",J364504 =  " & 0
                    strSQL1 += ",J364505 =  " & 0
                    strSQL1 += ",J364506 =  " & 0
                    strSQL1 += ",J364507 =  " & 0
                    ' The J40 block follows the same split as the J30 block. J400101 through
                    ' J404007 become empty strings, and J404101 through J464507 become 0.
                    strSQL1 += ",J400101 =  ''"
                    ' The J4001 run, then J4002 to J4004 and J4040, mirror the J30 text runs
                    ' column for column.
                    strSQL1 += ",J400102 =  ''"
                    strSQL1 += ",J400103 =  ''"
                    strSQL1 += ",J400104 =  ''"
                    strSQL1 += ",J400105 =  ''"
                    strSQL1 += ",J400106 =  ''"
                    strSQL1 += ",J400107 =  ''"
                    strSQL1 += ",J400201 =  ''"
                    strSQL1 += ",J400202 =  ''"
                    strSQL1 += ",J400203 =  ''"
                    strSQL1 += ",J400204 =  ''"
                    strSQL1 += ",J400205 =  ''"
                    strSQL1 += ",J400206 =  ''"
                    strSQL1 += ",J400207 =  ''"
                    strSQL1 += ",J400301 =  ''"
                    strSQL1 += ",J400302 =  ''"
                    strSQL1 += ",J400303 =  ''"
                    strSQL1 += ",J400304 =  ''"
                    strSQL1 += ",J400305 =  ''"
                    strSQL1 += ",J400306 =  ''"
                    strSQL1 += ",J400307 =  ''"
                    strSQL1 += ",J400401 =  ''"
                    strSQL1 += ",J400402 =  ''"
                    strSQL1 += ",J400403 =  ''"
                    strSQL1 += ",J400404 =  ''"
                    strSQL1 += ",J400405 =  ''"
                    strSQL1 += ",J400406 =  ''"
                    strSQL1 += ",J400407 =  ''"
                    ' J4040 is the last empty-string run. Everything after it in the SET list is
                    ' numeric.
                    strSQL1 += ",J404001 =  ''"
                    strSQL1 += ",J404002 =  ''"
                    strSQL1 += ",J404003 =  ''"
                    strSQL1 += ",J404004 =  ''"
                    strSQL1 += ",J404005 =  ''"
                    strSQL1 += ",J404006 =  ''"
                    strSQL1 += ",J404007 =  ''"
                    ' The numeric J40 runs keep the same order as their J30 counterparts (41, 44,
                    ' 45, 3341, 3345, 3641, 3645).
                    strSQL1 += ",J404101 =  " & 0
                    strSQL1 += ",J404102 =  " & 0
                    strSQL1 += ",J404103 =  " & 0
                    strSQL1 += ",J404104 =  " & 0
                    strSQL1 += ",J404105 =  " & 0
                    strSQL1 += ",J404106 =  " & 0
                    strSQL1 += ",J404107 =  " & 0
                    strSQL1 += ",J404401 =  " & 0
                    strSQL1 += ",J404402 =  " & 0
                    strSQL1 += ",J404403 =  " & 0
                    strSQL1 += ",J404404 =  " & 0
                    strSQL1 += ",J404405 =  " & 0
                    strSQL1 += ",J404406 =  " & 0
                    strSQL1 += ",J404407 =  " & 0
                    strSQL1 += ",J404501 =  " & 0
                    strSQL1 += ",J404502 =  " & 0
                    strSQL1 += ",J404503 =  " & 0
                    strSQL1 += ",J404504 =  " & 0
                    strSQL1 += ",J404505 =  " & 0
                    strSQL1 += ",J404506 =  " & 0
                    strSQL1 += ",J404507 =  " & 0
                    ' The J4341 and J4345 runs are zeroed the same way as J3341 and J3345.
                    strSQL1 += ",J434101 =  " & 0
                    strSQL1 += ",J434102 =  " & 0
                    strSQL1 += ",J434103 =  " & 0
                    strSQL1 += ",J434104 =  " & 0
                    strSQL1 += ",J434105 =  " & 0
                    strSQL1 += ",J434106 =  " & 0
                    strSQL1 += ",J434107 =  " & 0
                    strSQL1 += ",J434501 =  " & 0
                    strSQL1 += ",J434502 =  " & 0
                    strSQL1 += ",J434503 =  " & 0
                    strSQL1 += ",J434504 =  " & 0
                    strSQL1 += ",J434505 =  " & 0
                    strSQL1 += ",J434506 =  " & 0
                    strSQL1 += ",J434507 =  " & 0
                    ' J4641 and J4645 close the SET list. The last entry has no trailing comma,
                    ' because each entry carries its own leading comma.
                    strSQL1 += ",J464101 =  " & 0
                    strSQL1 += ",J464102 =  " & 0
                    strSQL1 += ",J464103 =  " & 0
                    strSQL1 += ",J464104 =  " & 0
                    strSQL1 += ",J464105 =  " & 0
                    strSQL1 += ",J464106 =  " & 0
                    strSQL1 += ",J464107 =  " & 0
                    strSQL1 += ",J464501 =  " & 0
                    strSQL1 += ",J464502 =  " & 0
                    strSQL1 += ",J464503 =  " & 0
                    strSQL1 += ",J464504 =  " & 0
                    strSQL1 += ",J464505 =  " & 0
                    strSQL1 += ",J464506 =  " & 0
                    strSQL1 += ",J464507 =  " & 0

                    ' PKSEQ comes from the current reader row, read before the next Read call
                    ' moves the reader on. The trailing semicolon ends the statement passed to
                    ' ExecuteSql.
                    strSQL1 += " where PKSEQ = " & OdbcReader("tb1_PKSEQ") & ";"
                    ' One UPDATE is sent per selected row while the reader is still open on the
                    ' result. If a later update throws, rows already updated keep their blanked
                    ' items, because nothing in this method rolls them back.
                    _database.ExecuteSql(strSQL1)
                Loop
            End If
            ' This line is also reached when no rows matched, so True only means no exception
            ' occurred. The method never returns False.
            Ret = True
        Catch e As Exception
            ' The exception is rethrown with the method name prefixed to its message, and the
            ' original exception is kept as InnerException.
            Throw New Exception("J060112更CL2 " + e.Message, e)
        Finally
            ' The reader is disposed on both success and failure. It is still Nothing here if
            ' ExecuteSql2 itself threw.
            If OdbcReader IsNot Nothing Then
                ' Dispose runs before Return, so the caller never receives an open reader, whether
                ' the method ends normally or by the rethrown exception.
                OdbcReader.Dispose()
            End If
        End Try
        ' This Return is reached only after the Try completes without an exception, because every
        ' exception is rethrown from the Catch.
        Return Ret
    End Function

End Class
