' Copies monthly figures from two source tables into the 分解ファイル table, with one function per
' breakdown line. Each function selects the rows of 秋田療養費 or 秋田移送費 whose TUKI falls in the given
' range and whose TCD, HCD and DIV equal PrefectureNumber, InsurerNumber and gDIV. It then walks
' those rows with the reader returned by _database.ExecuteSql2 and issues one insert per row
' through _database.ExecuteSql while that reader is still open. The functions differ in the source
' and target amount columns, the fixed 帳票CD and 内訳CD codes, and the default label. Each function
' either returns True or throws an exception whose message starts with its own name.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

#Region "療養費"
    '--------------------------------------------------------
    '   療養費分（アンマ・マッサージ）
    '--------------------------------------------------------
    Public Function 療養費分04(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        ' Reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned
        ' a reader before disposing it.
        Dim Reader As OdbcDataReader = Nothing
        療養費分04 = False

        ' Every column is aliased with a tb1_ prefix, and the insert loop reads values back by
        ' these alias names, so renaming an alias here means changing the matching Reader.Item
        ' call.
        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.RK241 as tb1_RK241"
        SQL += ",tb1.RK242 as tb1_RK242"
        SQL += ",tb1.RK243 as tb1_RK243"
        SQL += ",tb1.RK244 as tb1_RK244"
        SQL += ",tb1.RK245 as tb1_RK245"
        SQL += " from 秋田療養費 as tb1"
        ' The filter pins the rows to one prefecture, one insurer and one division. TUKI is
        ' compared as quoted text with between, so both bounds are inclusive, and any single quote
        ' in a bound is doubled so it stays inside the literal. PrefectureNumber, InsurerNumber
        ' and gDIV are placed unquoted, as numbers.
        SQL += " " _
            & " where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & PrefectureNumber.ToString _
            & " and tb1.HCD = " & InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            Reader = _database.ExecuteSql2(SQL, -1)

            ' When no row matches, nothing is inserted and the function still returns True.
            If Reader.HasRows Then
                Do While Reader.Read
                    'SQL Inset 療養費04
                    Dim SQLWk As String
                    ' Values are matched to this column list by position, so the values below must
                    ' follow its order exactly, and adding a column means adding a value at the
                    ' same place.
                    SQLWk = "insert into 分解ファイル("
                    SQLWk += "  NENDO"
                    SQLWk += " ,TUKI"
                    SQLWk += " ,TUKI_S"
                    SQLWk += " ,TCD"
                    SQLWk += " ,HCD"
                    SQLWk += " ,帳票CD"
                    SQLWk += " ,被保CD"
                    SQLWk += " ,内訳CD"
                    SQLWk += " ,内訳NM"
                    SQLWk += " ,事業NO"
                    SQLWk += " ,事業CD"
                    SQLWk += " ,件数"
                    SQLWk += " ,費用額"
                    SQLWk += " ,保険者負担"
                    SQLWk += " ,一部負担"
                    SQLWk += " ,他法負担"
                    SQLWk += ")"
                    SQLWk += " values("
                    ' NENDO and TUKI are written as quoted text, exactly as read.
                    SQLWk &= " " & "'" & Reader.Item("tb1_NENDO") & "'"
                    SQLWk &= "," & "'" & Reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two months with DateAdd, which first converts the
                    ' read value to a date: a March month gives January, and January gives
                    ' November of the year before. The resulting Date becomes text through
                    ' concatenation, so its format follows the current culture. A TUKI that cannot
                    ' be read as a date throws here and ends the run through the Catch below.
                    SQLWk += "," & "'" & DateAdd("m", -2, Reader.Item("tb1_TUKI")) & "'"
                    SQLWk &= "," & Reader.Item("tb1_TCD")
                    SQLWk &= "," & Reader.Item("tb1_HCD")
                    ' 帳票CD 3 marks rows taken from the 療養費 table, while 移送費分00 writes 4 instead.
                    SQLWk += "," & 3 '帳票CD
                    ' The division passed in fills 被保CD, so each inserted row carries the same DIV
                    ' value used in the filter.
                    SQLWk += "," & gDIV
                    ' 内訳CD 4 identifies this breakdown, and the sibling functions use 5, 6, 7 and
                    ' 0, so each source line lands under its own code.
                    SQLWk += "," & 4 '内訳CD
                    ' An empty g内訳NM falls back to the fixed label, and so does Nothing, because
                    ' VB compares Nothing equal to an empty string; a supplied name has its quotes
                    ' doubled.
                    SQLWk += "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　アンマ・マッサージ") & "'"
                    ' 事業NO and 事業CD are written as 0 for every row in all five functions.
                    SQLWk += "," & 0 '事業NO
                    SQLWk += "," & 0 '事業CD
                    ' RK241 to RK245 fill 件数, 費用額, 保険者負担, 一部負担 and 他法負担 in that order and are
                    ' placed unquoted, so the insert expects numeric values.
                    SQLWk &= "," & Reader.Item("tb1_RK241")
                    SQLWk &= "," & Reader.Item("tb1_RK242")
                    SQLWk &= "," & Reader.Item("tb1_RK243")
                    SQLWk &= "," & Reader.Item("tb1_RK244")
                    SQLWk &= "," & Reader.Item("tb1_RK245")
                    SQLWk += ");"
                    ' Each row is inserted as soon as it is read, and this function does not
                    ' remove rows already inserted if a later row fails.
                    Call _database.ExecuteSql(SQLWk, -1)
                Loop
            End If
            療養費分04 = True
        Catch ex As Exception
            ' Any failure, whether in the select, a date conversion or an insert, is rethrown with
            ' the function name prefixed and the original kept as the inner exception, so a caller
            ' never sees False returned.
            Throw New Exception("療養費分04 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or throws.
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    '--------------------------------------------------------
    '   療養費分（ハリ・キュウ）
    '--------------------------------------------------------
    Public Function 療養費分05(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        療養費分05 = False

        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' RK251 to RK255 feed the same five amount columns as in 療養費分04; only the source column
        ' group, 内訳CD and default label differ.
        SQL += ",tb1.RK251 as tb1_RK251"
        SQL += ",tb1.RK252 as tb1_RK252"
        SQL += ",tb1.RK253 as tb1_RK253"
        SQL += ",tb1.RK254 as tb1_RK254"
        SQL += ",tb1.RK255 as tb1_RK255"
        SQL += " from 秋田療養費 as tb1"
        SQL += " " _
            & " where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & PrefectureNumber.ToString _
            & " and tb1.HCD = " & InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            Reader = _database.ExecuteSql2(SQL, -1)

            If Reader.HasRows Then
                Do While Reader.Read
                    'SQL Inset 療養費05
                    Dim SQLWk As String
                    SQLWk = "insert into 分解ファイル("
                    SQLWk += "  NENDO"
                    SQLWk += " ,TUKI"
                    SQLWk += " ,TUKI_S"
                    SQLWk += " ,TCD"
                    SQLWk += " ,HCD"
                    SQLWk += " ,帳票CD"
                    SQLWk += " ,被保CD"
                    SQLWk += " ,内訳CD"
                    SQLWk += " ,内訳NM"
                    SQLWk += " ,事業NO"
                    SQLWk += " ,事業CD"
                    SQLWk += " ,件数"
                    SQLWk += " ,費用額"
                    SQLWk += " ,保険者負担"
                    SQLWk += " ,一部負担"
                    SQLWk += " ,他法負担"
                    SQLWk += ")"
                    SQLWk += " values("
                    SQLWk &= " " & "'" & Reader.Item("tb1_NENDO") & "'"
                    SQLWk &= "," & "'" & Reader.Item("tb1_TUKI") & "'"
                    ' Same two-month shift as in 療養費分04, with the same culture-dependent text and
                    ' the same failure on a TUKI that is not a date.
                    SQLWk += "," & "'" & DateAdd("m", -2, Reader.Item("tb1_TUKI")) & "'"
                    SQLWk &= "," & Reader.Item("tb1_TCD")
                    SQLWk &= "," & Reader.Item("tb1_HCD")
                    SQLWk += "," & 3 '帳票CD
                    SQLWk += "," & gDIV
                    ' 内訳CD 5 with the ハリ・キュウ default label keeps these rows apart from the 療養費分04
                    ' rows that share 帳票CD 3.
                    SQLWk += "," & 5 '内訳CD
                    SQLWk += "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　ハリ・キュウ") & "'"
                    SQLWk += "," & 0 '事業NO
                    SQLWk += "," & 0 '事業CD
                    SQLWk &= "," & Reader.Item("tb1_RK251")
                    SQLWk &= "," & Reader.Item("tb1_RK252")
                    SQLWk &= "," & Reader.Item("tb1_RK253")
                    SQLWk &= "," & Reader.Item("tb1_RK254")
                    SQLWk &= "," & Reader.Item("tb1_RK255")
                    SQLWk += ");"
                    Call _database.ExecuteSql(SQLWk, -1)
                Loop
            End If
            療養費分05 = True
        Catch ex As Exception
            ' The failure is wrapped under this function's name, so the message shows which
            ' breakdown stopped the run.
            Throw New Exception("療養費分05 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    '--------------------------------------------------------
    '   療養費分（その他）
    '--------------------------------------------------------
    Public Function 療養費分06(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        療養費分06 = False

        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' RK261 to RK265 fill 件数 through 他法負担 in the same positional order used by the two
        ' functions above.
        SQL += ",tb1.RK261 as tb1_RK261"
        SQL += ",tb1.RK262 as tb1_RK262"
        SQL += ",tb1.RK263 as tb1_RK263"
        SQL += ",tb1.RK264 as tb1_RK264"
        SQL += ",tb1.RK265 as tb1_RK265"
        SQL += " from 秋田療養費 as tb1"
        SQL += " " _
            & " where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & PrefectureNumber.ToString _
            & " and tb1.HCD = " & InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            Reader = _database.ExecuteSql2(SQL, -1)

            If Reader.HasRows Then
                Do While Reader.Read
                    'SQL Inset 療養費06
                    Dim SQLWk As String
                    SQLWk = "insert into 分解ファイル("
                    SQLWk += "  NENDO"
                    SQLWk += " ,TUKI"
                    SQLWk += " ,TUKI_S"
                    SQLWk += " ,TCD"
                    SQLWk += " ,HCD"
                    SQLWk += " ,帳票CD"
                    SQLWk += " ,被保CD"
                    SQLWk += " ,内訳CD"
                    SQLWk += " ,内訳NM"
                    SQLWk += " ,事業NO"
                    SQLWk += " ,事業CD"
                    SQLWk += " ,件数"
                    SQLWk += " ,費用額"
                    SQLWk += " ,保険者負担"
                    SQLWk += " ,一部負担"
                    SQLWk += " ,他法負担"
                    SQLWk += ")"
                    SQLWk += " values("
                    SQLWk &= " " & "'" & Reader.Item("tb1_NENDO") & "'"
                    SQLWk &= "," & "'" & Reader.Item("tb1_TUKI") & "'"
                    SQLWk += "," & "'" & DateAdd("m", -2, Reader.Item("tb1_TUKI")) & "'"
                    SQLWk &= "," & Reader.Item("tb1_TCD")
                    SQLWk &= "," & Reader.Item("tb1_HCD")
                    SQLWk += "," & 3 '帳票CD
                    SQLWk += "," & gDIV
                    ' 内訳CD 6 with the その他 default label separates this group from codes 4 and 5
                    ' under the same 帳票CD 3.
                    SQLWk += "," & 6 '内訳CD
                    SQLWk += "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療養費　－　その他") & "'"
                    SQLWk += "," & 0 '事業NO
                    SQLWk += "," & 0 '事業CD
                    SQLWk &= "," & Reader.Item("tb1_RK261")
                    SQLWk &= "," & Reader.Item("tb1_RK262")
                    SQLWk &= "," & Reader.Item("tb1_RK263")
                    SQLWk &= "," & Reader.Item("tb1_RK264")
                    SQLWk &= "," & Reader.Item("tb1_RK265")
                    SQLWk += ");"
                    Call _database.ExecuteSql(SQLWk, -1)
                Loop
            End If
            療養費分06 = True
        Catch ex As Exception
            ' Wrapped the same way as the other breakdowns, with this function's name prefixed and
            ' the cause kept as the inner exception.
            Throw New Exception("療養費分06 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
    '--------------------------------------------------------
    '   出納計算書単月支出額
    '--------------------------------------------------------
    Public Function 療養費分07(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        療養費分07 = False

        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' Only the single RK301 amount is read for each row, unlike the five-column groups of the
        ' other functions.
        SQL += ",tb1.RK301 as tb1_RK301"
        SQL += " from 秋田療養費 as tb1"
        SQL += " " _
            & " where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & PrefectureNumber.ToString _
            & " and tb1.HCD = " & InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            Reader = _database.ExecuteSql2(SQL, -1)

            If Reader.HasRows Then
                Do While Reader.Read
                    'SQL Inset 療養費07
                    Dim SQLWk As String
                    SQLWk = "insert into 分解ファイル("
                    SQLWk += "  NENDO"
                    SQLWk += " ,TUKI"
                    SQLWk += " ,TUKI_S"
                    SQLWk += " ,TCD"
                    SQLWk += " ,HCD"
                    SQLWk += " ,帳票CD"
                    SQLWk += " ,被保CD"
                    SQLWk += " ,内訳CD"
                    SQLWk += " ,内訳NM"
                    SQLWk += " ,事業NO"
                    SQLWk += " ,事業CD"
                    ' This breakdown fills 出納額 alone; 件数 and the other amount columns are left out
                    ' of the column list, so the values below stop after 事業CD and one amount.
                    SQLWk += " ,出納額"
                    SQLWk += ")"
                    SQLWk += " values("
                    SQLWk &= " " & "'" & Reader.Item("tb1_NENDO") & "'"
                    SQLWk &= "," & "'" & Reader.Item("tb1_TUKI") & "'"
                    SQLWk += "," & "'" & DateAdd("m", -2, Reader.Item("tb1_TUKI")) & "'"
                    SQLWk &= "," & Reader.Item("tb1_TCD")
                    SQLWk &= "," & Reader.Item("tb1_HCD")
                    SQLWk += "," & 3 '帳票CD
                    SQLWk += "," & gDIV
                    ' 内訳CD 7 places the cash-book single-month expenditure after the three 療養費
                    ' breakdowns under 帳票CD 3.
                    SQLWk += "," & 7 '内訳CD
                    SQLWk += "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "出納計算書単月支出額") & "'"
                    SQLWk += "," & 0 '事業NO
                    SQLWk += "," & 0 '事業CD
                    ' RK301 is placed unquoted into 出納額, the last entry in the column list.
                    SQLWk &= "," & Reader.Item("tb1_RK301")
                    SQLWk += ");"
                    Call _database.ExecuteSql(SQLWk, -1)
                Loop
            End If
            療養費分07 = True
        Catch ex As Exception
            ' A failure here is reported with the 療養費分07 prefix and the original exception kept
            ' inside it.
            Throw New Exception("療養費分07 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
#End Region

#Region "移送費"
    '--------------------------------------------------------
    '   移送費
    '--------------------------------------------------------
    Public Function 移送費分00(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim Reader As OdbcDataReader = Nothing
        移送費分00 = False

        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.IK31 as tb1_IK31"
        SQL += ",tb1.IK32 as tb1_IK32"
        SQL += ",tb1.IK33 as tb1_IK33"
        SQL += ",tb1.IK34 as tb1_IK34"
        SQL += ",tb1.IK35 as tb1_IK35"
        ' Reads from 秋田移送費 instead, taking its IK31 to IK35 columns under the same TUKI, TCD, HCD
        ' and DIV filter as the 療養費 functions.
        SQL += " from 秋田移送費 as tb1"
        SQL += " " _
            & " where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'" _
            & " and tb1.TCD = " & PrefectureNumber.ToString _
            & " and tb1.HCD = " & InsurerNumber.ToString _
            & " and tb1.DIV = " & gDIV _
            & ";"

        Try
            Reader = _database.ExecuteSql2(SQL, -1)

            If Reader.HasRows Then
                Do While Reader.Read
                    'SQL Inset 移送費00
                    Dim SQLWk As String
                    SQLWk = "insert into 分解ファイル("
                    SQLWk += "  NENDO"
                    SQLWk += " ,TUKI"
                    SQLWk += " ,TUKI_S"
                    SQLWk += " ,TCD"
                    SQLWk += " ,HCD"
                    SQLWk += " ,帳票CD"
                    SQLWk += " ,被保CD"
                    SQLWk += " ,内訳CD"
                    SQLWk += " ,内訳NM"
                    SQLWk += " ,事業NO"
                    SQLWk += " ,事業CD"
                    SQLWk += " ,件数"
                    SQLWk += " ,費用額"
                    SQLWk += " ,保険者負担"
                    SQLWk += " ,一部負担"
                    SQLWk += " ,他法負担"
                    SQLWk += ")"
                    SQLWk += " values("
                    SQLWk &= " " & "'" & Reader.Item("tb1_NENDO") & "'"
                    SQLWk &= "," & "'" & Reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S is again TUKI less two months, so 移送費 rows line up with the 療養費 rows
                    ' on the same shifted month.
                    SQLWk += "," & "'" & DateAdd("m", -2, Reader.Item("tb1_TUKI")) & "'"
                    SQLWk &= "," & Reader.Item("tb1_TCD")
                    SQLWk &= "," & Reader.Item("tb1_HCD")
                    ' 帳票CD 4 separates 移送費 rows from the 療養費 rows under 3, and 内訳CD 0 is the only
                    ' breakdown this function writes.
                    SQLWk += "," & 4 '帳票CD
                    SQLWk += "," & gDIV
                    SQLWk += "," & 0 '内訳CD
                    SQLWk += "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "移　送　費") & "'"
                    SQLWk += "," & 0 '事業NO
                    SQLWk += "," & 0 '事業CD
                    ' IK31 to IK35 map by position onto 件数, 費用額, 保険者負担, 一部負担 and 他法負担, matching
                    ' the column list above.
                    SQLWk &= "," & Reader.Item("tb1_IK31")
                    SQLWk &= "," & Reader.Item("tb1_IK32")
                    SQLWk &= "," & Reader.Item("tb1_IK33")
                    SQLWk &= "," & Reader.Item("tb1_IK34")
                    SQLWk &= "," & Reader.Item("tb1_IK35")
                    SQLWk += ");"
                    Call _database.ExecuteSql(SQLWk, -1)
                Loop
            End If
            移送費分00 = True
        Catch ex As Exception
            ' The exception is rethrown with the 移送費分00 prefix and the original kept as its inner
            ' exception.
            Throw New Exception("移送費分00 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success and failure paths.
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
    End Function
#End Region

End Class
