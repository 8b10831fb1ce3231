' Rebuilds the 附表分解F work table from the 地単事業設定 rows that match the current prefecture, insurer
' and fiscal year. The table is emptied first. Each matching source row is then expanded into
' eight inserted rows, one for each combination of 療食区分 (1 or 2) and slot 1 to 4. Each inserted
' row takes its 被保険者数, 給付割合 and 小CD from the source columns chosen for that slot, and its numeric
' F columns start at zero.
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class ClsKousin更新

    '========
    '== 更新 ==
    '========

#Region "実績台帳作成"
    ''' <summary>
    ''' Returns True once every insert has run, even when no source row matched; any failure inside
    ''' the Try is rethrown instead of returning False.
    ''' </summary>
    Public Function 実附表分解01() As Boolean

        ' Kept outside the Try so the Finally block can dispose whatever reader was opened.
        Dim dr As Odbc.OdbcDataReader = Nothing
        実附表分解01 = False
        Dim sql As String

        ' Runs before the Try, so a failure here propagates without the 実附表分解01 prefix. Because
        ' the delete comes first, a later failure leaves the table empty or partly rebuilt.
        _database.ExecuteSql("Delete From 附表分解F;", -1)

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NO as tb1_NO"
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
        sql &= ",tb1.実績報告_大CD as tb1_実績報告_大CD"
        sql &= ",tb1.実績報告_中CD as tb1_実績報告_中CD"
        sql &= ",tb1.実績報告_小CD01 as tb1_実績報告_小CD01"
        sql &= ",tb1.実績報告_小CD02 as tb1_実績報告_小CD02"
        sql &= ",tb1.実績報告_小CD03 as tb1_実績報告_小CD03"
        sql &= ",tb1.実績報告_小CD04 as tb1_実績報告_小CD04"
        sql &= ",tb1.実績報告_小CD05 as tb1_実績報告_小CD05"
        sql &= ",tb1.実績報告_小CD06 as tb1_実績報告_小CD06"
        sql &= ",tb1.実績報告_小CD07 as tb1_実績報告_小CD07"
        sql &= ",tb1.実績報告_小CD08 as tb1_実績報告_小CD08"
        sql &= ",tb1.実績報告_小CD09 as tb1_実績報告_小CD09"
        sql &= ",tb1.実績報告_小CD10 as tb1_実績報告_小CD10"

        sql &= " from 地単事業設定 as tb1"
        ' The filter values are concatenated directly into the SQL text. FiscalYear is quoted as a
        ' string, while the two numbers are written unquoted.
        sql &= " where tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.NENDO = '" & FiscalYear & "';"
        Try
            ' The reader stays open while the inserts run through the same _database object.
            dr = _database.ExecuteSql2(sql, -1)
            If dr.HasRows Then
                While dr.Read
                    Dim sqlA As String

                    ' Eight passes per source row: i=1..4 write 療食区分 1 and i=5..8 write 療食区分 2,
                    ' each with slots 1 to 4.
                    For i As Integer = 1 To 8
                        ' Folds i into a slot from 1 to 4. For example, i=6 gives ss=2 and 療食区分 2.
                        Dim ss As Decimal = If(i < 5, i, i - 4)

                        sqlA = "insert into 附表分解F("
                        sqlA &= "  NENDO"
                        sqlA &= " ,TCD"
                        sqlA &= " ,HCD"
                        sqlA &= " ,NO"
                        sqlA &= " ,療食区分"
                        sqlA &= " ,該当１号２号区分"
                        sqlA &= " ,地単被保険者数"
                        sqlA &= " ,給付割合"
                        sqlA &= " ,DIV"
                        sqlA &= " ,SEQ"
                        sqlA &= " ,大CD"
                        sqlA &= " ,中CD"
                        sqlA &= " ,小CD"
                        sqlA &= " ,F0001"
                        sqlA &= " ,F0002"
                        sqlA &= " ,F0003"
                        sqlA &= " ,F0005"
                        sqlA &= " ,F0006"
                        sqlA &= " ,F0007"
                        sqlA &= ")"
                        sqlA &= " values("

                        sqlA &= " '" & dr("tb1_NENDO") & "'"
                        sqlA &= "," & dr("tb1_TCD")
                        sqlA &= "," & dr("tb1_HCD")
                        sqlA &= "," & dr("tb1_NO")
                        sqlA &= "," & If(i < 5, 1, 2)
                        sqlA &= "," & dr("tb1_該当１号２号区分")

                        ' Slot-to-column mapping for both counts and ratios is 1→01, 2→03, 3→04,
                        ' 4→05. For example, ss=2 reads 地単被保険者数03 and 給付割合03.
                        Select Case ss
                            Case 1
                                sqlA &= "," & dr("tb1_地単被保険者数01")
                            Case 2
                                sqlA &= "," & dr("tb1_地単被保険者数03")
                            Case 3
                                sqlA &= "," & dr("tb1_地単被保険者数04")
                            Case 4
                                sqlA &= "," & dr("tb1_地単被保険者数05")
                        End Select
                        Select Case ss
                            Case 1
                                sqlA &= "," & dr("tb1_給付割合01")
                            Case 2
                                sqlA &= "," & dr("tb1_給付割合03")
                            Case 3
                                sqlA &= "," & dr("tb1_給付割合04")
                            Case 4
                                sqlA &= "," & dr("tb1_給付割合05")
                        End Select
                        ' The slot number is stored as DIV, so the same DIV appears once under
                        ' each 療食区分.
                        sqlA &= "," & ss
                        ' Every generated row receives the fixed SEQ value 99.
                        sqlA &= "," & 99
                        ' Single quotes are doubled so the text stays a valid SQL string literal.
                        sqlA &= ",'" & dr("tb1_実績報告_大CD").ToString.Replace("'", "''") & "'"
                        sqlA &= ",'" & dr("tb1_実績報告_中CD").ToString.Replace("'", "''") & "'"
                        ' Unlike the count and ratio columns, 小CD follows the slot number
                        ' directly, so ss=2 reads 小CD02. Any value that compares equal to an empty
                        ' string is written as an empty literal.
                        Select Case ss
                            Case 1
                                sqlA &= ",'" & If(dr("tb1_実績報告_小CD01") <> "", dr("tb1_実績報告_小CD01").ToString.Replace("'", "''"), "") & "'"
                            Case 2
                                sqlA &= ",'" & If(dr("tb1_実績報告_小CD02") <> "", dr("tb1_実績報告_小CD02").ToString.Replace("'", "''"), "") & "'"
                            Case 3
                                sqlA &= ",'" & If(dr("tb1_実績報告_小CD03") <> "", dr("tb1_実績報告_小CD03").ToString.Replace("'", "''"), "") & "'"
                            Case 4
                                sqlA &= ",'" & If(dr("tb1_実績報告_小CD04") <> "", dr("tb1_実績報告_小CD04").ToString.Replace("'", "''"), "") & "'"
                        End Select
                        ' These six zeros line up, in order, with F0001, F0002, F0003, F0005,
                        ' F0006 and F0007 in the column list.
                        sqlA &= "," & 0
                        sqlA &= "," & 0
                        sqlA &= "," & 0
                        sqlA &= "," & 0
                        sqlA &= "," & 0
                        sqlA &= "," & 0
                        sqlA &= ");"

                        ' Each row is inserted as its own statement, so rows written before a
                        ' failure remain in the table.
                        _database.ExecuteSql(sqlA, -1)

                    Next

                End While
            End If

            実附表分解01 = True
            ' Leaves on success; the Finally block still runs and disposes the reader.
            Exit Function

        Catch ex As Exception
            ' Wraps the error with the method name while keeping the original as the inner
            ' exception.
            Throw New Exception("実附表分解01 " & ex.Message, ex)

        Finally
            ' Runs on both the success path and the error path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function


#End Region

End Class
