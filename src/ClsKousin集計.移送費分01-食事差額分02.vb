' Copies monthly rows from the 秋田移送費 and 食事差額 source tables into 分解ファイル, one inserted row per
' source row, tagging each with fixed 帳票CD, 内訳CD and 事業NO values that identify which method
' produced it. Every method follows the same path: build a SELECT limited to the month range, the
' shared PrefectureNumber and InsurerNumber, and the caller's DIV, then read it through
' _database.ExecuteSql2 and send one INSERT per row through _database.ExecuteSql. The three 食事差額
' methods read the same table but different column groups, so calling all three for one range
' yields up to three rows per source row, told apart by 内訳CD 0, 1 and 2. Each method either
' returns True or throws an exception prefixed with its own name, and always disposes its reader.
Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Fills 帳票CD 4 rows of 分解ファイル from 秋田移送費, carrying only IK41 into 出納額; the False set first is
    ''' never what the caller sees, because the Catch rethrows instead of returning.
    ''' </summary>
    Function 移送費分01(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        移送費分01 = False

        Dim mydr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.IK41 as tb1_IK41"
        SQL &= " from 秋田移送費 as tb1"
        ' String bounds have single quotes doubled so they stay inside their literals, and BETWEEN
        ' includes both ends; gDIV is an Integer and goes in unquoted, while PrefectureNumber and
        ' InsurerNumber come from class state, so the same range can give different rows for
        ' different prefecture or insurer settings.
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and " & "tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and " & "tb1.DIV = " & gDIV & ";"

        Try
            mydr = _database.ExecuteSql2(SQL, -1)

            ' An empty result skips the loop, so no rows are inserted and the method still returns
            ' True.
            If mydr.HasRows Then
                Do While mydr.Read

                    Dim sqlstring As String

                    sqlstring = "insert into 分解ファイル("
                    sqlstring &= "  NENDO"
                    sqlstring &= " ,TUKI"
                    sqlstring &= " ,TUKI_S"
                    sqlstring &= " ,TCD"
                    sqlstring &= " ,HCD"
                    sqlstring &= " ,帳票CD"
                    sqlstring &= " ,被保CD"
                    sqlstring &= " ,内訳CD"
                    sqlstring &= " ,内訳NM"
                    sqlstring &= " ,事業NO"
                    sqlstring &= " ,事業CD"
                    sqlstring &= " ,出納額"
                    sqlstring &= ")"
                    sqlstring &= " values("
                    sqlstring &= " '" & mydr("tb1_NENDO") & "'"
                    sqlstring &= ",'" & mydr("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two months; for example, month 3 gives month 1 of
                    ' the same year and month 1 gives month 11 of the year before. A TUKI that
                    ' cannot convert to a Date throws here and is wrapped by the Catch.
                    sqlstring &= ",'" & DateAdd("m", -2, mydr("tb1_TUKI")) & "'"
                    sqlstring &= "," & mydr("tb1_TCD")
                    sqlstring &= "," & mydr("tb1_HCD")
                    sqlstring &= "," & 4  '帳票CD 4  秋田移送費 
                    sqlstring &= "," & gDIV  '被保CD
                    sqlstring &= "," & 1  '内訳CD 
                    ' A Nothing argument compares equal to "" in VB, so both Nothing and empty
                    ' fall back to the fixed label; a caller-supplied name has its quotes doubled.
                    sqlstring &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "出納計算書単月支出額") & "'" '内訳NM
                    sqlstring &= "," & 0  '事業NO
                    sqlstring &= "," & 0  '事業CD
                    sqlstring &= "," & mydr("tb1_IK41")
                    sqlstring &= ");"

                    ' Each insert is issued separately while the reader is still open, so an error
                    ' midway leaves the rows already inserted for earlier source rows in place.
                    _database.ExecuteSql(sqlstring, -1)

                Loop
            End If

            移送費分01 = True


        Catch ex As Exception

            ' The method name is prefixed to the message and the original exception kept as
            ' InnerException, so callers can tell which breakdown failed.
            Throw New Exception("移送費分01 " & ex.Message, ex)

        Finally

            ' The reader is Nothing here only when ExecuteSql2 itself threw, so the check avoids a
            ' second exception in Finally.
            If mydr IsNot Nothing Then
                mydr.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' 食事差額 total breakdown with 内訳CD 0 and 事業NO/事業CD 0, built from the T111, T112 and T114–T116
    ''' columns.
    ''' </summary>
    Function 食事差額分00(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        食事差額分00 = False
        Dim mydr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        ' T113 is not selected; the matching 費用額 column below is written as a literal 0 instead.
        SQL &= ",tb1.T111 as tb1_T111"
        SQL &= ",tb1.T112 as tb1_T112"
        SQL &= ",tb1.T114 as tb1_T114"
        SQL &= ",tb1.T115 as tb1_T115"
        SQL &= ",tb1.T116 as tb1_T116"
        SQL &= " from 食事差額 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and " & "tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and " & "tb1.DIV = " & gDIV & ";"

        Try
            mydr = _database.ExecuteSql2(SQL, -1)

            If mydr.HasRows Then
                Do While mydr.Read

                    Dim sqlstring As String

                    sqlstring = "insert into 分解ファイル("
                    sqlstring &= "  NENDO"
                    sqlstring &= " ,TUKI"
                    sqlstring &= " ,TUKI_S"
                    sqlstring &= " ,TCD"
                    sqlstring &= " ,HCD"
                    sqlstring &= " ,帳票CD"
                    sqlstring &= " ,被保CD"
                    sqlstring &= " ,内訳CD"
                    sqlstring &= " ,内訳NM"
                    sqlstring &= " ,事業NO"
                    sqlstring &= " ,事業CD"
                    ' The six amount columns take, in order, T?1, T?2, a fixed 0, T?4, T?5 and T?6
                    ' of the selected group, in all three 食事差額 methods.
                    sqlstring &= " ,件数"
                    sqlstring &= " ,日数"
                    sqlstring &= " ,費用額"
                    sqlstring &= " ,保険者負担"
                    sqlstring &= " ,一部負担"
                    sqlstring &= " ,他法負担"
                    sqlstring &= ")"
                    sqlstring &= " values("
                    sqlstring &= " '" & mydr("tb1_NENDO") & "'"
                    sqlstring &= ",'" & mydr("tb1_TUKI") & "'"
                    sqlstring &= ",'" & DateAdd("m", -2, mydr("tb1_TUKI")) & "'"
                    sqlstring &= "," & mydr("tb1_TCD")
                    sqlstring &= "," & mydr("tb1_HCD")
                    sqlstring &= "," & 2  '帳票CD 2 食事差額 
                    sqlstring &= "," & gDIV  '被保CD
                    sqlstring &= "," & 0  '内訳CD 
                    ' The default label differs from the 01 and 02 methods in that it names no
                    ' project, matching 事業NO 0.
                    sqlstring &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "差額支給分　－　合計") & "'" '内訳NM
                    sqlstring &= "," & 0  '事業NO
                    sqlstring &= "," & 0  '事業CD
                    sqlstring &= "," & mydr("tb1_T111")
                    sqlstring &= "," & mydr("tb1_T112")
                    ' 費用額 is always 0 for these rows.
                    sqlstring &= "," & 0
                    sqlstring &= "," & mydr("tb1_T114")
                    sqlstring &= "," & mydr("tb1_T115")
                    sqlstring &= "," & mydr("tb1_T116")
                    sqlstring &= ");"

                    _database.ExecuteSql(sqlstring, -1)

                Loop
            End If

            食事差額分00 = True


        Catch ex As Exception

            Throw New Exception("食事差額分00 " & ex.Message, ex)

        Finally

            If mydr IsNot Nothing Then
                mydr.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Per-project breakdown for project number 1: reads the T11–T16 group (minus T13) and looks up
    ''' the project's name and CD in 地単事業設定 for each row.
    ''' </summary>
    Function 食事差額分01(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        食事差額分01 = False
        Dim mydr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.T11 as tb1_T11"
        SQL &= ",tb1.T12 as tb1_T12"
        SQL &= ",tb1.T14 as tb1_T14"
        SQL &= ",tb1.T15 as tb1_T15"
        SQL &= ",tb1.T16 as tb1_T16"
        SQL &= " from 食事差額 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and " & "tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and " & "tb1.DIV = " & gDIV & ";"

        Try
            mydr = _database.ExecuteSql2(SQL, -1)

            If mydr.HasRows Then
                Do While mydr.Read

                    Dim sqlstring As String
                    ' j is the project number used in both lookups and must match the 事業NO literal
                    ' written below; it is declared inside the loop, so it is reset to 1 for each
                    ' row.
                    Dim j As Decimal = 1

                    sqlstring = "insert into 分解ファイル("
                    sqlstring &= "  NENDO"
                    sqlstring &= " ,TUKI"
                    sqlstring &= " ,TUKI_S"
                    sqlstring &= " ,TCD"
                    sqlstring &= " ,HCD"
                    sqlstring &= " ,帳票CD"
                    sqlstring &= " ,被保CD"
                    sqlstring &= " ,内訳CD"
                    sqlstring &= " ,内訳NM"
                    sqlstring &= " ,事業NO"
                    sqlstring &= " ,事業CD"
                    sqlstring &= " ,件数"
                    sqlstring &= " ,日数"
                    sqlstring &= " ,費用額"
                    sqlstring &= " ,保険者負担"
                    sqlstring &= " ,一部負担"
                    sqlstring &= " ,他法負担"
                    sqlstring &= ")"
                    sqlstring &= " values("
                    sqlstring &= " '" & mydr("tb1_NENDO") & "'"
                    sqlstring &= ",'" & mydr("tb1_TUKI") & "'"
                    sqlstring &= ",'" & DateAdd("m", -2, mydr("tb1_TUKI")) & "'"
                    sqlstring &= "," & mydr("tb1_TCD")
                    sqlstring &= "," & mydr("tb1_HCD")
                    sqlstring &= "," & 2  '帳票CD 2  食事差額 
                    sqlstring &= "," & gDIV  '被保CD
                    sqlstring &= "," & 1  '内訳CD 
                    ' The lookup matches 地単事業設定 on NO = j plus the current row's NENDO, TCD and
                    ' HCD, and is passed "" as its last argument; only when no name is supplied
                    ' does it run, and its result is quote-doubled before being appended after the
                    ' fixed prefix.
                    sqlstring &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "差額支給分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & j & " And NENDO = '" & mydr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & mydr("tb1_TCD") & " And " & "HCD" & " = " & mydr("tb1_HCD"), ""), "'", "''")) & "'" '内訳NM
                    sqlstring &= "," & 1  '事業NO
                    ' Refer2 runs for every row, with the same condition as the name lookup, and
                    ' its result is placed unquoted into 事業CD.
                    sqlstring &= "," & Refer2("地単事業設定", "CD", "NO = " & j & " And NENDO = '" & mydr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & mydr("tb1_TCD") & " And " & "HCD" & " = " & mydr("tb1_HCD"), "")
                    ' 件数 and 日数 come from T11 and T12 for project 1.
                    sqlstring &= "," & mydr("tb1_T11")
                    sqlstring &= "," & mydr("tb1_T12")
                    sqlstring &= "," & 0
                    sqlstring &= "," & mydr("tb1_T14")
                    sqlstring &= "," & mydr("tb1_T15")
                    sqlstring &= "," & mydr("tb1_T16")
                    sqlstring &= ");"

                    _database.ExecuteSql(sqlstring, -1)

                Loop
            End If

            食事差額分01 = True


        Catch ex As Exception

            Throw New Exception("食事差額分01 " & ex.Message, ex)

        Finally

            If mydr IsNot Nothing Then
                mydr.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Same as 食事差額分01 but for project number 2: reads the T21–T26 group (minus T23) and writes
    ''' 内訳CD and 事業NO 2.
    ''' </summary>
    Function 食事差額分02(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        食事差額分02 = False
        Dim mydr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.T21 as tb1_T21"
        SQL &= ",tb1.T22 as tb1_T22"
        SQL &= ",tb1.T24 as tb1_T24"
        SQL &= ",tb1.T25 as tb1_T25"
        SQL &= ",tb1.T26 as tb1_T26"
        SQL &= " from 食事差額 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and " & "tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and " & "tb1.DIV = " & gDIV & ";"

        Try
            mydr = _database.ExecuteSql2(SQL, -1)

            If mydr.HasRows Then
                Do While mydr.Read

                    Dim sqlstring As String
                    ' j = 2 selects the second 地単事業設定 entry and must stay equal to the 内訳CD and
                    ' 事業NO literals of 2 in this method.
                    Dim j As Decimal = 2

                    sqlstring = "insert into 分解ファイル("
                    sqlstring &= "  NENDO"
                    sqlstring &= " ,TUKI"
                    sqlstring &= " ,TUKI_S"
                    sqlstring &= " ,TCD"
                    sqlstring &= " ,HCD"
                    sqlstring &= " ,帳票CD"
                    sqlstring &= " ,被保CD"
                    sqlstring &= " ,内訳CD"
                    sqlstring &= " ,内訳NM"
                    sqlstring &= " ,事業NO"
                    sqlstring &= " ,事業CD"
                    sqlstring &= " ,件数"
                    sqlstring &= " ,日数"
                    sqlstring &= " ,費用額"
                    sqlstring &= " ,保険者負担"
                    sqlstring &= " ,一部負担"
                    sqlstring &= " ,他法負担"
                    sqlstring &= ")"
                    sqlstring &= " values("
                    sqlstring &= " '" & mydr("tb1_NENDO") & "'"
                    sqlstring &= ",'" & mydr("tb1_TUKI") & "'"
                    sqlstring &= ",'" & DateAdd("m", -2, mydr("tb1_TUKI")) & "'"
                    sqlstring &= "," & mydr("tb1_TCD")
                    sqlstring &= "," & mydr("tb1_HCD")
                    sqlstring &= "," & 2  '帳票CD 2  食事差額 
                    sqlstring &= "," & gDIV  '被保CD
                    sqlstring &= "," & 2  '内訳CD 
                    ' Both lookups on this line and the next use NO = 2, so a missing second
                    ' project in 地単事業設定 affects only rows from this method.
                    sqlstring &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "差額支給分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & j & " And NENDO = '" & mydr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & mydr("tb1_TCD") & " And " & "HCD" & " = " & mydr("tb1_HCD"), ""), "'", "''")) & "'" '内訳NM
                    sqlstring &= "," & 2  '事業NO
                    sqlstring &= "," & Refer2("地単事業設定", "CD", "NO = " & j & " And NENDO = '" & mydr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & mydr("tb1_TCD") & " And " & "HCD" & " = " & mydr("tb1_HCD"), "")
                    ' 件数 and 日数 come from T21 and T22, and the shares from T24–T26, mirroring the
                    ' project 1 mapping.
                    sqlstring &= "," & mydr("tb1_T21")
                    sqlstring &= "," & mydr("tb1_T22")
                    sqlstring &= "," & 0
                    sqlstring &= "," & mydr("tb1_T24")
                    sqlstring &= "," & mydr("tb1_T25")
                    sqlstring &= "," & mydr("tb1_T26")
                    sqlstring &= ");"

                    _database.ExecuteSql(sqlstring, -1)

                Loop
            End If

            食事差額分02 = True


        Catch ex As Exception

            ' Wrapping keeps the original error as the inner exception, and any rows inserted
            ' before the failure remain.
            Throw New Exception("食事差額分02 " & ex.Message, ex)

        Finally

            If mydr IsNot Nothing Then
                mydr.Dispose()
            End If

        End Try
    End Function

End Class
