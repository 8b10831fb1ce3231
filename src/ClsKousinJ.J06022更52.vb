' Recomputes derived totals for the selected JISY07022 rows of the current FiscalYear and
' PrefectureNumber. It reads each row, combines its own columns with values fetched through Refer2
' from JISY08B and JISY07021, and writes the results back to the same row by PKSEQ. Each update
' runs while the select reader is still open. The reader is disposed on every exit path, and any
' failure is rethrown with the method name prefixed to the message.
Partial Public Class ClsKousinJ

    Public Function J06022更52(gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Only set to True after the loop completes; because failures are rethrown instead of
        ' swallowed, the caller either gets True or an exception.
        Dim Sakuj As Boolean = False
        Dim SQL As String
        Dim UpdateSQL As String
        '--JISY07022を更新
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J3021 as tb1_J3021"
        SQL += ",tb1.J3031 as tb1_J3031"
        SQL += ",tb1.J300101 as tb1_J300101"
        SQL += ",tb1.J300102 as tb1_J300102"
        SQL += ",tb1.J300103 as tb1_J300103"
        SQL += ",tb1.J300104 as tb1_J300104"
        SQL += ",tb1.J300105 as tb1_J300105"
        SQL += ",tb1.J300106 as tb1_J300106"
        SQL += ",tb1.J300107 as tb1_J300107"
        SQL += ",tb1.J300201 as tb1_J300201"
        SQL += ",tb1.J300202 as tb1_J300202"
        SQL += ",tb1.J300203 as tb1_J300203"
        SQL += ",tb1.J300204 as tb1_J300204"
        SQL += ",tb1.J300205 as tb1_J300205"
        SQL += ",tb1.J300206 as tb1_J300206"
        SQL += ",tb1.J300207 as tb1_J300207"
        SQL += ",tb1.J300301 as tb1_J300301"
        SQL += ",tb1.J300302 as tb1_J300302"
        SQL += ",tb1.J300303 as tb1_J300303"
        SQL += ",tb1.J300304 as tb1_J300304"
        SQL += ",tb1.J300305 as tb1_J300305"
        SQL += ",tb1.J300306 as tb1_J300306"
        SQL += ",tb1.J300307 as tb1_J300307"
        SQL += ",tb1.J300401 as tb1_J300401"
        SQL += ",tb1.J300402 as tb1_J300402"
        SQL += ",tb1.J300403 as tb1_J300403"
        SQL += ",tb1.J300404 as tb1_J300404"
        SQL += ",tb1.J300405 as tb1_J300405"
        SQL += ",tb1.J300406 as tb1_J300406"
        SQL += ",tb1.J300407 as tb1_J300407"
        SQL += ",tb1.J304001 as tb1_J304001"
        SQL += ",tb1.J304002 as tb1_J304002"
        SQL += ",tb1.J304003 as tb1_J304003"
        SQL += ",tb1.J304004 as tb1_J304004"
        SQL += ",tb1.J304005 as tb1_J304005"
        SQL += ",tb1.J304006 as tb1_J304006"
        SQL += ",tb1.J304007 as tb1_J304007"
        SQL += ",tb1.J304101 as tb1_J304101"
        SQL += ",tb1.J304102 as tb1_J304102"
        SQL += ",tb1.J304103 as tb1_J304103"
        SQL += ",tb1.J304104 as tb1_J304104"
        SQL += ",tb1.J304105 as tb1_J304105"
        SQL += ",tb1.J304106 as tb1_J304106"
        SQL += ",tb1.J304107 as tb1_J304107"
        SQL += ",tb1.J304401 as tb1_J304401"
        SQL += ",tb1.J304402 as tb1_J304402"
        SQL += ",tb1.J304403 as tb1_J304403"
        SQL += ",tb1.J304404 as tb1_J304404"
        SQL += ",tb1.J304405 as tb1_J304405"
        SQL += ",tb1.J304406 as tb1_J304406"
        SQL += ",tb1.J304407 as tb1_J304407"
        SQL += ",tb1.J304501 as tb1_J304501"
        SQL += ",tb1.J304502 as tb1_J304502"
        SQL += ",tb1.J304503 as tb1_J304503"
        SQL += ",tb1.J304504 as tb1_J304504"
        SQL += ",tb1.J304505 as tb1_J304505"
        SQL += ",tb1.J304506 as tb1_J304506"
        SQL += ",tb1.J304507 as tb1_J304507"
        SQL += ",tb1.J3201 as tb1_J3201"
        SQL += ",tb1.J3205 as tb1_J3205"
        SQL += ",tb1.J3211 as tb1_J3211"
        SQL += ",tb1.J3215 as tb1_J3215"
        SQL += ",tb1.J5211 as tb1_J5211"
        SQL += ",tb1.J5215 as tb1_J5215"
        SQL += ",tb1.J2191 as tb1_J2191"
        SQL += ",tb1.J3191 as tb1_J3191"
        SQL += ",tb1.J5191 as tb1_J5191"
        SQL += " from JISY07022 as tb1"
        ' gikbn1 picks the row set: 0 keeps only rows whose HCD equals InsurerNumber, 1 keeps rows
        ' whose 保険者マスタ entry for the same TCD and HCD has SEL = 1, and any other value matches no
        ' row. For example, with gikbn1 = 1, a row with HCD 305 is kept only if its master SEL is
        ' 1. Both cases are further limited to HCD 300 through 887 and DIV 01.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & gikbn1.ToString & " = 0) or ( " & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)" & "  = 1  and   " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.HCD between 300 and 887  and  tb1.DIV = 01 "

        Try
            dr = _database.ExecuteSql2(SQL)
            ' With no matching rows nothing is updated and the method still returns True.
            If dr.HasRows Then
                Do While dr.Read
                    Dim wﾈﾝﾄﾞ As Date = dr("tb1_NENDO")

                    ' W108 and W109 come from the JISY08B row with the same NENDO, TCD and HCD,
                    ' each evaluated from the column expression passed to Refer2.
                    Dim W108 As Decimal = Refer2("JISY08B", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim W109 As Decimal = Refer2("JISY08B", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim 計算用DATA4_1 As Decimal = dr("tb1_J304101")
                    Dim DATA4_2 As Decimal = dr("tb1_J304102")
                    Dim DATA4_3 As Decimal = dr("tb1_J304103")
                    Dim DATA4_4 As Decimal = dr("tb1_J304104")
                    Dim DATA4_5 As Decimal = dr("tb1_J304105")
                    Dim DATA4_6 As Decimal = dr("tb1_J304106")
                    Dim DATA4_7 As Decimal = dr("tb1_J304107")
                    Dim 計算用DATA5_1 As Decimal = dr("tb1_J304501")
                    Dim DATA5_2 As Decimal = dr("tb1_J304502")
                    Dim DATA5_3 As Decimal = dr("tb1_J304503")
                    Dim DATA5_4 As Decimal = dr("tb1_J304504")
                    Dim DATA5_5 As Decimal = dr("tb1_J304505")
                    Dim DATA5_6 As Decimal = dr("tb1_J304506")
                    Dim DATA5_7 As Decimal = dr("tb1_J304507")
                    ' W201 is the sum of the seven J3041xx columns and W202 the sum of the seven
                    ' J3045xx columns; the J3040xx, J3044xx and J300xxx columns read by the select
                    ' are not used here.
                    Dim W201 As Decimal = 計算用DATA4_1 + DATA4_2 + DATA4_3 + DATA4_4 + DATA4_5 + DATA4_6 + DATA4_7
                    Dim W202 As Decimal = 計算用DATA5_1 + DATA5_2 + DATA5_3 + DATA5_4 + DATA5_5 + DATA5_6 + DATA5_7
                    ' Both W205 and W210 share W108 + W109 and differ only in the column group
                    ' added; e.g. W108 = 10, W109 = 5, W201 = 7 gives W205 = 22.
                    Dim W205 As Decimal = W108 + W109 + W201
                    Dim W210 As Decimal = W108 + W109 + W202
                    Dim 計算用DATA As Decimal = dr("tb1_J2191")
                    Dim 計算用DATA2 As Decimal = dr("tb1_J3191")

                    UpdateSQL = "UPDATE JISY07022 SET "
                    ' The key columns are written back with the values just read, so they keep
                    ' their values; the row itself is located by PKSEQ.
                    UpdateSQL += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    UpdateSQL += ",TCD =  " & dr("tb1_TCD")
                    UpdateSQL += ",HCD =  " & dr("tb1_HCD")
                    UpdateSQL += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays inside its SQL
                    ' string literal.
                    UpdateSQL += ",CHKKEY =  '" & Replace(dr("tb1_CHKKEY") & "", "'", "''") & "'"
                    UpdateSQL += ",J3021 =  " & W108
                    UpdateSQL += ",J3031 =  " & W109
                    UpdateSQL += ",J3201 =  " & W201
                    UpdateSQL += ",J3205 =  " & W202
                    UpdateSQL += ",J3211 =  " & W205
                    UpdateSQL += ",J3215 =  " & W210
                    ' Because + binds tighter than &, the JISY07021 J2211 value for the same keys
                    ' and DIV 01 is added to W205 before being appended; e.g. J2211 = 100 and W205
                    ' = 22 writes 122. J5215 follows the same pattern with J2215 and W210.
                    UpdateSQL += ",J5211 =  " & Refer2("JISY07021", "J2211", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + W205
                    UpdateSQL += ",J5215 =  " & Refer2("JISY07021", "J2215", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + W210
                    UpdateSQL += ",J2191 =  " & 計算用DATA
                    UpdateSQL += ",J3191 =  " & 計算用DATA2
                    ' As above, + is evaluated first, so J5191 receives the sum of the J2191 and
                    ' J3191 values read from this row rather than their concatenated text.
                    UpdateSQL += ",J5191 =  " & 計算用DATA + 計算用DATA2
                    UpdateSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The update runs on the same row the open reader has just returned, once per
                    ' row.
                    _database.ExecuteSql(UpdateSQL)

                Loop
            End If

            Sakuj = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the prefix identifies
            ' this method in the message.
            Throw New Exception("J06022更52 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or an exception is rethrown.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return Sakuj

    End Function

End Class
