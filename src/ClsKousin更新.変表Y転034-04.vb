' Recomputes selected columns of the 様式Y21 and 様式Y22 rows that belong to the current FiscalYear,
' PrefectureNumber and InsurerNumber. Each method first reads the matching rows with ExecuteSql2.
' Then, row by row, it builds an UPDATE whose values come from Refer2 lookups in 算出表B or 表Ｙ分解F,
' keyed by that row's own year, prefecture, insurer and DIV, and runs it with ExecuteSql. Some
' columns are always written as 0. Any failure is rethrown with the method name prefixed, and the
' reader is disposed in every case.
Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Handles only DIV 4 rows of 様式Y21. It returns True on success and otherwise throws, so False
    ''' is never returned.
    ''' </summary>
    Public Function 変表Y転034() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.Y207 as tb1_Y207"
        sql += ",tb1.年度 as tb1_年度"
        sql += ",tb1.都道府県番号 as tb1_都道府県番号"
        sql += ",tb1.保険者番号 as tb1_保険者番号"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.Y208 as tb1_Y208"
        sql += ",tb1.Y210 as tb1_Y210"
        sql += ",tb1.Y211 as tb1_Y211"
        sql += " from 様式Y21 as tb1"
        ' The year is compared as quoted text, while the prefecture and insurer numbers are
        ' inserted unquoted as numbers.
        sql += " where tb1.年度 = '" & FiscalYear & "' and tb1.都道府県番号 = " & PrefectureNumber.ToString & " and tb1.保険者番号 = " & InsurerNumber.ToString & " and tb1.DIV = 4"
        sql += ";"
        Try
            rs = _database.ExecuteSql2(sql, -1) 'SELECT(クエリ)実行
            If rs.HasRows Then '結果行があれば
                While rs.Read 'のこっていれば
                    Dim sqlU As String = "UPDATE 様式Y21 SET "
                    ' Refer2 is given the expression T211+T311, so Y207 receives the sum of those
                    ' two 算出表B columns for the record whose NENDO, TCD, HCD and 更DIV equal this
                    ' row's year, prefecture, insurer and DIV. The returned text is spliced into
                    ' the SET clause as it stands.
                    sqlU += " Y207 =  " & Refer2("算出表B", "T211+T311", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")

                    sqlU += ",Y208 =  " & Refer2("算出表B", "T212+T312", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")

                    sqlU += ",Y210 =  " & 0

                    sqlU += ",Y211 =  " & Refer2("算出表B", "T214+T314", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")

                    ' PKSEQ pins the UPDATE to the single row just read.
                    sqlU += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    ' Updates are issued while the reader is still open, one statement per row.
                    _database.ExecuteSql(sqlU, -1)

                End While
            End If
            ret = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException so its detail is not lost.
            Throw New Exception("変表Y転034 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Same read-then-update pattern for 様式Y22, over rows with DIV 1, 7, 5 and 4.
    ''' </summary>
    Public Function 変表Y転04() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        '
        Dim sql As String
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.Y1007 as tb1_Y1007"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.年度 as tb1_年度"
        sql += ",tb1.都道府県番号 as tb1_都道府県番号"
        sql += ",tb1.保険者番号 as tb1_保険者番号"
        sql += ",tb1.Y1008 as tb1_Y1008"
        sql += ",tb1.Y1010 as tb1_Y1010"
        sql += ",tb1.Y1011 as tb1_Y1011"
        sql += ",tb1.Y1107 as tb1_Y1107"
        sql += ",tb1.Y1108 as tb1_Y1108"
        sql += ",tb1.Y1110 as tb1_Y1110"
        sql += ",tb1.Y1111 as tb1_Y1111"
        sql += ",tb1.Y2307 as tb1_Y2307"
        sql += ",tb1.Y2308 as tb1_Y2308"
        sql += ",tb1.Y2310 as tb1_Y2310"
        sql += ",tb1.Y2311 as tb1_Y2311"
        sql += ",tb1.Y2312 as tb1_Y2312"
        sql += " from 様式Y22 as tb1"
        sql += " where tb1.年度 = '" & FiscalYear & "' and tb1.都道府県番号 = " & PrefectureNumber.ToString & " and tb1.保険者番号 = " & InsurerNumber.ToString & " and tb1.DIV in(1,7,5,4)"
        sql += ";"
        Try
            rs = _database.ExecuteSql2(sql, -1) 'SELECT(クエリ)実行
            If rs.HasRows Then '結果行があれば
                While rs.Read 'のこっていれば
                    Dim sqlU As String = "UPDATE 様式Y22 SET "
                    ' For DIV other than 4 the value comes from 表Ｙ分解F with SEQ 8; DIV 4 rows get 0
                    ' instead. For example, a DIV 7 row takes YS307 where SEQ = 8 and 更DIV = 7,
                    ' while a DIV 4 row gets Y1007 = 0.
                    sqlU += " Y1007 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS307", "SEQ = 8 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    sqlU += ",Y1008 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS308", "SEQ = 8 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    sqlU += ",Y1010 =  " & 0
                    sqlU += ",Y1011 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS311", "SEQ = 8 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    ' The Y11xx columns repeat the Y10xx lookups with SEQ 9 instead of 8, under
                    ' the same DIV 4 rule.
                    sqlU += ",Y1107 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS307", "SEQ = 9 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    sqlU += ",Y1108 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS308", "SEQ = 9 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    sqlU += ",Y1110 =  " & 0
                    sqlU += ",Y1111 =  " & If(rs("tb1_DIV") <> 4, Refer2("表Ｙ分解F", "YS311", "SEQ = 9 And NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), ""), 0)
                    ' The Y23xx columns are looked up in 算出表B for every DIV, including 4.
                    sqlU += ",Y2307 =  " & Refer2("算出表B", "T411", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")
                    sqlU += ",Y2308 =  " & Refer2("算出表B", "T412", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")
                    sqlU += ",Y2310 =  " & 0
                    sqlU += ",Y2311 =  " & Refer2("算出表B", "T414", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")
                    sqlU += ",Y2312 =  " & Refer2("算出表B", "T415", "NENDO = '" & rs("tb1_年度") & "' And TCD = " & rs("tb1_都道府県番号") & " And HCD = " & rs("tb1_保険者番号") & " And 更DIV = " & rs("tb1_DIV"), "")

                    sqlU += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU, -1)

                End While
            End If
            ret = True
        Catch ex As Exception
            Throw New Exception("変表Y転04 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        Return ret
    End Function

End Class
