' Recomputes derived figures in 附表分解F from 算出表A and from its own rows, issuing one UPDATE per row
' read. 変附表更新01 joins each 附表分解F row to 算出表A and writes F0001, F0002, F0003, F0005 and F0006 from
' columns chosen by NO and 療食区分. 変附表更新02 adds each 療食区分 1 row's F0001 to the F0001 of the matching
' 療食区分 2 row and stores the sum in F0007. Because 02 reads F0001, calling 01 first lets 02 use the
' recomputed values. With Option Strict Off, reader fields (Object) can be compared with integers
' and concatenated into SQL through late binding.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin更新
    ''' <summary>
    ''' 変附表更新01
    ''' </summary>
    Public Function 変附表更新01() As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dataReader As OdbcDataReader = Nothing
        ' Set to True only after every row has been updated. Any failure is rethrown from the
        ' Catch block, so a caller receives either True or an exception.
        Dim flg As Boolean = False
        Dim sqlstr As String

        sqlstr = "Select "
        sqlstr &= " tb1.NENDO As tb1_NENDO"
        sqlstr &= ",tb1.TCD As tb1_TCD"
        sqlstr &= ",tb1.HCD As tb1_HCD"
        sqlstr &= ",tb1.DIV As tb1_DIV"
        sqlstr &= ",tb1.NO As tb1_NO"
        sqlstr &= ",tb1.F0001 As tb1_F0001"
        sqlstr &= ",tb1.療食区分 As tb1_療食区分"
        sqlstr &= ",tb1.F0002 As tb1_F0002"
        sqlstr &= ",tb1.F0003 As tb1_F0003"
        sqlstr &= ",tb1.F0005 As tb1_F0005"
        sqlstr &= ",tb1.F0006 As tb1_F0006"

        ' Four column families follow, with suffix digits 1, 2, 4 and 5. Each family has a T(n+1)
        ' group and a T(n+21) group for n = 1 to 9.
        sqlstr &= ",tb2.T21 As tb2_T21"
        sqlstr &= ",tb2.T31 As tb2_T31"
        sqlstr &= ",tb2.T41 As tb2_T41"
        sqlstr &= ",tb2.T51 As tb2_T51"
        sqlstr &= ",tb2.T61 As tb2_T61"
        sqlstr &= ",tb2.T71 As tb2_T71"
        sqlstr &= ",tb2.T81 As tb2_T81"
        sqlstr &= ",tb2.T91 As tb2_T91"
        sqlstr &= ",tb2.T101 As tb2_T101"

        sqlstr &= ",tb2.T221 As tb2_T221"
        sqlstr &= ",tb2.T231 As tb2_T231"
        sqlstr &= ",tb2.T241 As tb2_T241"
        sqlstr &= ",tb2.T251 As tb2_T251"
        sqlstr &= ",tb2.T261 As tb2_T261"
        sqlstr &= ",tb2.T271 As tb2_T271"
        sqlstr &= ",tb2.T281 As tb2_T281"
        sqlstr &= ",tb2.T291 As tb2_T291"
        sqlstr &= ",tb2.T301 As tb2_T301"

        sqlstr &= ",tb2.T22 As tb2_T22"
        sqlstr &= ",tb2.T32 As tb2_T32"
        sqlstr &= ",tb2.T42 As tb2_T42"
        sqlstr &= ",tb2.T52 As tb2_T52"
        sqlstr &= ",tb2.T62 As tb2_T62"
        sqlstr &= ",tb2.T72 As tb2_T72"
        sqlstr &= ",tb2.T82 As tb2_T82"
        sqlstr &= ",tb2.T92 As tb2_T92"
        sqlstr &= ",tb2.T102 As tb2_T102"

        sqlstr &= ",tb2.T222 As tb2_T222"
        sqlstr &= ",tb2.T232 As tb2_T232"
        sqlstr &= ",tb2.T242 As tb2_T242"
        sqlstr &= ",tb2.T252 As tb2_T252"
        sqlstr &= ",tb2.T262 As tb2_T262"
        sqlstr &= ",tb2.T272 As tb2_T272"
        sqlstr &= ",tb2.T282 As tb2_T282"
        sqlstr &= ",tb2.T292 As tb2_T292"
        sqlstr &= ",tb2.T302 As tb2_T302"

        sqlstr &= ",tb2.T24 As tb2_T24"
        sqlstr &= ",tb2.T34 As tb2_T34"
        sqlstr &= ",tb2.T44 As tb2_T44"
        sqlstr &= ",tb2.T54 As tb2_T54"
        sqlstr &= ",tb2.T64 As tb2_T64"
        sqlstr &= ",tb2.T74 As tb2_T74"
        sqlstr &= ",tb2.T84 As tb2_T84"
        sqlstr &= ",tb2.T94 As tb2_T94"
        sqlstr &= ",tb2.T104 As tb2_T104"

        sqlstr &= ",tb2.T224 As tb2_T224"
        sqlstr &= ",tb2.T234 As tb2_T234"
        sqlstr &= ",tb2.T244 As tb2_T244"
        sqlstr &= ",tb2.T254 As tb2_T254"
        sqlstr &= ",tb2.T264 As tb2_T264"
        sqlstr &= ",tb2.T274 As tb2_T274"
        sqlstr &= ",tb2.T284 As tb2_T284"
        sqlstr &= ",tb2.T294 As tb2_T294"
        sqlstr &= ",tb2.T304 As tb2_T304"

        sqlstr &= ",tb2.T25 As tb2_T25"
        sqlstr &= ",tb2.T35 As tb2_T35"
        sqlstr &= ",tb2.T45 As tb2_T45"
        sqlstr &= ",tb2.T55 As tb2_T55"
        sqlstr &= ",tb2.T65 As tb2_T65"
        sqlstr &= ",tb2.T75 As tb2_T75"
        sqlstr &= ",tb2.T85 As tb2_T85"
        sqlstr &= ",tb2.T95 As tb2_T95"
        sqlstr &= ",tb2.T105 As tb2_T105"

        ' NO and 療食区分 are not join keys; they pick columns instead of rows. If several 算出表A rows
        ' match one 附表分解F row, each produces an UPDATE, and the last one read decides the stored
        ' values.
        sqlstr &= " from 附表分解F As tb1"
        sqlstr &= " inner join 算出表A As tb2 "
        sqlstr &= "On tb1.NENDO =  tb2.NENDO "
        sqlstr &= "And tb1.TCD =  tb2.TCD "
        sqlstr &= "And tb1.HCD =  tb2.HCD "
        sqlstr &= "And tb1.DIV =  tb2.DIV"
        sqlstr &= ";"

        Try
            ' The reader is consumed forward-only, one joined row at a time.
            dataReader = _database.ExecuteSql2(sqlstr, -1)

            If dataReader.HasRows() Then

                While dataReader.Read()

                    ' For NO = n, this picks column T(n+1) with suffix 1, and 数B picks T(n+21).
                    ' For example, NO 3 gives T41 and T241. Any NO outside 1 to 9 yields 0.
                    Dim 数A As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T21"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T31"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T41"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T51"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T61"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T71"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T81"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T91"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T101"), 0))))))))))

                    Dim 数B As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T221"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T231"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T241"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T251"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T261"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T271"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T281"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T291"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T301"), 0))))))))))


                    ' 療食区分 1 takes the T(n+1) value. Any other 療食区分 takes the T(n+21) value. F2
                    ' and F4 follow the same rule with suffixes 2 and 4.
                    Dim F1 As Decimal = If(dataReader("tb1_療食区分") = 1, 数A, 数B)

                    Dim 数C As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T22"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T32"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T42"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T52"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T62"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T72"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T82"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T92"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T102"), 0))))))))))

                    Dim 数D As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T222"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T232"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T242"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T252"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T262"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T272"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T282"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T292"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T302"), 0))))))))))

                    Dim F2 As Decimal = If(dataReader("tb1_療食区分") = 1, 数C, 数D)

                    Dim 数E As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T24"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T34"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T44"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T54"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T64"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T74"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T84"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T94"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T104"), 0))))))))))

                    Dim 数F As Decimal = CDec(If(dataReader("tb1_NO") = 1, dataReader("tb2_T224"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T234"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T244"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T254"),
                          If(dataReader("tb1_NO") = 5, dataReader("tb2_T264"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T274"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T284"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T294"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T304"), 0))))))))))

                    Dim F4 As Decimal = If(dataReader("tb1_療食区分") = 1, 数E, 数F)


                    Dim SQLstr2 As String

                    ' The three derived values are written together, so F0003 always agrees with
                    ' the F0001, F0002 and F0005 stored in the same statement.
                    SQLstr2 = "UPDATE 附表分解F Set "
                    SQLstr2 &= " F0001 =  " & F1
                    SQLstr2 &= ",F0002 =  " & F2
                    ' F0003 is F1 minus F2 minus F4. For example, F1 = 100, F2 = 30 and F4 = 20
                    ' give F0003 = 50.
                    SQLstr2 &= ",F0003 =  " & (F1 - F2 - 0 - F4)
                    SQLstr2 &= ",F0005 =  " & F4
                    ' F0006 is copied from the suffix-5 column (NO 3 gives T45) only when 療食区分 is
                    ' 1. Every other 療食区分, and any NO outside 1 to 9, stores 0.
                    SQLstr2 += ",F0006 =  " & If(dataReader("tb1_療食区分") = 1, If(dataReader("tb1_NO") = 1, dataReader("tb2_T25"), If(dataReader("tb1_NO") = 2, dataReader("tb2_T35"), If(dataReader("tb1_NO") = 3, dataReader("tb2_T45"), If(dataReader("tb1_NO") = 4, dataReader("tb2_T55"),
                        If(dataReader("tb1_NO") = 5, dataReader("tb2_T65"), If(dataReader("tb1_NO") = 6, dataReader("tb2_T75"), If(dataReader("tb1_NO") = 7, dataReader("tb2_T85"), If(dataReader("tb1_NO") = 8, dataReader("tb2_T95"), If(dataReader("tb1_NO") = 9, dataReader("tb2_T105"), 0))))))))), 0)

                    ' The row is matched on six keys. NENDO is quoted with its apostrophes
                    ' doubled, and the other keys go in unquoted. 大CD, 中CD and 小CD are not in the
                    ' filter, so every row sharing these six keys receives the same values.
                    SQLstr2 += " where " _
                            & "NENDO = '" & dataReader("tb1_NENDO").ToString().Replace("'", "''") & " '" _
                            & " and " & "TCD = " & dataReader("tb1_TCD") _
                            & " and " & "HCD = " & dataReader("tb1_HCD") _
                            & " and " & "DIV = " & dataReader("tb1_DIV") _
                            & " and " & "NO = " & dataReader("tb1_NO") _
                            & " and " & "療食区分 = " & dataReader("tb1_療食区分") _
                            & ";"

                    ' Each UPDATE runs while the reader is still open on the same table, one
                    ' statement per joined row.
                    _database.ExecuteSql(SQLstr2, -1)

                End While
            End If

            flg = True

        Catch ex As Exception

            ' The method name is prepended to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変附表更新01 " & ex.Message, ex)

        Finally

            ' Runs on success and on failure, so the reader is released even when an UPDATE
            ' throws.
            If dataReader IsNot Nothing Then dataReader.Dispose()

        End Try

        Return flg

    End Function
    ''' <summary>
    ''' 変附表更新02
    ''' </summary>
    Public Function 変附表更新02() As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        Dim flg As Boolean = False
        Dim sqlstr As String

        sqlstr = "Select "
        sqlstr &= " tb1.NENDO As tb1_NENDO"
        sqlstr &= ",tb1.TCD As tb1_TCD"
        sqlstr &= ",tb1.HCD As tb1_HCD"
        sqlstr &= ",tb1.NO As tb1_NO"
        sqlstr &= ",tb1.DIV As tb1_DIV"
        sqlstr &= ",tb1.F0001 As tb1_F0001"
        sqlstr &= ",tb1.F0007 As tb1_F0007"
        sqlstr &= ",tb1.大CD As tb1_大CD"
        sqlstr &= ",tb1.中CD As tb1_中CD"
        sqlstr &= ",tb1.小CD As tb1_小CD"
        sqlstr &= " from 附表分解F As tb1"
        ' Only 療食区分 1 rows drive the update. Their 療食区分 2 counterparts are looked up per row
        ' through Refer2.
        sqlstr &= " where tb1.療食区分 = 1 "
        sqlstr &= ";"

        Try
            dataReader = _database.ExecuteSql2(sqlstr, -1)

            If dataReader.HasRows() Then

                While dataReader.Read()

                    ' Despite its name, F2 holds this row's own F0001, which may have been
                    ' recomputed by 変附表更新01.
                    Dim F2 As Decimal = CDec(dataReader("tb1_F0001"))

                    Dim SQLstr2 As String

                    SQLstr2 = "UPDATE 附表分解F Set "
                    ' The counterpart is the 附表分解F row with 療食区分 2 and the same NENDO, TCD, HCD,
                    ' NO, DIV, 大CD, 中CD and 小CD. Its F0001, as returned by Refer2, is added to F2.
                    ' For example, 120 plus 80 stores F0007 = 200.
                    SQLstr2 &= " F0007 =  " & (F2 + Refer2("附表分解F", "F0001", "NENDO = '" & dataReader("tb1_NENDO").ToString().Replace("'", "''") & "'" & " And TCD = " & dataReader("tb1_TCD") & " And HCD = " & dataReader("tb1_HCD") & " And NO = " & dataReader("tb1_NO") & " And 療食区分 = 2 And DIV = " & dataReader("tb1_DIV") & " And 大CD = '" & dataReader("tb1_大CD").ToString().Replace("'", "''") & "' And 中CD = '" & dataReader("tb1_中CD").ToString().Replace("'", "''") & "' And 小CD = '" & dataReader("tb1_小CD").ToString().Replace("'", "''") & "'", ""))

                    ' The lookup above matches on the three codes, but this filter does not. Rows
                    ' sharing the five keys but differing in 大CD, 中CD or 小CD are all overwritten,
                    ' and the last row read determines their F0007.
                    SQLstr2 += " where " _
                            & "NENDO = '" & dataReader("tb1_NENDO").ToString().Replace("'", "''") & " '" _
                            & " and " & "TCD = " & dataReader("tb1_TCD") _
                            & " and " & "HCD = " & dataReader("tb1_HCD") _
                            & " and " & "NO = " & dataReader("tb1_NO") _
                            & " and " & "DIV = " & dataReader("tb1_DIV") _
                            & " and " & "療食区分 = 1" _
                            & ";"

                    ' The statement executes immediately for each row, while the reader is still
                    ' open.
                    _database.ExecuteSql(SQLstr2, -1)

                End While
            End If

            flg = True

        Catch ex As Exception

            ' Same wrapping as in 変附表更新01. The prefix identifies which of the two passes failed.
            Throw New Exception("変附表更新02 " & ex.Message, ex)

        Finally

            ' Releases the reader whether the loop finished or an exception is being rethrown.
            If dataReader IsNot Nothing Then dataReader.Dispose()

        End Try

        Return flg

    End Function

End Class
