' Deletes one fiscal year's rows from four form tables (様式Y11, 様式Y12, 様式Y21, 様式Y22) through an
' ODBC connection to the "kokuho" data source. Callers set PrefectureNumber and g削除年度, call Open,
' run the delete methods, then call Close. All methods share the single database object created
' with the instance. Each delete removes only rows whose prefecture and insurer pair matches a
' 保険者マスタ row, whose prefecture and year match the two fields, and whose DIV is not 2, 3 or 6.
Option Strict On
Option Explicit On

Partial Public Class ClsKousin更新

    Public PrefectureNumber As Integer
    Public InsurerNumber As Integer
    Public YearMonth As Date
    Public FiscalYear As Date
    Public Division As Integer
    ''' <summary>
    ''' Put into each DELETE in quotes through Visual Basic's Date-to-String conversion, so its text
    ''' follows the current culture's format.
    ''' </summary>
    Public g削除年度 As Date

    Private _checkKey As String
    Private _commonUtilities As New ClsCommon
    Private _database As New OdbcDatabase
    Private _isConnected As Boolean = False


    ''' <summary>
    ''' Returns True on success; any failure is rethrown with the method name as a prefix and the
    ''' original exception kept as the inner exception, so False is never returned.
    ''' </summary>
    Public Function Open() As Boolean

        Open = False

        Try

            _database.Connect("kokuho")
            ' Set only after Connect succeeds.
            _isConnected = True
            Open = True

        Catch ex As Exception

            Throw New Exception("Open " & ex.Message, ex)

        End Try

    End Function

    ''' <summary>
    ''' Disconnects and then disposes the database object. If Disconnect throws, Dispose is skipped
    ''' and _isConnected stays True.
    ''' </summary>
    Public Function Close() As Boolean

        Close = False

        Try

            _database.Disconnect()
            _database.Dispose()
            _isConnected = False
            Close = True

        Catch ex As Exception

            Throw New Exception("Close " & ex.Message, ex)

        End Try

    End Function

    ''' <summary>
    ''' Removes 様式Y11 rows for this prefecture and g削除年度. It returns True or throws, like the other
    ''' three deletes.
    ''' </summary>
    Public Function 変Y11削() As Boolean

        変Y11削 = False
        ' USING joins 保険者マスタ on prefecture and insurer, so rows with no matching master entry are
        ' kept even when the other conditions match.
        Dim sql As String = "" & _
            "  Delete From 様式Y11 as tb1 " & _
                            "  Using 保険者マスタ as tb2 " & _
                            " Where tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号" & _
                            "   and tb1.都道府県番号 =  " & PrefectureNumber & _
                            "   and   tb1.年度 =  '" & g削除年度 & "'" & _
                            "  and   tb1.DIV not in(2,3,6)  "

        Try

            _database.ExecuteSql(sql, -1)

            変Y11削 = True

        Catch ex As Exception

            Throw New Exception("変Y11削 " & ex.Message, ex)

        End Try

    End Function

    Public Function 変Y12削() As Boolean

        変Y12削 = False
        Dim sql As String = "" & _
            "  Delete From 様式Y12 as tb1 " & _
              "  Using 保険者マスタ as tb2 " & _
                            " Where tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号" & _
                            "   and tb1.都道府県番号 =  " & PrefectureNumber & _
                            "   and   tb1.年度 =  '" & g削除年度 & "'" & _
                            "  and   tb1.DIV not in(2,3,6)  "

        Try

            _database.ExecuteSql(sql, -1)

            変Y12削 = True

        Catch ex As Exception

            Throw New Exception("変Y12削 " & ex.Message, ex)

        End Try

    End Function

    Public Function 変Y21削() As Boolean

        変Y21削 = False
        Dim sql As String = "" & _
              "  Delete From 様式Y21 as tb1 " & _
                               "  Using 保険者マスタ as tb2 " & _
                            " Where tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号" & _
                            "   and tb1.都道府県番号 =  " & PrefectureNumber & _
                            "   and   tb1.年度 =  '" & g削除年度 & "'" & _
                            "  and   tb1.DIV not in(2,3,6)  "

        Try

            _database.ExecuteSql(sql, -1)

            変Y21削 = True

        Catch ex As Exception

            Throw New Exception("変Y21削 " & ex.Message, ex)

        End Try

    End Function

    Public Function 変Y22削() As Boolean

        変Y22削 = False
        Dim sql As String = "" & _
            "  Delete From 様式Y22 as tb1 " & _
                               "  Using 保険者マスタ as tb2 " & _
                            " Where tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号" & _
                            "   and tb1.都道府県番号 =  " & PrefectureNumber & _
                            "   and   tb1.年度 =  '" & g削除年度 & "'" & _
                            "  and   tb1.DIV not in(2,3,6)  "

        Try

            _database.ExecuteSql(sql, -1)

            変Y22削 = True

        Catch ex As Exception

            Throw New Exception("変Y22削 " & ex.Message, ex)

        End Try

    End Function

End Class
