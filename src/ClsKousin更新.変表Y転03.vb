' Refreshes the 様式Y21 rows for the current FiscalYear, PrefectureNumber and InsurerNumber whose
' DIV is 1, 7 or 5. It first reads the matching rows, then builds one UPDATE per row. Each UPDATE
' copies values looked up through Refer2 from 算出表B and 表Ｙ分解F, keyed by that row's own year,
' prefecture, insurer and DIV, and writes a literal 0 into every column ending in 10. The class
' members FiscalYear, PrefectureNumber, InsurerNumber and _database must be set before the call,
' and the same _database object both reads and writes.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Returns True once the loop finishes, including when no rows match; on any error it rethrows
    ''' instead of returning, so a caller never receives False.
    ''' </summary>
    Public Function 変表Y転03() As Boolean

        ' Declared outside the Try so that the Finally block can dispose the reader even when
        ' ExecuteSql2 or the loop throws.
        Dim rd As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String
        sql = "select "
        ' Every selected column gets a tb1_ alias, and the loop reads rows back by these aliases,
        ' so renaming an alias also needs the matching rd(...) lookup changed.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"                '通し番号
        sql = sql & ",tb1.Y207 as tb1_Y207"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.Y208 as tb1_Y208"
        sql = sql & ",tb1.Y210 as tb1_Y210"
        sql = sql & ",tb1.Y211 as tb1_Y211"
        sql = sql & ",tb1.Y307 as tb1_Y307"
        sql = sql & ",tb1.Y308 as tb1_Y308"
        sql = sql & ",tb1.Y310 as tb1_Y310"
        sql = sql & ",tb1.Y311 as tb1_Y311"
        sql = sql & ",tb1.Y407 as tb1_Y407"
        sql = sql & ",tb1.Y408 as tb1_Y408"
        sql = sql & ",tb1.Y410 as tb1_Y410"
        sql = sql & ",tb1.Y411 as tb1_Y411"
        sql = sql & ",tb1.Y507 as tb1_Y507"
        sql = sql & ",tb1.Y508 as tb1_Y508"
        sql = sql & ",tb1.Y510 as tb1_Y510"
        sql = sql & ",tb1.Y511 as tb1_Y511"
        sql = sql & ",tb1.Y607 as tb1_Y607"
        sql = sql & ",tb1.Y608 as tb1_Y608"
        sql = sql & ",tb1.Y610 as tb1_Y610"
        sql = sql & ",tb1.Y611 as tb1_Y611"
        sql = sql & ",tb1.Y707 as tb1_Y707"
        sql = sql & ",tb1.Y708 as tb1_Y708"
        sql = sql & ",tb1.Y710 as tb1_Y710"
        sql = sql & ",tb1.Y711 as tb1_Y711"
        sql = sql & ",tb1.Y807 as tb1_Y807"
        sql = sql & ",tb1.Y808 as tb1_Y808"
        sql = sql & ",tb1.Y810 as tb1_Y810"
        sql = sql & ",tb1.Y811 as tb1_Y811"
        sql = sql & ",tb1.Y907 as tb1_Y907"
        sql = sql & ",tb1.Y908 as tb1_Y908"
        sql = sql & ",tb1.Y910 as tb1_Y910"
        sql = sql & ",tb1.Y911 as tb1_Y911"
        sql = sql & " from 様式Y21 as tb1"
        ' The year is quoted as text, while the prefecture and insurer numbers are inserted
        ' unquoted as numbers; the IN list limits the rows to DIV values 1, 7 and 5.
        sql = sql & " where tb1.年度 = '" & FiscalYear & "' and tb1.都道府県番号 = " & PrefectureNumber.ToString & " and tb1.保険者番号 = " & InsurerNumber.ToString & " and tb1.DIV in(1,7,5)"
        sql = sql & ";"
        Try
            rd = _database.ExecuteSql2(sql, -1)
            ' When nothing matches, the loop is skipped and the method still reaches rtn = True.
            If rd.HasRows Then
                While rd.Read
                    Dim up As String = "UPDATE 様式Y21 SET "
                    ' Each Refer2 result is concatenated into the SET clause without quotes, so
                    ' whatever text it returns becomes the SQL value as written. The lookup
                    ' condition is rebuilt from the current row's year (quoted), prefecture,
                    ' insurer and DIV, so each target row draws only from its own key.
                    up = up & " Y207 =  " & Refer2("算出表B", "T211", "NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '国保連合会に提出した日付
                    up = up & ",Y208 =  " & Refer2("算出表B", "T212", "NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '合計件数
                    ' The columns ending in 10 (Y210, Y310 and so on up to Y910) are always reset
                    ' to 0 rather than looked up.
                    up = up & ",Y210 =  " & 0  '今月のうち・・
                    up = up & ",Y211 =  " & Refer2("算出表B", "T214", "NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '突合点検実施件数
                    ' The SEQ value selects which 表Ｙ分解F row feeds each column group, and the same
                    ' three source columns YS307, YS308 and YS311 repeat for SEQ 1 through 7.
                    ' These map to Y3xx through Y9xx: SEQ n fills Y(n+2)07, Y(n+2)08 and Y(n+2)11.
                    ' For example, SEQ = 4 with YS308 fills Y608.
                    up = up & ",Y307 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 1 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_医科_件数
                    up = up & ",Y308 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 1 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_医科_過誤調整額
                    up = up & ",Y310 =  " & 0 '第1号_医科_うち介護該当件数
                    up = up & ",Y311 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 1 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_医科_うち介護該当過誤調整額
                    up = up & ",Y407 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 2 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_歯科_件数
                    up = up & ",Y408 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 2 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_歯科_過誤調整額
                    up = up & ",Y410 =  " & 0  '第1号_歯科_うち介護該当件数
                    up = up & ",Y411 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 2 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第1号_歯科_うち介護該当過誤調整額
                    up = up & ",Y507 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 3 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_医科_件数
                    up = up & ",Y508 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 3 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_医科_過誤調整額
                    up = up & ",Y510 =  " & 0  '第2号_医科_うち介護該当件数
                    up = up & ",Y511 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 3 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_医科_うち介護該当過誤調整額
                    up = up & ",Y607 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 4 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_歯科_件数
                    up = up & ",Y608 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 4 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_歯科_過誤調整額
                    up = up & ",Y610 =  " & 0  '第2号_歯科_うち介護該当件数
                    up = up & ",Y611 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 4 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第2号_歯科_うち介護該当過誤調整額
                    up = up & ",Y707 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 5 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_医科_件数
                    up = up & ",Y708 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 5 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_医科_過誤調整額
                    up = up & ",Y710 =  " & 0  '第4号_医科_うち介護該当件数
                    up = up & ",Y711 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 5 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_医科_うち介護該当過誤調整額
                    up = up & ",Y807 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 6 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_歯科_件数
                    up = up & ",Y808 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 6 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_歯科_過誤調整額
                    up = up & ",Y810 =  " & 0  '第4号_歯科_うち介護該当件数
                    up = up & ",Y811 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 6 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第4号_歯科_うち介護該当過誤調整額
                    up = up & ",Y907 =  " & Refer2("表Ｙ分解F", "YS307", "SEQ = 7 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第5号_医科_件数
                    up = up & ",Y908 =  " & Refer2("表Ｙ分解F", "YS308", "SEQ = 7 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第5号_医科_過誤調整額
                    up = up & ",Y910 =  " & 0  '第5号_医科_うち介護該当件数
                    up = up & ",Y911 =  " & Refer2("表Ｙ分解F", "YS311", "SEQ = 7 And NENDO = '" & rd("tb1_年度") & "' And TCD = " & rd("tb1_都道府県番号") & " And HCD = " & rd("tb1_保険者番号") & " And 更DIV = " & rd("tb1_DIV"), "")   '第5号_医科_うち介護該当過誤調整額
                    ' Matching on PKSEQ limits each UPDATE to exactly the row currently being
                    ' read.
                    up = up & " where PKSEQ = " & rd("tb1_PKSEQ") & ";"
                    ' The update runs right away for each row, while the reader is still
                    ' positioned on it. Earlier rows have therefore already been sent to the
                    ' database by the time a later row is processed.
                    _database.ExecuteSql(up, -1)
                End While
            End If
            ' Only set after every row has been read and updated without an exception.
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception, so the failing step can be traced.
            Throw New Exception("変表Y転03 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the error path, so the reader is released before the
            ' result is returned or the wrapped exception propagates.
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        Return rtn

    End Function

End Class
