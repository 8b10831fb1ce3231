' Two linked steps update this data. J06005更41 empties the work table JISY07WK and refills it from
' JISY08F41A, one row per qualifying DIV 1–18 entry. J06005更33 then joins that work table back to
' JISY07002A and copies each work row into the JISY07002A column group whose two-digit suffix
' equals the work row's DIV. J06005更33 reads only what J06005更41 left in JISY07WK, so it sees
' current data only when J06005更41 has run first for the same year, prefecture and insurer scope.
' Both methods build their SQL by concatenating FiscalYear, PrefectureNumber, InsurerNumber and
' gikbn1, and they report failure by throwing an exception prefixed with the method name.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Writes the work rows produced by J06005更41 into JISY07002A. gikbn1 picks the insurer scope:
    ''' 0 limits the query to InsurerNumber, and 1 takes every insurer whose 保険者マスタ.SEL is 1. Any
    ''' other value matches no row, so nothing is updated and the function still returns True.
    ''' </summary>
    Function J06005更33(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        ' The function name holds the return value. It stays False until the loop finishes, but
        ' failures leave through the rethrow in the Catch rather than by returning False.
        J06005更33 = False
        Dim SQLtxt As String
        SQLtxt = "select "
        SQLtxt = SQLtxt & " tb1.PKSEQ as tb1_PKSEQ"
        SQLtxt = SQLtxt & ",tb1.NENDO as tb1_NENDO"
        SQLtxt = SQLtxt & ",tb1.TUKI as tb1_TUKI"
        SQLtxt = SQLtxt & ",tb1.TCD as tb1_TCD"
        SQLtxt = SQLtxt & ",tb1.HCD as tb1_HCD"
        SQLtxt = SQLtxt & ",tb1.DIV as tb1_DIV"
        SQLtxt = SQLtxt & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLtxt = SQLtxt & ",tb1.J300101 as tb1_J300101"
        SQLtxt = SQLtxt & ",tb1.J300102 as tb1_J300102"
        SQLtxt = SQLtxt & ",tb1.J300103 as tb1_J300103"
        SQLtxt = SQLtxt & ",tb1.J300104 as tb1_J300104"
        SQLtxt = SQLtxt & ",tb1.J300105 as tb1_J300105"
        SQLtxt = SQLtxt & ",tb1.J300106 as tb1_J300106"
        SQLtxt = SQLtxt & ",tb1.J300107 as tb1_J300107"
        SQLtxt = SQLtxt & ",tb1.J300108 as tb1_J300108"
        SQLtxt = SQLtxt & ",tb1.J300109 as tb1_J300109"
        SQLtxt = SQLtxt & ",tb1.J300201 as tb1_J300201"
        SQLtxt = SQLtxt & ",tb1.J300202 as tb1_J300202"
        SQLtxt = SQLtxt & ",tb1.J300203 as tb1_J300203"
        SQLtxt = SQLtxt & ",tb1.J300204 as tb1_J300204"
        SQLtxt = SQLtxt & ",tb1.J300205 as tb1_J300205"
        SQLtxt = SQLtxt & ",tb1.J300206 as tb1_J300206"
        SQLtxt = SQLtxt & ",tb1.J300207 as tb1_J300207"
        SQLtxt = SQLtxt & ",tb1.J300208 as tb1_J300208"
        SQLtxt = SQLtxt & ",tb1.J300209 as tb1_J300209"
        SQLtxt = SQLtxt & ",tb1.J300301 as tb1_J300301"
        SQLtxt = SQLtxt & ",tb1.J300302 as tb1_J300302"
        SQLtxt = SQLtxt & ",tb1.J300303 as tb1_J300303"
        SQLtxt = SQLtxt & ",tb1.J300304 as tb1_J300304"
        SQLtxt = SQLtxt & ",tb1.J300305 as tb1_J300305"
        SQLtxt = SQLtxt & ",tb1.J300306 as tb1_J300306"
        SQLtxt = SQLtxt & ",tb1.J300307 as tb1_J300307"
        SQLtxt = SQLtxt & ",tb1.J300308 as tb1_J300308"
        SQLtxt = SQLtxt & ",tb1.J300309 as tb1_J300309"
        SQLtxt = SQLtxt & ",tb1.J300401 as tb1_J300401"
        SQLtxt = SQLtxt & ",tb1.J300402 as tb1_J300402"
        SQLtxt = SQLtxt & ",tb1.J300403 as tb1_J300403"
        SQLtxt = SQLtxt & ",tb1.J300404 as tb1_J300404"
        SQLtxt = SQLtxt & ",tb1.J300405 as tb1_J300405"
        SQLtxt = SQLtxt & ",tb1.J300406 as tb1_J300406"
        SQLtxt = SQLtxt & ",tb1.J300407 as tb1_J300407"
        SQLtxt = SQLtxt & ",tb1.J300408 as tb1_J300408"
        SQLtxt = SQLtxt & ",tb1.J300409 as tb1_J300409"

        SQLtxt = SQLtxt & ",tb1.J304001 as tb1_J304001"
        SQLtxt = SQLtxt & ",tb1.J304002 as tb1_J304002"
        SQLtxt = SQLtxt & ",tb1.J304003 as tb1_J304003"
        SQLtxt = SQLtxt & ",tb1.J304004 as tb1_J304004"
        SQLtxt = SQLtxt & ",tb1.J304005 as tb1_J304005"
        SQLtxt = SQLtxt & ",tb1.J304006 as tb1_J304006"
        SQLtxt = SQLtxt & ",tb1.J304007 as tb1_J304007"
        SQLtxt = SQLtxt & ",tb1.J304008 as tb1_J304008"
        SQLtxt = SQLtxt & ",tb1.J304009 as tb1_J304009"
        SQLtxt = SQLtxt & ",tb1.J304101 as tb1_J304101"
        SQLtxt = SQLtxt & ",tb1.J304102 as tb1_J304102"
        SQLtxt = SQLtxt & ",tb1.J304103 as tb1_J304103"
        SQLtxt = SQLtxt & ",tb1.J304104 as tb1_J304104"
        SQLtxt = SQLtxt & ",tb1.J304105 as tb1_J304105"
        SQLtxt = SQLtxt & ",tb1.J304106 as tb1_J304106"
        SQLtxt = SQLtxt & ",tb1.J304107 as tb1_J304107"
        SQLtxt = SQLtxt & ",tb1.J304108 as tb1_J304108"
        SQLtxt = SQLtxt & ",tb1.J304109 as tb1_J304109"

        SQLtxt = SQLtxt & ",tb1.J304401 as tb1_J304401"
        SQLtxt = SQLtxt & ",tb1.J304402 as tb1_J304402"
        SQLtxt = SQLtxt & ",tb1.J304403 as tb1_J304403"
        SQLtxt = SQLtxt & ",tb1.J304404 as tb1_J304404"
        SQLtxt = SQLtxt & ",tb1.J304405 as tb1_J304405"
        SQLtxt = SQLtxt & ",tb1.J304406 as tb1_J304406"
        SQLtxt = SQLtxt & ",tb1.J304407 as tb1_J304407"
        SQLtxt = SQLtxt & ",tb1.J304408 as tb1_J304408"
        SQLtxt = SQLtxt & ",tb1.J304409 as tb1_J304409"
        SQLtxt = SQLtxt & ",tb1.J304501 as tb1_J304501"
        SQLtxt = SQLtxt & ",tb1.J304502 as tb1_J304502"
        SQLtxt = SQLtxt & ",tb1.J304503 as tb1_J304503"
        SQLtxt = SQLtxt & ",tb1.J304504 as tb1_J304504"
        SQLtxt = SQLtxt & ",tb1.J304505 as tb1_J304505"
        SQLtxt = SQLtxt & ",tb1.J304506 as tb1_J304506"
        SQLtxt = SQLtxt & ",tb1.J304507 as tb1_J304507"
        SQLtxt = SQLtxt & ",tb1.J304508 as tb1_J304508"
        SQLtxt = SQLtxt & ",tb1.J304509 as tb1_J304509"

        SQLtxt = SQLtxt & ",tb2.DIV as tb2_DIV"
        SQLtxt = SQLtxt & ",tb2.J0001 as tb2_J0001"
        SQLtxt = SQLtxt & ",tb2.J0002 as tb2_J0002"
        SQLtxt = SQLtxt & ",tb2.J0003 as tb2_J0003"
        SQLtxt = SQLtxt & ",tb2.J0004 as tb2_J0004"
        SQLtxt = SQLtxt & ",tb2.J0040 as tb2_J0040"
        SQLtxt = SQLtxt & ",tb2.J0041 as tb2_J0041"
        SQLtxt = SQLtxt & ",tb2.J0044 as tb2_J0044"

        SQLtxt = SQLtxt & " from JISY07002A as tb1"
        SQLtxt = SQLtxt & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' gikbn1 is inlined as a literal on the left of "= 0" and "= 1", so the database decides
        ' which insurer branch applies. The bound DIV <= 9 matches the highest suffix, 09, of the
        ' J30xx columns listed above.
        SQLtxt = SQLtxt & "  where tb1.NENDO =  '" & CType(FiscalYear, String) & "'  and  " & _
                            "tb1.TCD =  " & PrefectureNumber.ToString() & "  and  " & _
                            "((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & _
                             gikbn1.ToString & " = 0) or ( " & _
                            "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & _
                             gikbn1.ToString & "= 1)) and  " & _
                            "tb1.NENDO = tb2.NENDO  and  " & _
                            "tb1.TCD = tb2.TCD  and  " & _
                            "tb1.HCD = tb2.HCD  and  " & _
                            "tb2.DIV <= 9"

        Try
            rs = _database.ExecuteSql2(SQLtxt)
            ' An empty result skips the loop and still returns True without writing anything.
            If rs.HasRows = True Then
                Do While rs.Read
                    ' tb2_DIV picks the target column group. For example, seq 3 formatted as "d2"
                    ' becomes "03", so J0001 goes to J300103, J0041 goes to J304103, and so on.
                    Dim seq As Integer = rs("tb2_DIV")

                    Dim updtxt As String = ""
                    updtxt = "UPDATE JISY07002A SET "
                    ' Text values pass through SqlText before being quoted, while the numeric
                    ' J0041 and J0044 are appended unquoted.
                    updtxt += " J3001" & seq.ToString("d2") & "='" + SqlText(rs("tb2_J0001")) + "'"
                    updtxt += ",J3002" & seq.ToString("d2") & "='" + SqlText(rs("tb2_J0002")) + "'"
                    updtxt += ",J3003" & seq.ToString("d2") & "='" + SqlText(rs("tb2_J0003")) + "'"
                    updtxt += ",J3004" & seq.ToString("d2") & "='" + SqlText(rs("tb2_J0004")) + "'"
                    updtxt += ",J3040" & seq.ToString("d2") & "='" + SqlText(rs("tb2_J0040")) + "'"
                    updtxt += ",J3041" & seq.ToString("d2") & "=" & rs("tb2_J0041")
                    updtxt += ",J3044" & seq.ToString("d2") & "=" & rs("tb2_J0044")
                    ' J3045xx holds J0041 times J0044, passed to _common.Round with 0 digits and
                    ' ROUND_DOWN, then formatted with at least one digit and no group separators.
                    ' For J0041 = 1200 and J0044 = 3 it writes 3600.
                    updtxt += ",J3045" & seq.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(rs("tb2_J0041") * rs("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Each update targets the JISY07002A rows carrying the PKSEQ of the joined
                    ' row, so one work row changes only that row's columns for its DIV.
                    updtxt += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(updtxt)
                Loop
            End If
            J06005更33 = True
        Catch ex As Exception
            ' Wraps any error with the method name and keeps the original exception as
            ' InnerException.
            Throw New Exception("J06005更33 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, disposing the reader that ExecuteSql2 returned.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function

    '運営協議会助成用制度テーブル作成処理     J06005更41
    Function J06005更41(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        J06005更41 = False
        ' The work table is cleared before the select and outside the Try, so an error here
        ' propagates unwrapped. Every run starts JISY07WK empty, including runs that then insert
        ' nothing.
        _database.ExecuteSql("Delete From JISY07WK")
        Dim SQLtxt As String
        SQLtxt = "select "
        SQLtxt = SQLtxt & " tb1.NENDO as tb1_NENDO"
        SQLtxt = SQLtxt & ",tb1.TUKI as tb1_TUKI"
        SQLtxt = SQLtxt & ",tb1.TCD as tb1_TCD"
        SQLtxt = SQLtxt & ",tb1.HCD as tb1_HCD"
        SQLtxt = SQLtxt & ",tb1.DIV as tb1_DIV"
        SQLtxt = SQLtxt & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLtxt = SQLtxt & ",tb1.J0001 as tb1_J0001"
        SQLtxt = SQLtxt & ",tb1.J0002 as tb1_J0002"
        SQLtxt = SQLtxt & ",tb1.J0003 as tb1_J0003"
        SQLtxt = SQLtxt & ",tb1.J0004 as tb1_J0004"
        SQLtxt = SQLtxt & ",tb1.J0010 as tb1_J0010"
        SQLtxt = SQLtxt & ",tb1.J0011 as tb1_J0011"
        SQLtxt = SQLtxt & ",tb1.J0014 as tb1_J0014"
        SQLtxt = SQLtxt & ",tb1.J0017 as tb1_J0017"
        SQLtxt = SQLtxt & " from JISY08F41A as tb1"
        ' The filter uses the same year, prefecture and gikbn1 insurer scope as J06005更33. A row
        ' also needs a non-empty J0010, an HCD from 1 to 299 and a DIV from 1 to 18. It qualifies
        ' only if its own J0011, or the J0011 of the row 18 DIV higher for the same key, is
        ' non-zero; for DIV 4 that partner row is DIV 22.
        SQLtxt = SQLtxt & "  where tb1.NENDO =  '" & CType(FiscalYear, String) & "'  and  " & _
                            "tb1.TCD =  " & PrefectureNumber.ToString() & "  and  " & _
                            "((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & _
                             gikbn1.ToString & " = 0) or ( " & _
                             "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & _
                             gikbn1.ToString & "= 1)) " & _
                            " and  " & _
                            "tb1.J0010<>'' " & _
                            " and  " & _
                            "tb1.HCD between 001 and 299 " & _
                            " and  " & _
                            "tb1.DIV between 01 and 18 " & _
                            " and  " & _
                            "(tb1.J0011<>0 " & _
                            " or  " & _
                            "( (select J0011 from JISY08F41A where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            rs = _database.ExecuteSql2(SQLtxt)
            If rs.HasRows = True Then
                Do While rs.Read
                    Dim inptxt As String = ""
                    inptxt = "insert into JISY07WK("
                    inptxt += "  NENDO"
                    inptxt += " ,TUKI"
                    inptxt += " ,TCD"
                    inptxt += " ,HCD"    'KEY
                    inptxt += " ,DIV"
                    inptxt += " ,CHKKEY"
                    inptxt += " ,J0001"
                    inptxt += " ,J0002"
                    inptxt += " ,J0003"
                    inptxt += " ,J0004"
                    inptxt += " ,J0040"
                    inptxt += " ,J0041"
                    inptxt += " ,J0042"
                    inptxt += " ,J0044"
                    inptxt += " ,J0045"
                    inptxt += ")"
                    inptxt += " values("
                    inptxt += " '" + SqlText(rs("tb1_NENDO")) + "'"
                    ' TUKI is the only column checked for DBNull. A null is written as the SQL
                    ' keyword null, and any other value is quoted after passing through SqlText.
                    inptxt += "," + IIf(IsDBNull(rs("tb1_TUKI")) = True, "null", "'" & SqlText(rs("tb1_TUKI")) & "'") 'KEY
                    ' TCD, HCD and DIV go in unquoted as numbers. The work row therefore keeps the
                    ' source DIV (1 to 18), which J06005更33 later uses as the column suffix,
                    ' applying only DIV values up to 9.
                    inptxt += "," & rs("tb1_TCD").ToString()   'KEY
                    inptxt += "," & rs("tb1_HCD").ToString()  'KEY
                    inptxt += "," & rs("tb1_DIV").ToString()
                    inptxt += ",'" + SqlText(rs("tb1_CHKKEY")) + "'"
                    inptxt += ",'" + SqlText(rs("tb1_J0001")) + "'"
                    inptxt += ",'" + SqlText(rs("tb1_J0002")) + "'"
                    inptxt += ",'" + SqlText(rs("tb1_J0003")) + "'"
                    inptxt += ",'" + SqlText(rs("tb1_J0004")) + "'"
                    ' The source J0010 becomes the work column J0040, which J06005更33 copies into
                    ' J3040xx.
                    inptxt += ",'" + SqlText(rs("tb1_J0010")) + "'"
                    ' J0041 is the row's J0011 minus J0014, plus J0011-J0014 of the DIV+18 row
                    ' fetched by Refer2. Because + binds tighter than &, the DIV filter uses the
                    ' numeric sum, so DIV 5 looks up DIV 23. With J0011 1000 and J0014 200 on DIV
                    ' 5, and 300 and 100 on DIV 23, it stores 800 + 200 = 1000.
                    inptxt += "," & (rs("tb1_J0011") - rs("tb1_J0014") + Refer2("JISY08F41A", "J0011-J0014", "NENDO = '" & SqlText(rs("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV") + 18, "")).ToString()
                    ' J0042 and J0045 are filled with 0. J0044, between them, takes the source
                    ' J0017, which J06005更33 copies to J3044xx.
                    inptxt += ",0"
                    inptxt += "," & rs("tb1_J0017").ToString() & "" '計
                    inptxt += ",0"
                    inptxt += ");"
                    _database.ExecuteSql(inptxt)
                Loop 'tb1
            End If
            ' Reached only after every qualifying row has been inserted. An empty result also
            ' returns True, leaving JISY07WK empty.
            J06005更41 = True
        Catch ex As Exception
            ' Uses the same wrapping as J06005更33, so the message shows which step failed.
            Throw New Exception("J06005更41 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function
End Class
