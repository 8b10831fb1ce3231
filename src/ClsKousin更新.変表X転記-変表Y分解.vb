' Fills two working tables for the fiscal year, prefecture and insurer held by the class
' (FiscalYear, PrefectureNumber, InsurerNumber). 変表X転記 reads each matching 様式X1 row and overwrites
' its X074 with a value that Refer2 looks up from 地単事業設定. 変表Y分解 empties 表Ｙ分解F, then turns each
' matching 地単事業設定 row into four rows there. Both methods build SQL as text, run it through the
' shared _database, and issue their writes while the reader is still open. Both dispose the reader
' in Finally.
Imports System.Data.Odbc
Partial Public Class ClsKousin更新



    ''' <summary>
    ''' 変表X:表Y_変表X1_X006 の転記
    ''' 数量X4(X074)
    ''' </summary>
    Public Function 変表X転記() As Boolean
        変表X転記 = False
        ' Declared outside Try so that Finally can dispose the reader even when the query itself
        ' throws.
        Dim Ir As OdbcDataReader = Nothing
        Dim sql As String = ""
        '取得ステージング
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"

        sql &= ",tb1.X074 as tb1_X074"

        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sql &= ",tb1.保険者番号 as tb1_保険者番号"
        sql &= " from 様式X1 as tb1"

        ' The year is quoted as text, while the prefecture and insurer numbers are inserted bare
        ' as numbers.
        sql &= "  where tb1.年度 = '" & FiscalYear & "' and tb1.都道府県番号 = " & PrefectureNumber.ToString & " and tb1.保険者番号 = " & InsurerNumber.ToString
        sql &= ";"
        Try
            Ir = _database.ExecuteSql2(sql, -1)
            If Ir.HasRows Then
                While Ir.Read
                    Dim up_sql As String = "UPDATE 様式X1 SET "
                    ' The lookup condition reuses the row's own year, prefecture and insurer,
                    ' doubling any quote in the year, and fixes NO = 1. Whatever text Refer2
                    ' returns goes straight after "X074 =", so it must already be a valid SQL
                    ' value.
                    up_sql &= " X074 =  " & Refer2("地単事業設定", "一般被保険者数", "NENDO = '" & Replace(Ir("tb1_年度").ToString(), "'", "''") & "' And TCD = " & Ir("tb1_都道府県番号") & " And HCD = " & Ir("tb1_保険者番号") & " And NO = 1", "")
                    ' PKSEQ limits each update to the single row just read.
                    up_sql += " where PKSEQ = " & Ir("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(up_sql, -1)
                End While
            End If
            ' The method never returns False: any failure surfaces as an exception instead.
            Return True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner one.
            Throw New Exception("変表X転記 " & ex.Message, ex)
        Finally
            If Ir IsNot Nothing Then Ir.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' 変表Y:表Y_変表Y4_005 の分解
    ''' </summary>
    Public Function 変表Y分解() As Boolean
        変表Y分解 = False
        Dim Ir As OdbcDataReader = Nothing

        Dim sql As String = ""
        ' Runs before Try and has no filter. It removes every row in 表Ｙ分解F, not only the current
        ' insurer's, so the table is rebuilt on each call.
        _database.ExecuteSql("Delete From 表Ｙ分解F;", -1)

        '取得ステージング
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NO as tb1_NO"
        sql &= ",tb1.事業名 as tb1_事業名"
        sql &= ",tb1.現物償還区分 as tb1_現物償還区分"
        sql &= ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        sql &= ",tb1.地単被保険者数01 as tb1_地単被保険者数01"
        sql &= ",tb1.地単被保険者数02 as tb1_地単被保険者数02"
        sql &= ",tb1.地単被保険者数03 as tb1_地単被保険者数03"
        sql &= ",tb1.地単被保険者数04 as tb1_地単被保険者数04"
        sql &= ",tb1.地単被保険者数05 as tb1_地単被保険者数05"
        sql &= ",tb1.地単被保険者数06 as tb1_地単被保険者数06"
        sql &= ",tb1.地単被保険者数07 as tb1_地単被保険者数07"
        sql &= ",tb1.地単被保険者数08 as tb1_地単被保険者数08"
        sql &= ",tb1.地単被保険者数09 as tb1_地単被保険者数09"
        sql &= ",tb1.地単被保険者数10 as tb1_地単被保険者数10"
        sql &= ",tb1.給付割合01 as tb1_給付割合01"
        sql &= ",tb1.給付割合02 as tb1_給付割合02"
        sql &= ",tb1.給付割合03 as tb1_給付割合03"
        sql &= ",tb1.給付割合04 as tb1_給付割合04"
        sql &= ",tb1.給付割合05 as tb1_給付割合05"
        sql &= ",tb1.給付割合06 as tb1_給付割合06"
        sql &= ",tb1.給付割合07 as tb1_給付割合07"
        sql &= ",tb1.給付割合08 as tb1_給付割合08"
        sql &= ",tb1.給付割合09 as tb1_給付割合09"
        sql &= ",tb1.給付割合10 as tb1_給付割合10"
        sql &= " from 地単事業設定 as tb1"
        sql &= " where tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and  tb1.NENDO = '" & FiscalYear & "';"

        Try
            Ir = _database.ExecuteSql2(sql, -1)
            If Ir.HasRows Then
                While Ir.Read
                    ' Each settings row yields four rows, with DIV set to 1 through 4.
                    For i As Integer = 1 To 4
                        Dim ins_sql As String = "insert into 表Ｙ分解F("

                        ins_sql &= "  NENDO"
                        ins_sql &= " ,TCD"
                        ins_sql &= " ,HCD"
                        ins_sql &= " ,NO"
                        ins_sql &= " ,DIV"
                        ins_sql &= " ,更DIV"
                        ins_sql &= " ,SEQ"
                        ins_sql &= " ,Y300"
                        ins_sql &= " ,Y301"
                        ins_sql &= " ,Y302"
                        ins_sql &= " ,Y306"
                        ins_sql &= " ,Y307"
                        ins_sql &= " ,Y308"
                        ins_sql &= " ,Y311"
                        ins_sql &= " ,Y312"
                        ins_sql &= " ,YS307"
                        ins_sql &= " ,YS308"
                        ins_sql &= " ,YS311"

                        ins_sql &= ")"

                        ins_sql &= " values("
                        ins_sql &= " '" & Replace(Ir("tb1_NENDO").ToString(), "'", "''") & "'"
                        ins_sql &= "," & Ir("tb1_TCD")
                        ins_sql &= "," & Ir("tb1_HCD")
                        ins_sql &= "," & Ir("tb1_NO")
                        ins_sql &= "," & i
                        ' Maps DIV to 更DIV as 1→1, 2→7, 3→5, 4→4. The 99 branch is never reached
                        ' because i stays within 1 to 4.
                        ins_sql &= "," & If(i = 1, 1, If(i = 2, 7, If(i = 3, 5, If(i = 4, 4, 99))))
                        ' SEQ is always 99, and 事業名 follows as Y300.
                        ins_sql &= "," & 99
                        ins_sql &= ",'" & Replace(Ir("tb1_事業名").ToString(), "'", "''") & "'"
                        ' Y301 takes a different insured-count column for each i. For example, i =
                        ' 2 gives DIV 2, 更DIV 7, Y301 = 地単被保険者数03 and Y306 = 給付割合03.
                        Select Case i
                            Case 1
                                ins_sql &= "," & Ir("tb1_地単被保険者数01")
                            Case 2
                                ins_sql &= "," & Ir("tb1_地単被保険者数03")
                            Case 3
                                ins_sql &= "," & Ir("tb1_地単被保険者数04")
                            Case 4
                                ins_sql &= "," & Ir("tb1_地単被保険者数05")
                        End Select
                        ' Y302 holds the same 現物償還区分 in all four rows.
                        ins_sql &= "," & Ir("tb1_現物償還区分")
                        ' Y306 uses the same column suffix as Y301 (01, 03, 04, 05).
                        Select Case i
                            Case 1
                                ins_sql &= "," & Ir("tb1_給付割合01")
                            Case 2
                                ins_sql &= "," & Ir("tb1_給付割合03")
                            Case 3
                                ins_sql &= "," & Ir("tb1_給付割合04")
                            Case 4
                                ins_sql &= "," & Ir("tb1_給付割合05")
                        End Select

                        ' Seven zeros fill Y307, Y308, Y311, Y312, YS307, YS308 and YS311, in
                        ' column order.
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0
                        ins_sql &= "," & 0


                        ins_sql &= ");"

                        ' Each derived row is inserted with its own statement, so one settings row
                        ' gives four inserts.
                        _database.ExecuteSql(ins_sql, -1)
                    Next
                End While
            End If
            Return True
        Catch ex As Exception
            ' Wraps the error the same way, so the caller can tell which step failed.
            Throw New Exception("変表Y分解 " & ex.Message, ex)
        Finally
            If Ir IsNot Nothing Then Ir.Dispose()
        End Try
    End Function

End Class
