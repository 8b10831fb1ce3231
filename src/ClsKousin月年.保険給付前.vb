' Rebuilds the 保険給付 rows for the current YearMonth, PrefectureCode, InsurerNumber and the given
' gDIV. It first deletes any existing rows for that key, then reads the matching 保険者マスタ rows and
' inserts one fresh row per match. Returns True when the inserts finish and wraps any failure in a
' new exception.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin月年

#Region "制度間調整"
    ''' <summary>
    ''' 保険給付前
    ''' </summary>
    Public Function 保険給付前(gDIV As Integer) As Boolean

        Dim 択検Dr As OdbcDataReader = Nothing  '択一検索結果

        保険給付前 = False
        Dim sql As String

        ' Deleting first means a rerun for the same key replaces its rows instead of adding
        ' duplicates.
        sql = "Delete From 保険給付 Where TUKI ='" & YearMonth & "' And TCD = " & PrefectureCode & " And HCD = " & InsurerNumber & " And DIV = " & gDIV & ";"

        _database.ExecuteSql5(sql)

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & " from 保険者マスタ as tb1"
        sql = sql & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        sql = sql & ";"

        Try
            択検Dr = _database.ExecuteSql2(sql)

            ' With no matching master row nothing is inserted, yet the function still returns
            ' True, so the key ends up with no rows.
            If 択検Dr.HasRows Then
                While 択検Dr.Read
                    sql = "insert into 保険給付("
                    sql = sql & "  NENDO"
                    sql = sql & " ,TUKI"
                    sql = sql & " ,TCD"
                    sql = sql & " ,HCD"
                    sql = sql & " ,DIV"
                    sql = sql & " ,SEL"
                    sql = sql & " ,CDATE"
                    sql = sql & ")"
                    sql = sql & " values("
                    sql = sql & " '" & FiscalYear & "'"
                    sql = sql & ",'" & YearMonth & "'"
                    sql = sql & "," & 択検Dr("tb1_TCD")
                    sql = sql & "," & 択検Dr("tb1_HCD")
                    sql = sql & "," & gDIV
                    ' SEL always starts at 0.
                    sql = sql & "," & 0
                    ' CDATE is stored as text in yyyy/MM/dd form.
                    sql = sql & ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    sql = sql & ");"

                    _database.ExecuteSql(sql)

                End While
            End If

            保険給付前 = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the caught exception is kept as the
            ' inner exception.
            Throw New Exception("保険給付前 " & ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure.
            If 択検Dr IsNot Nothing Then
                択検Dr.Dispose()
            End If
        End Try

    End Function
#End Region

End Class
