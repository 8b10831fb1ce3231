' Resets a fixed set of J columns in table JISY07011 for one fiscal year, prefecture and DIV 7.
' J060112Z更22 first runs one SELECT whose insurer filter depends on gikbn1. While reading that
' result, it builds and runs one UPDATE per row, keyed by PKSEQ. Each UPDATE writes NENDO, TCD,
' HCD, DIV and CHKKEY back with the values just read, sets J200101–J200409 and J204001–J204009 to
' an empty string, and sets the remaining listed J columns to 0. FiscalYear, PrefectureNumber,
' InsurerNumber and _database are class members that must be set before the call.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J060112Z更22 
    ''' </summary>
    Public Function J060112Z更22(ByVal gikbn1 As Integer) As Boolean
        ' Starts False and becomes True only after every matching row has been updated. Any
        ' failure throws instead of returning, so a returned value is in practice always True.
        Dim RetBln As Boolean = False
        Dim WW_SQL As String = ""
        ' Each column is aliased with a tb1_ prefix, so the read loop looks fields up as
        ' tb1_NENDO, tb1_PKSEQ and so on rather than by the bare column name.
        WW_SQL = "select " '単一テーブルのSELECT項目を生成                                         
        WW_SQL += " tb1.PKSEQ as tb1_PKSEQ"
        WW_SQL += ",tb1.NENDO as tb1_NENDO"
        WW_SQL += ",tb1.TUKI as tb1_TUKI"
        WW_SQL += ",tb1.TCD as tb1_TCD"
        WW_SQL += ",tb1.HCD as tb1_HCD"
        WW_SQL += ",tb1.DIV as tb1_DIV"
        WW_SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        WW_SQL += ",tb1.J200101 as tb1_J200101"
        WW_SQL += ",tb1.J200102 as tb1_J200102"
        WW_SQL += ",tb1.J200103 as tb1_J200103"
        WW_SQL += ",tb1.J200104 as tb1_J200104"
        WW_SQL += ",tb1.J200105 as tb1_J200105"
        WW_SQL += ",tb1.J200106 as tb1_J200106"
        WW_SQL += ",tb1.J200107 as tb1_J200107"
        WW_SQL += ",tb1.J200108 as tb1_J200108"
        WW_SQL += ",tb1.J200109 as tb1_J200109"
        WW_SQL += ",tb1.J200201 as tb1_J200201"
        WW_SQL += ",tb1.J200202 as tb1_J200202"
        WW_SQL += ",tb1.J200203 as tb1_J200203"
        WW_SQL += ",tb1.J200204 as tb1_J200204"
        WW_SQL += ",tb1.J200205 as tb1_J200205"
        WW_SQL += ",tb1.J200206 as tb1_J200206"
        WW_SQL += ",tb1.J200207 as tb1_J200207"
        WW_SQL += ",tb1.J200208 as tb1_J200208"
        WW_SQL += ",tb1.J200209 as tb1_J200209"
        WW_SQL += ",tb1.J200301 as tb1_J200301"
        WW_SQL += ",tb1.J200302 as tb1_J200302"
        WW_SQL += ",tb1.J200303 as tb1_J200303"
        WW_SQL += ",tb1.J200304 as tb1_J200304"
        WW_SQL += ",tb1.J200305 as tb1_J200305"
        WW_SQL += ",tb1.J200306 as tb1_J200306"
        WW_SQL += ",tb1.J200307 as tb1_J200307"
        WW_SQL += ",tb1.J200308 as tb1_J200308"
        WW_SQL += ",tb1.J200309 as tb1_J200309"
        WW_SQL += ",tb1.J200401 as tb1_J200401"
        WW_SQL += ",tb1.J200402 as tb1_J200402"
        WW_SQL += ",tb1.J200403 as tb1_J200403"
        WW_SQL += ",tb1.J200404 as tb1_J200404"
        WW_SQL += ",tb1.J200405 as tb1_J200405"
        WW_SQL += ",tb1.J200406 as tb1_J200406"
        WW_SQL += ",tb1.J200407 as tb1_J200407"
        WW_SQL += ",tb1.J200408 as tb1_J200408"
        WW_SQL += ",tb1.J200409 as tb1_J200409"
        WW_SQL += ",tb1.J204001 as tb1_J204001"
        WW_SQL += ",tb1.J204002 as tb1_J204002"
        WW_SQL += ",tb1.J204003 as tb1_J204003"
        WW_SQL += ",tb1.J204004 as tb1_J204004"
        WW_SQL += ",tb1.J204005 as tb1_J204005"
        WW_SQL += ",tb1.J204006 as tb1_J204006"
        WW_SQL += ",tb1.J204007 as tb1_J204007"
        WW_SQL += ",tb1.J204008 as tb1_J204008"
        WW_SQL += ",tb1.J204009 as tb1_J204009"
        WW_SQL += ",tb1.J204101 as tb1_J204101"
        WW_SQL += ",tb1.J204102 as tb1_J204102"
        WW_SQL += ",tb1.J204103 as tb1_J204103"
        WW_SQL += ",tb1.J204104 as tb1_J204104"
        WW_SQL += ",tb1.J204105 as tb1_J204105"
        WW_SQL += ",tb1.J204106 as tb1_J204106"
        WW_SQL += ",tb1.J204107 as tb1_J204107"
        WW_SQL += ",tb1.J204108 as tb1_J204108"
        WW_SQL += ",tb1.J204109 as tb1_J204109"
        WW_SQL += ",tb1.J204401 as tb1_J204401"
        WW_SQL += ",tb1.J204402 as tb1_J204402"
        WW_SQL += ",tb1.J204403 as tb1_J204403"
        WW_SQL += ",tb1.J204404 as tb1_J204404"
        WW_SQL += ",tb1.J204405 as tb1_J204405"
        WW_SQL += ",tb1.J204406 as tb1_J204406"
        WW_SQL += ",tb1.J204407 as tb1_J204407"
        WW_SQL += ",tb1.J204408 as tb1_J204408"
        WW_SQL += ",tb1.J204409 as tb1_J204409"
        WW_SQL += ",tb1.J204501 as tb1_J204501"
        WW_SQL += ",tb1.J204502 as tb1_J204502"
        WW_SQL += ",tb1.J204503 as tb1_J204503"
        WW_SQL += ",tb1.J204504 as tb1_J204504"
        WW_SQL += ",tb1.J204505 as tb1_J204505"
        WW_SQL += ",tb1.J204506 as tb1_J204506"
        WW_SQL += ",tb1.J204507 as tb1_J204507"
        WW_SQL += ",tb1.J204508 as tb1_J204508"
        WW_SQL += ",tb1.J204509 as tb1_J204509"
        WW_SQL += ",tb1.J234101 as tb1_J234101"
        WW_SQL += ",tb1.J234102 as tb1_J234102"
        WW_SQL += ",tb1.J234103 as tb1_J234103"
        WW_SQL += ",tb1.J234104 as tb1_J234104"
        WW_SQL += ",tb1.J234105 as tb1_J234105"
        WW_SQL += ",tb1.J234106 as tb1_J234106"
        WW_SQL += ",tb1.J234107 as tb1_J234107"
        WW_SQL += ",tb1.J234108 as tb1_J234108"
        WW_SQL += ",tb1.J234109 as tb1_J234109"
        WW_SQL += ",tb1.J234501 as tb1_J234501"
        WW_SQL += ",tb1.J234502 as tb1_J234502"
        WW_SQL += ",tb1.J234503 as tb1_J234503"
        WW_SQL += ",tb1.J234504 as tb1_J234504"
        WW_SQL += ",tb1.J234505 as tb1_J234505"
        WW_SQL += ",tb1.J234506 as tb1_J234506"
        WW_SQL += ",tb1.J234507 as tb1_J234507"
        WW_SQL += ",tb1.J234508 as tb1_J234508"
        WW_SQL += ",tb1.J234509 as tb1_J234509"
        WW_SQL += ",tb1.J264101 as tb1_J264101"
        WW_SQL += ",tb1.J264102 as tb1_J264102"
        WW_SQL += ",tb1.J264103 as tb1_J264103"
        WW_SQL += ",tb1.J264104 as tb1_J264104"
        WW_SQL += ",tb1.J264105 as tb1_J264105"
        WW_SQL += ",tb1.J264106 as tb1_J264106"
        WW_SQL += ",tb1.J264107 as tb1_J264107"
        WW_SQL += ",tb1.J264108 as tb1_J264108"
        WW_SQL += ",tb1.J264109 as tb1_J264109"
        WW_SQL += ",tb1.J264501 as tb1_J264501"
        WW_SQL += ",tb1.J264502 as tb1_J264502"
        WW_SQL += ",tb1.J264503 as tb1_J264503"
        WW_SQL += ",tb1.J264504 as tb1_J264504"
        WW_SQL += ",tb1.J264505 as tb1_J264505"
        WW_SQL += ",tb1.J264506 as tb1_J264506"
        WW_SQL += ",tb1.J264507 as tb1_J264507"
        WW_SQL += ",tb1.J264508 as tb1_J264508"
        WW_SQL += ",tb1.J264509 as tb1_J264509"
        WW_SQL += " from JISY07011 as tb1" '検索テーブルのFROM指定生成
        ' FiscalYear is placed inside quotes as a string literal, while PrefectureNumber and
        ' InsurerNumber on the next lines go in unquoted as numbers.
        WW_SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " '検索テーブルのWHERE条件（年度）
        WW_SQL += " and  tb1.TCD =  " & PrefectureNumber.ToString & " " '検索テーブルのWHERE条件（都道府県）
        ' gikbn1 is written into the SQL as a literal, so it switches between the two OR branches.
        ' With gikbn1 = 0 and InsurerNumber = 123, this gives "(tb1.HCD = 123 and 0 = 0) or (...
        ' and 0= 1)", and only the single insurer 123 matches.
        WW_SQL += " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" '検索テーブルのWHERE条件（保険者)
        ' The correlated subquery looks up SEL in 保険者マスタ for the row's own TCD and HCD. With
        ' gikbn1 = 1, the first branch becomes "1 = 0" and is false, so every insurer in the
        ' prefecture whose SEL is 1 matches. Any other gikbn1 value makes both branches false: no
        ' rows are selected, and the function still returns True.
        WW_SQL += " or ( (select SEL from 保険者マスタ where " '検索テーブルのWHERE条件（保険者） 
        WW_SQL += " TCD = tb1.TCD " '検索テーブルのWHERE条件（都道府県）
        WW_SQL += " and  HCD = tb1.HCD) " '検索テーブルのWHERE条件（保険者） 
        WW_SQL += " = 1  and   " & gikbn1.ToString & "= 1)) " '検索テーブルのWHERE条件（保険者）
        ' The literal 07 is compared numerically, so only rows with DIV equal to 7 are selected.
        WW_SQL += " and  tb1.DIV = 07 " '検索テーブルのWHERE条件(DIV)
        ' Declared outside the Try so that the Finally block can dispose it even when ExecuteSql2
        ' or an update throws.
        Dim SqlJ07011 As System.Data.Odbc.OdbcDataReader = Nothing
        Try
            ' The reader stays open for the whole loop, and each per-row UPDATE runs through
            ' _database.ExecuteSql while it is still open.
            SqlJ07011 = _database.ExecuteSql2(WW_SQL)
            ' When no rows match, the loop is skipped entirely and the function still reports
            ' success.
            If SqlJ07011.HasRows Then
                Dim SQL_Update As String

                ' Rows are handled one at a time. A failure partway through leaves the earlier
                ' rows already updated, because the exception is raised after those statements
                ' have run.
                While SqlJ07011.Read
                    '更新SQL文の作成
                    SQL_Update = "UPDATE JISY07011 SET "
                    ' Appending an empty string turns the field into a string, and Replace doubles
                    ' any embedded single quote so the quoted SQL literal stays well formed. For
                    ' example, a value of ab'c becomes 'ab''c'.
                    SQL_Update += " NENDO =  '" & Replace(SqlJ07011("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV are written back unquoted, exactly as read, so these key
                    ' columns keep their current values.
                    SQL_Update += ",TCD =  " & SqlJ07011("tb1_TCD")
                    SQL_Update += ",HCD =  " & SqlJ07011("tb1_HCD")
                    SQL_Update += ",DIV =  " & SqlJ07011("tb1_DIV")
                    ' CHKKEY is rewritten with its own value, escaped the same way as NENDO.
                    SQL_Update += ",CHKKEY =  '" & Replace(SqlJ07011("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' Columns J200101 through J204009 are set to an empty string literal ('')
                    ' rather than to a number.
                    SQL_Update += ",J200101 =  ''"
                    SQL_Update += ",J200102 =  ''"
                    SQL_Update += ",J200103 =  ''"
                    SQL_Update += ",J200104 =  ''"
                    SQL_Update += ",J200105 =  ''"
                    SQL_Update += ",J200106 =  ''"
                    SQL_Update += ",J200107 =  ''"
                    SQL_Update += ",J200108 =  ''"
                    SQL_Update += ",J200109 =  ''"
                    SQL_Update += ",J200201 =  ''"
                    SQL_Update += ",J200202 =  ''"
                    SQL_Update += ",J200203 =  ''"
                    SQL_Update += ",J200204 =  ''"
                    SQL_Update += ",J200205 =  ''"
                    SQL_Update += ",J200206 =  ''"
                    SQL_Update += ",J200207 =  ''"
                    SQL_Update += ",J200208 =  ''"
                    SQL_Update += ",J200209 =  ''"
                    SQL_Update += ",J200301 =  ''"
                    SQL_Update += ",J200302 =  ''"
                    SQL_Update += ",J200303 =  ''"
                    SQL_Update += ",J200304 =  ''"
                    SQL_Update += ",J200305 =  ''"
                    SQL_Update += ",J200306 =  ''"
                    SQL_Update += ",J200307 =  ''"
                    SQL_Update += ",J200308 =  ''"
                    SQL_Update += ",J200309 =  ''"
                    SQL_Update += ",J200401 =  ''"
                    SQL_Update += ",J200402 =  ''"
                    SQL_Update += ",J200403 =  ''"
                    SQL_Update += ",J200404 =  ''"
                    SQL_Update += ",J200405 =  ''"
                    SQL_Update += ",J200406 =  ''"
                    SQL_Update += ",J200407 =  ''"
                    SQL_Update += ",J200408 =  ''"
                    SQL_Update += ",J200409 =  ''"
                    SQL_Update += ",J204001 =  ''"
                    SQL_Update += ",J204002 =  ''"
                    SQL_Update += ",J204003 =  ''"
                    SQL_Update += ",J204004 =  ''"
                    SQL_Update += ",J204005 =  ''"
                    SQL_Update += ",J204006 =  ''"
                    SQL_Update += ",J204007 =  ''"
                    SQL_Update += ",J204008 =  ''"
                    SQL_Update += ",J204009 =  ''"
                    ' From J204101 onward, each column is set to the number 0. Concatenating the
                    ' Integer 0 produces the text "0" in the SQL.
                    SQL_Update += ",J204101 =  " & 0
                    SQL_Update += ",J204102 =  " & 0
                    SQL_Update += ",J204103 =  " & 0
                    SQL_Update += ",J204104 =  " & 0
                    SQL_Update += ",J204105 =  " & 0
                    SQL_Update += ",J204106 =  " & 0
                    SQL_Update += ",J204107 =  " & 0
                    SQL_Update += ",J204108 =  " & 0
                    SQL_Update += ",J204109 =  " & 0
                    SQL_Update += ",J204401 =  " & 0
                    SQL_Update += ",J204402 =  " & 0
                    SQL_Update += ",J204403 =  " & 0
                    SQL_Update += ",J204404 =  " & 0
                    SQL_Update += ",J204405 =  " & 0
                    SQL_Update += ",J204406 =  " & 0
                    SQL_Update += ",J204407 =  " & 0
                    SQL_Update += ",J204408 =  " & 0
                    SQL_Update += ",J204409 =  " & 0
                    SQL_Update += ",J204501 =  " & 0
                    SQL_Update += ",J204502 =  " & 0
                    SQL_Update += ",J204503 =  " & 0
                    SQL_Update += ",J204504 =  " & 0
                    SQL_Update += ",J204505 =  " & 0
                    SQL_Update += ",J204506 =  " & 0
                    SQL_Update += ",J204507 =  " & 0
                    SQL_Update += ",J204508 =  " & 0
                    SQL_Update += ",J204509 =  " & 0
                    SQL_Update += ",J234101 =  " & 0
                    SQL_Update += ",J234102 =  " & 0
                    SQL_Update += ",J234103 =  " & 0
                    SQL_Update += ",J234104 =  " & 0
                    SQL_Update += ",J234105 =  " & 0
                    SQL_Update += ",J234106 =  " & 0
                    SQL_Update += ",J234107 =  " & 0
                    SQL_Update += ",J234108 =  " & 0
                    SQL_Update += ",J234109 =  " & 0
                    SQL_Update += ",J234501 =  " & 0
                    SQL_Update += ",J234502 =  " & 0
                    SQL_Update += ",J234503 =  " & 0
                    SQL_Update += ",J234504 =  " & 0
                    SQL_Update += ",J234505 =  " & 0
                    SQL_Update += ",J234506 =  " & 0
                    SQL_Update += ",J234507 =  " & 0
                    SQL_Update += ",J234508 =  " & 0
                    SQL_Update += ",J234509 =  " & 0
                    SQL_Update += ",J264101 =  " & 0
                    SQL_Update += ",J264102 =  " & 0
                    SQL_Update += ",J264103 =  " & 0
                    SQL_Update += ",J264104 =  " & 0
                    SQL_Update += ",J264105 =  " & 0
                    SQL_Update += ",J264106 =  " & 0
                    SQL_Update += ",J264107 =  " & 0
                    SQL_Update += ",J264108 =  " & 0
                    SQL_Update += ",J264109 =  " & 0
                    SQL_Update += ",J264501 =  " & 0
                    SQL_Update += ",J264502 =  " & 0
                    SQL_Update += ",J264503 =  " & 0
                    SQL_Update += ",J264504 =  " & 0
                    SQL_Update += ",J264505 =  " & 0
                    SQL_Update += ",J264506 =  " & 0
                    SQL_Update += ",J264507 =  " & 0
                    SQL_Update += ",J264508 =  " & 0
                    SQL_Update += ",J264509 =  " & 0
                    ' PKSEQ from the selected row is the only condition, so each statement targets
                    ' exactly the row just read. The trailing semicolon ends the statement.
                    SQL_Update += " where PKSEQ = " & SqlJ07011("tb1_PKSEQ") & ";"
                    ' One round trip is made per row. A table with N matching rows produces N
                    ' UPDATE statements.
                    _database.ExecuteSql(SQL_Update)
                End While

            End If

            ' This is reached only after the reader is exhausted, or after no rows were found.
            RetBln = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can tell which update routine failed.
            Throw New Exception("J060112Z更22 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure paths. The Nothing check covers the
            ' case where ExecuteSql2 threw before assigning it.
            If SqlJ07011 IsNot Nothing Then SqlJ07011.Dispose()
        End Try

        Return RetBln
    End Function

End Class
