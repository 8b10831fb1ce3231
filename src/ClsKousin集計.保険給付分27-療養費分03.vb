' Copies monthly rows for the class-level PrefectureNumber and InsurerNumber from the 保険給付 and
' 秋田療養費 tables into 分解ファイル, one insert per matching source row, tagging each copy with fixed 帳票CD
' and 内訳CD codes that mark which block it came from. Each copy function takes the same start
' month, end month, division and label, selects the matching rows, and inserts the year, month, a
' shifted month TUKI_S, the codes and the source amounts. 分解削除 empties 分解ファイル; the copy functions
' only append, so running it first keeps repeated runs from stacking duplicate rows. Option Strict
' Off lets the Object values from the reader be joined into SQL with & and passed to DateAdd
' without explicit conversion.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Copies 保険給付 rows into 分解ファイル under 帳票CD 1 and 内訳CD 27, with 日数 among the copied amounts. It
    ''' returns True or throws: False is only the starting value, and any failure leaves through the
    ''' Catch.
    ''' </summary>
    Public Function 保険給付分27(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean

        Dim db_reader As OdbcDataReader = Nothing

        保険給付分27 = False
        ' Columns are aliased with a tb1_ prefix, and the insert below reads them back by those
        ' alias names, so a renamed alias must be changed in both places.
        Dim SQL As String = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.T271 as tb1_T271"
        SQL &= ",tb1.T272 as tb1_T272"
        SQL &= ",tb1.T273 as tb1_T273"
        SQL &= ",tb1.T274 as tb1_T274"
        SQL &= ",tb1.T275 as tb1_T275"
        SQL &= ",tb1.T276 as tb1_T276"
        SQL &= " from 保険給付 as tb1"
        ' Both month bounds are inclusive, and single quotes in them are doubled so each stays
        ' inside its quoted literal. TCD, HCD and DIV must all match, so rows of another division
        ' are skipped.
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try

            db_reader = _database.ExecuteSql2(SQL, -1)

            If db_reader.HasRows = True Then
                ' Read advances one row per pass and the loop ends when it returns False. Zero
                ' matching rows means no inserts, yet the function still returns True.
                Do Until db_reader.Read <> True

                    Dim sSqlIns As String

                    sSqlIns = "insert into 分解ファイル("
                    sSqlIns &= "  NENDO"
                    sSqlIns &= " ,TUKI"
                    sSqlIns &= " ,TUKI_S"
                    sSqlIns &= " ,TCD"
                    sSqlIns &= " ,HCD"
                    sSqlIns &= " ,帳票CD"
                    sSqlIns &= " ,被保CD"
                    sSqlIns &= " ,内訳CD"
                    sSqlIns &= " ,内訳NM"
                    sSqlIns &= " ,事業NO"
                    sSqlIns &= " ,事業CD"
                    sSqlIns &= " ,件数"
                    sSqlIns &= " ,日数"
                    sSqlIns &= " ,費用額"
                    sSqlIns &= " ,保険者負担"
                    sSqlIns &= " ,一部負担"
                    sSqlIns &= " ,他法負担"
                    sSqlIns &= ")"
                    sSqlIns &= " values("
                    sSqlIns &= " '" & db_reader.Item("tb1_NENDO") & "'"
                    sSqlIns &= ",'" & db_reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back three months by DateAdd after the Object value is
                    ' turned into a date. Month 5 gives month 2, month 2 wraps to month 11 of the
                    ' prior year, and a day past the end of the target month is clamped to that
                    ' month's last day.
                    sSqlIns &= ",'" & DateAdd("m", -3, db_reader.Item("tb1_TUKI")) & "'"
                    sSqlIns &= "," & db_reader.Item("tb1_TCD")
                    sSqlIns &= "," & db_reader.Item("tb1_HCD")
                    ' 帳票CD 1 and 内訳CD 27 are fixed for every row this function writes, while the
                    ' division passed in is stored as 被保CD. 事業NO and 事業CD are always 0 here.
                    sSqlIns &= "," & 1
                    sSqlIns &= "," & gDIV
                    sSqlIns &= "," & 27
                    ' An empty label falls back to the built-in default. In VB, Nothing compares
                    ' equal to "", so a Nothing label gets the default too.
                    sSqlIns &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "訪問看護療養費") & "'"
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & 0
                    ' The six T27x values fill 件数, 日数, 費用額, 保険者負担, 一部負担 and 他法負担 purely by
                    ' position. They are written unquoted, so their order here must match the
                    ' column list above.
                    sSqlIns &= "," & db_reader.Item("tb1_T271")
                    sSqlIns &= "," & db_reader.Item("tb1_T272")
                    sSqlIns &= "," & db_reader.Item("tb1_T273")
                    sSqlIns &= "," & db_reader.Item("tb1_T274")
                    sSqlIns &= "," & db_reader.Item("tb1_T275")
                    sSqlIns &= "," & db_reader.Item("tb1_T276")
                    sSqlIns &= ");"

                    ' Each insert runs while the reader is still open on the select, one statement
                    ' per source row.
                    _database.ExecuteSql(sSqlIns, -1)

                Loop
            End If

            保険給付分27 = True

        Catch ex As Exception
            ' The function name goes in front of the message, and the original exception is kept
            ' as the inner exception for the caller.
            Throw New Exception("保険給付分27 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. The Nothing check covers
            ' a failure before ExecuteSql2 returned one.
            If db_reader IsNot Nothing Then db_reader.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deletes every row of 分解ファイル, with no filter on month, TCD, HCD or division. It returns True
    ''' on success; a failed delete is rethrown with the function name in front.
    ''' </summary>
    Public Function 分解削除() As Boolean

        分解削除 = False
        Dim SQL As String = "  Delete From 分解ファイル as tb1 "

        Try

            _database.ExecuteSql(SQL, -1)

            分解削除 = True

        Catch ex As Exception
            Throw New Exception("分解削除 " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 保険給付分27, but it reads 秋田療養費 and writes 帳票CD 3 with 内訳CD 0. There is no 日数
    ''' column, and TUKI_S lies two months back instead of three.
    ''' </summary>
    Public Function 療養費分00(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean

        Dim db_reader As OdbcDataReader = Nothing

        療養費分00 = False
        Dim SQL As String = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        ' Only five RK27x amounts are selected, one for each amount column in the insert.
        SQL &= ",tb1.RK271 as tb1_RK271"
        SQL &= ",tb1.RK272 as tb1_RK272"
        SQL &= ",tb1.RK273 as tb1_RK273"
        SQL &= ",tb1.RK274 as tb1_RK274"
        SQL &= ",tb1.RK275 as tb1_RK275"
        SQL &= " from 秋田療養費 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try

            db_reader = _database.ExecuteSql2(SQL, -1)

            If db_reader.HasRows = True Then
                Do Until db_reader.Read <> True

                    Dim sSqlIns As String

                    sSqlIns = "insert into 分解ファイル("
                    sSqlIns &= "  NENDO"
                    sSqlIns &= " ,TUKI"
                    sSqlIns &= " ,TUKI_S"
                    sSqlIns &= " ,TCD"
                    sSqlIns &= " ,HCD"
                    sSqlIns &= " ,帳票CD"
                    sSqlIns &= " ,被保CD"
                    sSqlIns &= " ,内訳CD"
                    sSqlIns &= " ,内訳NM"
                    sSqlIns &= " ,事業NO"
                    sSqlIns &= " ,事業CD"
                    sSqlIns &= " ,件数"
                    sSqlIns &= " ,費用額"
                    sSqlIns &= " ,保険者負担"
                    sSqlIns &= " ,一部負担"
                    sSqlIns &= " ,他法負担"
                    sSqlIns &= ")"
                    sSqlIns &= " values("
                    sSqlIns &= " '" & db_reader.Item("tb1_NENDO") & "'"
                    sSqlIns &= ",'" & db_reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S here is TUKI minus two months, so month 5 gives month 3 and month 1
                    ' wraps to month 11 of the prior year.
                    sSqlIns &= ",'" & DateAdd("m", -2, db_reader.Item("tb1_TUKI")) & "'"
                    sSqlIns &= "," & db_reader.Item("tb1_TCD")
                    sSqlIns &= "," & db_reader.Item("tb1_HCD")
                    ' 帳票CD 3 is shared by the four 療養費分 functions. 内訳CD alone tells their rows
                    ' apart: 0 here, then 1, 2 and 3 in 療養費分01 to 03.
                    sSqlIns &= "," & 3
                    sSqlIns &= "," & gDIV
                    sSqlIns &= "," & 0
                    ' An empty or Nothing label falls back to this function's own default text.
                    sSqlIns &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　小計") & "'"
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & 0
                    ' RK271 to RK275 fill 件数, 費用額, 保険者負担, 一部負担 and 他法負担 in that order.
                    sSqlIns &= "," & db_reader.Item("tb1_RK271")
                    sSqlIns &= "," & db_reader.Item("tb1_RK272")
                    sSqlIns &= "," & db_reader.Item("tb1_RK273")
                    sSqlIns &= "," & db_reader.Item("tb1_RK274")
                    sSqlIns &= "," & db_reader.Item("tb1_RK275")
                    sSqlIns &= ");"

                    _database.ExecuteSql(sSqlIns, -1)

                Loop
            End If

            療養費分00 = True

        Catch ex As Exception
            Throw New Exception("療養費分00 " & ex.Message, ex)
        Finally
            If db_reader IsNot Nothing Then db_reader.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 療養費分00, from the RK21x columns of 秋田療養費, written with 内訳CD 1 and its own
    ''' default label.
    ''' </summary>
    Public Function 療養費分01(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean

        Dim db_reader As OdbcDataReader = Nothing

        療養費分01 = False
        Dim SQL As String = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.RK211 as tb1_RK211"
        SQL &= ",tb1.RK212 as tb1_RK212"
        SQL &= ",tb1.RK213 as tb1_RK213"
        SQL &= ",tb1.RK214 as tb1_RK214"
        SQL &= ",tb1.RK215 as tb1_RK215"
        SQL &= " from 秋田療養費 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try

            db_reader = _database.ExecuteSql2(SQL, -1)

            If db_reader.HasRows = True Then

                Do Until db_reader.Read <> True

                    Dim sSqlIns As String

                    sSqlIns = "insert into 分解ファイル("
                    sSqlIns &= "  NENDO"
                    sSqlIns &= " ,TUKI"
                    sSqlIns &= " ,TUKI_S"
                    sSqlIns &= " ,TCD"
                    sSqlIns &= " ,HCD"
                    sSqlIns &= " ,帳票CD"
                    sSqlIns &= " ,被保CD"
                    sSqlIns &= " ,内訳CD"
                    sSqlIns &= " ,内訳NM"
                    sSqlIns &= " ,事業NO"
                    sSqlIns &= " ,事業CD"
                    sSqlIns &= " ,件数"
                    sSqlIns &= " ,費用額"
                    sSqlIns &= " ,保険者負担"
                    sSqlIns &= " ,一部負担"
                    sSqlIns &= " ,他法負担"
                    sSqlIns &= ")"
                    sSqlIns &= " values("
                    sSqlIns &= " '" & db_reader.Item("tb1_NENDO") & "'"
                    sSqlIns &= ",'" & db_reader.Item("tb1_TUKI") & "'"
                    ' The two-month shift matches the other 療養費分 functions, so their rows share
                    ' the same TUKI_S for a given TUKI.
                    sSqlIns &= ",'" & DateAdd("m", -2, db_reader.Item("tb1_TUKI")) & "'"
                    sSqlIns &= "," & db_reader.Item("tb1_TCD")
                    sSqlIns &= "," & db_reader.Item("tb1_HCD")
                    sSqlIns &= "," & 3
                    sSqlIns &= "," & gDIV
                    ' 内訳CD 1 keeps these rows separate from the other 帳票CD 3 rows that share this
                    ' month and division.
                    sSqlIns &= "," & 1
                    sSqlIns &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　診療費") & "'"
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & db_reader.Item("tb1_RK211")
                    sSqlIns &= "," & db_reader.Item("tb1_RK212")
                    sSqlIns &= "," & db_reader.Item("tb1_RK213")
                    sSqlIns &= "," & db_reader.Item("tb1_RK214")
                    sSqlIns &= "," & db_reader.Item("tb1_RK215")
                    sSqlIns &= ");"

                    _database.ExecuteSql(sSqlIns, -1)

                Loop
            End If

            療養費分01 = True

        Catch ex As Exception
            Throw New Exception("療養費分01 " & ex.Message, ex)
        Finally
            If db_reader IsNot Nothing Then db_reader.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 療養費分00, from the RK22x columns, written with 内訳CD 2 and its own default label.
    ''' </summary>
    Public Function 療養費分02(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean

        Dim db_reader As OdbcDataReader = Nothing

        療養費分02 = False
        Dim SQL As String = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.RK221 as tb1_RK221"
        SQL &= ",tb1.RK222 as tb1_RK222"
        SQL &= ",tb1.RK223 as tb1_RK223"
        SQL &= ",tb1.RK224 as tb1_RK224"
        SQL &= ",tb1.RK225 as tb1_RK225"
        SQL &= " from 秋田療養費 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try

            db_reader = _database.ExecuteSql2(SQL, -1)

            If db_reader.HasRows = True Then
                Do Until db_reader.Read <> True

                    Dim sSqlIns As String

                    sSqlIns = "insert into 分解ファイル("
                    sSqlIns &= "  NENDO"
                    sSqlIns &= " ,TUKI"
                    sSqlIns &= " ,TUKI_S"
                    sSqlIns &= " ,TCD"
                    sSqlIns &= " ,HCD"
                    sSqlIns &= " ,帳票CD"
                    sSqlIns &= " ,被保CD"
                    sSqlIns &= " ,内訳CD"
                    sSqlIns &= " ,内訳NM"
                    sSqlIns &= " ,事業NO"
                    sSqlIns &= " ,事業CD"
                    sSqlIns &= " ,件数"
                    sSqlIns &= " ,費用額"
                    sSqlIns &= " ,保険者負担"
                    sSqlIns &= " ,一部負担"
                    sSqlIns &= " ,他法負担"
                    sSqlIns &= ")"
                    sSqlIns &= " values("
                    sSqlIns &= " '" & db_reader.Item("tb1_NENDO") & "'"
                    sSqlIns &= ",'" & db_reader.Item("tb1_TUKI") & "'"
                    sSqlIns &= ",'" & DateAdd("m", -2, db_reader.Item("tb1_TUKI")) & "'"
                    sSqlIns &= "," & db_reader.Item("tb1_TCD")
                    sSqlIns &= "," & db_reader.Item("tb1_HCD")
                    sSqlIns &= "," & 3
                    sSqlIns &= "," & gDIV
                    ' 内訳CD 2 marks the rows built from the RK22x amounts.
                    sSqlIns &= "," & 2
                    sSqlIns &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　補装具") & "'"
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & 0
                    ' RK221 to RK225 map by position onto 件数 through 他法負担.
                    sSqlIns &= "," & db_reader.Item("tb1_RK221")
                    sSqlIns &= "," & db_reader.Item("tb1_RK222")
                    sSqlIns &= "," & db_reader.Item("tb1_RK223")
                    sSqlIns &= "," & db_reader.Item("tb1_RK224")
                    sSqlIns &= "," & db_reader.Item("tb1_RK225")
                    sSqlIns &= ");"

                    _database.ExecuteSql(sSqlIns, -1)

                Loop
            End If

            療養費分02 = True

        Catch ex As Exception
            Throw New Exception("療養費分02 " & ex.Message, ex)
        Finally
            If db_reader IsNot Nothing Then db_reader.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 療養費分00, from the RK23x columns, written with 内訳CD 3 and its own default label.
    ''' </summary>
    Public Function 療養費分03(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean

        Dim db_reader As OdbcDataReader = Nothing

        療養費分03 = False
        Dim SQL As String = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.RK231 as tb1_RK231"
        SQL &= ",tb1.RK232 as tb1_RK232"
        SQL &= ",tb1.RK233 as tb1_RK233"
        SQL &= ",tb1.RK234 as tb1_RK234"
        SQL &= ",tb1.RK235 as tb1_RK235"
        SQL &= " from 秋田療養費 as tb1"
        SQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try

            db_reader = _database.ExecuteSql2(SQL, -1)

            If db_reader.HasRows = True Then

                Do Until db_reader.Read <> True

                    Dim sSqlIns As String

                    sSqlIns = "insert into 分解ファイル("
                    sSqlIns &= "  NENDO"
                    sSqlIns &= " ,TUKI"
                    sSqlIns &= " ,TUKI_S"
                    sSqlIns &= " ,TCD"
                    sSqlIns &= " ,HCD"
                    sSqlIns &= " ,帳票CD"
                    sSqlIns &= " ,被保CD"
                    sSqlIns &= " ,内訳CD"
                    sSqlIns &= " ,内訳NM"
                    sSqlIns &= " ,事業NO"
                    sSqlIns &= " ,事業CD"
                    sSqlIns &= " ,件数"
                    sSqlIns &= " ,費用額"
                    sSqlIns &= " ,保険者負担"
                    sSqlIns &= " ,一部負担"
                    sSqlIns &= " ,他法負担"
                    sSqlIns &= ")"
                    sSqlIns &= " values("
                    sSqlIns &= " '" & db_reader.Item("tb1_NENDO") & "'"
                    sSqlIns &= ",'" & db_reader.Item("tb1_TUKI") & "'"
                    sSqlIns &= ",'" & DateAdd("m", -2, db_reader.Item("tb1_TUKI")) & "'"
                    sSqlIns &= "," & db_reader.Item("tb1_TCD")
                    sSqlIns &= "," & db_reader.Item("tb1_HCD")
                    sSqlIns &= "," & 3
                    sSqlIns &= "," & gDIV
                    ' 内訳CD 3 marks the rows built from the RK23x amounts. In this function it
                    ' equals 帳票CD by chance only.
                    sSqlIns &= "," & 3
                    sSqlIns &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　柔道整復師") & "'"
                    sSqlIns &= "," & 0
                    sSqlIns &= "," & 0
                    ' RK231 to RK235 map by position onto 件数 through 他法負担.
                    sSqlIns &= "," & db_reader.Item("tb1_RK231")
                    sSqlIns &= "," & db_reader.Item("tb1_RK232")
                    sSqlIns &= "," & db_reader.Item("tb1_RK233")
                    sSqlIns &= "," & db_reader.Item("tb1_RK234")
                    sSqlIns &= "," & db_reader.Item("tb1_RK235")
                    sSqlIns &= ");"

                    ' Rows inserted before a failure stay in 分解ファイル, because nothing here rolls
                    ' them back.
                    _database.ExecuteSql(sSqlIns, -1)

                Loop
            End If

            療養費分03 = True

        Catch ex As Exception
            ' The error message is prefixed with the function name so the caller can tell which
            ' copy step failed.
            Throw New Exception("療養費分03 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every exit path, including after a failed insert.
            If db_reader IsNot Nothing Then db_reader.Dispose()
        End Try

    End Function

End Class
