' These class members read and write an ODBC database by building SQL text through string
' concatenation. WriteCheckTableC stores four amounts in one ALL_WK row, updating it if present
' and inserting it otherwise. The Refer methods, Last and the Exist overloads run one-row lookups
' whose table, column and condition text come straight from the caller. GetWareki and GetSeireki
' convert dates using the GENGO and GENGO2 range tables, and ERRCD削 deletes GNERR rows with an
' empty ERRCD. Most methods share the _database connection, but Refer3 and Last open and close
' their own connection to "kokuho", and most rethrow failures wrapped with a short label prefix.
Imports System.Data.Odbc

Partial Public Class ClsKousin算出

    ''' <summary>
    ''' Works as an upsert: it runs the UPDATE first and sends the INSERT only when no row was
    ''' changed. On success it returns True; a database failure comes back as a wrapped exception
    ''' rather than a False result.
    ''' </summary>
    Public Function WriteCheckTableC(gN902 As Decimal, gN903 As Decimal, gN908 As Decimal, gN909 As Decimal) As Boolean
        WriteCheckTableC = False
        Dim strSQL As String = ""
        Dim strSQL2 As String = ""

        Try
            strSQL = "UPDATE ALL_WK SET "
            ' The Decimal arguments go in as unquoted numeric literals, in the same order as the
            ' SUUJI01 to SUUJI04 columns.
            strSQL = strSQL & "  SUUJI01 = " & gN902
            strSQL = strSQL & " ,SUUJI02 = " & gN903
            strSQL = strSQL & " ,SUUJI03 = " & gN908
            strSQL = strSQL & " ,SUUJI04 = " & gN909
            ' The key is NENDO as quoted text, TUKI NULL, numeric TCD and HCD, and DIV 0. The
            ' INSERT below writes the same five key values, so a later call finds and updates the
            ' row it created.
            strSQL = strSQL & " WHERE NENDO = '" & FiscalYear & "'"
            strSQL = strSQL & " AND   TUKI IS NULL"
            strSQL = strSQL & " AND   TCD = " & PrefectureCode
            strSQL = strSQL & " AND   HCD = " & InsurerNumber
            strSQL = strSQL & " AND   DIV = 0;"
            ' A return of 0 from ExecuteSql5 is taken to mean no key row matched. For example, the
            ' first call for a year inserts the row, and a second call with new amounts only
            ' overwrites SUUJI01 to SUUJI04. Running the UPDATE before the INSERT is what prevents
            ' duplicate key rows.
            If _database.ExecuteSql5(strSQL, -1) = 0 Then
                strSQL2 = "insert into ALL_WK("
                strSQL2 = strSQL2 & "  NENDO"
                strSQL2 = strSQL2 & " ,TUKI"
                strSQL2 = strSQL2 & " ,TCD"
                strSQL2 = strSQL2 & " ,HCD"
                strSQL2 = strSQL2 & " ,DIV"
                strSQL2 = strSQL2 & " ,SUUJI01"
                strSQL2 = strSQL2 & " ,SUUJI02"
                strSQL2 = strSQL2 & " ,SUUJI03"
                strSQL2 = strSQL2 & " ,SUUJI04"
                strSQL2 = strSQL2 & " ,SUUJI05"
                strSQL2 = strSQL2 & " ,SUUJI06"
                strSQL2 = strSQL2 & " ,SUUJI07"
                strSQL2 = strSQL2 & " ,SUUJI08"
                strSQL2 = strSQL2 & " ,SUUJI09"
                strSQL2 = strSQL2 & " ,SUUJI10"
                strSQL2 = strSQL2 & " ,SUUJI11"
                strSQL2 = strSQL2 & " ,SUUJI12"
                strSQL2 = strSQL2 & " ,SUUJI13"
                strSQL2 = strSQL2 & " ,SUUJI14"
                strSQL2 = strSQL2 & " ,SUUJI15"
                strSQL2 = strSQL2 & " ,SUUJI16"
                strSQL2 = strSQL2 & " ,SUUJI17"
                strSQL2 = strSQL2 & " ,SUUJI18"
                strSQL2 = strSQL2 & " ,SUUJI19"
                strSQL2 = strSQL2 & " ,SUUJI20"
                strSQL2 = strSQL2 & " ,SUUJI21"
                strSQL2 = strSQL2 & " ,SUUJI22"
                strSQL2 = strSQL2 & " ,SUUJI23"
                strSQL2 = strSQL2 & " ,SUUJI24"
                strSQL2 = strSQL2 & " ,SUUJI25"
                strSQL2 = strSQL2 & " ,SUUJI26"
                strSQL2 = strSQL2 & " ,SUUJI27"
                strSQL2 = strSQL2 & " ,SUUJI28"
                strSQL2 = strSQL2 & " ,SUUJI29"
                strSQL2 = strSQL2 & " ,SUUJI30"
                strSQL2 = strSQL2 & " ,MOJI01"
                strSQL2 = strSQL2 & " ,MOJI02"
                strSQL2 = strSQL2 & " ,MOJI03"
                strSQL2 = strSQL2 & " ,MOJI04"
                strSQL2 = strSQL2 & " ,MOJI05"
                strSQL2 = strSQL2 & " ,MOJI06"
                strSQL2 = strSQL2 & " ,MOJI07"
                strSQL2 = strSQL2 & " ,MOJI08"
                strSQL2 = strSQL2 & " ,MOJI09"
                strSQL2 = strSQL2 & " ,MOJI10"
                strSQL2 = strSQL2 & " ,MOJI11"
                strSQL2 = strSQL2 & " ,MOJI12"
                strSQL2 = strSQL2 & " ,MOJI13"
                strSQL2 = strSQL2 & " ,MOJI14"
                strSQL2 = strSQL2 & " ,MOJI15"
                strSQL2 = strSQL2 & " ,MOJI16"
                strSQL2 = strSQL2 & " ,MOJI17"
                strSQL2 = strSQL2 & " ,MOJI18"
                strSQL2 = strSQL2 & " ,MOJI19"
                strSQL2 = strSQL2 & " ,MOJI20"
                strSQL2 = strSQL2 & " ,MOJI21"
                strSQL2 = strSQL2 & " ,MOJI22"
                strSQL2 = strSQL2 & " ,MOJI23"
                strSQL2 = strSQL2 & " ,MOJI24"
                strSQL2 = strSQL2 & " ,MOJI25"
                strSQL2 = strSQL2 & " ,MOJI26"
                strSQL2 = strSQL2 & " ,MOJI27"
                strSQL2 = strSQL2 & " ,MOJI28"
                strSQL2 = strSQL2 & " ,MOJI29"
                strSQL2 = strSQL2 & " ,MOJI30"
                strSQL2 = strSQL2 & ")"
                strSQL2 = strSQL2 & " values("
                ' The values must stay in column-list order: five key values, 30 SUUJI values,
                ' then 30 MOJI values. A column added to the list needs a value at the same
                ' position.
                strSQL2 = strSQL2 & " '" & FiscalYear & "'"
                strSQL2 = strSQL2 & ",null"
                strSQL2 = strSQL2 & "," & PrefectureCode
                strSQL2 = strSQL2 & "," & InsurerNumber
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & gN902
                strSQL2 = strSQL2 & "," & gN903
                strSQL2 = strSQL2 & "," & gN908
                strSQL2 = strSQL2 & "," & gN909
                ' SUUJI05 through SUUJI30 (26 columns) start at zero.
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                strSQL2 = strSQL2 & "," & 0
                ' MOJI01 through MOJI30 (30 columns) start as empty strings, not NULL.
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ",''"
                strSQL2 = strSQL2 & ");"
                _database.ExecuteSql(strSQL2, -1)
            End If

            ' Reached only when the UPDATE, and the INSERT if one was needed, completed without
            ' throwing.
            WriteCheckTableC = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("ﾁｪｯｸ表C出 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Returns the first row's value of pItem as text, or a default when there is no row or the
    ''' value is NULL. Numeric results default to "0" and text results to "". Whether a result is
    ''' numeric comes from the operator test below, or otherwise from the column's schema type.
    ''' </summary>
    Public Function Refer(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As String
        ' データ取得
        Dim RefValue As String = ""
        Dim blnNum As Boolean = False
        Dim accessor As OdbcDataReader = Nothing
        Dim sqlStr As String = ""
        Dim sm As New DataTable
        Dim wType As String

        Dim Num_Flg As Boolean = False

        ' 演算 ?
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            blnNum = True
            Num_Flg = True
            pItem = pItem & " as item"
        End If
        sqlStr = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sqlStr = sqlStr & " Where " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' データタイプ取得
            If blnNum = False Then
                ' The schema is looked up only for a plain column, matching the lower-cased table
                ' and column names. If no schema row matches, Num_Flg stays False, so a missing
                ' value comes back as "" rather than "0".
                sm = _database.GetSchema(pTable.ToLower)
                Dim cnt As Integer
                For cnt = 0 To sm.Rows.Count - 1
                    If sm.Rows(cnt)("COLUMN_NAME").ToString = pItem.ToLower Then
                        wType = CStr(sm.Rows(cnt)("TYPE_NAME"))
                        ' Type names containing char, date or time are treated as text. Anything
                        ' else, such as integer or numeric types, counts as numeric for the NULL
                        ' and no-row defaults.
                        If wType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                                           wType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                                           wType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                                           wType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                                           wType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            Num_Flg = False
                        Else
                            Num_Flg = True
                        End If
                        Exit For
                    End If
                Next
            End If

            ' データアクセス
            accessor = _database.ExecuteSql2(sqlStr, -1)

            ' Only the first row is read; any further rows the condition matches are ignored.
            If accessor.HasRows Then
                accessor.Read()
                If blnNum Then
                    RefValue = GetValue(accessor, "item", Num_Flg)
                Else
                    ' The column is fetched by the pItem name, so pItem must match a column name
                    ' the reader returns.
                    RefValue = GetValue(accessor, pItem, Num_Flg)
                End If
            Else
                If Num_Flg Then
                    RefValue = "0"
                Else
                    RefValue = ""
                End If
            End If
            accessor.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        End Try

        Return RefValue
    End Function
    ''' <summary>
    ''' Same query shape as Refer, but it converts the first column of the first row to Decimal. No
    ''' row or a NULL value gives 0. A value CDec cannot convert raises an exception, rethrown with
    ''' the "Refer2" prefix.
    ''' </summary>
    Public Function Refer2(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' データ取得
        Dim RefValue As Decimal = 0
        Dim blnNum As Boolean = False
        Dim accessor As OdbcDataReader = Nothing
        Dim sqlStr As String = ""
        Dim sm As New DataTable

        ' 演算 ?
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            blnNum = True
            pItem = pItem & " as item"
        End If
        sqlStr = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sqlStr = sqlStr & " Where " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' データアクセス
            accessor = _database.ExecuteSql2(sqlStr, -1)

            If accessor.HasRows Then
                accessor.Read()
                ' The value is read by ordinal 0, so the "item" alias affects only the SQL text.
                If Not IsDBNull(accessor(0)) Then
                    RefValue = CDec(accessor(0))
                End If
            Else
            End If
            accessor.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        End Try

        Return RefValue
    End Function
    ''' <summary>
    ''' Sums pItem over the rows matching the condition on a separate "kokuho" connection. For
    ''' example, Refer3("T", "AMT", "Y=1") runs "SELECT sum(AMT) as item FROM T Where Y=1;". When no
    ''' rows match, SUM yields NULL, which becomes 0.
    ''' </summary>
    Public Function Refer3(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' データ取得
        Dim RefValue As Decimal = 0
        Dim accessor As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim sqlStr As String = ""
        Dim sm As New DataTable

        pItem = "sum(" & pItem & ")" & " as item"

        sqlStr = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sqlStr = sqlStr & " Where " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' The connection opens inside Try so a connect failure is wrapped too, and Finally
            ' still runs Disconnect.
            db.Connect("kokuho")
            ' データアクセス
            accessor = db.ExecuteSql2(sqlStr, -1)

            If accessor.HasRows Then
                accessor.Read()
                If Not IsDBNull(accessor(0)) Then
                    RefValue = CDec(accessor(0))
                Else
                    RefValue = 0
                End If
            Else
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            ' The reader stays Nothing if Connect or ExecuteSql2 threw, hence the check before
            ' Dispose.
            If accessor IsNot Nothing Then accessor.Dispose()
            db.Disconnect()
        End Try

        Return RefValue
    End Function

    ''' <summary>
    ''' Same as Refer3 but takes max instead of sum, returning the largest matching value, or 0 when
    ''' nothing matches or the maximum is NULL. Failures are wrapped with the "Refer3" label.
    ''' </summary>
    Public Function Last(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' データ取得
        Dim RefValue As Decimal = 0
        Dim accessor As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim sqlStr As String = ""
        Dim sm As New DataTable

        pItem = "max(" & pItem & ")" & " as item"

        sqlStr = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sqlStr = sqlStr & " Where " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            db.Connect("kokuho")
            ' データアクセス
            accessor = db.ExecuteSql2(sqlStr, -1)

            If accessor.HasRows Then
                accessor.Read()
                If Not IsDBNull(accessor(0)) Then
                    RefValue = CDec(accessor(0))
                End If
            Else
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If accessor IsNot Nothing Then accessor.Dispose()
            db.Disconnect()
        End Try

        Return RefValue
    End Function
    ''' <summary>
    ''' Only the value 1 tests for presence; any other pKbn, not just 0, behaves like 0 and returns
    ''' True when no row matches. pData is quoted, with each single quote doubled, so A'B is
    ''' compared as 'A''B'. pCond is appended after AND as raw SQL.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As String, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        '   存在ﾁｪｯｸ  pKbn 0:なければTrue / 1:あればTrue
        Exist = False
        Dim sqlStr As String = ""
        Dim accessor As OdbcDataReader = Nothing

        sqlStr = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            sqlStr = sqlStr & " AND " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' データアクセス
            accessor = _database.ExecuteSql2(sqlStr, -1)

            ' Only HasRows is checked; no row is read, so the selected column's content does not
            ' matter.
            If accessor.HasRows Then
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
            accessor.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Long overload: pData is compared as an unquoted numeric literal, and otherwise it behaves
    ''' like the String overload.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Long, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        '   存在ﾁｪｯｸ  pKbn 0:なければTrue / 1:あればTrue
        Exist = False
        Dim sqlStr As String = ""
        Dim accessor As OdbcDataReader = Nothing

        sqlStr = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sqlStr = sqlStr & " AND " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' データアクセス
            accessor = _database.ExecuteSql2(sqlStr, -1)

            If accessor.HasRows Then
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
            accessor.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Decimal overload: pData is written as an unquoted literal through Decimal's string
    ''' conversion, and otherwise it behaves like the String overload.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Decimal, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        '   存在ﾁｪｯｸ  pKbn 0:なければTrue / 1:あればTrue
        Exist = False
        Dim sqlStr As String = ""
        Dim accessor As OdbcDataReader = Nothing

        sqlStr = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sqlStr = sqlStr & " AND " & pCond
        End If
        sqlStr = sqlStr & ";"
        Try

            ' データアクセス
            accessor = _database.ExecuteSql2(sqlStr, -1)

            If accessor.HasRows Then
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
            accessor.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate. This compares as text, so
    ''' pDate must use the stored date layout with the year in its first four characters. It returns
    ''' the GENGO value, a space and the era year, or "" when no range matches.
    ''' </summary>
    Public Function GetWareki(pDate As String) As String
        GetWareki = ""
        Dim yy As String
        Dim accessor As OdbcDataReader = Nothing
        Dim sqlStr As String = ""

        sqlStr = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            accessor = _database.ExecuteSql2(sqlStr, -1)
            If accessor.HasRows Then
                accessor.Read()
                Dim gengo As String = CStr(accessor("GENGO"))

                yy = CStr(accessor("SDATE"))
                yy = yy.Substring(0, 4)
                ' The era year counts from 1 in the start year. For example, pDate year 2021 with
                ' SDATE year 2019 gives 2021 - 2019 + 1 = 3.
                yy = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(yy) + 1)
                GetWareki = gengo & " " & yy
            End If

            accessor.Dispose()
            Exit Function
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Converts an era-based date back to a Western year using the GENGO2 row whose text range
    ''' contains pDate. It returns "" when no range matches.
    ''' </summary>
    Public Function GetSeireki(pDate As String) As String
        GetSeireki = ""
        Dim yy As String
        Dim accessor As OdbcDataReader = Nothing
        Dim sqlStr As String = ""

        sqlStr = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            accessor = _database.ExecuteSql2(sqlStr, -1)
            If accessor.HasRows Then
                accessor.Read()
                yy = CStr(accessor("ADDNEN"))
                ' The first two characters of pDate are the era year, and ADDNEN is added to them
                ' before the rest of pDate is appended unchanged. For example, "05/04/01" with
                ' ADDNEN 100 becomes "105/04/01". A pDate shorter than two characters, or not
                ' starting with digits, raises an exception.
                yy = CStr(Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(yy))
                GetSeireki = yy & pDate.Substring(2)
            End If

            accessor.Dispose()
            Exit Function
        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Removes GNERR rows whose ERRCD equals the empty string; rows whose ERRCD is NULL do not
    ''' match = '' and are kept. It returns True once the delete has run.
    ''' </summary>
    Public Function ERRCD削() As Boolean
        Dim strSQL As String = ""
        ERRCD削 = False
        strSQL = "  Delete From GNERR as tb1 "
        strSQL = strSQL & " where tb1.ERRCD = '' "
        Try

            _database.ExecuteSql(strSQL, -1)

            ERRCD削 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Resolves the column by name through GetOrdinal, which throws if the name is not in the
    ''' result. A NULL value becomes "0" when pNum is set and "" otherwise. Any other value is
    ''' returned through its ToString conversion. Unlike the other methods, it does not wrap its
    ''' exceptions.
    ''' </summary>
    Public Function GetValue(ByVal myReader As System.Data.Odbc.OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        GetValue = ""
        Dim iOrdinal As Integer = 0
        iOrdinal = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(iOrdinal) Then
            If pNum Then
                GetValue = "0"
            Else
                GetValue = ""
            End If
        Else
            GetValue = myReader.GetValue(iOrdinal).ToString
        End If
    End Function

End Class
