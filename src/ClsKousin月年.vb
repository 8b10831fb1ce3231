' Reads and rewrites rows of 小区分M through ODBC, and provides lookup helpers that build SQL text by
' concatenation and return a single scalar. 小区分更 walks selected 小区分M rows and maps each 小区分 to a
' number from 1 to 9. It fetches a name for that number from 地単事業設定 through Refer and writes it
' back into 区分名; Refer uses GetValue to turn the column it reads into a string. Most helpers use
' the shared late-bound _database object, while Refer3 and Last create and disconnect their own
' OdbcDatabase. Every method except GetValue rethrows failures wrapped with its own name as a
' message prefix.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web


Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Used only by 小区分更, as the TCD value in the 地単事業設定 lookup, where it is quoted as text; it
    ''' must be set before that method runs.
    ''' </summary>
    Public PrefectureCode As Integer
    ''' <summary>
    ''' Used only by 小区分更, as the quoted HCD value in the 地単事業設定 lookup; it must be set before that
    ''' method runs.
    ''' </summary>
    Public InsurerNumber As Integer
    ''' <summary>
    ''' Concatenated into the NENDO condition, so VB's default Date-to-String conversion decides the
    ''' text that is compared against NENDO.
    ''' </summary>
    Public FiscalYear As Date
    ''' <summary>
    ''' Declared As Object, so ExecuteSql, ExecuteSql2 and GetSchema are resolved at run time; it
    ''' must hold a usable object before 小区分更, Refer, Refer2, Exist, GetWareki, GetSeireki or ERRCD削
    ''' is called.
    ''' </summary>
    Private _database As Object

    '**********************************************************************
    '処 理 名：小区分更新
    '関 数 名：小区分更
    '引    数：なし
    '戻 り 値：True:正常終了、False:異常終了
    '処理説明：小区分M
    '**********************************************************************
    Public Function 小区分更() As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String

        小区分更 = False

        strSQL = "select "
        strSQL = strSQL & " tb1.大区分 as tb1_大区分"
        strSQL = strSQL & ",tb1.中小区分 as tb1_中小区分"
        strSQL = strSQL & ",tb1.小区分 as tb1_小区分"
        strSQL = strSQL & ",tb1.区分名 as tb1_区分名"
        strSQL = strSQL & " from 小区分M as tb1"
        ' Selects only the five 大区分/小区分 ranges that the mapping below handles; each range spans
        ' nine values, which is why each one maps onto 1 through 9.
        strSQL = strSQL & " where (tb1.大区分 = 1   and   tb1.小区分 between 06 and 14)" _
                        & "  or  (tb1.大区分 = 1   and   tb1.小区分 between 16 and 24)" _
                        & "  or  (tb1.大区分 = 2   and   tb1.小区分 between 01 and 09)" _
                        & "  or  (tb1.大区分 = 5   and   tb1.小区分 between 02 and 10)" _
                        & "  or  (tb1.大区分 = 7   and   tb1.小区分 between 02 and 10) "

        Try
            reader = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is updated, and the function still returns True.
            If reader.HasRows Then
                'データを読み込む
                While reader.Read()
                    ' Maps the row's 小区分 to its position within its range. For 大区分 1 with 6..14,
                    ' it subtracts 5 (6 gives 1, 14 gives 9). For 大区分 1 with 16..24, it subtracts
                    ' 15 (16 gives 1). For 大区分 2, values 1..9 are kept as they are. For 大区分 5 or 7
                    ' with 2..10, it subtracts 1 (10 gives 9).
                    Dim str小区分 As Decimal = reader("tb1_小区分")
                    '小区分付け替え
                    str小区分 = If(reader("tb1_大区分") = 1 And reader("tb1_小区分") >= "06" And reader("tb1_小区分") <= "14", reader("tb1_小区分") - 5, _
                                    If(reader("tb1_大区分") = 1 And reader("tb1_小区分") >= "16" And reader("tb1_小区分") <= "24", reader("tb1_小区分") - 15, _
                                        If(reader("tb1_大区分") = 2 And reader("tb1_小区分") >= "01" And reader("tb1_小区分") <= "09", reader("tb1_小区分"), _
                                           If(reader("tb1_大区分") >= 5 And reader("tb1_大区分") <= 7 And reader("tb1_小区分") >= "02" And reader("tb1_小区分") <= "10", reader("tb1_小区分") - 1, ""))))

                    ' Built once per row read, so each 小区分M row takes its 区分名 from the 地単事業設定
                    ' entry whose NO is the mapped number for the set fiscal year, prefecture and
                    ' insurer. If no entry matches, Refer returns an empty string, or "0" if 事業名
                    ' is typed as numeric, and that value is written as it stands.
                    strSQL = "UPDATE 小区分M SET "
                    '  小区分更新
                    strSQL = strSQL & " 区分名 =  '" & Replace(Refer("地単事業設定", "事業名", "NO = '" & str小区分 & "' And NENDO = '" & FiscalYear & "' And TCD = '" & PrefectureCode & "' And HCD = '" & InsurerNumber & "'"), "'", "''") & "'"

                    ' Targets the row by the three key columns read above, using the original 小区分
                    ' rather than the mapped one; these numeric values go in unquoted.
                    strSQL = strSQL + " where 大区分=" & reader("tb1_大区分") & " and 中小区分=" & reader("tb1_中小区分") & " and 小区分=" & reader("tb1_小区分") & ";"

                    ' Runs while the reader over 小区分M is still open, so each selected row costs
                    ' one Refer query plus one update.
                    _database.ExecuteSql(strSQL)
                End While
            End If
            小区分更 = True

        Catch ex As Exception
            Throw New Exception("小区分更 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function
    '**********************************************************************
    '処理名：テーブルから項目を参照する(文字列で返す)
    '関数名：Refer
    '引数  ：pTable : テーブル名
    '      ：pItem  : 項目名
    '      ：pCond  : 抽出条件(省略可)
    '戻り値：参照した項目の値
    '**********************************************************************
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, _
                          Optional ByVal pCond As String = "", _
                          Optional ByVal pDsn As String = "") As String

        Dim strRefer As String = ""
        Dim blnOdbc As Boolean = False

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        Dim dt As New DataTable
        Dim strType As String
        Dim blnNum As Boolean = False

        '2016.11.03 add
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or _
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            ' An item containing an arithmetic operator is treated as a numeric expression. It is
            ' aliased as item so that GetValue can find it by name, and the schema lookup is
            ' skipped because no column carries that name. A plain column name that contains a
            ' hyphen also takes this path.
            blnOdbc = True
            blnNum = True
            pItem = pItem & " as item"
        End If

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSQL = strSQL & " Where " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            If blnOdbc <> True Then
                'カラムのデータ型を取り出す
                dt = _database.GetSchema(pTable.ToLower())
                ' Looks for the column whose COLUMN_NAME equals the lower-cased item exactly. If
                ' the schema reports names in another case, nothing matches; with no match blnNum
                ' stays False and the result is treated as text.
                For i As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(i)("COLUMN_NAME").ToString = pItem.ToLower Then
                        strType = dt.Rows(i)("TYPE_NAME")
                        ' Character, date and time type names mark the value as text, and any
                        ' other type counts as numeric; this choice decides what an empty result
                        ' or a NULL returns.
                        If strType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or _
                               strType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or _
                               strType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or _
                               strType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or _
                               strType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            blnNum = False
                        Else
                            blnNum = True
                        End If
                        Exit For
                    End If
                Next
            End If

            '指定されたSELECT文を実行する
            reader = _database.ExecuteSql2(strSQL)

            ' Only the first row is read; any further rows are ignored.
            If reader.HasRows Then
                reader.Read()
                If blnOdbc Then
                    strRefer = GetValue(reader, "item", blnNum)  '2016.11.03 add
                Else
                    strRefer = GetValue(reader, pItem, blnNum)
                End If
            Else
                ' No rows gives "0" for numeric items and an empty string otherwise, matching how
                ' GetValue handles NULL.
                If blnNum = True Then
                    strRefer = "0"
                Else
                    strRefer = ""
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)

        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Refer = strRefer

    End Function
    ''' <summary>
    ''' Builds its query the same way as Refer but skips the schema and returns column 0 of the
    ''' first row as a Decimal; no rows or a NULL give 0. The alias has no effect on the result
    ''' because the value is read by position.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, _
                           Optional ByVal pCond As String = "", _
                           Optional ByVal pDsn As String = "") As Decimal

        Dim decRefer As Decimal = 0

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        Dim dt As New DataTable
        Dim strType As String

        '2016.11.03 add
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or _
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSQL = strSQL & " Where " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            '指定されたSELECT文を実行する
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows Then
                reader.Read()
                If Not IsDBNull(reader(0)) Then
                    ' A value that cannot convert to Decimal raises an error, which is rethrown
                    ' with the Refer2 prefix.
                    decRefer = reader(0)
                End If
            End If


        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)

        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Refer2 = decRefer

    End Function
    ''' <summary>
    ''' Returns the sum of pItem over the rows matching pCond, using its own OdbcDatabase instance
    ''' rather than _database. A sum over no rows yields NULL, which becomes 0.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String, ByVal pItem As String, _
                           Optional ByVal pCond As String = "", _
                           Optional ByVal pDsn As String = "") As Decimal

        Dim decRefer As Decimal = 0

        Dim reader As OdbcDataReader = Nothing
        Dim db As OdbcDatabase = New OdbcDatabase
        Dim strSQL As String = ""

        Dim dt As New DataTable
        Dim strType As String

        pItem = "sum(" + pItem + ")" & " as item"

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSQL = strSQL & " Where " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            '指定されたSELECT文を実行する
            reader = db.ExecuteSql2(strSQL, -1)
            If reader.HasRows Then
                reader.Read()
                If Not IsDBNull(reader(0)) Then
                    decRefer = reader(0)
                Else
                    decRefer = 0
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)

        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            ' Runs whether the query succeeded or failed, after the reader has been disposed.
            db.Disconnect()
        End Try

        Refer3 = decRefer

    End Function
    ''' <summary>
    ''' Returns the maximum of pItem over the matching rows, or 0 when none match or the maximum is
    ''' NULL. It connects a fresh OdbcDatabase to kokuho for this single query.
    ''' </summary>
    Public Function Last(ByVal pTable As String, ByVal pItem As String, _
                         Optional ByVal pCond As String = "", _
                         Optional ByVal pDsn As String = "") As Decimal

        Dim decRefer As Decimal = 0

        Dim reader As OdbcDataReader = Nothing
        Dim db As OdbcDatabase = New OdbcDatabase
        Dim strSQL As String = ""

        Dim dt As New DataTable
        Dim strType As String

        pItem = "max(" + pItem + ")" & " as item"

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSQL = strSQL & " Where " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            db.Connect("kokuho")
            '指定されたSELECT文を実行する
            reader = db.ExecuteSql2(strSQL, -1)

            If reader.HasRows Then
                reader.Read()
                If Not IsDBNull(reader(0)) Then
                    decRefer = reader(0)
                End If
            End If


        Catch ex As Exception
            Throw New Exception("Last " & ex.Message, ex)

        Finally
            db.Disconnect()
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Last = decRefer

    End Function
    '**********************************************************************
    '処理名：テーブルに指定した値が存在するかをチェックする
    '関数名：Exist
    '引数  ：pKbn : 1-存在する場合にTrue 2-存在しない場合にTrue
    '      ：pData : 存在をチェックしたい値
    '      ：pTable : テーブル名
    '      ：pItem  : 項目名
    '      ：pCond  : 抽出条件(省略可)
    '戻り値：存在する場合 True、それ以外 False
    '**********************************************************************
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, _
                          ByVal pTable As String, ByVal pItem As String, _
                          Optional ByVal pCond As String = "") As Boolean

        ' With pKbn 1, returns True when at least one row matches; any other pKbn inverts this and
        ' returns True only when no row matches.
        Exist = False

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        strSQL = strSQL & " Where " & pItem
        ' Quotes the value as text and doubles any embedded single quote, so the literal stays
        ' intact for string columns.
        strSQL = strSQL & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            strSQL = strSQL & " AND " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            reader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' Works like the String overload, but the number is concatenated without quotes, for numeric
    ''' columns.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, _
                          ByVal pTable As String, ByVal pItem As String, _
                          Optional ByVal pCond As String = "") As Boolean

        Exist = False

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        strSQL = strSQL & " Where " & pItem
        strSQL = strSQL & " = " & pData
        If pCond <> "" Then
            strSQL = strSQL & " AND " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            reader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' Decimal overload; the value goes in unquoted, using VB's string conversion of the Decimal.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, _
                          ByVal pTable As String, ByVal pItem As String, _
                          Optional ByVal pCond As String = "") As Boolean

        Exist = False

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        'SQL文の設定
        strSQL = "SELECT " & pItem & " FROM " & pTable
        strSQL = strSQL & " Where " & pItem
        strSQL = strSQL & " = " & pData
        If pCond <> "" Then
            strSQL = strSQL & " AND " & pCond
        End If
        strSQL = strSQL & ";"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            reader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' Finds the GENGO row whose SDATE..EDATE range contains pDate by string comparison, so pDate
    ''' must use the same sortable text format as those columns and must start with a four-digit
    ''' year. Returns an empty string when no row matches.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String

        GetWareki = ""

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strYear As String

        'SQL文の設定
        strSQL = "SELECT * FROM GENGO"
        strSQL = strSQL & " Where SDATE <= '" & Replace(pDate, "'", "''") & "'"
        strSQL = strSQL & " AND EDATE >= '" & Replace(pDate, "'", "''") & "'"
        strSQL = strSQL & ";"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                reader.Read()
                Dim strGengo As String = reader("GENGO")
                strYear = reader("SDATE")
                strYear = strYear.Substring(0, 4)
                ' Computes the era year as pDate's year minus the SDATE year plus 1; a year that
                ' is 5 later than SDATE's gives GENGO followed by " 6".
                strYear = Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(strYear) + 1
                GetWareki = strGengo & " " & strYear
            End If

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Finds the GENGO2 row whose range contains pDate using the same string test, and returns an
    ''' empty string when none matches.
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String

        GetSeireki = ""

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strYear As String

        'SQL文の設定
        strSQL = "SELECT * FROM GENGO2"
        strSQL = strSQL & " Where SDATE <= '" & Replace(pDate, "'", "''") & "'"
        strSQL = strSQL & " AND EDATE >= '" & Replace(pDate, "'", "''") & "'"
        strSQL = strSQL & ";"

        Try
            reader = _database.ExecuteSql2(strSQL)

            If reader.HasRows = True Then
                reader.Read()
                strYear = reader("ADDNEN")
                ' Adds ADDNEN to the two-digit number at the start of pDate and keeps the rest of
                ' pDate unchanged; a pDate starting "05" with ADDNEN 30 becomes "35" followed by
                ' pDate from its third character onward.
                strYear = Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(strYear)
                GetSeireki = strYear & pDate.Substring(2)
            End If

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Removes the GNERR rows matched by the ERRCD condition, and returns True once the delete runs
    ''' without error, however many rows it removed.
    ''' </summary>
    Public Function ERRCD削() As Boolean

        ERRCD削 = False

        Dim strSQL As String
        strSQL = "  Delete From GNERR as tb1 "
        strSQL = strSQL & " where tb1.ERRCD = '' "
        Try
            _database.ExecuteSql(strSQL)

            ERRCD削 = True

        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally

        End Try

    End Function
    '**********************************************************************
    '処理名：フィールドの値に対応する文字列を返す
    '関数名：GetValue
    '引数  ：myReader : OdbcDataReader
    '      ：strName  : フィールド名
    '      ：pNum: 数値の場合、True; それ以外の場合、False
    '戻り値：フィールドの値に対応する文字列
    '      ：NULLの場合、数値は"0"、それ以外は空文字列を返す
    '**********************************************************************
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, _
                             ByVal pNum As Boolean) As String

        GetValue = ""

        Dim intIndex As Integer = 0

        ' Resolves the column by name, which is why Refer passes "item" for aliased expressions;
        ' an unknown name throws from the reader, and this method does not wrap that error.
        intIndex = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(intIndex) Then
            If pNum Then
                GetValue = "0"
            Else
                GetValue = ""
            End If
        Else
            ' Non-NULL values use the value's own ToString, so numbers and dates come out in their
            ' default formatting.
            GetValue = myReader.GetValue(intIndex).ToString
        End If

    End Function
End Class
