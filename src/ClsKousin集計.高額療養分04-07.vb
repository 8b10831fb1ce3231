' Copies rows of 高額療養 into 分解ファイル, one insert per source row, split into four breakdowns by
' 高額療養分04 through 高額療養分07. Each function reads its own three amount columns for a month range, the
' class's PrefectureNumber and InsurerNumber, and a given DIV, then writes them as 支払義務, 支払済 and
' 徴収金. The four differ only in those columns, the 内訳CD written (4 to 7) and the 事業NO (3 to 6) used
' to look up a name and code in 地単事業設定. They share no state besides the class members they read,
' so they can be called in any order. Option Strict Off lets the reader's Object values be
' concatenated and passed to DateAdd through implicit conversion.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math


Partial Public Class ClsKousin集計

#Region "高額療養分帳票04 safe"
    ''' <summary>
    ''' Breakdown 4 reads T41, T42 and T43 and writes them with 内訳CD 4 and 事業NO 3. gS_TUKI and
    ''' gE_TUKI bound the TUKI range, gDIV both filters DIV and is written as 被保CD, and a non-empty
    ''' g内訳NM replaces the looked-up name on every inserted row.
    ''' </summary>
    Public Function 高額療養分04(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        高額療養分04 = False
        Dim strsql As String
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.T41 as tb1_T41"
        strsql = strsql & ",tb1.T42 as tb1_T42"
        strsql = strsql & ",tb1.T43 as tb1_T43"
        strsql = strsql & " from 高額療養 as tb1"
        ' Only the two month strings are quoted, with their single quotes doubled;
        ' PrefectureNumber, InsurerNumber and gDIV go in as bare numbers. BETWEEN includes both
        ' ends, so passing the same month twice selects just that month.
        strsql = strsql & "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and " & "'" & Replace(gE_TUKI, "'", "''") & "' and" _
                            & " tb1.TCD = " & PrefectureNumber.ToString & " and" _
                            & " tb1.HCD = " & InsurerNumber.ToString & " and" _
                            & " tb1.DIV = " & gDIV & ";"

        Try
            ' ExecuteSql2 returns an open reader, and the inserts below run through ExecuteSql
            ' while it is still being read.
            dataReader = _database.ExecuteSql2(strsql, -1)
            ' With no matching rows nothing is inserted and the function still returns True.
            If dataReader.HasRows Then
                Do While dataReader.Read()

                    Dim insert_value As String
                    ' 事業NO picks this breakdown's row in 地単事業設定 for both the name and the code
                    ' lookups below, and the same number is also written as the literal 3 in the
                    ' 事業NO column, so the two must be changed together.
                    Dim 事業NO As Decimal = 3
                    insert_value = "insert into 分解ファイル("
                    insert_value = insert_value & "  NENDO"
                    insert_value = insert_value & " ,TUKI"
                    insert_value = insert_value & " ,TUKI_S"
                    insert_value = insert_value & " ,TCD"
                    insert_value = insert_value & " ,HCD"
                    insert_value = insert_value & " ,帳票CD"
                    insert_value = insert_value & " ,被保CD"
                    insert_value = insert_value & " ,内訳CD"
                    insert_value = insert_value & " ,内訳NM"
                    insert_value = insert_value & " ,事業NO"
                    insert_value = insert_value & " ,事業CD"
                    insert_value = insert_value & " ,支払義務"
                    insert_value = insert_value & " ,支払済"
                    insert_value = insert_value & " ,徴収金"
                    insert_value = insert_value & ")"

                    insert_value = insert_value & " values("
                    ' Values are appended in the same order as the column list above; adding or
                    ' moving a column needs the matching change here.
                    insert_value = insert_value & " '" & dataReader("tb1_NENDO")
                    insert_value = insert_value & "'" & "," & "'" & dataReader("tb1_TUKI")
                    ' TUKI_S is TUKI moved back two months: the value is converted to a Date, so a
                    ' TUKI in May yields March and one in January yields November of the year
                    ' before, and the resulting Date is concatenated as text inside quotes.
                    insert_value = insert_value & "'" & "," & "'" & DateAdd("m", -2, dataReader("tb1_TUKI"))
                    ' TCD and HCD are copied unquoted from the source row; the WHERE clause
                    ' already makes them equal to PrefectureNumber and InsurerNumber.
                    insert_value = insert_value & "'" & "," & dataReader("tb1_TCD")
                    ' The literals after HCD are 帳票CD 5, 被保CD gDIV and 内訳CD 4. When g内訳NM is
                    ' empty, 内訳NM becomes "地方単独事業分", a full-width space (U+3000), "－", another
                    ' full-width space and the 事業名 that Refer finds for this 事業NO and the row's
                    ' NENDO, TCD and HCD; the whole name then has its single quotes doubled. 事業CD
                    ' comes from Refer2 with the same condition and is inserted without quotes,
                    ' followed by the three amounts.
                    insert_value = insert_value & "," & dataReader("tb1_HCD") & "," & 5 & "," & gDIV & "," & 4 & ",'" _
                                            & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分" & ChrW(12288) & "－" & ChrW(12288) & Refer("地単事業設定", "事業名", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")), "'", "''") _
                                            & "'" & "," & 3 & "," & Refer2("地単事業設定", "CD", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                                            & "," & dataReader("tb1_T41") & "," & dataReader("tb1_T42") & "," & dataReader("tb1_T43")
                    insert_value = insert_value & ");"
                    ' Each source row gets its own statement, and this method opens no
                    ' transaction, so rows written before a failure are not undone here.
                    _database.ExecuteSql(insert_value, -1)

                Loop
            End If
            高額療養分04 = True
            ' Leaving from inside Try still runs Finally, so the reader is disposed on success as
            ' well as on failure.
            Exit Function
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' InnerException, so a caller can tell which breakdown failed.
            Throw New Exception("高額療養分04 " & ex.Message, ex)
        Finally
            ' dataReader is still Nothing when ExecuteSql2 itself threw, hence the check before
            ' disposing.
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

    End Function
#End Region

#Region "高額療養分05 safe"
    ''' <summary>
    ''' Same flow as 高額療養分04 for breakdown 5: reads T51, T52 and T53 and writes 内訳CD 5 with 事業NO 4,
    ''' with the parameters meaning the same.
    ''' </summary>
    Public Function 高額療養分05(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        高額療養分05 = False
        Dim strsql As String
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.T51 as tb1_T51"
        strsql = strsql & ",tb1.T52 as tb1_T52"
        strsql = strsql & ",tb1.T53 as tb1_T53"
        strsql = strsql & " from 高額療養 as tb1"
        strsql = strsql & "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and " & "'" & Replace(gE_TUKI, "'", "''") & "' and" _
                            & " tb1.TCD = " & PrefectureNumber.ToString & " and" _
                            & " tb1.HCD = " & InsurerNumber.ToString & " and" _
                            & " tb1.DIV = " & gDIV & ";"

        Try
            dataReader = _database.ExecuteSql2(strsql, -1)
            If dataReader.HasRows Then
                Do While dataReader.Read()

                    Dim insert_value As String
                    ' Must match the literal 4 written to the 事業NO column below and selects the NO
                    ' = 4 row of 地単事業設定.
                    Dim 事業NO As Decimal = 4
                    insert_value = "insert into 分解ファイル("
                    insert_value = insert_value & "  NENDO"
                    insert_value = insert_value & " ,TUKI"
                    insert_value = insert_value & " ,TUKI_S"
                    insert_value = insert_value & " ,TCD"
                    insert_value = insert_value & " ,HCD"
                    insert_value = insert_value & " ,帳票CD"
                    insert_value = insert_value & " ,被保CD"
                    insert_value = insert_value & " ,内訳CD"
                    insert_value = insert_value & " ,内訳NM"
                    insert_value = insert_value & " ,事業NO"
                    insert_value = insert_value & " ,事業CD"
                    insert_value = insert_value & " ,支払義務"
                    insert_value = insert_value & " ,支払済"
                    insert_value = insert_value & " ,徴収金"
                    insert_value = insert_value & ")"

                    insert_value = insert_value & " values("
                    insert_value = insert_value & " '" & dataReader("tb1_NENDO")
                    insert_value = insert_value & "'" & "," & "'" & dataReader("tb1_TUKI")
                    insert_value = insert_value & "'" & "," & "'" & DateAdd("m", -2, dataReader("tb1_TUKI"))
                    insert_value = insert_value & "'" & "," & dataReader("tb1_TCD")
                    ' Here 内訳CD is 5 and the 事業NO literal is 4; the default name and 事業CD both
                    ' come from the 地単事業設定 row with NO = 4, and T51, T52, T53 fill 支払義務, 支払済, 徴収金
                    ' in that order.
                    insert_value = insert_value & "," & dataReader("tb1_HCD") & "," & 5 & "," & gDIV & "," & 5 & ",'" _
                                            & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分" & ChrW(12288) & "－" & ChrW(12288) & Refer("地単事業設定", "事業名", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")), "'", "''") _
                                            & "'" & "," & 4 & "," & Refer2("地単事業設定", "CD", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                                            & "," & dataReader("tb1_T51") & "," & dataReader("tb1_T52") & "," & dataReader("tb1_T53")
                    insert_value = insert_value & ");"
                    _database.ExecuteSql(insert_value, -1)

                Loop
            End If
            高額療養分05 = True
            Exit Function
        Catch ex As Exception
            ' The 高額療養分05 prefix identifies this breakdown in the rethrown message.
            Throw New Exception("高額療養分05 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

    End Function
#End Region

#Region "高額療養分06 safe"
    ''' <summary>
    ''' Same flow as 高額療養分04 for breakdown 6: reads T61, T62 and T63 and writes 内訳CD 6 with 事業NO 5.
    ''' </summary>
    Public Function 高額療養分06(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        高額療養分06 = False
        Dim strsql As String
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.T61 as tb1_T61"
        strsql = strsql & ",tb1.T62 as tb1_T62"
        strsql = strsql & ",tb1.T63 as tb1_T63"
        strsql = strsql & " from 高額療養 as tb1"
        strsql = strsql & "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and " & "'" & Replace(gE_TUKI, "'", "''") & "' and" _
                            & " tb1.TCD = " & PrefectureNumber.ToString & " and" _
                            & " tb1.HCD = " & InsurerNumber.ToString & " and" _
                            & " tb1.DIV = " & gDIV & ";"

        Try
            dataReader = _database.ExecuteSql2(strsql, -1)
            If dataReader.HasRows Then
                Do While dataReader.Read()

                    Dim insert_value As String
                    ' Must match the literal 5 written to the 事業NO column below and selects the NO
                    ' = 5 row of 地単事業設定.
                    Dim 事業NO As Decimal = 5
                    insert_value = "insert into 分解ファイル("
                    insert_value = insert_value & "  NENDO"
                    insert_value = insert_value & " ,TUKI"
                    insert_value = insert_value & " ,TUKI_S"
                    insert_value = insert_value & " ,TCD"
                    insert_value = insert_value & " ,HCD"
                    insert_value = insert_value & " ,帳票CD"
                    insert_value = insert_value & " ,被保CD"
                    insert_value = insert_value & " ,内訳CD"
                    insert_value = insert_value & " ,内訳NM"
                    insert_value = insert_value & " ,事業NO"
                    insert_value = insert_value & " ,事業CD"
                    insert_value = insert_value & " ,支払義務"
                    insert_value = insert_value & " ,支払済"
                    insert_value = insert_value & " ,徴収金"
                    insert_value = insert_value & ")"

                    insert_value = insert_value & " values("
                    insert_value = insert_value & " '" & dataReader("tb1_NENDO")
                    insert_value = insert_value & "'" & "," & "'" & dataReader("tb1_TUKI")
                    insert_value = insert_value & "'" & "," & "'" & DateAdd("m", -2, dataReader("tb1_TUKI"))
                    insert_value = insert_value & "'" & "," & dataReader("tb1_TCD")
                    ' Here 内訳CD is 6 and the 事業NO literal is 5; the default name and 事業CD both
                    ' come from the 地単事業設定 row with NO = 5, and T61, T62, T63 fill 支払義務, 支払済, 徴収金
                    ' in that order.
                    insert_value = insert_value & "," & dataReader("tb1_HCD") & "," & 5 & "," & gDIV & "," & 6 & ",'" _
                                            & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分" & ChrW(12288) & "－" & ChrW(12288) & Refer("地単事業設定", "事業名", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")), "'", "''") _
                                            & "'" & "," & 5 & "," & Refer2("地単事業設定", "CD", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                                            & "," & dataReader("tb1_T61") & "," & dataReader("tb1_T62") & "," & dataReader("tb1_T63")
                    insert_value = insert_value & ");"
                    _database.ExecuteSql(insert_value, -1)

                Loop
            End If
            高額療養分06 = True
            Exit Function
        Catch ex As Exception
            ' The 高額療養分06 prefix identifies this breakdown in the rethrown message.
            Throw New Exception("高額療養分06 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

    End Function
#End Region
#Region "高額療養分07 safe"
    ''' <summary>
    ''' Same flow as 高額療養分04 for breakdown 7: reads T71, T72 and T73 and writes 内訳CD 7 with 事業NO 6.
    ''' </summary>
    Public Function 高額療養分07(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dataReader As OdbcDataReader = Nothing
        高額療養分07 = False
        Dim strsql As String
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.T71 as tb1_T71"
        strsql = strsql & ",tb1.T72 as tb1_T72"
        strsql = strsql & ",tb1.T73 as tb1_T73"
        strsql = strsql & " from 高額療養 as tb1"
        strsql = strsql & "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and " & "'" & Replace(gE_TUKI, "'", "''") & "' and" _
                            & " tb1.TCD = " & PrefectureNumber.ToString & " and" _
                            & " tb1.HCD = " & InsurerNumber.ToString & " and" _
                            & " tb1.DIV = " & gDIV & ";"

        Try
            dataReader = _database.ExecuteSql2(strsql, -1)
            If dataReader.HasRows Then
                Do While dataReader.Read()

                    Dim insert_value As String
                    ' Must match the literal 6 written to the 事業NO column below and selects the NO
                    ' = 6 row of 地単事業設定.
                    Dim 事業NO As Decimal = 6
                    insert_value = "insert into 分解ファイル("
                    insert_value = insert_value & "  NENDO"
                    insert_value = insert_value & " ,TUKI"
                    insert_value = insert_value & " ,TUKI_S"
                    insert_value = insert_value & " ,TCD"
                    insert_value = insert_value & " ,HCD"
                    insert_value = insert_value & " ,帳票CD"
                    insert_value = insert_value & " ,被保CD"
                    insert_value = insert_value & " ,内訳CD"
                    insert_value = insert_value & " ,内訳NM"
                    insert_value = insert_value & " ,事業NO"
                    insert_value = insert_value & " ,事業CD"
                    insert_value = insert_value & " ,支払義務"
                    insert_value = insert_value & " ,支払済"
                    insert_value = insert_value & " ,徴収金"
                    insert_value = insert_value & ")"

                    insert_value = insert_value & " values("
                    insert_value = insert_value & " '" & dataReader("tb1_NENDO")
                    insert_value = insert_value & "'" & "," & "'" & dataReader("tb1_TUKI")
                    insert_value = insert_value & "'" & "," & "'" & DateAdd("m", -2, dataReader("tb1_TUKI"))
                    insert_value = insert_value & "'" & "," & dataReader("tb1_TCD")
                    ' Here 内訳CD is 7 and the 事業NO literal is 6; the default name and 事業CD both
                    ' come from the 地単事業設定 row with NO = 6, and T71, T72, T73 fill 支払義務, 支払済, 徴収金
                    ' in that order.
                    insert_value = insert_value & "," & dataReader("tb1_HCD") & "," & 5 & "," & gDIV & "," & 7 & ",'" _
                                            & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分" & ChrW(12288) & "－" & ChrW(12288) & Refer("地単事業設定", "事業名", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")), "'", "''") _
                                            & "'" & "," & 6 & "," & Refer2("地単事業設定", "CD", "NO = " & 事業NO & " And NENDO = '" _
                                            & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                                            & "," & dataReader("tb1_T71") & "," & dataReader("tb1_T72") & "," & dataReader("tb1_T73")
                    insert_value = insert_value & ");"
                    _database.ExecuteSql(insert_value, -1)

                Loop
            End If
            高額療養分07 = True
            Exit Function
        Catch ex As Exception
            ' The 高額療養分07 prefix identifies this breakdown in the rethrown message.
            Throw New Exception("高額療養分07 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

    End Function
#End Region

End Class
