Imports System.Data.Odbc
Imports BRINOVAN.KlC共通関数
Partial Public Class ClsKousin更新

    '/ <summary>附表分解F更新</summary>
    Public Function 変附表分解01() As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        変附表分解01 = False
        ' Every row of 附表分解F is deleted, whatever its year, prefecture or insurer. The delete runs
        ' before the Try, so if the select below fails, the table stays empty and the error is not
        ' wrapped with the method name.
        _database.ExecuteSql("Delete From 附表分解F;", -1)

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.NO as tb1_NO"
        sql = sql & ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        sql = sql & ",tb1.地単被保険者数01 as tb1_地単被保険者数01"
        sql = sql & ",tb1.地単被保険者数02 as tb1_地単被保険者数02"
        sql = sql & ",tb1.地単被保険者数03 as tb1_地単被保険者数03"
        sql = sql & ",tb1.地単被保険者数04 as tb1_地単被保険者数04"
        sql = sql & ",tb1.地単被保険者数05 as tb1_地単被保険者数05"
        sql = sql & ",tb1.地単被保険者数06 as tb1_地単被保険者数06"
        sql = sql & ",tb1.地単被保険者数07 as tb1_地単被保険者数07"
        sql = sql & ",tb1.地単被保険者数08 as tb1_地単被保険者数08"
        sql = sql & ",tb1.地単被保険者数09 as tb1_地単被保険者数09"
        sql = sql & ",tb1.地単被保険者数10 as tb1_地単被保険者数10"
        sql = sql & ",tb1.給付割合01 as tb1_給付割合01"
        sql = sql & ",tb1.給付割合02 as tb1_給付割合02"
        sql = sql & ",tb1.給付割合03 as tb1_給付割合03"
        sql = sql & ",tb1.給付割合04 as tb1_給付割合04"
        sql = sql & ",tb1.給付割合05 as tb1_給付割合05"
        sql = sql & ",tb1.給付割合06 as tb1_給付割合06"
        sql = sql & ",tb1.給付割合07 as tb1_給付割合07"
        sql = sql & ",tb1.給付割合08 as tb1_給付割合08"
        sql = sql & ",tb1.給付割合09 as tb1_給付割合09"
        sql = sql & ",tb1.給付割合10 as tb1_給付割合10"
        sql = sql & ",tb1.変更申請_大CD as tb1_変更申請_大CD"
        sql = sql & ",tb1.変更申請_中CD as tb1_変更申請_中CD"
        sql = sql & ",tb1.変更申請_小CD01 as tb1_変更申請_小CD01"
        sql = sql & ",tb1.変更申請_小CD02 as tb1_変更申請_小CD02"
        sql = sql & ",tb1.変更申請_小CD03 as tb1_変更申請_小CD03"
        sql = sql & ",tb1.変更申請_小CD04 as tb1_変更申請_小CD04"
        sql = sql & ",tb1.変更申請_小CD05 as tb1_変更申請_小CD05"
        sql = sql & ",tb1.変更申請_小CD06 as tb1_変更申請_小CD06"
        sql = sql & ",tb1.変更申請_小CD07 as tb1_変更申請_小CD07"
        sql = sql & ",tb1.変更申請_小CD08 as tb1_変更申請_小CD08"
        sql = sql & ",tb1.変更申請_小CD09 as tb1_変更申請_小CD09"
        sql = sql & ",tb1.変更申請_小CD10 as tb1_変更申請_小CD10"
        sql = sql & " from 地単事業設定 as tb1"
        ' FiscalYear goes into the SQL through VB's implicit conversion to text. That text must
        ' match how NENDO is stored, or no rows are found.
        sql = sql & " where tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.NENDO = '" & FiscalYear & "';"
        Try
            myReader = _database.ExecuteSql2(sql, -1)
            If myReader.HasRows = True Then
                ' When nothing matches, the table is left empty and the method still returns True.
                While myReader.Read = True
                    Dim sSql As String
                    ' Each source row gives eight inserts: i 1-4 set 療食区分 1 and i 5-8 set 療食区分 2.
                    ' Both halves share tiers 1-4, so for example i=7 gives 該当区分 3.
                    For i As Integer = 1 To 8
                        Dim 該当区分 As Decimal
                        該当区分 = CDec(If(i < 5, i, i - 4))

                        sSql = "insert into 附表分解F("
                        sSql = sSql & "  NENDO"
                        sSql = sSql & " ,TCD"
                        sSql = sSql & " ,HCD"
                        sSql = sSql & " ,NO"
                        sSql = sSql & " ,療食区分"
                        sSql = sSql & " ,該当１号２号区分"
                        sSql = sSql & " ,地単被保険者数"
                        sSql = sSql & " ,給付割合"
                        sSql = sSql & " ,DIV"
                        sSql = sSql & " ,SEQ"
                        sSql = sSql & " ,大CD"
                        sSql = sSql & " ,中CD"
                        sSql = sSql & " ,小CD"
                        sSql = sSql & " ,F0001"
                        sSql = sSql & " ,F0002"
                        sSql = sSql & " ,F0003"
                        sSql = sSql & " ,F0005"
                        sSql = sSql & " ,F0006"
                        sSql = sSql & " ,F0007"
                        sSql = sSql & ")"
                        sSql = sSql & " values("
                        sSql = sSql & " '" & myReader("tb1_NENDO") & "'"
                        sSql = sSql & "," & myReader("tb1_TCD")
                        sSql = sSql & "," & myReader("tb1_HCD")
                        sSql = sSql & "," & myReader("tb1_NO")
                        sSql = sSql & "," & If(i < 5, 1, 2)
                        sSql = sSql & "," & myReader("tb1_該当１号２号区分")
                        '地単被保険者数
                        Select Case 該当区分
                            ' Tier 1 reads column 01, and tiers 2, 3 and 4 read columns 03, 04 and
                            ' 05. The 給付割合 select below uses the same mapping.
                            Case 1 : sSql = sSql & "," & myReader("tb1_地単被保険者数01")
                            Case 2 : sSql = sSql & "," & myReader("tb1_地単被保険者数03")
                            Case 3 : sSql = sSql & "," & myReader("tb1_地単被保険者数04")
                            Case 4 : sSql = sSql & "," & myReader("tb1_地単被保険者数05")
                        End Select
                        '給付割合
                        Select Case 該当区分
                            Case 1 : sSql = sSql & "," & myReader("tb1_給付割合01")
                            Case 2 : sSql = sSql & "," & myReader("tb1_給付割合03")
                            Case 3 : sSql = sSql & "," & myReader("tb1_給付割合04")
                            Case 4 : sSql = sSql & "," & myReader("tb1_給付割合05")
                        End Select
                        'DIV & SEQ & 大中小CD
                        sSql = sSql & "," & 該当区分
                        ' DIV holds the tier, and SEQ starts at 99 on every row. 変附表分解02 later
                        ' overwrites SEQ with running numbers, and the 実更7xF転 methods join their
                        ' records' DIV to this SEQ.
                        sSql = sSql & "," & 99
                        sSql = sSql & ",'" & myReader("tb1_変更申請_大CD").ToString.Replace("'", "''") & "'"
                        sSql = sSql & ",'" & myReader("tb1_変更申請_中CD").ToString.Replace("'", "''") & "'"
                        Select Case 該当区分
                            ' The small code takes 小CD01-04 straight from the tier number, unlike
                            ' the count and ratio columns, which skip 02.
                            Case 1 : sSql = sSql & ",'" & If(myReader("tb1_変更申請_小CD01") <> "", myReader("tb1_変更申請_小CD01").ToString.Replace("'", "''"), "") & "'"
                            Case 2 : sSql = sSql & ",'" & If(myReader("tb1_変更申請_小CD02") <> "", myReader("tb1_変更申請_小CD02").ToString.Replace("'", "''"), "") & "'"
                            Case 3 : sSql = sSql & ",'" & If(myReader("tb1_変更申請_小CD03") <> "", myReader("tb1_変更申請_小CD03").ToString.Replace("'", "''"), "") & "'"
                            Case 4 : sSql = sSql & ",'" & If(myReader("tb1_変更申請_小CD04") <> "", myReader("tb1_変更申請_小CD04").ToString.Replace("'", "''"), "") & "'"
                        End Select
                        ' Six zeros fill F0001-F0003 and F0005-F0007, in column order; F0004 is
                        ' never written.
                        sSql = sSql & "," & 0
                        sSql = sSql & "," & 0
                        sSql = sSql & "," & 0
                        sSql = sSql & "," & 0
                        sSql = sSql & "," & 0
                        sSql = sSql & "," & 0
                        sSql = sSql & ");"
                        ' Each insert runs on its own while the reader is still open. If one
                        ' fails, the rows already inserted stay in the table.
                        _database.ExecuteSql(sSql, -1)
                    Next
                End While
            End If

            変附表分解01 = True
        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner one.
            Throw New Exception("変附表分解01 " & ex.Message, ex)
        Finally
            ' This runs on success and on failure. myReader is Nothing only when ExecuteSql2 threw
            ' before returning.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

    '/ <summary>附表分解F更新</summary>
    Public Function 変附表分解02(ByVal g療食区分 As Integer, ByVal g該当区分 As Integer, ByVal gDIV As Integer, ByVal gSEQ As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        変附表分解02 = False

        sql = "select "
        sql = sql & " tb1.療食区分 as tb1_療食区分"
        sql = sql & ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.NO as tb1_NO"
        sql = sql & ",tb1.大CD as tb1_大CD"
        sql = sql & ",tb1.中CD as tb1_中CD"
        sql = sql & ",tb1.小CD as tb1_小CD"
        sql = sql & ",tb1.SEQ as tb1_SEQ"
        sql = sql & " from 附表分解F as tb1"
        ' Only rows of the given 療食区分, 該当区分 and DIV with a nonzero 給付割合 and a non-empty 大CD are
        ' renumbered. The others keep SEQ 99, so the DIV = SEQ joins in the 実更7xF転 methods do not
        ' pick them up.
        sql = sql & " where tb1.療食区分 = " & g療食区分 & " and tb1.該当１号２号区分 = " & g該当区分 & " and tb1.DIV = " & gDIV & " and tb1.給付割合<>0 and tb1.大CD<>''"
        ' Ordering by NO makes the new SEQ values follow NO order.
        sql = sql & " order by tb1.NO;"
        Try
            myReader = _database.ExecuteSql2(sql, -1)

            If myReader.HasRows = True Then
                While myReader.Read = True

                    Dim sSql = "UPDATE 附表分解F SET "
                    ' gSEQ is passed ByVal, so the caller never sees the increments. The caller
                    ' has to work out the starting number for its next call itself.
                    sSql = sSql & " SEQ =  " & gSEQ
                    ' The row is found by NO, 療食区分, 該当１号２号区分, DIV and 大CD, with no year,
                    ' prefecture or insurer. This relies on 附表分解F holding only what 変附表分解01 last
                    ' inserted.
                    sSql += " where NO = " & myReader("tb1_NO") & " and 療食区分 = " & myReader("tb1_療食区分") & " and 該当１号２号区分 = " & myReader("tb1_該当１号２号区分") & " and DIV = " & myReader("tb1_DIV") & " and 大CD = '" & myReader("tb1_大CD") & "';"
                    _database.ExecuteSql(sSql, -1)
                    ' For example, a start of 5 over three selected rows writes SEQ 5, 6 and 7 in
                    ' NO order.
                    gSEQ = gSEQ + 1
                End While
            End If
            変附表分解02 = True
        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner one. Updates made before the failure remain.
            Throw New Exception("変附表分解02 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

End Class
