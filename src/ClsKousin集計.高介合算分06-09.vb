' Copies one of four column triples from 高介合算 into 分解ファイル, one insert per source row, with a
' near-identical function for each triple (T61–T63, T71–T73, T81–T83, T91–T93). Each function
' selects rows by an inclusive TUKI range, by the class fields PrefectureNumber and InsurerNumber,
' and by gDIV, so the fields must be set before any call. Only the fixed codes differ between
' functions: 内訳CD runs 6 to 9 and 事業NO runs 5 to 8, and 事業NO is also the NO key for the 地単事業設定
' lookups that supply 事業CD and, when no label is passed, 内訳NM. The three amounts go to 支払義務, 支払済
' and 徴収金 in that order.
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data.Odbc


Partial Public Class ClsKousin集計
    ''' <summary>
    ''' Filters tb1.TCD in every select here and is read when each function runs, so it must hold
    ''' the wanted value beforehand; left unset it is 0, and then only rows with TCD = 0 match.
    ''' </summary>
    Public PrefectureNumber As Int32
    ''' <summary>
    ''' Filters tb1.HCD in the same way as PrefectureNumber filters TCD, with the same default of 0.
    ''' </summary>
    Public InsurerNumber As Int32

    ''' <summary>
    ''' 高介合算分06
    ''' </summary>
    ''' <param name="gS_TUKI">処理_開始月</param>
    ''' <param name="gE_TUKI">処理_終了月</param>
    ''' <param name="gDIV">識別</param>
    Public Function 高介合算分06(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlupdate As String
        Dim rtn As Boolean = False
        ' Used only as the NO key of the two 地単事業設定 lookups; it must equal the literal 5 written
        ' to 事業NO, or the stored 事業NO will disagree with the row that its 事業CD and name came from.
        Dim wgNO As Decimal = 5       '事業NO 事業CD 内訳NMの選択のため

        ' The tb1_ aliases are the names the reader is indexed by below, so renaming an alias here
        ' means changing every matching myReader(...) call.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T61 as tb1_T61"
        sql = sql & ",tb1.T62 as tb1_T62"
        sql = sql & ",tb1.T63 as tb1_T63"
        sql = sql & " from 高介合算 as tb1"

        ' Single quotes in the month bounds are doubled so that each stays one SQL string literal;
        ' BETWEEN includes both ends, so equal gS_TUKI and gE_TUKI select a single month.
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' "
        sql = sql & " and tb1.TCD = " & PrefectureNumber.ToString
        sql = sql & " and tb1.HCD = " & InsurerNumber.ToString
        ' gDIV both selects the source rows and is written back as 被保CD on every inserted row.
        sql = sql & " and tb1.DIV = " & gDIV
        sql = sql & ";"

        Try
            ' The select reader stays open for the whole loop, and each insert is issued through
            ' ExecuteSql while it is still open.
            myReader = _database.ExecuteSql2(sql, -1)
            ' With no matching rows nothing is inserted and the function still returns True.
            If myReader.HasRows Then
                While myReader.Read()
                    '分解ファイル insert
                    sqlupdate = "insert into 分解ファイル("
                    sqlupdate = sqlupdate & "  NENDO"
                    sqlupdate = sqlupdate & " ,TUKI"
                    sqlupdate = sqlupdate & " ,TUKI_S"
                    sqlupdate = sqlupdate & " ,TCD"
                    sqlupdate = sqlupdate & " ,HCD"
                    sqlupdate = sqlupdate & " ,帳票CD"
                    sqlupdate = sqlupdate & " ,被保CD"
                    sqlupdate = sqlupdate & " ,内訳CD"
                    sqlupdate = sqlupdate & " ,内訳NM"
                    sqlupdate = sqlupdate & " ,事業NO"
                    sqlupdate = sqlupdate & " ,事業CD"
                    sqlupdate = sqlupdate & " ,支払義務"
                    sqlupdate = sqlupdate & " ,支払済"
                    sqlupdate = sqlupdate & " ,徴収金"
                    sqlupdate = sqlupdate & ")"

                    sqlupdate = sqlupdate & " values("
                    sqlupdate = sqlupdate & " '" & myReader("tb1_NENDO") & "'"
                    sqlupdate = sqlupdate & ",'" & myReader("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two months by DateAdd, so TUKI must convert to a
                    ' date: month 3 becomes month 1, and month 1 becomes month 11 of the previous
                    ' year. A value that won't convert raises an error that ends the whole run.
                    sqlupdate = sqlupdate & ",'" & DateAdd("m", -2, myReader("tb1_TUKI")) & "'"      '帳票用月
                    sqlupdate = sqlupdate & "," & myReader("tb1_TCD")
                    sqlupdate = sqlupdate & "," & myReader("tb1_HCD")
                    ' 帳票CD is 7 in all four functions; only 内訳CD, 事業NO, the lookup key and the
                    ' source columns change between them.
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & "," & gDIV
                    ' 内訳CD 6 marks the T6x triple; the sibling functions write 7, 8 and 9.
                    sqlupdate = sqlupdate & "," & 6
                    ' A non-empty g内訳NM is used as is. An empty or Nothing value (VB's <> treats
                    ' Nothing as an empty string) falls back to a fixed prefix plus the 事業名 that
                    ' Refer gives for NO = wgNO and this row's NENDO, TCD and HCD. Either way
                    ' single quotes are doubled afterwards, so the label may contain an
                    ' apostrophe.
                    sqlupdate = sqlupdate & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")), "'", "''") & "'"
                    sqlupdate = sqlupdate & "," & 5
                    ' 事業CD comes from Refer2 with the same key as the name lookup and is appended
                    ' without quotes, so whatever it returns must stand as a bare SQL value.
                    sqlupdate = sqlupdate & "," & Refer2("地単事業設定", "CD", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' The amounts are appended unquoted in select order, so T61, T62 and T63 land
                    ' in 支払義務, 支払済 and 徴収金 respectively; reordering either list shifts the values
                    ' into other columns.
                    sqlupdate = sqlupdate & "," & myReader("tb1_T61")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T62")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T63")
                    sqlupdate = sqlupdate & ");"

                    ' No transaction is opened here, so rows inserted before a failing row remain
                    ' in 分解ファイル when the exception propagates.
                    Call _database.ExecuteSql(sqlupdate, -1)
                End While
            End If
            ' Reached only after every insert has succeeded; because the Catch always rethrows,
            ' the function never returns False.
            rtn = True
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' InnerException, so a failure can be traced to this triple.
            Throw New Exception("高介合算分06 " & ex.Message, ex)

        Finally
            ' Runs on both the success path and the rethrow path; the Nothing check covers a
            ' failure inside ExecuteSql2 before myReader is assigned.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' 高介合算分07
    ''' </summary>
    ''' <param name="gS_TUKI">処理_開始月</param>
    ''' <param name="gE_TUKI">処理_終了月</param>
    ''' <param name="gDIV">識別</param>
    Public Function 高介合算分07(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlupdate As String
        Dim rtn As Boolean = False
        ' NO 6 picks the 地単事業設定 row for the T7x triple and must match the 事業NO literal 6 written
        ' below.
        Dim wgNO As Decimal = 6       '事業NO 事業CD 内訳NMの選択のため

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        ' T71–T73 take the positions that T61–T63 hold in 高介合算分06, so they feed 支払義務, 支払済 and 徴収金
        ' in that order.
        sql = sql & ",tb1.T71 as tb1_T71"
        sql = sql & ",tb1.T72 as tb1_T72"
        sql = sql & ",tb1.T73 as tb1_T73"
        sql = sql & " from 高介合算 as tb1"

        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' "
        sql = sql & " and tb1.TCD = " & PrefectureNumber.ToString
        sql = sql & " and tb1.HCD = " & InsurerNumber.ToString
        sql = sql & " and tb1.DIV = " & gDIV
        sql = sql & ";"

        Try
            myReader = _database.ExecuteSql2(sql, -1)
            If myReader.HasRows Then
                While myReader.Read()
                    '分解ファイル insert
                    sqlupdate = "insert into 分解ファイル("
                    sqlupdate = sqlupdate & "  NENDO"
                    sqlupdate = sqlupdate & " ,TUKI"
                    sqlupdate = sqlupdate & " ,TUKI_S"
                    sqlupdate = sqlupdate & " ,TCD"
                    sqlupdate = sqlupdate & " ,HCD"
                    sqlupdate = sqlupdate & " ,帳票CD"
                    sqlupdate = sqlupdate & " ,被保CD"
                    sqlupdate = sqlupdate & " ,内訳CD"
                    sqlupdate = sqlupdate & " ,内訳NM"
                    sqlupdate = sqlupdate & " ,事業NO"
                    sqlupdate = sqlupdate & " ,事業CD"
                    sqlupdate = sqlupdate & " ,支払義務"
                    sqlupdate = sqlupdate & " ,支払済"
                    sqlupdate = sqlupdate & " ,徴収金"
                    sqlupdate = sqlupdate & ")"

                    sqlupdate = sqlupdate & " values("
                    sqlupdate = sqlupdate & " '" & myReader("tb1_NENDO") & "'"
                    sqlupdate = sqlupdate & ",'" & myReader("tb1_TUKI") & "'"
                    sqlupdate = sqlupdate & ",'" & DateAdd("m", -2, myReader("tb1_TUKI")) & "'"      '帳票用月
                    sqlupdate = sqlupdate & "," & myReader("tb1_TCD")
                    sqlupdate = sqlupdate & "," & myReader("tb1_HCD")
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & "," & gDIV
                    ' 内訳CD 7 marks the T7x triple, one above 高介合算分06's 6.
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")), "'", "''") & "'"
                    sqlupdate = sqlupdate & "," & 6
                    sqlupdate = sqlupdate & "," & Refer2("地単事業設定", "CD", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T71")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T72")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T73")
                    sqlupdate = sqlupdate & ");"

                    Call _database.ExecuteSql(sqlupdate, -1)
                End While
            End If
            rtn = True
        Catch ex As Exception
            ' The prefix names this function, so a message shows which of the four triples failed.
            Throw New Exception("高介合算分07 " & ex.Message, ex)

        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' 高介合算分08
    ''' </summary>
    ''' <param name="gS_TUKI">処理_開始月</param>
    ''' <param name="gE_TUKI">処理_終了月</param>
    ''' <param name="gDIV">識別</param>
    Public Function 高介合算分08(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlupdate As String
        Dim rtn As Boolean = False
        ' NO 7 keys both 地単事業設定 lookups for the T8x triple and must stay equal to the 事業NO literal
        ' 7 below.
        Dim wgNO As Decimal = 7       '事業NO 事業CD 内訳NMの選択のため

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        ' T81–T83 follow the same positional mapping onto 支払義務, 支払済 and 徴収金 as the other triples.
        sql = sql & ",tb1.T81 as tb1_T81"
        sql = sql & ",tb1.T82 as tb1_T82"
        sql = sql & ",tb1.T83 as tb1_T83"
        sql = sql & " from 高介合算 as tb1"

        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' "
        sql = sql & " and tb1.TCD = " & PrefectureNumber.ToString
        sql = sql & " and tb1.HCD = " & InsurerNumber.ToString
        sql = sql & " and tb1.DIV = " & gDIV
        sql = sql & ";"

        Try
            myReader = _database.ExecuteSql2(sql, -1)
            If myReader.HasRows Then
                While myReader.Read()
                    '分解ファイル insert
                    sqlupdate = "insert into 分解ファイル("
                    sqlupdate = sqlupdate & "  NENDO"
                    sqlupdate = sqlupdate & " ,TUKI"
                    sqlupdate = sqlupdate & " ,TUKI_S"
                    sqlupdate = sqlupdate & " ,TCD"
                    sqlupdate = sqlupdate & " ,HCD"
                    sqlupdate = sqlupdate & " ,帳票CD"
                    sqlupdate = sqlupdate & " ,被保CD"
                    sqlupdate = sqlupdate & " ,内訳CD"
                    sqlupdate = sqlupdate & " ,内訳NM"
                    sqlupdate = sqlupdate & " ,事業NO"
                    sqlupdate = sqlupdate & " ,事業CD"
                    sqlupdate = sqlupdate & " ,支払義務"
                    sqlupdate = sqlupdate & " ,支払済"
                    sqlupdate = sqlupdate & " ,徴収金"
                    sqlupdate = sqlupdate & ")"

                    sqlupdate = sqlupdate & " values("
                    sqlupdate = sqlupdate & " '" & myReader("tb1_NENDO") & "'"
                    sqlupdate = sqlupdate & ",'" & myReader("tb1_TUKI") & "'"
                    sqlupdate = sqlupdate & ",'" & DateAdd("m", -2, myReader("tb1_TUKI")) & "'"      '帳票用月
                    sqlupdate = sqlupdate & "," & myReader("tb1_TCD")
                    sqlupdate = sqlupdate & "," & myReader("tb1_HCD")
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & "," & gDIV
                    ' 内訳CD 8 marks the T8x triple.
                    sqlupdate = sqlupdate & "," & 8
                    sqlupdate = sqlupdate & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")), "'", "''") & "'"
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & "," & Refer2("地単事業設定", "CD", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T81")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T82")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T83")
                    sqlupdate = sqlupdate & ");"

                    Call _database.ExecuteSql(sqlupdate, -1)
                End While
            End If
            rtn = True
        Catch ex As Exception
            Throw New Exception("高介合算分08 " & ex.Message, ex)

        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return rtn
    End Function


    ''' <summary>
    ''' 高介合算分09
    ''' </summary>
    ''' <param name="gS_TUKI">処理_開始月</param>
    ''' <param name="gE_TUKI">処理_終了月</param>
    ''' <param name="gDIV">識別</param>
    Public Function 高介合算分09(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlupdate As String
        Dim rtn As Boolean = False
        ' NO 8 keys the lookups for the T9x triple and must stay equal to the 事業NO literal 8
        ' written below.
        Dim wgNO As Decimal = 8       '事業NO 事業CD 内訳NMの選択のため

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        ' T91–T93 map onto 支払義務, 支払済 and 徴収金 in select order, like the other triples.
        sql = sql & ",tb1.T91 as tb1_T91"
        sql = sql & ",tb1.T92 as tb1_T92"
        sql = sql & ",tb1.T93 as tb1_T93"
        sql = sql & " from 高介合算 as tb1"

        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' "
        sql = sql & " and tb1.TCD = " & PrefectureNumber.ToString
        sql = sql & " and tb1.HCD = " & InsurerNumber.ToString
        sql = sql & " and tb1.DIV = " & gDIV
        sql = sql & ";"

        Try
            myReader = _database.ExecuteSql2(sql, -1)
            If myReader.HasRows Then
                While myReader.Read()
                    '分解ファイル insert
                    sqlupdate = "insert into 分解ファイル("
                    sqlupdate = sqlupdate & "  NENDO"
                    sqlupdate = sqlupdate & " ,TUKI"
                    sqlupdate = sqlupdate & " ,TUKI_S"
                    sqlupdate = sqlupdate & " ,TCD"
                    sqlupdate = sqlupdate & " ,HCD"
                    sqlupdate = sqlupdate & " ,帳票CD"
                    sqlupdate = sqlupdate & " ,被保CD"
                    sqlupdate = sqlupdate & " ,内訳CD"
                    sqlupdate = sqlupdate & " ,内訳NM"
                    sqlupdate = sqlupdate & " ,事業NO"
                    sqlupdate = sqlupdate & " ,事業CD"
                    sqlupdate = sqlupdate & " ,支払義務"
                    sqlupdate = sqlupdate & " ,支払済"
                    sqlupdate = sqlupdate & " ,徴収金"
                    sqlupdate = sqlupdate & ")"

                    sqlupdate = sqlupdate & " values("
                    sqlupdate = sqlupdate & " '" & myReader("tb1_NENDO") & "'"
                    sqlupdate = sqlupdate & ",'" & myReader("tb1_TUKI") & "'"
                    sqlupdate = sqlupdate & ",'" & DateAdd("m", -2, myReader("tb1_TUKI")) & "'"      '帳票用月
                    sqlupdate = sqlupdate & "," & myReader("tb1_TCD")
                    sqlupdate = sqlupdate & "," & myReader("tb1_HCD")
                    sqlupdate = sqlupdate & "," & 7
                    sqlupdate = sqlupdate & "," & gDIV
                    ' 内訳CD 9 marks the T9x triple, the last of the 6–9 run used across these
                    ' functions.
                    sqlupdate = sqlupdate & "," & 9
                    sqlupdate = sqlupdate & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")), "'", "''") & "'"
                    sqlupdate = sqlupdate & "," & 8
                    sqlupdate = sqlupdate & "," & Refer2("地単事業設定", "CD", "NO = " & wgNO & " And NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T91")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T92")
                    sqlupdate = sqlupdate & "," & myReader("tb1_T93")
                    sqlupdate = sqlupdate & ");"

                    Call _database.ExecuteSql(sqlupdate, -1)
                End While
            End If
            rtn = True
        Catch ex As Exception
            Throw New Exception("高介合算分09 " & ex.Message, ex)

        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' As in the other three functions, this returns True whenever it returns at all, so
        ' callers learn of failure only through the exception.
        Return rtn
    End Function

End Class
