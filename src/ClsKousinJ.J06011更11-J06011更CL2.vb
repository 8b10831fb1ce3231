' Builds two batch steps over the rows for the class's FiscalYear, PrefectureNumber and
' InsurerNumber, and both steps use the same insurer filter driven by gikbn1. J06011更11 empties
' the JISY07WK work table and refills it from JISY08F121, pairing each DIV 1–30 row with its
' DIV+30 companion to compute one amount. J06011更CL2 resets a fixed set of text and numeric
' columns in the DIV 00 rows of JISY07012. Each method reads through a reader from
' _database.ExecuteSql2 and issues one statement per row through _database.ExecuteSql. Each
' disposes the reader, and each either returns True or throws with its own name in the message.
' Option Strict Off is what lets reader values be combined with + and - below through late
' binding.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Rebuilds JISY07WK from JISY08F121 for the selected insurer or insurers. Each qualifying row
    ''' becomes one work row holding its key columns, J0001–J0004, the text of J0010, a derived
    ''' amount in J0041 and J0017 in J0044. Callers see True or an exception, because every failure
    ''' inside Try is rethrown.
    ''' </summary>
    Public Function J06011更11(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever returned a
        ' reader.
        Dim jisyaMst03 As OdbcDataReader = Nothing
        ' The work table is cleared on every call, before the Try block, so rows from an earlier
        ' run never remain. A failure in that delete propagates without the method-name prefix.
        J06011更11 = False

        'データ削除
        Call _database.ExecuteSql("Delete From JISY07WK")


        '更正性データ更新（療養給付費と協力額の差を療養その５の１生保に反映）
        Dim strSelect2 As String = "select "
        ' Each column gets a tb1_ alias, and the insert loop reads the reader by these alias
        ' names, so a renamed alias must be renamed there too.
        strSelect2 &= " tb1.NENDO as tb1_NENDO"
        strSelect2 &= ",tb1.TUKI as tb1_TUKI"
        strSelect2 &= ",tb1.TCD as tb1_TCD"
        strSelect2 &= ",tb1.HCD as tb1_HCD"
        strSelect2 &= ",tb1.DIV as tb1_DIV"
        strSelect2 &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSelect2 &= ",tb1.J0001 as tb1_J0001"
        strSelect2 &= ",tb1.J0002 as tb1_J0002"
        strSelect2 &= ",tb1.J0003 as tb1_J0003"
        strSelect2 &= ",tb1.J0004 as tb1_J0004"
        strSelect2 &= ",tb1.J0010 as tb1_J0010"
        strSelect2 &= ",tb1.J0011 as tb1_J0011"
        strSelect2 &= ",tb1.J0014 as tb1_J0014"
        strSelect2 &= ",tb1.J0017 as tb1_J0017"

        strSelect2 &= " from JISY08F121 as tb1"
        ' The fiscal year goes into the SQL as a quoted literal, while the prefecture number is
        ' compared unquoted as a number.
        strSelect2 &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSelect2 &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 picks the insurer scope. With 0, only HCD = InsurerNumber passes. With 1, every
        ' HCD whose 保険者マスタ row for the same TCD has SEL = 1 passes. Any other value makes both
        ' branches false, so nothing is selected and the work table stays empty.
        strSelect2 &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        strSelect2 &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD"
        strSelect2 &= "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only rows with a non-empty J0010 are copied, and that text becomes J0040 in the work
        ' row.
        strSelect2 &= "  and  tb1.J0010<>''"
        ' HCD is limited to 300–887. DIV is limited to 1–30, the lower half whose companion rows
        ' sit at DIV+30.
        strSelect2 &= "  and  tb1.HCD between 300 and 887 "
        strSelect2 &= " and  tb1.DIV between 01 and 30 "
        ' A row qualifies if its own J0011 is non-zero or the companion row's J0011 is non-zero.
        ' For example, a DIV 12 row with J0011 = 0 is still kept when the DIV 42 row has J0011 =
        ' 250. If no companion exists, the subquery yields NULL and only the first test can admit
        ' the row.
        strSelect2 &= " and  (tb1.J0011<>0 "
        strSelect2 &= " or  ( (select J0011 from JISY08F121 where  NENDO = tb1.NENDO"
        strSelect2 &= "  and  TCD = tb1.TCD"
        strSelect2 &= "  and  HCD = tb1.HCD"
        strSelect2 &= "  and  DIV = tb1.DIV+30) "
        strSelect2 &= "<>0)) "

        ' The Try block covers the query and every insert, so the first failing statement stops
        ' the loop and leaves the rows inserted so far in the work table.
        Try
            '実行
            jisyaMst03 = _database.ExecuteSql2(strSelect2)

            Dim strUpdate As String

            ' With no matching rows the loop is skipped and the method still returns True, leaving
            ' JISY07WK empty.
            If jisyaMst03.HasRows Then
                Do While jisyaMst03.Read
                    ' The statement is rebuilt from scratch for each row, and its column list must
                    ' stay in the same order as the values appended below.
                    strUpdate = "insert into JISY07WK("
                    strUpdate &= "  NENDO"
                    strUpdate &= " ,TUKI"
                    strUpdate &= " ,TCD"
                    strUpdate &= " ,HCD"
                    strUpdate &= " ,DIV"
                    strUpdate &= " ,CHKKEY"
                    strUpdate &= " ,J0001"
                    strUpdate &= " ,J0002"
                    strUpdate &= " ,J0003"
                    strUpdate &= " ,J0004"
                    strUpdate &= " ,J0040"
                    strUpdate &= " ,J0041"
                    strUpdate &= " ,J0042"
                    strUpdate &= " ,J0044"
                    strUpdate &= " ,J0045"
                    strUpdate &= ")"
                    strUpdate &= " values("
                    ' NENDO, DIV and the text fields are written as quoted literals, while TCD and
                    ' HCD are written unquoted as numbers.
                    strUpdate &= " '" & jisyaMst03("tb1_NENDO") & "'"
                    ' A NULL month stays NULL in the work table, and any other month is quoted.
                    strUpdate &= "," & IIf(IsDBNull(jisyaMst03("tb1_TUKI")), "null", "'" & jisyaMst03("tb1_TUKI") & "'")
                    strUpdate &= "," & jisyaMst03("tb1_TCD").ToString
                    strUpdate &= "," & jisyaMst03("tb1_HCD").ToString
                    strUpdate &= ",'" & jisyaMst03("tb1_DIV") & "'"
                    ' Doubling each single quote keeps text containing an apostrophe from ending
                    ' the SQL literal early.
                    strUpdate &= ",'" & jisyaMst03("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    strUpdate &= ",'" & jisyaMst03("tb1_J0001").ToString.Replace("'", "''") & "'"
                    strUpdate &= ",'" & jisyaMst03("tb1_J0002").ToString.Replace("'", "''") & "'"
                    strUpdate &= ",'" & jisyaMst03("tb1_J0003").ToString.Replace("'", "''") & "'"
                    strUpdate &= ",'" & jisyaMst03("tb1_J0004").ToString.Replace("'", "''") & "'"
                    strUpdate &= ",'" & jisyaMst03("tb1_J0010").ToString.Replace("'", "''") & "'"
                    ' J0041 = (own J0011 − own J0014) + the J0011−J0014 value Refer2 returns for
                    ' the companion row. In the filter string, + binds tighter than &, so DIV + 30
                    ' is computed before concatenation. For example, DIV 5 with J0011 500 and
                    ' J0014 120, plus companion DIV 35 with J0011 100 and J0014 20, gives 380 + 80
                    ' = 460.
                    strUpdate &= "," & (jisyaMst03("tb1_J0011") - jisyaMst03("tb1_J0014") + Refer2("JISY08F121", "J0011-J0014", "NENDO = '" & jisyaMst03("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jisyaMst03("tb1_TCD") & " And " & "HCD" & " = " & jisyaMst03("tb1_HCD") & " And " & "DIV" & " = " & jisyaMst03("tb1_DIV") + 30, "")) + 0
                    ' J0042 is always inserted as 0, and J0045 below is also always 0.
                    strUpdate &= ",0"
                    ' The + 0 is evaluated before the concatenations, so J0017 passes through
                    ' late-bound numeric addition and its numeric result is written inside quotes
                    ' into J0044.
                    strUpdate &= ",'" & jisyaMst03("tb1_J0017") + 0 & "'"
                    strUpdate &= ",0"
                    strUpdate &= ");"

                    '実行
                    Call _database.ExecuteSql(strUpdate)

                Loop
            End If

            ' This is reached only after every selected row has been inserted.
            J06011更11 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to the message so the failing step can be identified.
            Throw New Exception("J06011更11 " & ex.Message, ex)
        Finally
            'クリーンアップ
            If jisyaMst03 IsNot Nothing Then
                ' The reader is disposed on success and on failure alike, after the last insert
                ' has run.
                jisyaMst03.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Resets columns in the DIV 00 rows of JISY07012 for the same insurer scope as J06011更11. Each
    ''' row is updated in place by its PKSEQ. Text columns are blanked and numeric columns are
    ''' zeroed, while the key columns keep their values.
    ''' </summary>
    Public Function J06011更CL2(ByVal gikbn1 As Integer) As Boolean
        Dim jisyaMst03 As OdbcDataReader = Nothing
        ' The result stays False until every update has run, and any failure is rethrown, so
        ' callers see True or an exception.
        J06011更CL2 = False

        Dim strSelect2 As String = "select "
        ' PKSEQ is the only column the update's WHERE clause uses, so each statement touches
        ' exactly the row just read.
        strSelect2 &= " tb1.PKSEQ as tb1_PKSEQ"
        strSelect2 &= ",tb1.NENDO as tb1_NENDO"
        strSelect2 &= ",tb1.TUKI as tb1_TUKI"
        strSelect2 &= ",tb1.TCD as tb1_TCD"
        strSelect2 &= ",tb1.HCD as tb1_HCD"
        strSelect2 &= ",tb1.DIV as tb1_DIV"
        strSelect2 &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSelect2 &= ",tb1.J300101 as tb1_J300101"
        strSelect2 &= ",tb1.J300102 as tb1_J300102"
        strSelect2 &= ",tb1.J300103 as tb1_J300103"
        strSelect2 &= ",tb1.J300104 as tb1_J300104"
        strSelect2 &= ",tb1.J300105 as tb1_J300105"
        strSelect2 &= ",tb1.J300106 as tb1_J300106"
        strSelect2 &= ",tb1.J300107 as tb1_J300107"
        strSelect2 &= ",tb1.J300201 as tb1_J300201"
        strSelect2 &= ",tb1.J300202 as tb1_J300202"
        strSelect2 &= ",tb1.J300203 as tb1_J300203"
        strSelect2 &= ",tb1.J300204 as tb1_J300204"
        strSelect2 &= ",tb1.J300205 as tb1_J300205"
        strSelect2 &= ",tb1.J300206 as tb1_J300206"
        strSelect2 &= ",tb1.J300207 as tb1_J300207"
        strSelect2 &= ",tb1.J300301 as tb1_J300301"
        strSelect2 &= ",tb1.J300302 as tb1_J300302"
        strSelect2 &= ",tb1.J300303 as tb1_J300303"
        strSelect2 &= ",tb1.J300304 as tb1_J300304"
        strSelect2 &= ",tb1.J300305 as tb1_J300305"
        strSelect2 &= ",tb1.J300306 as tb1_J300306"
        strSelect2 &= ",tb1.J300307 as tb1_J300307"
        strSelect2 &= ",tb1.J300401 as tb1_J300401"
        strSelect2 &= ",tb1.J300402 as tb1_J300402"
        strSelect2 &= ",tb1.J300403 as tb1_J300403"
        strSelect2 &= ",tb1.J300404 as tb1_J300404"
        strSelect2 &= ",tb1.J300405 as tb1_J300405"
        strSelect2 &= ",tb1.J300406 as tb1_J300406"
        strSelect2 &= ",tb1.J300407 as tb1_J300407"
        strSelect2 &= ",tb1.J304001 as tb1_J304001"
        strSelect2 &= ",tb1.J304002 as tb1_J304002"
        strSelect2 &= ",tb1.J304003 as tb1_J304003"
        strSelect2 &= ",tb1.J304004 as tb1_J304004"
        strSelect2 &= ",tb1.J304005 as tb1_J304005"
        strSelect2 &= ",tb1.J304006 as tb1_J304006"
        strSelect2 &= ",tb1.J304007 as tb1_J304007"
        strSelect2 &= ",tb1.J304101 as tb1_J304101"
        strSelect2 &= ",tb1.J304102 as tb1_J304102"
        strSelect2 &= ",tb1.J304103 as tb1_J304103"
        strSelect2 &= ",tb1.J304104 as tb1_J304104"
        strSelect2 &= ",tb1.J304105 as tb1_J304105"
        strSelect2 &= ",tb1.J304106 as tb1_J304106"
        strSelect2 &= ",tb1.J304107 as tb1_J304107"
        strSelect2 &= ",tb1.J304401 as tb1_J304401"
        strSelect2 &= ",tb1.J304402 as tb1_J304402"
        strSelect2 &= ",tb1.J304403 as tb1_J304403"
        strSelect2 &= ",tb1.J304404 as tb1_J304404"
        strSelect2 &= ",tb1.J304405 as tb1_J304405"
        strSelect2 &= ",tb1.J304406 as tb1_J304406"
        strSelect2 &= ",tb1.J304407 as tb1_J304407"
        strSelect2 &= ",tb1.J304501 as tb1_J304501"
        strSelect2 &= ",tb1.J304502 as tb1_J304502"
        strSelect2 &= ",tb1.J304503 as tb1_J304503"
        strSelect2 &= ",tb1.J304504 as tb1_J304504"
        strSelect2 &= ",tb1.J304505 as tb1_J304505"
        strSelect2 &= ",tb1.J304506 as tb1_J304506"
        strSelect2 &= ",tb1.J304507 as tb1_J304507"
        strSelect2 &= ",tb1.J400101 as tb1_J400101"
        strSelect2 &= ",tb1.J400102 as tb1_J400102"
        strSelect2 &= ",tb1.J400103 as tb1_J400103"
        strSelect2 &= ",tb1.J400104 as tb1_J400104"
        strSelect2 &= ",tb1.J400105 as tb1_J400105"
        strSelect2 &= ",tb1.J400106 as tb1_J400106"
        strSelect2 &= ",tb1.J400107 as tb1_J400107"
        strSelect2 &= ",tb1.J400201 as tb1_J400201"
        strSelect2 &= ",tb1.J400202 as tb1_J400202"
        strSelect2 &= ",tb1.J400203 as tb1_J400203"
        strSelect2 &= ",tb1.J400204 as tb1_J400204"
        strSelect2 &= ",tb1.J400205 as tb1_J400205"
        strSelect2 &= ",tb1.J400206 as tb1_J400206"
        strSelect2 &= ",tb1.J400207 as tb1_J400207"
        strSelect2 &= ",tb1.J400301 as tb1_J400301"
        strSelect2 &= ",tb1.J400302 as tb1_J400302"
        strSelect2 &= ",tb1.J400303 as tb1_J400303"
        strSelect2 &= ",tb1.J400304 as tb1_J400304"
        strSelect2 &= ",tb1.J400305 as tb1_J400305"
        strSelect2 &= ",tb1.J400306 as tb1_J400306"
        strSelect2 &= ",tb1.J400307 as tb1_J400307"
        strSelect2 &= ",tb1.J400401 as tb1_J400401"
        strSelect2 &= ",tb1.J400402 as tb1_J400402"
        strSelect2 &= ",tb1.J400403 as tb1_J400403"
        strSelect2 &= ",tb1.J400404 as tb1_J400404"
        strSelect2 &= ",tb1.J400405 as tb1_J400405"
        strSelect2 &= ",tb1.J400406 as tb1_J400406"
        strSelect2 &= ",tb1.J400407 as tb1_J400407"
        strSelect2 &= ",tb1.J404001 as tb1_J404001"
        strSelect2 &= ",tb1.J404002 as tb1_J404002"
        strSelect2 &= ",tb1.J404003 as tb1_J404003"
        strSelect2 &= ",tb1.J404004 as tb1_J404004"
        strSelect2 &= ",tb1.J404005 as tb1_J404005"
        strSelect2 &= ",tb1.J404006 as tb1_J404006"
        strSelect2 &= ",tb1.J404007 as tb1_J404007"
        strSelect2 &= ",tb1.J404101 as tb1_J404101"
        strSelect2 &= ",tb1.J404102 as tb1_J404102"
        strSelect2 &= ",tb1.J404103 as tb1_J404103"
        strSelect2 &= ",tb1.J404104 as tb1_J404104"
        strSelect2 &= ",tb1.J404105 as tb1_J404105"
        strSelect2 &= ",tb1.J404106 as tb1_J404106"
        strSelect2 &= ",tb1.J404107 as tb1_J404107"
        strSelect2 &= ",tb1.J404401 as tb1_J404401"
        strSelect2 &= ",tb1.J404402 as tb1_J404402"
        strSelect2 &= ",tb1.J404403 as tb1_J404403"
        strSelect2 &= ",tb1.J404404 as tb1_J404404"
        strSelect2 &= ",tb1.J404405 as tb1_J404405"
        strSelect2 &= ",tb1.J404406 as tb1_J404406"
        strSelect2 &= ",tb1.J404407 as tb1_J404407"
        strSelect2 &= ",tb1.J404501 as tb1_J404501"
        strSelect2 &= ",tb1.J404502 as tb1_J404502"
        strSelect2 &= ",tb1.J404503 as tb1_J404503"
        strSelect2 &= ",tb1.J404504 as tb1_J404504"
        strSelect2 &= ",tb1.J404505 as tb1_J404505"
        strSelect2 &= ",tb1.J404506 as tb1_J404506"
        strSelect2 &= ",tb1.J404507 as tb1_J404507"

        strSelect2 &= " from JISY07012 as tb1"
        ' The year, prefecture and gikbn1 insurer filter matches J06011更11. With 0 it selects one
        ' insurer, with 1 it selects the SEL = 1 insurers, and any other value selects nothing.
        strSelect2 &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSelect2 &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        strSelect2 &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        strSelect2 &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD"
        strSelect2 &= "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        strSelect2 &= "  and  tb1.HCD between 300 and 887 "
        ' Only DIV 0 rows are reset, unlike the DIV 1–30 range read in J06011更11.
        strSelect2 &= " and  tb1.DIV = 00 "

        Try
            '実行
            jisyaMst03 = _database.ExecuteSql2(strSelect2)


            Dim strUpdate As String

            ' With no matching rows nothing is updated and the method still returns True.
            If jisyaMst03.HasRows Then
                Do While jisyaMst03.Read
                    ' A fresh UPDATE is built per row, and all values are literals in the SQL
                    ' text.
                    strUpdate = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD and DIV are set back to the values just read from the same
                    ' row, so they remain unchanged.
                    strUpdate &= " NENDO =  '" & jisyaMst03("tb1_NENDO") & "'"
                    strUpdate &= ",TCD =  " & jisyaMst03("tb1_TCD")
                    strUpdate &= ",HCD =  " & jisyaMst03("tb1_HCD")
                    strUpdate &= ",DIV =  " & jisyaMst03("tb1_DIV")
                    ' CHKKEY is rewritten with its own value, with quotes doubled so an apostrophe
                    ' cannot break the literal.
                    strUpdate &= ",CHKKEY =  '" & jisyaMst03("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J3001xx–J3004xx and J3040xx columns, 35 in all with suffixes 01–07, are
                    ' set to empty strings.
                    strUpdate &= ",J300101 =  ''"
                    strUpdate &= ",J300102 =  ''"
                    strUpdate &= ",J300103 =  ''"
                    strUpdate &= ",J300104 =  ''"
                    strUpdate &= ",J300105 =  ''"
                    strUpdate &= ",J300106 =  ''"
                    strUpdate &= ",J300107 =  ''"
                    strUpdate &= ",J300201 =  ''"
                    strUpdate &= ",J300202 =  ''"
                    strUpdate &= ",J300203 =  ''"
                    strUpdate &= ",J300204 =  ''"
                    strUpdate &= ",J300205 =  ''"
                    strUpdate &= ",J300206 =  ''"
                    strUpdate &= ",J300207 =  ''"
                    strUpdate &= ",J300301 =  ''"
                    strUpdate &= ",J300302 =  ''"
                    strUpdate &= ",J300303 =  ''"
                    strUpdate &= ",J300304 =  ''"
                    strUpdate &= ",J300305 =  ''"
                    strUpdate &= ",J300306 =  ''"
                    strUpdate &= ",J300307 =  ''"
                    strUpdate &= ",J300401 =  ''"
                    strUpdate &= ",J300402 =  ''"
                    strUpdate &= ",J300403 =  ''"
                    strUpdate &= ",J300404 =  ''"
                    strUpdate &= ",J300405 =  ''"
                    strUpdate &= ",J300406 =  ''"
                    strUpdate &= ",J300407 =  ''"
                    strUpdate &= ",J304001 =  ''"
                    strUpdate &= ",J304002 =  ''"
                    strUpdate &= ",J304003 =  ''"
                    strUpdate &= ",J304004 =  ''"
                    strUpdate &= ",J304005 =  ''"
                    strUpdate &= ",J304006 =  ''"
                    strUpdate &= ",J304007 =  ''"
                    ' The J3041xx, J3044xx and J3045xx columns, 21 in all, are set to 0.
                    ' Concatenating & 0 writes the digit 0 unquoted.
                    strUpdate &= ",J304101 =  " & 0
                    strUpdate &= ",J304102 =  " & 0
                    strUpdate &= ",J304103 =  " & 0
                    strUpdate &= ",J304104 =  " & 0
                    strUpdate &= ",J304105 =  " & 0
                    strUpdate &= ",J304106 =  " & 0
                    strUpdate &= ",J304107 =  " & 0
                    strUpdate &= ",J304401 =  " & 0
                    strUpdate &= ",J304402 =  " & 0
                    strUpdate &= ",J304403 =  " & 0
                    strUpdate &= ",J304404 =  " & 0
                    strUpdate &= ",J304405 =  " & 0
                    strUpdate &= ",J304406 =  " & 0
                    strUpdate &= ",J304407 =  " & 0
                    strUpdate &= ",J304501 =  " & 0
                    strUpdate &= ",J304502 =  " & 0
                    strUpdate &= ",J304503 =  " & 0
                    strUpdate &= ",J304504 =  " & 0
                    strUpdate &= ",J304505 =  " & 0
                    strUpdate &= ",J304506 =  " & 0
                    strUpdate &= ",J304507 =  " & 0
                    ' The J4 block has the same shape as the J3 block: 35 text columns blanked
                    ' here, followed by 21 numeric columns zeroed.
                    strUpdate &= ",J400101 =  ''"
                    strUpdate &= ",J400102 =  ''"
                    strUpdate &= ",J400103 =  ''"
                    strUpdate &= ",J400104 =  ''"
                    strUpdate &= ",J400105 =  ''"
                    strUpdate &= ",J400106 =  ''"
                    strUpdate &= ",J400107 =  ''"
                    strUpdate &= ",J400201 =  ''"
                    strUpdate &= ",J400202 =  ''"
                    strUpdate &= ",J400203 =  ''"
                    strUpdate &= ",J400204 =  ''"
                    strUpdate &= ",J400205 =  ''"
                    strUpdate &= ",J400206 =  ''"
                    strUpdate &= ",J400207 =  ''"
                    strUpdate &= ",J400301 =  ''"
                    strUpdate &= ",J400302 =  ''"
                    strUpdate &= ",J400303 =  ''"
                    strUpdate &= ",J400304 =  ''"
                    strUpdate &= ",J400305 =  ''"
                    strUpdate &= ",J400306 =  ''"
                    strUpdate &= ",J400307 =  ''"
                    strUpdate &= ",J400401 =  ''"
                    strUpdate &= ",J400402 =  ''"
                    strUpdate &= ",J400403 =  ''"
                    strUpdate &= ",J400404 =  ''"
                    strUpdate &= ",J400405 =  ''"
                    strUpdate &= ",J400406 =  ''"
                    strUpdate &= ",J400407 =  ''"
                    strUpdate &= ",J404001 =  ''"
                    strUpdate &= ",J404002 =  ''"
                    strUpdate &= ",J404003 =  ''"
                    strUpdate &= ",J404004 =  ''"
                    strUpdate &= ",J404005 =  ''"
                    strUpdate &= ",J404006 =  ''"
                    strUpdate &= ",J404007 =  ''"
                    ' The J4041xx, J4044xx and J4045xx columns are zeroed the same way as their J3
                    ' counterparts.
                    strUpdate &= ",J404101 =  " & 0
                    strUpdate &= ",J404102 =  " & 0
                    strUpdate &= ",J404103 =  " & 0
                    strUpdate &= ",J404104 =  " & 0
                    strUpdate &= ",J404105 =  " & 0
                    strUpdate &= ",J404106 =  " & 0
                    strUpdate &= ",J404107 =  " & 0
                    strUpdate &= ",J404401 =  " & 0
                    strUpdate &= ",J404402 =  " & 0
                    strUpdate &= ",J404403 =  " & 0
                    strUpdate &= ",J404404 =  " & 0
                    strUpdate &= ",J404405 =  " & 0
                    strUpdate &= ",J404406 =  " & 0
                    strUpdate &= ",J404407 =  " & 0
                    strUpdate &= ",J404501 =  " & 0
                    strUpdate &= ",J404502 =  " & 0
                    strUpdate &= ",J404503 =  " & 0
                    strUpdate &= ",J404504 =  " & 0
                    strUpdate &= ",J404505 =  " & 0
                    strUpdate &= ",J404506 =  " & 0
                    strUpdate &= ",J404507 =  " & 0
                    ' Matching on PKSEQ confines the update to the single row read in this
                    ' iteration.
                    strUpdate &= " where PKSEQ = " & jisyaMst03("tb1_PKSEQ") & ";"

                    '実行
                    Call _database.ExecuteSql(strUpdate)


                Loop
            End If

            ' This is reached only after every selected row has been updated.
            J06011更CL2 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, matching J06011更11.
            Throw New Exception("J06011更CL2 " & ex.Message, ex)
        Finally
            'クリーンアップ
            If jisyaMst03 IsNot Nothing Then
                ' The reader is disposed whether the loop finished or an update threw.
                jisyaMst03.Dispose()
            End If
        End Try

    End Function

End Class
