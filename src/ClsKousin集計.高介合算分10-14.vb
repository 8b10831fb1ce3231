' Breaks rows of the 高介合算 table down into rows of 分解ファイル, with one public function for each
' breakdown code from 10 to 14. Each function builds a select over a month range, the class's
' PrefectureNumber and InsurerNumber, and the given DIV. It reads the matching rows through
' _database.ExecuteSql2 and issues a separate insert for each one through _database.ExecuteSql.
' The five functions differ only in which three T columns they read, the 内訳CD they write and the
' default breakdown name; code 10 alone also looks up the business name and code in 地単事業設定. The
' functions share no state beyond _database and the two number members, so they can be called in
' any order. Option Strict Off lets reader values of type Object be joined with & and passed to
' DateAdd, with the conversions done at run time.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    '---------------------------------------------------
    '高介合算分１０
    '---------------------------------------------------
    Public Function 高介合算分10(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean
        ' Copies the T101, T102 and T103 amounts of each matching row into 分解ファイル under 帳票CD 7,
        ' 内訳CD 10 and 事業NO 9, with 被保CD set to gDIV. It returns True once every row has been
        ' inserted, including when no row matches. Any failure is rethrown instead of returning
        ' False, so callers never receive False.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        '----------------------------------------------------
        'Select文の生成
        '----------------------------------------------------
        Dim sSql As String = "select "
        ' Each column gets a tb1_ alias, and the loop below reads values back only by those alias
        ' names, so renaming an alias means changing every dr(...) lookup that uses it.
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.T101 as tb1_T101"
        sSql += ",tb1.T102 as tb1_T102"
        sSql += ",tb1.T103 as tb1_T103"
        sSql += " from 高介合算 as tb1"
        ' The month bounds are written as quoted literals, with any single quotes doubled so they
        ' stay inside the literal, and BETWEEN includes both ends. gDIV is an Integer and the two
        ' class numbers are formatted with ToString, so those parts are written without quotes.
        sSql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & CStr(gDIV) & ";"

        ' The read and the whole loop sit inside the Try so that the Finally block can dispose the
        ' reader whether the method succeeds or fails.
        Try
            '----------------------------------------------------
            '該当データの読込
            '----------------------------------------------------
            dr = _database.ExecuteSql2(sSql, -1)
            ' With no matching rows the loop is skipped, nothing is inserted, and the method still
            ' returns True.
            If dr.HasRows = True Then
                '----------------------------------------------------
                '対象データあり
                '----------------------------------------------------
                Do While dr.Read

                    ' wFieldsNO, declared just below, is fixed at 9. It is the NO key for both
                    ' 地単事業設定 lookups and matches the literal 9 written to 事業NO.
                    Dim wStr As String
                    '----------------------------------------------------
                    'Insert文の生成
                    '----------------------------------------------------
                    Dim wFieldsNO As New Decimal(9)
                    ' The column list is positional, so the fourteen values appended after it must
                    ' stay in this same order.
                    wStr = "insert into 分解ファイル("
                    wStr &= "  NENDO"
                    wStr &= " ,TUKI"
                    wStr &= " ,TUKI_S"
                    wStr &= " ,TCD"
                    wStr &= " ,HCD"
                    wStr &= " ,帳票CD"
                    wStr &= " ,被保CD"
                    wStr &= " ,内訳CD"
                    wStr &= " ,内訳NM"
                    wStr &= " ,事業NO"
                    wStr &= " ,事業CD"
                    wStr &= " ,支払義務"
                    wStr &= " ,支払済"
                    wStr &= " ,徴収金"
                    wStr &= ")"

                    wStr &= " values("
                    ' NENDO and TUKI are written back as quoted literals, using the default string
                    ' form of each reader value.
                    wStr &= " " & "'" & dr("tb1_NENDO") & "'"
                    wStr &= "," & "'" & dr("tb1_TUKI") & "'"
                    ' TUKI_S is the row's month moved back two months. DateAdd converts the reader
                    ' value to a Date at run time, so a May month gives March and a January month
                    ' gives November of the previous year. If the day does not exist in the target
                    ' month, DateAdd uses that month's last day. The & operator then turns the
                    ' Date into text in the current culture's date format.
                    wStr &= "," & "'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    ' TCD and HCD are written unquoted from the row rather than from
                    ' PrefectureNumber and InsurerNumber. The select has already limited them to
                    ' those values.
                    wStr &= "," & dr("tb1_TCD")
                    wStr &= "," & dr("tb1_HCD")
                    ' 7 is the fixed 帳票CD that all five functions write. The caller's gDIV becomes
                    ' 被保CD, the same value the select used to filter DIV.
                    wStr &= "," & 7
                    wStr &= "," & gDIV
                    ' 内訳CD is this function's own number, 10; each sibling function writes its own
                    ' number here.
                    wStr &= "," & 10
                    ' A non-empty g内訳NM is used as the name, with its quotes doubled; because VB
                    ' treats Nothing as equal to "", a Nothing argument also falls to the default.
                    ' The If operator evaluates only the branch it picks, so Refer runs only in
                    ' the default case. That case joins a fixed prefix with the 事業名 found in
                    ' 地単事業設定 for NO 9 and this row's NENDO, TCD and HCD, with the quotes in the
                    ' looked-up name doubled.
                    wStr &= "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & wFieldsNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), "'", "''")) & "'"
                    wStr &= "," & 9
                    ' 事業CD comes from Refer2 using the same 地単事業設定 condition and is appended
                    ' without quotes, so whatever text it returns goes into the statement as a
                    ' bare value. This lookup runs for every row whatever g内訳NM holds, so each
                    ' source row costs one or two lookups in addition to its insert.
                    wStr &= "," & Refer2("地単事業設定", "CD", "NO = " & wFieldsNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' The three amounts go into 支払義務, 支払済 and 徴収金 in that order, unquoted.
                    wStr &= "," & dr("tb1_T101")
                    wStr &= "," & dr("tb1_T102")
                    wStr &= "," & dr("tb1_T103")
                    wStr &= ");"
                    '----------------------------------------------------
                    'Insert実行
                    '----------------------------------------------------
                    _database.ExecuteSql(wStr, -1)

                Loop
            End If
            ' Reached only after the reader is exhausted. Each row's insert ran on its own, so
            ' rows inserted before a failure are not removed here.
            r = True
            Return r
        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' InnerException, so callers can tell which of the five breakdowns failed and why.
            Throw New Exception("高介合算分10 " & ex.Message, ex)
        Finally
            ' The Nothing check covers the case where ExecuteSql2 threw before dr was assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    '---------------------------------------------------
    '高介合算分１１
    '---------------------------------------------------
    Public Function 高介合算分11(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean
        ' Follows the same flow as 高介合算分10 for the T111 to T113 amounts, written under 内訳CD 11.
        ' Unlike code 10, it does no 地単事業設定 lookup: the default name is a fixed total label, and
        ' both 事業NO and 事業CD are written as 0.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        '----------------------------------------------------
        'Select文の生成
        '----------------------------------------------------
        Dim sSql As String = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.T111 as tb1_T111"
        sSql += ",tb1.T112 as tb1_T112"
        sSql += ",tb1.T113 as tb1_T113"
        sSql += " from 高介合算 as tb1"
        sSql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & CStr(gDIV) & ";"

        Try
            '----------------------------------------------------
            '該当データの読込
            '----------------------------------------------------
            dr = _database.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                '----------------------------------------------------
                '対象データあり
                '----------------------------------------------------
                Do While dr.Read
                    Dim wStr As String
                    '----------------------------------------------------
                    'Insert文の生成
                    '----------------------------------------------------
                    wStr = "insert into 分解ファイル("
                    wStr &= "  NENDO"
                    wStr &= " ,TUKI"
                    wStr &= " ,TUKI_S"
                    wStr &= " ,TCD"
                    wStr &= " ,HCD"
                    wStr &= " ,帳票CD"
                    wStr &= " ,被保CD"
                    wStr &= " ,内訳CD"
                    wStr &= " ,内訳NM"
                    wStr &= " ,事業NO"
                    wStr &= " ,事業CD"
                    wStr &= " ,支払義務"
                    wStr &= " ,支払済"
                    wStr &= " ,徴収金"
                    wStr &= ")"

                    wStr &= " values("
                    wStr &= " " & "'" & dr("tb1_NENDO") & "'"
                    wStr &= "," & "'" & dr("tb1_TUKI") & "'"
                    wStr &= "," & "'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    wStr &= "," & dr("tb1_TCD")
                    wStr &= "," & dr("tb1_HCD")
                    wStr &= "," & 7
                    wStr &= "," & gDIV
                    wStr &= "," & 11
                    ' The default label here is fixed text, so only a caller-supplied name needs
                    ' its quotes doubled.
                    wStr &= "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　計") & "'"
                    wStr &= "," & 0
                    wStr &= "," & 0
                    wStr &= "," & dr("tb1_T111")
                    wStr &= "," & dr("tb1_T112")
                    wStr &= "," & dr("tb1_T113")
                    wStr &= ");"
                    '----------------------------------------------------
                    'Insert実行
                    '----------------------------------------------------
                    _database.ExecuteSql(wStr, -1)

                Loop
            End If
            r = True
            Return r
        Catch ex As Exception
            Throw New Exception("高介合算分11 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    '---------------------------------------------------
    '高介合算分１２
    '---------------------------------------------------
    Public Function 高介合算分12(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean
        ' Follows the same flow as 高介合算分11 using T121 to T123 and 内訳CD 12, with 事業NO and 事業CD
        ' fixed at 0; only the default breakdown name differs.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        '----------------------------------------------------
        'Select文の生成
        '----------------------------------------------------
        Dim sSql As String = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.T121 as tb1_T121"
        sSql += ",tb1.T122 as tb1_T122"
        sSql += ",tb1.T123 as tb1_T123"
        sSql += " from 高介合算 as tb1"
        sSql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & CStr(gDIV) & ";"

        Try
            '----------------------------------------------------
            '該当データの読込
            '----------------------------------------------------
            dr = _database.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                '----------------------------------------------------
                '対象データあり
                '----------------------------------------------------
                Do While dr.Read
                    Dim wStr As String
                    '----------------------------------------------------
                    'Insert文の生成
                    '----------------------------------------------------
                    wStr = "insert into 分解ファイル("
                    wStr &= "  NENDO"
                    wStr &= " ,TUKI"
                    wStr &= " ,TUKI_S"
                    wStr &= " ,TCD"
                    wStr &= " ,HCD"
                    wStr &= " ,帳票CD"
                    wStr &= " ,被保CD"
                    wStr &= " ,内訳CD"
                    wStr &= " ,内訳NM"
                    wStr &= " ,事業NO"
                    wStr &= " ,事業CD"
                    wStr &= " ,支払義務"
                    wStr &= " ,支払済"
                    wStr &= " ,徴収金"
                    wStr &= ")"

                    wStr &= " values("
                    wStr &= " " & "'" & dr("tb1_NENDO") & "'"
                    wStr &= "," & "'" & dr("tb1_TUKI") & "'"
                    wStr &= "," & "'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    wStr &= "," & dr("tb1_TCD")
                    wStr &= "," & dr("tb1_HCD")
                    wStr &= "," & 7
                    wStr &= "," & gDIV
                    wStr &= "," & 12
                    ' This fixed label is used when g内訳NM is empty or Nothing.
                    wStr &= "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療　養　費") & "'"
                    wStr &= "," & 0
                    wStr &= "," & 0
                    wStr &= "," & dr("tb1_T121")
                    wStr &= "," & dr("tb1_T122")
                    wStr &= "," & dr("tb1_T123")
                    wStr &= ");"
                    '----------------------------------------------------
                    'Insert実行
                    '----------------------------------------------------
                    _database.ExecuteSql(wStr, -1)

                Loop
            End If
            r = True
            Return r
        Catch ex As Exception
            Throw New Exception("高介合算分12 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    '---------------------------------------------------
    '高介合算分１3
    '---------------------------------------------------
    Public Function 高介合算分13(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean
        ' Follows the same pattern with T131 to T133 under 内訳CD 13, again with no 地単事業設定 lookup.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        '----------------------------------------------------
        'Select文の生成
        '----------------------------------------------------
        Dim sSql As String = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.T131 as tb1_T131"
        sSql += ",tb1.T132 as tb1_T132"
        sSql += ",tb1.T133 as tb1_T133"
        sSql += " from 高介合算 as tb1"
        sSql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & CStr(gDIV) & ";"

        Try
            '----------------------------------------------------
            '該当データの読込
            '----------------------------------------------------
            dr = _database.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                '----------------------------------------------------
                '対象データあり
                '----------------------------------------------------
                Do While dr.Read
                    Dim wStr As String
                    '----------------------------------------------------
                    'Insert文の生成
                    '----------------------------------------------------
                    wStr = "insert into 分解ファイル("
                    wStr &= "  NENDO"
                    wStr &= " ,TUKI"
                    wStr &= " ,TUKI_S"
                    wStr &= " ,TCD"
                    wStr &= " ,HCD"
                    wStr &= " ,帳票CD"
                    wStr &= " ,被保CD"
                    wStr &= " ,内訳CD"
                    wStr &= " ,内訳NM"
                    wStr &= " ,事業NO"
                    wStr &= " ,事業CD"
                    wStr &= " ,支払義務"
                    wStr &= " ,支払済"
                    wStr &= " ,徴収金"
                    wStr &= ")"

                    wStr &= " values("
                    wStr &= " " & "'" & dr("tb1_NENDO") & "'"
                    wStr &= "," & "'" & dr("tb1_TUKI") & "'"
                    wStr &= "," & "'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    wStr &= "," & dr("tb1_TCD")
                    wStr &= "," & dr("tb1_HCD")
                    wStr &= "," & 7
                    wStr &= "," & gDIV
                    wStr &= "," & 13
                    wStr &= "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "移　送　費") & "'"
                    wStr &= "," & 0
                    wStr &= "," & 0
                    wStr &= "," & dr("tb1_T131")
                    wStr &= "," & dr("tb1_T132")
                    wStr &= "," & dr("tb1_T133")
                    wStr &= ");"
                    '----------------------------------------------------
                    'Insert実行
                    '----------------------------------------------------
                    _database.ExecuteSql(wStr, -1)

                Loop
            End If
            r = True
            Return r
        Catch ex As Exception
            Throw New Exception("高介合算分13 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    '---------------------------------------------------
    '高介合算分14
    '---------------------------------------------------
    Public Function 高介合算分14(gS_TUKI As String, gE_TUKI As String, gDIV As Integer, g内訳NM As String) As Boolean
        ' The last of the series reads T141 to T143 and writes them under 内訳CD 14. The month
        ' filter, the two-month TUKI_S shift, the per-row inserts and the error wrapping behave as
        ' in 高介合算分10.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        '----------------------------------------------------
        'Select文の生成
        '----------------------------------------------------
        Dim sSql As String = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.T141 as tb1_T141"
        sSql += ",tb1.T142 as tb1_T142"
        sSql += ",tb1.T143 as tb1_T143"
        sSql += " from 高介合算 as tb1"
        sSql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & CStr(gDIV) & ";"

        Try
            '----------------------------------------------------
            '該当データの読込
            '----------------------------------------------------
            dr = _database.ExecuteSql2(sSql, -1)
            If dr.HasRows = True Then
                '----------------------------------------------------
                '対象データあり
                '----------------------------------------------------
                Do While dr.Read
                    Dim wStr As String
                    '----------------------------------------------------
                    'Insert文の生成
                    '----------------------------------------------------
                    wStr = "insert into 分解ファイル("
                    wStr &= "  NENDO"
                    wStr &= " ,TUKI"
                    wStr &= " ,TUKI_S"
                    wStr &= " ,TCD"
                    wStr &= " ,HCD"
                    wStr &= " ,帳票CD"
                    wStr &= " ,被保CD"
                    wStr &= " ,内訳CD"
                    wStr &= " ,内訳NM"
                    wStr &= " ,事業NO"
                    wStr &= " ,事業CD"
                    wStr &= " ,支払義務"
                    wStr &= " ,支払済"
                    wStr &= " ,徴収金"
                    wStr &= ")"

                    wStr &= " values("
                    wStr &= " " & "'" & dr("tb1_NENDO") & "'"
                    wStr &= "," & "'" & dr("tb1_TUKI") & "'"
                    wStr &= "," & "'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    wStr &= "," & dr("tb1_TCD")
                    wStr &= "," & dr("tb1_HCD")
                    wStr &= "," & 7
                    wStr &= "," & gDIV
                    wStr &= "," & 14
                    wStr &= "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "訪問看護療養費") & "'"
                    wStr &= "," & 0
                    wStr &= "," & 0
                    wStr &= "," & dr("tb1_T141")
                    wStr &= "," & dr("tb1_T142")
                    wStr &= "," & dr("tb1_T143")
                    wStr &= ");"
                    '----------------------------------------------------
                    'Insert実行
                    '----------------------------------------------------
                    _database.ExecuteSql(wStr, -1)

                Loop
            End If
            r = True
            ' As in the other functions, True is the only value returned, and failures surface as
            ' the exception below, prefixed with 高介合算分14.
            Return r
        Catch ex As Exception
            Throw New Exception("高介合算分14 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function


End Class
