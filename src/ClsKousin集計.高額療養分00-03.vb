' Copies rows of 高額療養 into the breakdown table 分解ファイル, one insert per source row, all tagged with
' form code 5. Each of the four functions runs the same select, filtered by month range, the
' instance's PrefectureNumber and InsurerNumber and the given DIV. They differ only in which
' column triple they read (T151–T153, T11–T13, T21–T23, T31–T33) and in the 内訳CD, default name and
' business number they write. 高額療養分02 and 03 also look up a name and code in 地単事業設定. Nothing here
' deletes earlier rows, so repeating a call for the same range inserts the same rows again unless
' the table rejects duplicates.
Imports BRINOVAN.KltCommon

Partial Public Class ClsKousin集計

#Region "高額療養"
    ''' <summary>
    ''' 高額療養分00
    ''' </summary>
    ''' <param name="gS_TUKI">処理期間開始月</param>
    ''' <param name="gE_TUKI">処理期間終了月</param>
    ''' <param name="gDIV">データ区分(1:査定,4:支払)</param>
    ''' <param name="g内訳NM">内訳名称</param>
    Function 高額療養分00(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' The reader stays open across every insert in the loop and is released only in the
        ' Finally block, so it is disposed whether the loop ends normally or throws.
        Dim da As Odbc.OdbcDataReader = Nothing
        ' Set to True only after all rows are inserted; any failure rethrows instead of returning,
        ' so a caller that gets a result at all always gets True.
        Dim ret As Boolean = False
        Dim sql As String

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.T151 as tb1_T151"
        sql &= ",tb1.T152 as tb1_T152"
        sql &= ",tb1.T153 as tb1_T153"
        sql &= " from 高額療養 as tb1"
        ' BETWEEN is inclusive at both ends and compares TUKI as text. Quotes in the month strings
        ' are doubled so they cannot end the literal. The numeric filters are appended unquoted.
        sql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & Me.PrefectureNumber.ToString _
            & " and tb1.HCD = " & Me.InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            ' ExecuteSql2 is used for the select because its result is read as a data reader;
            ' inserts below go through ExecuteSql.
            da = _database.ExecuteSql2(sql, -1)
            ' With no matching rows the loop is skipped and the function still returns True with
            ' nothing inserted.
            If da.HasRows Then
                While da.Read
                    Dim strSql=""
                    strSql = "insert into 分解ファイル("
                    strSql &= "  NENDO"
                    strSql &= " ,TUKI"
                    strSql &= " ,TUKI_S"
                    strSql &= " ,TCD"
                    strSql &= " ,HCD"
                    strSql &= " ,帳票CD"
                    strSql &= " ,被保CD"
                    strSql &= " ,内訳CD"
                    strSql &= " ,内訳NM"
                    strSql &= " ,事業NO"
                    strSql &= " ,事業CD"
                    strSql &= " ,支払義務"
                    strSql &= " ,支払済"
                    strSql &= " ,徴収金"
                    strSql &= ")"
                    strSql &= " values("
                    strSql &= " " & "'" & da("tb1_NENDO") & "'" 'NENDO
                    strSql &= "," & "'" & da("tb1_TUKI") & "'" 'TUKI
                    ' TUKI_S is two months before TUKI, computed by DateAdd on the reader value. A
                    ' value in the fifth month gives the third month of the same year, and one in
                    ' the first month rolls back to the eleventh month of the previous year. The
                    ' Date is turned into text by string conversion, so its written form follows
                    ' the current culture.
                    strSql &= "," & "'" & DateAdd("m", -2, da("tb1_TUKI")) & "'" 'TUKI_S
                    strSql &= "," & da("tb1_TCD") 'TCD
                    strSql &= "," & da("tb1_HCD") 'HCD
                    ' Form code 5 is the same in all four functions; only 内訳CD and the business
                    ' fields tell their rows apart.
                    strSql &= "," & 5 '帳票CD
                    ' gDIV both filters the source rows and is stored in 被保CD, so each inserted
                    ' row records which DIV it came from.
                    strSql &= "," & gDIV '被保CD
                    ' 内訳CD 0 marks the T151–T153 rows; the other functions use 1, 2 and 3.
                    strSql &= "," & 0 '内訳CD
                    ' A non-empty g内訳NM overrides the built-in name for every row; an empty string
                    ' selects the default.
                    If g内訳NM <> "" Then
                        strSql &= ",'" & Replace(g内訳NM, "'", "''") & "'" '内訳NM
                    Else
                        strSql &= ",'" & "合　　　計" & "'" '内訳NM
                    End If
                    strSql &= "," & 0 '事業NO 
                    strSql &= "," & 0 '事業CD
                    ' The three amounts are appended without quotes, so they go in as numeric
                    ' literals in the same order as the column list.
                    strSql &= "," & da("tb1_T151") '支払義務
                    strSql &= "," & da("tb1_T152") '支払済
                    strSql &= "," & da("tb1_T153") '徴収金                    
                    strSql &= ");"

                    ' Each row is inserted as soon as it is read; an error on any insert leaves
                    ' the rows already inserted in place and aborts the rest.
                    _database.ExecuteSql(strSql, -1)
                End While
            End If
            ret = True
        Catch ex As Exception
            ' Wrapping keeps the original exception as the inner exception and prefixes the
            ' function name so the caller can tell which breakdown failed.
            Throw New Exception("高額療養分00 " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try

        ' Reached only when no exception escaped, so ret is True here.
        Return ret
    End Function

    ''' <summary>
    ''' 高額療養分01
    ''' </summary>
    ''' <param name="gS_TUKI">処理期間開始月</param>
    ''' <param name="gE_TUKI">処理期間終了月</param>
    ''' <param name="gDIV">データ区分(1:査定,4:支払)</param>
    ''' <param name="g内訳NM">内訳名称</param>
    Function 高額療養分01(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim da As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        ' The 一般分 breakdown reads T11–T13 instead of the T151–T153 group used by 高額療養分00; the rest
        ' of the query is identical.
        sql &= ",tb1.T11 as tb1_T11"
        sql &= ",tb1.T12 as tb1_T12"
        sql &= ",tb1.T13 as tb1_T13"
        sql &= " from 高額療養 as tb1"
        sql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & Me.PrefectureNumber.ToString _
            & " and tb1.HCD = " & Me.InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            da = _database.ExecuteSql2(sql, -1)
            If da.HasRows Then
                While da.Read
                    Dim strSql=""

                    strSql = "insert into 分解ファイル("
                    strSql &= "  NENDO"
                    strSql &= " ,TUKI"
                    strSql &= " ,TUKI_S"
                    strSql &= " ,TCD"
                    strSql &= " ,HCD"
                    strSql &= " ,帳票CD"
                    strSql &= " ,被保CD"
                    strSql &= " ,内訳CD"
                    strSql &= " ,内訳NM"
                    strSql &= " ,事業NO"
                    strSql &= " ,事業CD"
                    strSql &= " ,支払義務"
                    strSql &= " ,支払済"
                    strSql &= " ,徴収金"
                    strSql &= ")"
                    strSql &= " values("
                    strSql &= " " & "'" & da("tb1_NENDO") & "'" 'NENDO
                    strSql &= "," & "'" & da("tb1_TUKI") & "'" 'TUKI
                    strSql &= "," & "'" & DateAdd("m", -2, da("tb1_TUKI")) & "'" 'TUKI_S
                    strSql &= "," & da("tb1_TCD") 'TCD
                    strSql &= "," & da("tb1_HCD") 'HCD
                    strSql &= "," & 5 '帳票CD
                    strSql &= "," & gDIV '被保CD
                    ' 内訳CD 1 identifies these rows in 分解ファイル.
                    strSql &= "," & 1 '内訳CD
                    If g内訳NM <> "" Then
                        strSql &= ",'" & Replace(g内訳NM, "'", "''") & "'" '内訳NM
                    Else
                        ' Default name used when the caller passes an empty g内訳NM.
                        strSql &= ",'" & "一　般　分" & "'" '内訳NM
                    End If
                    strSql &= "," & 0 '事業NO 
                    strSql &= "," & 0 '事業CD
                    strSql &= "," & da("tb1_T11") '支払義務
                    strSql &= "," & da("tb1_T12") '支払済
                    strSql &= "," & da("tb1_T13") '徴収金
                    strSql &= ");"

                    _database.ExecuteSql(strSql, -1)
                End While
            End If
            ret = True
        Catch ex As Exception
            ' Same wrapping as in 高額療養分00, with this function's name as the prefix.
            Throw New Exception("高額療養分01 " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' 高額療養分02
    ''' </summary>
    ''' <param name="gS_TUKI">処理期間開始月</param>
    ''' <param name="gE_TUKI">処理期間終了月</param>
    ''' <param name="gDIV">データ区分(1:査定,4:支払)</param>
    ''' <param name="g内訳NM">内訳名称</param>
    Function 高額療養分02(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim da As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.T21 as tb1_T21"
        sql &= ",tb1.T22 as tb1_T22"
        sql &= ",tb1.T23 as tb1_T23"
        sql &= " from 高額療養 as tb1"
        sql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & Me.PrefectureNumber.ToString _
            & " and tb1.HCD = " & Me.InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            da = _database.ExecuteSql2(sql, -1)
            If da.HasRows Then
                While da.Read
                    Dim strSql=""
                    ' NO selects which 地単事業設定 entry is looked up below; it is fixed at 1 here and
                    ' set afresh for each row.
                    Dim NO As Decimal = 1
                    strSql = "insert into 分解ファイル("
                    strSql &= "  NENDO"
                    strSql &= " ,TUKI"
                    strSql &= " ,TUKI_S"
                    strSql &= " ,TCD"
                    strSql &= " ,HCD"
                    strSql &= " ,帳票CD"
                    strSql &= " ,被保CD"
                    strSql &= " ,内訳CD"
                    strSql &= " ,内訳NM"
                    strSql &= " ,事業NO"
                    strSql &= " ,事業CD"
                    strSql &= " ,支払義務"
                    strSql &= " ,支払済"
                    strSql &= " ,徴収金"
                    strSql &= ")"
                    strSql &= " values("
                    strSql &= " " & "'" & da("tb1_NENDO") & "'" 'NENDO
                    strSql &= "," & "'" & da("tb1_TUKI") & "'" 'TUKI
                    strSql &= "," & "'" & DateAdd("m", -2, da("tb1_TUKI")) & "'" 'TUKI_S
                    strSql &= "," & da("tb1_TCD") 'TCD
                    strSql &= "," & da("tb1_HCD") 'HCD
                    strSql &= "," & 5 '帳票CD
                    strSql &= "," & gDIV '被保CD
                    ' 内訳CD 2 pairs with business number 1 and the T21–T23 columns.
                    strSql &= "," & 2 '内訳CD
                    If g内訳NM <> "" Then
                        strSql &= ",'" & Replace(g内訳NM, "'", "''") & "'" '内訳NM
                    Else
                        ' The default name is the fixed prefix plus the 事業名 that Refer returns for
                        ' NO, the row's NENDO, TCD and HCD. Its quotes are doubled because that
                        ' text is placed inside a SQL literal.
                        strSql &= ",'" & "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & NO & " And NENDO = '" & da("tb1_NENDO") & "'" & " And " & "TCD" & " = " & da("tb1_TCD") & " And " & "HCD" & " = " & da("tb1_HCD"), ""), "'", "''") & "'" '内訳NM
                    End If
                    ' Written as a literal 1, matching the NO value used in both lookups of this
                    ' function.
                    strSql &= "," & 1 '事業NO 
                    ' Refer2 is given the same table and filter as the name lookup, so name and
                    ' code come from the same 地単事業設定 entry. Its result is appended unquoted.
                    strSql &= "," & Refer2("地単事業設定", "CD", "NO = " & NO & " And NENDO = '" & da("tb1_NENDO") & "'" & " And " & "TCD" & " = " & da("tb1_TCD") & " And " & "HCD" & " = " & da("tb1_HCD"), "")  '事業CD
                    ' Amounts come from T21–T23, the group paired with business number 1.
                    strSql &= "," & da("tb1_T21") '支払義務
                    strSql &= "," & da("tb1_T22") '支払済
                    strSql &= "," & da("tb1_T23") '徴収金
                    strSql &= ");"

                    _database.ExecuteSql(strSql, -1)
                End While
            End If
            ret = True
        Catch ex As Exception
            Throw New Exception("高額療養分02 " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' 高額療養分03
    ''' </summary>
    ''' <param name="gS_TUKI">処理期間開始月</param>
    ''' <param name="gE_TUKI">処理期間終了月</param>
    ''' <param name="gDIV">データ区分(1:査定,4:支払)</param>
    ''' <param name="g内訳NM">内訳名称</param>
    Function 高額療養分03(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim da As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.T31 as tb1_T31"
        sql &= ",tb1.T32 as tb1_T32"
        sql &= ",tb1.T33 as tb1_T33"
        sql &= " from 高額療養 as tb1"
        sql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & Me.PrefectureNumber.ToString _
            & " and tb1.HCD = " & Me.InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            da = _database.ExecuteSql2(sql, -1)
            If da.HasRows Then
                While da.Read
                    Dim strSql=""
                    ' NO is 2 here, so both lookups read the second 地単事業設定 entry for the row's
                    ' year and numbers.
                    Dim NO As Decimal = 2
                    strSql = "insert into 分解ファイル("
                    strSql &= "  NENDO"
                    strSql &= " ,TUKI"
                    strSql &= " ,TUKI_S"
                    strSql &= " ,TCD"
                    strSql &= " ,HCD"
                    strSql &= " ,帳票CD"
                    strSql &= " ,被保CD"
                    strSql &= " ,内訳CD"
                    strSql &= " ,内訳NM"
                    strSql &= " ,事業NO"
                    strSql &= " ,事業CD"
                    strSql &= " ,支払義務"
                    strSql &= " ,支払済"
                    strSql &= " ,徴収金"
                    strSql &= ")"
                    strSql &= " values("
                    strSql &= " " & "'" & da("tb1_NENDO") & "'" 'NENDO
                    strSql &= "," & "'" & da("tb1_TUKI") & "'" 'TUKI
                    strSql &= "," & "'" & DateAdd("m", -2, da("tb1_TUKI")) & "'" 'TUKI_S
                    strSql &= "," & da("tb1_TCD") 'TCD
                    strSql &= "," & da("tb1_HCD") 'HCD
                    strSql &= "," & 5 '帳票CD
                    strSql &= "," & gDIV '被保CD
                    ' 内訳CD 3 pairs with business number 2 and the T31–T33 columns.
                    strSql &= "," & 3 '内訳CD
                    If g内訳NM <> "" Then
                        strSql &= ",'" & Replace(g内訳NM, "'", "''") & "'" '内訳NM
                    Else
                        ' The default name is built like 高額療養分02's, but from the NO 2 entry; a
                        ' non-empty g内訳NM replaces it entirely.
                        strSql &= ",'" & "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & NO & " And NENDO = '" & da("tb1_NENDO") & "'" & " And " & "TCD" & " = " & da("tb1_TCD") & " And " & "HCD" & " = " & da("tb1_HCD"), ""), "'", "''") & "'" '内訳NM
                    End If
                    ' Literal 2, kept equal to NO so the stored business number matches the entry
                    ' used for 事業CD.
                    strSql &= "," & 2 '事業NO 
                    ' Uses the same filter as the name lookup above, so 事業名 and CD describe one
                    ' entry.
                    strSql &= "," & Refer2("地単事業設定", "CD", "NO = " & NO & " And NENDO = '" & da("tb1_NENDO") & "'" & " And " & "TCD" & " = " & da("tb1_TCD") & " And " & "HCD" & " = " & da("tb1_HCD"), "")  '事業CD
                    strSql &= "," & da("tb1_T31") '支払義務
                    strSql &= "," & da("tb1_T32") '支払済
                    strSql &= "," & da("tb1_T33") '徴収金
                    strSql &= ");"

                    _database.ExecuteSql(strSql, -1)
                End While
            End If
            ret = True
        Catch ex As Exception
            ' Prefixes this function's name while keeping the original exception as the inner one.
            Throw New Exception("高額療養分03 " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try

        ' As in the other three functions, this return is reached only after every row was
        ' inserted.
        Return ret
    End Function
#End Region

End Class
