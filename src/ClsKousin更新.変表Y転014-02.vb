' Both methods refresh rows of a form table for the current FiscalYear, PrefectureNumber and
' InsurerNumber, using values taken from other tables. Each opens an ODBC reader over the matching
' rows. For every row it builds one UPDATE keyed on PKSEQ, with each column's value fetched
' through Refer2 (numeric) or Refer (text), filtered by that row's year, prefecture, insurer and
' DIV. The updates run through the same _database object while the reader is still open. A failure
' is rethrown with the method name prefixed, and the reader is disposed in Finally either way.
Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Rewrites Y207, Y208, Y210, Y211 and Y212 of every 様式Y11 row with DIV 4 for the current year,
    ''' prefecture and insurer; returns True once all rows are processed, including when none match.
    ''' </summary>
    Public Function 変表Y転014() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before disposing it.
        Dim dt As OdbcDataReader = Nothing
        変表Y転014 = False

        Dim strSQL As String = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"

        strSQL &= ",tb1.Y207 as tb1_Y207"
        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.Y208 as tb1_Y208"
        strSQL &= ",tb1.Y210 as tb1_Y210"
        strSQL &= ",tb1.Y211 as tb1_Y211"
        strSQL &= ",tb1.Y212 as tb1_Y212"

        strSQL &= " from 様式Y11 as tb1"
        ' FiscalYear is quoted as a text literal, while the prefecture and insurer numbers are
        ' inserted unquoted as numbers; only DIV 4 rows are selected.
        strSQL &= " where tb1.年度 = '" & FiscalYear & "' and " _
                   & "tb1.都道府県番号 = " & PrefectureNumber.ToString & " and " _
                   & "tb1.保険者番号 = " & InsurerNumber.ToString & " and " _
                   & "tb1.DIV = 4"

        strSQL &= ";"

        Try
            dt = _database.ExecuteSql2(strSQL, -1)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dt.HasRows = True Then
                Do While dt.Read
                    Dim strSQLx As String = "UPDATE 様式Y11 SET "

                    ' Each source expression adds a pair of 算出表B columns, here T11+T111. The
                    ' condition repeats the current row's keys and matches 更DIV to its DIV, so a
                    ' row with prefecture 13, insurer 5 and DIV 4 reads the 算出表B record with TCD =
                    ' 13, HCD = 5 and 更DIV = 4 for the same NENDO.
                    strSQLx &= " Y207 =  " & CStr(Refer2("算出表B", "T11+T111", "NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y208 =  " & CStr(Refer2("算出表B", "T12+T112", "NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    ' Y210 is not looked up; it is reset to zero on every updated row.
                    strSQLx &= ",Y210 =  " & CStr(0)
                    strSQLx &= ",Y211 =  " & CStr(Refer2("算出表B", "T14+T114", "NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y212 =  " & CStr(Refer2("算出表B", "T15+T115", "NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))

                    ' PKSEQ limits each UPDATE to the single row the reader is positioned on.
                    strSQLx += " where PKSEQ = " & dt("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQLx, -1)
                Loop
            End If
            変表Y転014 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message so the failing step can be identified.
            Throw New Exception("変表Y転014 " & ex.Message, ex)
        Finally
            If dt IsNot Nothing Then dt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rewrites two column groups of 様式Y12 rows whose DIV is 1, 7 or 5. Y1000–Y1012 come from the
    ''' 表Ｙ分解F record with SEQ = 8, and Y1100–Y1112 from the one with SEQ = 9, matched on the current
    ''' row's keys.
    ''' </summary>
    Public Function 変表Y転02() As Boolean
        Dim dt As OdbcDataReader = Nothing
        変表Y転02 = False

        Dim strSQL As String = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"

        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.Y1000 as tb1_Y1000"
        strSQL &= ",tb1.Y1001 as tb1_Y1001"
        strSQL &= ",tb1.Y1002 as tb1_Y1002"
        strSQL &= ",tb1.Y1006 as tb1_Y1006"
        strSQL &= ",tb1.Y1007 as tb1_Y1007"
        strSQL &= ",tb1.Y1008 as tb1_Y1008"
        strSQL &= ",tb1.Y1010 as tb1_Y1010"
        strSQL &= ",tb1.Y1011 as tb1_Y1011"
        strSQL &= ",tb1.Y1012 as tb1_Y1012"
        strSQL &= ",tb1.Y1100 as tb1_Y1100"
        strSQL &= ",tb1.Y1101 as tb1_Y1101"
        strSQL &= ",tb1.Y1102 as tb1_Y1102"
        strSQL &= ",tb1.Y1106 as tb1_Y1106"
        strSQL &= ",tb1.Y1107 as tb1_Y1107"
        strSQL &= ",tb1.Y1108 as tb1_Y1108"
        strSQL &= ",tb1.Y1110 as tb1_Y1110"
        strSQL &= ",tb1.Y1111 as tb1_Y1111"
        strSQL &= ",tb1.Y1112 as tb1_Y1112"

        strSQL &= " from 様式Y12 as tb1"
        ' Same key filter as 変表Y転014, but on 様式Y12 and with the three DIV values listed in the IN
        ' clause.
        strSQL &= " where tb1.年度 = '" & FiscalYear & "' and " _
                   & "tb1.都道府県番号 = " & PrefectureNumber.ToString & " and " _
                   & "tb1.保険者番号 = " & InsurerNumber.ToString & " and " _
                   & "tb1.DIV in(1,7,5)"

        strSQL &= ";"

        Try
            dt = _database.ExecuteSql2(strSQL, -1)
            If dt.HasRows = True Then
                Do While dt.Read
                    Dim strSQLx As String = "UPDATE 様式Y12 SET "

                    ' Y1000 is text, so it is read with Refer rather than Refer2. Embedded single
                    ' quotes are doubled before the value is wrapped in quotes, so a source value
                    ' such as O'Neil becomes 'O''Neil' in the statement.
                    strSQLx &= " Y1000 =  '" & Replace(Refer("表Ｙ分解F", "Y300", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""), "'", "''") & "'"
                    ' Column numbers map by offset: Y1001 takes Y301, Y1006 takes Y306, and so on,
                    ' always from SEQ = 8 in this group.
                    strSQLx &= ",Y1001 =  " & CStr(Refer2("表Ｙ分解F", "Y301", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1002 =  " & CStr(Refer2("表Ｙ分解F", "Y302", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1006 =  " & CStr(Refer2("表Ｙ分解F", "Y306", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1007 =  " & CStr(Refer2("表Ｙ分解F", "Y307", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1008 =  " & CStr(Refer2("表Ｙ分解F", "Y308", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    ' As in the other method, the …10 column is zeroed instead of copied.
                    strSQLx &= ",Y1010 =  " & CStr(0)
                    strSQLx &= ",Y1011 =  " & CStr(Refer2("表Ｙ分解F", "Y311", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1012 =  " & CStr(Refer2("表Ｙ分解F", "Y312", "SEQ = 8 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    ' Second group: the same source columns are read again, but from the SEQ = 9
                    ' record, and written to Y11xx.
                    strSQLx &= ",Y1100 =  '" & Replace(Refer("表Ｙ分解F", "Y300", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""), "'", "''") & "'"
                    strSQLx &= ",Y1101 =  " & CStr(Refer2("表Ｙ分解F", "Y301", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1102 =  " & CStr(Refer2("表Ｙ分解F", "Y302", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1106 =  " & CStr(Refer2("表Ｙ分解F", "Y306", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1107 =  " & CStr(Refer2("表Ｙ分解F", "Y307", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1108 =  " & CStr(Refer2("表Ｙ分解F", "Y308", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1110 =  " & CStr(0)
                    strSQLx &= ",Y1111 =  " & CStr(Refer2("表Ｙ分解F", "Y311", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))
                    strSQLx &= ",Y1112 =  " & CStr(Refer2("表Ｙ分解F", "Y312", "SEQ = 9 And NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV"), ""))

                    ' Each row is updated individually by its PKSEQ while the reader continues to
                    ' the next row.
                    strSQLx += " where PKSEQ = " & dt("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQLx, -1)
                Loop
            End If
            変表Y転02 = True
        Catch ex As Exception
            ' Wraps the failure with this method's name and keeps the original exception as
            ' InnerException.
            Throw New Exception("変表Y転02 " & ex.Message, ex)
        Finally
            If dt IsNot Nothing Then dt.Dispose()
        End Try
    End Function

End Class
