' Two update steps that work through _database for the year, prefecture and insurer held in
' FiscalYear, PrefectureNumber and InsurerNumber. J06006更31 empties the work table JISY07WK and
' refills it from JISY08F31B, inserting one row per selected source row with an amount built from
' that row and its companion row at DIV+18. J06006更32 blanks the text columns and zeroes the
' numeric columns of each matching JISY07002B row. Both use gikbn1 to choose between the single
' insurer and the insurers flagged in 保険者マスタ. Both rethrow any failure wrapped in an exception
' that starts with their own name.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Rebuilds JISY07WK from JISY08F31B for the current year and prefecture. The False set below
    ''' is only a starting value: every normal exit returns True, and failures arrive as exceptions
    ''' rather than as False.
    ''' </summary>
    Public Function J06006更31(ByVal gikbn1 As Integer) As Boolean
        Dim strSQL As String
        '-----------------------------
        '  ｱｯﾌﾟﾃﾞｰﾄ 
        '-----------------------------
        Dim r As OdbcDataReader = Nothing
        J06006更31 = False
        ' The delete runs before the Try block, so a failure here propagates without the
        ' method-name prefix. After a successful run, the work table holds only rows inserted by
        ' this call.
        _database.ExecuteSql("Delete From JISY07WK")

        '     == データ読込 ==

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
        strSQL = strSQL & " from JISY08F31B as tb1"
        ' FiscalYear is compared as quoted text, while TCD and HCD are compared as numbers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 picks the insurer filter. With 0, only HCD = InsurerNumber is kept. With 1, each
        ' insurer in the prefecture whose 保険者マスタ SEL is 1 is kept. Any other value satisfies
        ' neither branch and selects no rows. The SEL subquery must yield a single row per TCD/HCD
        ' pair.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        strSQL = strSQL & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        strSQL = strSQL & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "
        ' Only rows with a non-empty J0010, HCD from 1 to 299 and DIV from 1 to 18 are taken. Rows
        ' with DIV 19 to 36 are never inserted themselves and serve only as companion rows.
        strSQL = strSQL & " and  tb1.J0010<>''  and  tb1.HCD between 001 and 299 "
        ' A row qualifies when its own J0011 is nonzero or its companion row has a nonzero J0011.
        ' The companion row shares year, prefecture and insurer and has DIV+18. If no companion
        ' row exists, the subquery gives null, and only the row's own J0011 can admit it.
        strSQL = strSQL & " and  tb1.DIV between 01 and 18  and  (tb1.J0011<>0 "
        strSQL = strSQL & " or  ( (select J0011 from JISY08F31B where  NENDO = tb1.NENDO "
        strSQL = strSQL & " and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            r = _database.ExecuteSql2(strSQL)

            ' With no matching rows, the work table stays empty and the method still returns True.
            If (r.HasRows) Then
                Do While r.Read
                    ' Each source row becomes one insert. The work table's J0040 to J0045 columns
                    ' are filled from differently numbered source columns: J0010, a derived
                    ' amount, 0, J0017 and 0.
                    strSQL = "insert into JISY07WK("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,DIV"
                    strSQL = strSQL & " ,CHKKEY"
                    strSQL = strSQL & " ,J0001"
                    strSQL = strSQL & " ,J0002"
                    strSQL = strSQL & " ,J0003"
                    strSQL = strSQL & " ,J0004"
                    strSQL = strSQL & " ,J0040"
                    strSQL = strSQL & " ,J0041"
                    strSQL = strSQL & " ,J0042"
                    strSQL = strSQL & " ,J0044"
                    strSQL = strSQL & " ,J0045"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    strSQL += " '" + EscapeQuotes(r("tb1_NENDO")) + "'"
                    ' TUKI is the only column written as SQL null when its source is null; the
                    ' other text columns are always quoted.
                    strSQL += "," + IIf(IsDBNull(r("tb1_TUKI")), "null", "'" & EscapeQuotes(r("tb1_TUKI")) & "'")
                    strSQL = strSQL & "," & r("tb1_TCD").ToString
                    strSQL = strSQL & "," & r("tb1_HCD").ToString
                    strSQL = strSQL & "," & r("tb1_DIV").ToString
                    strSQL += ",'" + EscapeQuotes(r("tb1_CHKKEY")) + "'"
                    strSQL += ",'" + EscapeQuotes(r("tb1_J0001")) + "'"
                    strSQL += ",'" + EscapeQuotes(r("tb1_J0002")) + "'"
                    strSQL += ",'" + EscapeQuotes(r("tb1_J0003")) + "'"
                    strSQL += ",'" + EscapeQuotes(r("tb1_J0004")) + "'"
                    strSQL += ",'" + EscapeQuotes(r("tb1_J0010")) + "'"
                    ' J0041 is this row's J0011 minus J0014, plus the value Refer2 returns for
                    ' J0011-J0014 on the companion row. Because + binds tighter than &, DIV + 18
                    ' is computed before concatenation, so DIV 5 looks up DIV 23. Example: J0011
                    ' 100, J0014 30 and a companion result of 40 give 110. Option Strict Off lets
                    ' these Object values take part in arithmetic.
                    strSQL = strSQL & "," & (r("tb1_J0011") - r("tb1_J0014") + Refer2("JISY08F31B", "J0011-J0014", "NENDO = '" & EscapeQuotes(r("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV") + 18, "")).ToString
                    ' J0042 and J0045 always start at 0.
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & "," & r("tb1_J0017").ToString
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & ");"


                    ' Each insert is issued on its own while the select reader is still open.
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            J06006更31 = True
            Exit Function
        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06006更31 " & ex.Message, ex)
        Finally
            ' r stays Nothing if ExecuteSql2 throws, hence the check before disposing.
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Clears the J30xxxx columns of each JISY07002B row matching the year, prefecture and insurer
    ''' filter. It issues one UPDATE per row, keyed by the PKSEQ just read. Every normal exit
    ''' returns True; failures arrive as wrapped exceptions.
    ''' </summary>
    Public Function J06006更32(ByVal gikbn1 As Integer) As Boolean
        Dim strSQL As String
        '-----------------------------
        '  ｱｯﾌﾟﾃﾞｰﾄ 
        '-----------------------------
        Dim r As OdbcDataReader = Nothing
        J06006更32 = False


        '     == データ読込 ==

        strSQL = "select "
        ' PKSEQ is the only selected column the loop below uses; the other columns are read but
        ' not referenced.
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
        strSQL = strSQL & ",tb1.J300108 as tb1_J300108"
        strSQL = strSQL & ",tb1.J300109 as tb1_J300109"
        strSQL = strSQL & ",tb1.J300201 as tb1_J300201"
        strSQL = strSQL & ",tb1.J300202 as tb1_J300202"
        strSQL = strSQL & ",tb1.J300203 as tb1_J300203"
        strSQL = strSQL & ",tb1.J300204 as tb1_J300204"
        strSQL = strSQL & ",tb1.J300205 as tb1_J300205"
        strSQL = strSQL & ",tb1.J300206 as tb1_J300206"
        strSQL = strSQL & ",tb1.J300207 as tb1_J300207"
        strSQL = strSQL & ",tb1.J300208 as tb1_J300208"
        strSQL = strSQL & ",tb1.J300209 as tb1_J300209"
        strSQL = strSQL & ",tb1.J300301 as tb1_J300301"
        strSQL = strSQL & ",tb1.J300302 as tb1_J300302"
        strSQL = strSQL & ",tb1.J300303 as tb1_J300303"
        strSQL = strSQL & ",tb1.J300304 as tb1_J300304"
        strSQL = strSQL & ",tb1.J300305 as tb1_J300305"
        strSQL = strSQL & ",tb1.J300306 as tb1_J300306"
        strSQL = strSQL & ",tb1.J300307 as tb1_J300307"
        strSQL = strSQL & ",tb1.J300308 as tb1_J300308"
        strSQL = strSQL & ",tb1.J300309 as tb1_J300309"
        strSQL = strSQL & ",tb1.J300401 as tb1_J300401"
        strSQL = strSQL & ",tb1.J300402 as tb1_J300402"
        strSQL = strSQL & ",tb1.J300403 as tb1_J300403"
        strSQL = strSQL & ",tb1.J300404 as tb1_J300404"
        strSQL = strSQL & ",tb1.J300405 as tb1_J300405"
        strSQL = strSQL & ",tb1.J300406 as tb1_J300406"
        strSQL = strSQL & ",tb1.J300407 as tb1_J300407"
        strSQL = strSQL & ",tb1.J300408 as tb1_J300408"
        strSQL = strSQL & ",tb1.J300409 as tb1_J300409"
        strSQL = strSQL & ",tb1.J304001 as tb1_J304001"
        strSQL = strSQL & ",tb1.J304002 as tb1_J304002"
        strSQL = strSQL & ",tb1.J304003 as tb1_J304003"
        strSQL = strSQL & ",tb1.J304004 as tb1_J304004"
        strSQL = strSQL & ",tb1.J304005 as tb1_J304005"
        strSQL = strSQL & ",tb1.J304006 as tb1_J304006"
        strSQL = strSQL & ",tb1.J304007 as tb1_J304007"
        strSQL = strSQL & ",tb1.J304008 as tb1_J304008"
        strSQL = strSQL & ",tb1.J304009 as tb1_J304009"
        strSQL = strSQL & ",tb1.J304101 as tb1_J304101"
        strSQL = strSQL & ",tb1.J304102 as tb1_J304102"
        strSQL = strSQL & ",tb1.J304103 as tb1_J304103"
        strSQL = strSQL & ",tb1.J304104 as tb1_J304104"
        strSQL = strSQL & ",tb1.J304105 as tb1_J304105"
        strSQL = strSQL & ",tb1.J304106 as tb1_J304106"
        strSQL = strSQL & ",tb1.J304107 as tb1_J304107"
        strSQL = strSQL & ",tb1.J304108 as tb1_J304108"
        strSQL = strSQL & ",tb1.J304109 as tb1_J304109"
        strSQL = strSQL & ",tb1.J304401 as tb1_J304401"
        strSQL = strSQL & ",tb1.J304402 as tb1_J304402"
        strSQL = strSQL & ",tb1.J304403 as tb1_J304403"
        strSQL = strSQL & ",tb1.J304404 as tb1_J304404"
        strSQL = strSQL & ",tb1.J304405 as tb1_J304405"
        strSQL = strSQL & ",tb1.J304406 as tb1_J304406"
        strSQL = strSQL & ",tb1.J304407 as tb1_J304407"
        strSQL = strSQL & ",tb1.J304408 as tb1_J304408"
        strSQL = strSQL & ",tb1.J304409 as tb1_J304409"
        strSQL = strSQL & ",tb1.J304501 as tb1_J304501"
        strSQL = strSQL & ",tb1.J304502 as tb1_J304502"
        strSQL = strSQL & ",tb1.J304503 as tb1_J304503"
        strSQL = strSQL & ",tb1.J304504 as tb1_J304504"
        strSQL = strSQL & ",tb1.J304505 as tb1_J304505"
        strSQL = strSQL & ",tb1.J304506 as tb1_J304506"
        strSQL = strSQL & ",tb1.J304507 as tb1_J304507"
        strSQL = strSQL & ",tb1.J304508 as tb1_J304508"
        strSQL = strSQL & ",tb1.J304509 as tb1_J304509"
        strSQL = strSQL & " from JISY07002B as tb1"
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' This is the same gikbn1 switch as in J06006更31: 0 for InsurerNumber alone, 1 for the
        ' insurers with SEL = 1, and anything else matches nothing. Unlike J06006更31, no HCD, DIV,
        ' J0010 or amount limits apply here.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        strSQL = strSQL & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        strSQL = strSQL & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "

        Try
            r = _database.ExecuteSql2(strSQL)


            ' If nothing matches, no row is changed and True is still returned.
            If (r.HasRows) Then
                Do While r.Read
                    ' The J3001xx to J3004xx and J3040xx groups become empty strings. The J3041xx,
                    ' J3044xx and J3045xx groups become 0; concatenating the Integer 0 puts a
                    ' literal 0 into the SQL text.
                    strSQL = "UPDATE JISY07002B SET "
                    strSQL = strSQL & " J300101 = ''"
                    strSQL = strSQL & ",J300102 = ''"
                    strSQL = strSQL & ",J300103 = ''"
                    strSQL = strSQL & ",J300104 = ''"
                    strSQL = strSQL & ",J300105 = ''"
                    strSQL = strSQL & ",J300106 = ''"
                    strSQL = strSQL & ",J300107 = ''"
                    strSQL = strSQL & ",J300108 = ''"
                    strSQL = strSQL & ",J300109 = ''"
                    strSQL = strSQL & ",J300201 = ''"
                    strSQL = strSQL & ",J300202 = ''"
                    strSQL = strSQL & ",J300203 = ''"
                    strSQL = strSQL & ",J300204 = ''"
                    strSQL = strSQL & ",J300205 = ''"
                    strSQL = strSQL & ",J300206 = ''"
                    strSQL = strSQL & ",J300207 = ''"
                    strSQL = strSQL & ",J300208 = ''"
                    strSQL = strSQL & ",J300209 = ''"
                    strSQL = strSQL & ",J300301 = ''"
                    strSQL = strSQL & ",J300302 = ''"
                    strSQL = strSQL & ",J300303 = ''"
                    strSQL = strSQL & ",J300304 = ''"
                    strSQL = strSQL & ",J300305 = ''"
                    strSQL = strSQL & ",J300306 = ''"
                    strSQL = strSQL & ",J300307 = ''"
                    strSQL = strSQL & ",J300308 = ''"
                    strSQL = strSQL & ",J300309 = ''"
                    strSQL = strSQL & ",J300401 = ''"
                    strSQL = strSQL & ",J300402 = ''"
                    strSQL = strSQL & ",J300403 = ''"
                    strSQL = strSQL & ",J300404 = ''"
                    strSQL = strSQL & ",J300405 = ''"
                    strSQL = strSQL & ",J300406 = ''"
                    strSQL = strSQL & ",J300407 = ''"
                    strSQL = strSQL & ",J300408 = ''"
                    strSQL = strSQL & ",J300409 = ''"
                    strSQL = strSQL & ",J304001 = ''"
                    strSQL = strSQL & ",J304002 = ''"
                    strSQL = strSQL & ",J304003 = ''"
                    strSQL = strSQL & ",J304004 = ''"
                    strSQL = strSQL & ",J304005 = ''"
                    strSQL = strSQL & ",J304006 = ''"
                    strSQL = strSQL & ",J304007 = ''"
                    strSQL = strSQL & ",J304008 = ''"
                    strSQL = strSQL & ",J304009 = ''"
                    strSQL = strSQL & ",J304101 =  " & 0
                    strSQL = strSQL & ",J304102 =  " & 0
                    strSQL = strSQL & ",J304103 =  " & 0
                    strSQL = strSQL & ",J304104 =  " & 0
                    strSQL = strSQL & ",J304105 =  " & 0
                    strSQL = strSQL & ",J304106 =  " & 0
                    strSQL = strSQL & ",J304107 =  " & 0
                    strSQL = strSQL & ",J304108 =  " & 0
                    strSQL = strSQL & ",J304109 =  " & 0
                    strSQL = strSQL & ",J304401 =  " & 0
                    strSQL = strSQL & ",J304402 =  " & 0
                    strSQL = strSQL & ",J304403 =  " & 0
                    strSQL = strSQL & ",J304404 =  " & 0
                    strSQL = strSQL & ",J304405 =  " & 0
                    strSQL = strSQL & ",J304406 =  " & 0
                    strSQL = strSQL & ",J304407 =  " & 0
                    strSQL = strSQL & ",J304408 =  " & 0
                    strSQL = strSQL & ",J304409 =  " & 0
                    strSQL = strSQL & ",J304501 =  " & 0
                    strSQL = strSQL & ",J304502 =  " & 0
                    strSQL = strSQL & ",J304503 =  " & 0
                    strSQL = strSQL & ",J304504 =  " & 0
                    strSQL = strSQL & ",J304505 =  " & 0
                    strSQL = strSQL & ",J304506 =  " & 0
                    strSQL = strSQL & ",J304507 =  " & 0
                    strSQL = strSQL & ",J304508 =  " & 0
                    strSQL = strSQL & ",J304509 =  " & 0
                    ' PKSEQ is written unquoted as a number, so only rows carrying that key are
                    ' updated. Rows outside the filter are left untouched.
                    strSQL = strSQL & " where PKSEQ = " & r("tb1_PKSEQ") & ";"

                    ' Each update runs separately while the reader over the same table is still
                    ' open.
                    _database.ExecuteSql(strSQL)
                Loop
            End If

            J06006更32 = True
            Exit Function
        Catch ex As Exception
            ' Uses the same wrapping as J06006更31, with this method's name as the prefix.
            Throw New Exception("J06006更32 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try

    End Function
End Class
