' Builds and resets per-row figures for one fiscal year, prefecture and insurer selection, using
' FiscalYear, PrefectureNumber and InsurerNumber from the class. J06022更31 empties the JISY07WK
' work table and refills it from JISY08F211 rows for divisions 1 to 18, combining each row's
' figures with those of the matching row 18 divisions higher. J06022更32 rewrites the DIV 01 rows
' of JISY07022 in place, blanking their text columns and zeroing their count columns. Both methods
' choose insurers by the same gikbn1 rule. Both issue one statement per row read through
' _database.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True whenever it returns. A failure in the select or the inserts is rethrown with
    ''' the method name prefixed to its message. A failure of the initial delete propagates
    ''' unwrapped because it runs before the Try.
    ''' </summary>
    Public Function J06022更31(ByVal gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing

        Dim mReturn2 As Boolean = False

        ' Emptying the work table first means it holds only the rows written by this call, even
        ' when no source row matches.
        _database.ExecuteSql("Delete From JISY07WK")

        Dim sql As String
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
        sql = sql & " from JISY08F211 as tb1"
        ' gikbn1 is spliced in as a literal, so 0 gives "0 = 0" and keeps only the class's
        ' InsurerNumber, 1 keeps every insurer whose SEL in 保険者マスタ is 1, and any other value
        ' matches no row and leaves the work table empty. A DIV 1 to 18 row is kept when its own
        ' J0011 or the J0011 of its companion row at DIV+18 is nonzero; e.g. DIV 5 with J0011 0
        ' survives only if the DIV 23 row has a nonzero J0011. A missing companion yields null,
        ' which fails the <> test.
        sql = sql & "  where tb1.NENDO = " & " " & "'" & FiscalYear & "'" & " " & " and " & " " & "tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " " & "((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & " " & " " & gikbn1.ToString & "= 1)) " & " and " & " tb1.J0010<>'' " & " and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.DIV between 01 and 18 " & " and " & " (tb1.J0011<>0 " & " or " & " ( (select J0011 from JISY08F211 where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+18) " & "<>0)) "
        Try
            reader = _database.ExecuteSql2(sql)

            If reader.HasRows Then
                Do While reader.Read

                    Dim sqlout As String
                    sqlout = "insert into JISY07WK("
                    sqlout = sqlout & "  NENDO"
                    sqlout = sqlout & " ,TUKI"
                    sqlout = sqlout & " ,TCD"
                    sqlout = sqlout & " ,HCD"
                    sqlout = sqlout & " ,DIV"
                    sqlout = sqlout & " ,CHKKEY"
                    sqlout = sqlout & " ,J0001"
                    sqlout = sqlout & " ,J0002"
                    sqlout = sqlout & " ,J0003"
                    sqlout = sqlout & " ,J0004"
                    sqlout = sqlout & " ,J0040"
                    sqlout = sqlout & " ,J0041"
                    sqlout = sqlout & " ,J0042"
                    sqlout = sqlout & " ,J0044"
                    sqlout = sqlout & " ,J0045"
                    sqlout = sqlout & ")"
                    sqlout = sqlout & " values("
                    sqlout += " '" & reader("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null rather than as a quoted value.
                    sqlout += "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'")
                    sqlout += "," & reader("tb1_TCD").ToString
                    sqlout += "," & reader("tb1_HCD").ToString
                    sqlout += ",'" & reader("tb1_DIV") & "'"
                    ' Appending "" lets a null column concatenate as text, and doubling single
                    ' quotes keeps the value from ending the SQL literal early.
                    sqlout += ",'" & Replace(reader("tb1_CHKKEY") & "", "'", "''") & "'"
                    sqlout += ",'" & Replace(reader("tb1_J0001") & "", "'", "''") & "'"
                    sqlout += ",'" & Replace(reader("tb1_J0002") & "", "'", "''") & "'"
                    sqlout += ",'" & Replace(reader("tb1_J0003") & "", "'", "''") & "'"
                    sqlout += ",'" & Replace(reader("tb1_J0004") & "", "'", "''") & "'"
                    ' The source J0010, which the where clause requires to be non-empty, is stored
                    ' in J0040.
                    sqlout += ",'" & Replace(reader("tb1_J0010") & "", "'", "''") & "'"
                    ' J0041 gets this row's J0011 minus J0014 plus the same difference read by
                    ' Refer2 from the companion row at DIV+18. For example, J0011 100 and J0014 30
                    ' on DIV 2, with J0011 50 and J0014 30 on DIV 20, give 70 + 20 = 90.
                    sqlout += "," & (reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F211", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & (reader("tb1_DIV") + 18), "") + 0)
                    ' J0042 and J0045 always start at 0 in the work table.
                    sqlout += ",0"
                    ' J0017 is stored in J0044 as a quoted value after the + 0 arithmetic.
                    sqlout += ",'" & (reader("tb1_J0017") + 0) & "'"
                    sqlout += ",0"
                    sqlout += ");"

                    _database.ExecuteSql(sqlout)
                Loop
            End If

            ' True is returned even when no row matched and nothing was inserted.
            mReturn2 = True

        Catch ex As Exception
            Throw New Exception("J06022更31 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                ' Disposing in Finally closes the reader whether the loop finished or threw.
                reader.Dispose()
            End If
        End Try

        Return mReturn2
    End Function
    ''' <summary>
    ''' Returns True whenever it returns, and a failing select or update is rethrown with the method
    ''' name prefixed. Unlike J06022更31, it uses no work table and changes JISY07022 rows in place.
    ''' </summary>
    Public Function J06022更32(ByVal gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing

        Dim mReturn3 As Boolean = False

        Dim sql As String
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
        sql = sql & " from JISY07022 as tb1"
        ' Uses the same gikbn1 insurer rule as J06022更31: 0 selects the class's InsurerNumber, 1
        ' selects insurers with SEL 1, and any other value selects none. Only DIV 01 rows are
        ' selected, so rows of other divisions keep their values.
        sql = sql & "  where tb1.NENDO = " & " " & "'" & FiscalYear & "'" & " " & " and " & " " & "tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " " & "((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & " " & " " & gikbn1.ToString & "= 1)) " & " and " & " tb1.DIV = 01 "
        Try
            reader = _database.ExecuteSql2(sql)

            If reader.HasRows Then
                Do While reader.Read

                    Dim sqlout As String
                    sqlout = "UPDATE JISY07022 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row keeps its keys and only the J30xxxx columns change. TUKI is not
                    ' in the SET list and stays as it was.
                    sqlout += " NENDO =  " & "'" & reader("tb1_NENDO") & "'"
                    sqlout += ",TCD =  " & reader("tb1_TCD")
                    sqlout += ",HCD =  " & reader("tb1_HCD")
                    sqlout += ",DIV =  " & reader("tb1_DIV")
                    sqlout += ",CHKKEY =  " & "'" & Replace(reader("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The J3001xx through J3040xx columns are cleared to empty strings.
                    sqlout += ",J300101 =  " & "''"
                    sqlout += ",J300102 =  " & "''"
                    sqlout += ",J300103 =  " & "''"
                    sqlout += ",J300104 =  " & "''"
                    sqlout += ",J300105 =  " & "''"
                    sqlout += ",J300106 =  " & "''"
                    sqlout += ",J300107 =  " & "''"
                    sqlout += ",J300201 =  " & "''"
                    sqlout += ",J300202 =  " & "''"
                    sqlout += ",J300203 =  " & "''"
                    sqlout += ",J300204 =  " & "''"
                    sqlout += ",J300205 =  " & "''"
                    sqlout += ",J300206 =  " & "''"
                    sqlout += ",J300207 =  " & "''"
                    sqlout += ",J300301 =  " & "''"
                    sqlout += ",J300302 =  " & "''"
                    sqlout += ",J300303 =  " & "''"
                    sqlout += ",J300304 =  " & "''"
                    sqlout += ",J300305 =  " & "''"
                    sqlout += ",J300306 =  " & "''"
                    sqlout += ",J300307 =  " & "''"
                    sqlout += ",J300401 =  " & "''"
                    sqlout += ",J300402 =  " & "''"
                    sqlout += ",J300403 =  " & "''"
                    sqlout += ",J300404 =  " & "''"
                    sqlout += ",J300405 =  " & "''"
                    sqlout += ",J300406 =  " & "''"
                    sqlout += ",J300407 =  " & "''"
                    sqlout += ",J304001 =  " & "''"
                    sqlout += ",J304002 =  " & "''"
                    sqlout += ",J304003 =  " & "''"
                    sqlout += ",J304004 =  " & "''"
                    sqlout += ",J304005 =  " & "''"
                    sqlout += ",J304006 =  " & "''"
                    sqlout += ",J304007 =  " & "''"
                    ' The J3041xx, J3044xx and J3045xx columns are set to zero.
                    sqlout += ",J304101 =  " & 0
                    sqlout += ",J304102 =  " & 0
                    sqlout += ",J304103 =  " & 0
                    sqlout += ",J304104 =  " & 0
                    sqlout += ",J304105 =  " & 0
                    sqlout += ",J304106 =  " & 0
                    sqlout += ",J304107 =  " & 0
                    sqlout += ",J304401 =  " & 0
                    sqlout += ",J304402 =  " & 0
                    sqlout += ",J304403 =  " & 0
                    sqlout += ",J304404 =  " & 0
                    sqlout += ",J304405 =  " & 0
                    sqlout += ",J304406 =  " & 0
                    sqlout += ",J304407 =  " & 0
                    sqlout += ",J304501 =  " & 0
                    sqlout += ",J304502 =  " & 0
                    sqlout += ",J304503 =  " & 0
                    sqlout += ",J304504 =  " & 0
                    sqlout += ",J304505 =  " & 0
                    sqlout += ",J304506 =  " & 0
                    sqlout += ",J304507 =  " & 0
                    ' The PKSEQ read in the select identifies the exact row, so each read row
                    ' updates only itself.
                    sqlout += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sqlout)
                Loop
            End If

            ' This line is reached even when no row matched, so True does not mean any row was
            ' reset.
            mReturn3 = True

        Catch ex As Exception
            Throw New Exception("J06022更32 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return mReturn3
    End Function
End Class
