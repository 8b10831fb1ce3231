' Extracts and resets data for one fiscal year and prefecture, covering either a single insurer or
' every insurer flagged for selection. J06005更31 empties the work table JISY07WK, reads the
' qualifying JISY08F31A rows and inserts one derived work row per source row, folding in the
' paired row whose DIV is 18 higher. J06005更32 reads the matching JISY07002A rows and clears a
' fixed block of their columns with one UPDATE per row, keyed by PKSEQ. Both methods read the
' shared members FiscalYear, PrefectureNumber and InsurerNumber, send their SQL through _database,
' and rethrow any failure with the method name prefixed to the message.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the insurer scope: 0 means only InsurerNumber, and 1 means every insurer
    ''' whose 保険者マスタ row has SEL = 1. The result is True whenever the method returns normally.
    ''' </summary>
    Public Function J06005更31(ByVal gikbn1 As Integer) As Boolean

        Dim rs1 As OdbcDataReader = Nothing
        Dim cmdText As String
        Dim cmdText2 As String
        Dim ret As Boolean = False
        ' The work table is emptied before the select, so it ends up holding only this run's rows.
        ' This statement is outside the Try, so a failure here reaches the caller without the
        ' method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        cmdText = "select "
        cmdText += " tb1.NENDO as tb1_NENDO"
        cmdText += ",tb1.TUKI as tb1_TUKI"
        cmdText += ",tb1.TCD as tb1_TCD"
        cmdText += ",tb1.HCD as tb1_HCD"
        cmdText += ",tb1.DIV as tb1_DIV"
        cmdText += ",tb1.CHKKEY as tb1_CHKKEY"

        cmdText += ",tb1.J0001 as tb1_J0001"
        cmdText += ",tb1.J0002 as tb1_J0002"
        cmdText += ",tb1.J0003 as tb1_J0003"
        cmdText += ",tb1.J0004 as tb1_J0004"
        cmdText += ",tb1.J0010 as tb1_J0010"
        cmdText += ",tb1.J0011 as tb1_J0011"
        cmdText += ",tb1.J0014 as tb1_J0014"
        cmdText += ",tb1.J0017 as tb1_J0017"
        cmdText += " from JISY08F31A as tb1"
        ' FiscalYear is wrapped in quotes as a string literal. PrefectureNumber and InsurerNumber
        ' are spliced in unquoted as numbers.
        cmdText += "  where tb1.NENDO =  '" & FiscalYear & "' "
        cmdText += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' Each branch compares the literal gikbn1 value, so the database picks the branch. With
        ' gikbn1 = 0 only the first branch can match, with 1 only the second, and any other value
        ' matches no rows.
        cmdText += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) "

        cmdText += " and  tb1.J0010<>'' "
        ' Leading zeros in these literals have no effect: HCD must be a number from 1 to 299 and
        ' DIV from 1 to 18.
        cmdText += " and  tb1.HCD between 001 and 299 "
        cmdText += " and  tb1.DIV between 01 and 18 "
        ' A row also qualifies when its own J0011 is zero but its partner row (same NENDO, TCD and
        ' HCD, with DIV + 18) has a nonzero J0011. For example, DIV 5 is checked against DIV 23.
        ' If no partner row exists, the subquery yields NULL, the comparison is not true, and the
        ' row needs its own nonzero J0011.
        cmdText += " and  (tb1.J0011<>0  or  ( (select J0011 from JISY08F31A where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try

            'チェック付き抽出
            rs1 = _database.ExecuteSql2(cmdText)


            ' When nothing qualifies, no inserts run and the method still returns True with
            ' JISY07WK left empty.
            If rs1.HasRows Then
                While (rs1.Read())

                    cmdText2 = "insert into JISY07WK("
                    cmdText2 += "  NENDO"
                    cmdText2 += " ,TUKI"
                    cmdText2 += " ,TCD"
                    cmdText2 += " ,HCD"
                    cmdText2 += " ,DIV"
                    cmdText2 += " ,CHKKEY"
                    cmdText2 += " ,J0001"
                    cmdText2 += " ,J0002"
                    cmdText2 += " ,J0003"
                    cmdText2 += " ,J0004"


                    ' Values map to columns by position. J0040 receives the source J0010, J0041
                    ' the computed sum, J0042 zero, J0044 the source J0017, and J0045 zero.
                    cmdText2 += " ,J0040"
                    cmdText2 += " ,J0041"
                    cmdText2 += " ,J0042"
                    cmdText2 += " ,J0044"
                    cmdText2 += " ,J0045"


                    cmdText2 += ")"
                    cmdText2 += " values("
                    cmdText2 += " " + SqlQuote(rs1("tb1_NENDO"))
                    ' A database NULL in TUKI is written as the SQL keyword null. Every other text
                    ' field goes through SqlQuote without a null check.
                    cmdText2 += "," + IIf(IsDBNull(rs1("tb1_TUKI")), "null", SqlQuote(rs1("tb1_TUKI")))
                    cmdText2 += "," + rs1("tb1_TCD").ToString
                    cmdText2 += "," + rs1("tb1_HCD").ToString
                    cmdText2 += "," + rs1("tb1_DIV").ToString
                    cmdText2 += "," + SqlQuote(rs1("tb1_CHKKEY"))

                    cmdText2 += "," + SqlQuote(rs1("tb1_J0001"))
                    cmdText2 += "," + SqlQuote(rs1("tb1_J0002"))
                    cmdText2 += "," + SqlQuote(rs1("tb1_J0003"))
                    cmdText2 += "," + SqlQuote(rs1("tb1_J0004"))
                    cmdText2 += "," + SqlQuote(rs1("tb1_J0010"))

                    ' J0041 is the row's own J0011 minus J0014, plus the same difference read from
                    ' the partner row through Refer2, with "" passed as the last argument. For
                    ' example, own 10 - 3 = 7 and partner 5 - 2 = 3 give 10.
                    cmdText2 += "," & ((rs1("tb1_J0011") - rs1("tb1_J0014")) + Refer2("JISY08F31A", "J0011-J0014", "NENDO = " & SqlQuote(rs1("tb1_NENDO")) & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD") & " And " & "DIV" & " = " & (rs1("tb1_DIV") + 18), "")).ToString
                    cmdText2 += ",0"
                    cmdText2 += "," & rs1("tb1_J0017").ToString
                    cmdText2 += ",0"
                    cmdText2 += ");"
                    ' One INSERT is sent per source row while the reader is still open on the
                    ' select.
                    _database.ExecuteSql(cmdText2)

                End While
            End If


            ' ret becomes True only after every row has been written. Any exception in the Try is
            ' rethrown below, so False is never returned.
            ret = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name so the failing step can be identified.
            Throw New Exception("J06005更31 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path.
            If rs1 IsNot Nothing Then rs1.Dispose()

        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Uses the same gikbn1 scoping as J06005更31. For every JISY07002A row in scope, the J3001xx to
    ''' J3004xx and J3040xx columns are set to empty strings, and the J3041xx, J3044xx and J3045xx
    ''' columns are set to zero. Returns True whenever it returns normally.
    ''' </summary>
    Public Function J06005更32(ByVal gikbn1 As Integer) As Boolean

        Dim rs1 As OdbcDataReader = Nothing
        Dim cmdText As String
        Dim ret As Boolean = False

        cmdText = "select "
        cmdText += " tb1.PKSEQ as tb1_PKSEQ"
        cmdText += ",tb1.NENDO as tb1_NENDO"
        cmdText += ",tb1.TUKI as tb1_TUKI"
        cmdText += ",tb1.TCD as tb1_TCD"
        cmdText += ",tb1.HCD as tb1_HCD"
        cmdText += ",tb1.DIV as tb1_DIV"
        cmdText += ",tb1.CHKKEY as tb1_CHKKEY"

        cmdText += ",tb1.J300101 as tb1_J300101"
        cmdText += ",tb1.J300102 as tb1_J300102"
        cmdText += ",tb1.J300103 as tb1_J300103"
        cmdText += ",tb1.J300104 as tb1_J300104"
        cmdText += ",tb1.J300105 as tb1_J300105"
        cmdText += ",tb1.J300106 as tb1_J300106"
        cmdText += ",tb1.J300107 as tb1_J300107"
        cmdText += ",tb1.J300108 as tb1_J300108"
        cmdText += ",tb1.J300109 as tb1_J300109"
        cmdText += ",tb1.J300201 as tb1_J300201"
        cmdText += ",tb1.J300202 as tb1_J300202"
        cmdText += ",tb1.J300203 as tb1_J300203"
        cmdText += ",tb1.J300204 as tb1_J300204"
        cmdText += ",tb1.J300205 as tb1_J300205"
        cmdText += ",tb1.J300206 as tb1_J300206"
        cmdText += ",tb1.J300207 as tb1_J300207"
        cmdText += ",tb1.J300208 as tb1_J300208"
        cmdText += ",tb1.J300209 as tb1_J300209"
        cmdText += ",tb1.J300301 as tb1_J300301"
        cmdText += ",tb1.J300302 as tb1_J300302"
        cmdText += ",tb1.J300303 as tb1_J300303"
        cmdText += ",tb1.J300304 as tb1_J300304"
        cmdText += ",tb1.J300305 as tb1_J300305"
        cmdText += ",tb1.J300306 as tb1_J300306"
        cmdText += ",tb1.J300307 as tb1_J300307"
        cmdText += ",tb1.J300308 as tb1_J300308"
        cmdText += ",tb1.J300309 as tb1_J300309"
        cmdText += ",tb1.J300401 as tb1_J300401"
        cmdText += ",tb1.J300402 as tb1_J300402"
        cmdText += ",tb1.J300403 as tb1_J300403"
        cmdText += ",tb1.J300404 as tb1_J300404"
        cmdText += ",tb1.J300405 as tb1_J300405"
        cmdText += ",tb1.J300406 as tb1_J300406"
        cmdText += ",tb1.J300407 as tb1_J300407"
        cmdText += ",tb1.J300408 as tb1_J300408"
        cmdText += ",tb1.J300409 as tb1_J300409"
        cmdText += ",tb1.J304001 as tb1_J304001"
        cmdText += ",tb1.J304002 as tb1_J304002"
        cmdText += ",tb1.J304003 as tb1_J304003"
        cmdText += ",tb1.J304004 as tb1_J304004"
        cmdText += ",tb1.J304005 as tb1_J304005"
        cmdText += ",tb1.J304006 as tb1_J304006"
        cmdText += ",tb1.J304007 as tb1_J304007"
        cmdText += ",tb1.J304008 as tb1_J304008"
        cmdText += ",tb1.J304009 as tb1_J304009"
        cmdText += ",tb1.J304101 as tb1_J304101"
        cmdText += ",tb1.J304102 as tb1_J304102"
        cmdText += ",tb1.J304103 as tb1_J304103"
        cmdText += ",tb1.J304104 as tb1_J304104"
        cmdText += ",tb1.J304105 as tb1_J304105"
        cmdText += ",tb1.J304106 as tb1_J304106"
        cmdText += ",tb1.J304107 as tb1_J304107"
        cmdText += ",tb1.J304108 as tb1_J304108"
        cmdText += ",tb1.J304109 as tb1_J304109"
        cmdText += ",tb1.J304401 as tb1_J304401"
        cmdText += ",tb1.J304402 as tb1_J304402"
        cmdText += ",tb1.J304403 as tb1_J304403"
        cmdText += ",tb1.J304404 as tb1_J304404"
        cmdText += ",tb1.J304405 as tb1_J304405"
        cmdText += ",tb1.J304406 as tb1_J304406"
        cmdText += ",tb1.J304407 as tb1_J304407"
        cmdText += ",tb1.J304408 as tb1_J304408"
        cmdText += ",tb1.J304409 as tb1_J304409"
        cmdText += ",tb1.J304501 as tb1_J304501"
        cmdText += ",tb1.J304502 as tb1_J304502"
        cmdText += ",tb1.J304503 as tb1_J304503"
        cmdText += ",tb1.J304504 as tb1_J304504"
        cmdText += ",tb1.J304505 as tb1_J304505"
        cmdText += ",tb1.J304506 as tb1_J304506"
        cmdText += ",tb1.J304507 as tb1_J304507"
        cmdText += ",tb1.J304508 as tb1_J304508"
        cmdText += ",tb1.J304509 as tb1_J304509"
        cmdText += " from JISY07002A as tb1"
        cmdText += "  where tb1.NENDO =  '" & FiscalYear & "' "
        cmdText += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' This is the same year, prefecture and insurer filter as J06005更31, without the HCD, DIV
        ' or J0011 limits, so every row in scope is cleared.
        cmdText += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) "


        Try

            'チェック付き抽出
            rs1 = _database.ExecuteSql2(cmdText)


            ' When there are no matching rows, nothing is updated and the method still returns
            ' True.
            If rs1.HasRows Then
                While (rs1.Read())

                    '更新

                    cmdText = "UPDATE JISY07002A SET "
                    ' These columns are set to empty strings rather than NULL.
                    cmdText += " J300101 = ''"
                    cmdText += ",J300102 = ''"
                    cmdText += ",J300103 = ''"
                    cmdText += ",J300104 = ''"
                    cmdText += ",J300105 = ''"
                    cmdText += ",J300106 = ''"
                    cmdText += ",J300107 = ''"
                    cmdText += ",J300108 = ''"
                    cmdText += ",J300109 = ''"
                    cmdText += ",J300201 = ''"
                    cmdText += ",J300202 = ''"
                    cmdText += ",J300203 = ''"
                    cmdText += ",J300204 = ''"
                    cmdText += ",J300205 = ''"
                    cmdText += ",J300206 = ''"
                    cmdText += ",J300207 = ''"
                    cmdText += ",J300208 = ''"
                    cmdText += ",J300209 = ''"
                    cmdText += ",J300301 = ''"
                    cmdText += ",J300302 = ''"
                    cmdText += ",J300303 = ''"
                    cmdText += ",J300304 = ''"
                    cmdText += ",J300305 = ''"
                    cmdText += ",J300306 = ''"
                    cmdText += ",J300307 = ''"
                    cmdText += ",J300308 = ''"
                    cmdText += ",J300309 = ''"
                    cmdText += ",J300401 = ''"
                    cmdText += ",J300402 = ''"
                    cmdText += ",J300403 = ''"
                    cmdText += ",J300404 = ''"
                    cmdText += ",J300405 = ''"
                    cmdText += ",J300406 = ''"
                    cmdText += ",J300407 = ''"
                    cmdText += ",J300408 = ''"
                    cmdText += ",J300409 = ''"
                    cmdText += ",J304001 = ''"
                    cmdText += ",J304002 = ''"
                    cmdText += ",J304003 = ''"
                    cmdText += ",J304004 = ''"
                    cmdText += ",J304005 = ''"
                    cmdText += ",J304006 = ''"
                    cmdText += ",J304007 = ''"
                    cmdText += ",J304008 = ''"
                    cmdText += ",J304009 = ''"

                    ' Concatenating the integer 0 writes the unquoted numeric literal 0 into the
                    ' SQL.
                    cmdText += ",J304101 =  " & 0
                    cmdText += ",J304102 =  " & 0
                    cmdText += ",J304103 =  " & 0
                    cmdText += ",J304104 =  " & 0
                    cmdText += ",J304105 =  " & 0
                    cmdText += ",J304106 =  " & 0
                    cmdText += ",J304107 =  " & 0
                    cmdText += ",J304108 =  " & 0
                    cmdText += ",J304109 =  " & 0
                    cmdText += ",J304401 =  " & 0
                    cmdText += ",J304402 =  " & 0
                    cmdText += ",J304403 =  " & 0
                    cmdText += ",J304404 =  " & 0
                    cmdText += ",J304405 =  " & 0
                    cmdText += ",J304406 =  " & 0
                    cmdText += ",J304407 =  " & 0
                    cmdText += ",J304408 =  " & 0
                    cmdText += ",J304409 =  " & 0
                    cmdText += ",J304501 =  " & 0
                    cmdText += ",J304502 =  " & 0
                    cmdText += ",J304503 =  " & 0
                    cmdText += ",J304504 =  " & 0
                    cmdText += ",J304505 =  " & 0
                    cmdText += ",J304506 =  " & 0
                    cmdText += ",J304507 =  " & 0
                    cmdText += ",J304508 =  " & 0
                    cmdText += ",J304509 =  " & 0


                    ' Each UPDATE targets exactly the row just read, identified by its PKSEQ value
                    ' spliced in unquoted.
                    cmdText += " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(cmdText)

                End While
            End If


            ' ret becomes True only after every matching row has been updated. Any exception is
            ' rethrown, so False never reaches the caller.
            ret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06005更32 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader even when an UPDATE fails partway through,
            ' which leaves the rows before the failure already cleared.
            If rs1 IsNot Nothing Then rs1.Dispose()

        End Try

        Return ret
    End Function
End Class
