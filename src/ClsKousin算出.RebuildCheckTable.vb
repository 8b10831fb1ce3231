' Resets the ﾁｪｯｸ表A rows for one NENDO, TCD and HCD key so that the status columns start again
' from zero. The caller sets the three public fields and then calls RebuildCheckTable. That method
' deletes any existing rows for the key, reads the matching rows from 保険者マスタ, and inserts one
' fresh row per master row with ALL_OK and every T column set to 0. Every statement is built as
' text and run through the class's _database object. Failures reach the caller as an exception
' whose message starts with ﾁｪｯｸ表A01.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Imports System.Data.SqlClient
Imports System.Data.Odbc


Partial Public Class ClsKousin算出
    ''' <summary>
    ''' Goes into the TCD filter of both the delete and the select as a bare number, so it must be
    ''' set before RebuildCheckTable runs; left unset it is 0, and the method then works on TCD = 0.
    ''' </summary>
    Public PrefectureCode As Integer
    ''' <summary>
    ''' Plays the same role for the HCD column in both statements, and like PrefectureCode it
    ''' defaults to 0 when the caller never assigns it.
    ''' </summary>
    Public InsurerNumber As Integer
    ''' <summary>
    ''' Used only as the NENDO value. It is turned into text by VB string concatenation and wrapped
    ''' in quotes, and the delete and each insert use that same conversion, so the rows removed and
    ''' the rows written share one NENDO text for a given FiscalYear.
    ''' </summary>
    Public FiscalYear As DateTime

    ''' <summary>
    ''' Returns True once the delete and all inserts have run; on any exception it throws instead of
    ''' returning, so a normal return always carries True.
    ''' </summary>
    Public Function RebuildCheckTable() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back a
        ' reader.
        Dim rd As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        ' Deletes by the full key of year, TCD and HCD, so rows for other years or other TCD/HCD
        ' pairs are left untouched.
        Dim sqlstr1 As String = "delete from ﾁｪｯｸ表A "
        sqlstr1 += " where NENDO = '" & FiscalYear & "' And TCD = " & PrefectureCode.ToString & " And HCD = " & InsurerNumber.ToString & ";"
        ' Selects only TCD and HCD from the master. The aliases tb1_TCD and tb1_HCD are the names
        ' the insert loop reads back, so renaming one side requires renaming the other.
        Dim sqlstr As String = "Select "

        sqlstr += " tb1.TCD As tb1_TCD"
        sqlstr += ",tb1.HCD As tb1_HCD"
        sqlstr += " from 保険者マスタ As tb1"

        ' The two integers are appended with ToString and no quotes, so the comparison is numeric;
        ' for example PrefectureCode = 13 and InsurerNumber = 5 give where tb1.TCD = 13 And
        ' tb1.HCD = 5.
        sqlstr += " where tb1.TCD =  " & PrefectureCode.ToString & " And tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            'このタイミングでレコードを初期化する
            'さもないとレコードがロックされ、他で使用できなくなる
            _database.ExecuteSql(sqlstr1, -1)
            ' The select runs only after the delete has completed. The reader stays open for the
            ' whole loop while each insert is sent through ExecuteSql.
            rd = _database.ExecuteSql2(sqlstr, -1)

            ' When no master row matches, nothing is inserted, yet the delete has already run; the
            ' key is then left with no ﾁｪｯｸ表A rows and the method still returns True.
            If rd.HasRows = True Then
                ' Writes one insert per master row read, so two master rows with the same TCD and
                ' HCD would produce two check rows for the year.
                Do While rd.Read
                    Dim sqlinsert As String
                    ' The column list and the values list below are matched by position only. Any
                    ' column added, removed or reordered here needs the same change in the values
                    ' part, or the insert will fail or put zeros in the wrong columns.
                    sqlinsert = "insert into ﾁｪｯｸ表A("
                    sqlinsert += "  NENDO"
                    sqlinsert += " ,TCD"
                    sqlinsert += " ,HCD"

                    sqlinsert += " ,ALL_OK"

                    ' The T columns follow a fixed order, and the value lines mirror it one for
                    ' one, each tagged with its column name as a trailing comment.
                    sqlinsert += " ,T11"
                    sqlinsert += " ,T12"
                    sqlinsert += " ,T21"
                    sqlinsert += " ,T22"
                    sqlinsert += " ,T31"
                    sqlinsert += " ,T32"
                    sqlinsert += " ,T41"
                    sqlinsert += " ,T42"
                    sqlinsert += " ,T51"
                    sqlinsert += " ,T52"
                    sqlinsert += " ,T53"
                    sqlinsert += " ,T55"
                    sqlinsert += " ,T56"
                    sqlinsert += " ,T63"
                    sqlinsert += " ,T65"
                    sqlinsert += " ,T66"
                    sqlinsert += " ,T73"
                    sqlinsert += " ,T75"
                    sqlinsert += " ,T76"
                    sqlinsert += " ,T83"
                    sqlinsert += " ,T85"
                    sqlinsert += " ,T86"
                    sqlinsert += " ,T91"
                    sqlinsert += " ,T92"
                    sqlinsert += " ,T93"
                    sqlinsert += " ,T94"
                    sqlinsert += " ,T101"
                    sqlinsert += " ,T102"
                    sqlinsert += " ,T103"
                    sqlinsert += " ,T104"
                    sqlinsert += " ,T111"
                    sqlinsert += " ,T112"
                    sqlinsert += " ,T113"
                    sqlinsert += " ,T114"
                    sqlinsert += " ,T121"
                    sqlinsert += " ,T122"
                    sqlinsert += " ,T123"
                    sqlinsert += " ,T124"
                    sqlinsert += " ,T131"
                    sqlinsert += " ,T132"
                    sqlinsert += " ,T133"
                    sqlinsert += " ,T134"
                    sqlinsert += " ,T141"
                    sqlinsert += " ,T142"
                    sqlinsert += " ,T143"
                    sqlinsert += " ,T144"
                    sqlinsert += " ,T150"
                    sqlinsert += " ,T151"
                    sqlinsert += " ,T152"
                    sqlinsert += " ,T153"
                    sqlinsert += " ,T154"
                    sqlinsert += " ,T156"
                    sqlinsert += " ,T161"
                    sqlinsert += " ,T162"
                    sqlinsert += " ,T163"
                    sqlinsert += " ,T164"
                    sqlinsert += " ,T170"
                    sqlinsert += " ,T174"
                    sqlinsert += " ,T176"
                    sqlinsert += " ,T181"
                    sqlinsert += " ,T182"
                    sqlinsert += " ,T183"
                    sqlinsert += " ,T184"
                    sqlinsert += " ,T191"
                    sqlinsert += " ,T192"
                    sqlinsert += " ,T193"
                    sqlinsert += " ,T194"
                    sqlinsert += " ,T201"
                    sqlinsert += " ,T202"
                    sqlinsert += " ,T203"
                    sqlinsert += " ,T204"
                    sqlinsert += " ,T211"
                    sqlinsert += " ,T212"
                    sqlinsert += " ,T213"
                    sqlinsert += " ,T214"
                    sqlinsert += " ,T221"
                    sqlinsert += " ,T222"
                    sqlinsert += " ,T223"
                    sqlinsert += " ,T224"
                    sqlinsert += " ,T230"
                    sqlinsert += " ,T234"
                    sqlinsert += " ,T236"
                    sqlinsert += " ,T237"
                    sqlinsert += " ,T238"
                    sqlinsert += " ,T239"
                    sqlinsert += " ,T240"
                    sqlinsert += " ,T246"
                    sqlinsert += " ,T248"
                    sqlinsert += " ,T250"
                    sqlinsert += " ,T252"
                    sqlinsert += " ,T631"
                    sqlinsert += " ,T632"
                    sqlinsert += " ,T633"
                    sqlinsert += " ,T634"
                    sqlinsert += " ,T731"
                    sqlinsert += " ,T732"
                    sqlinsert += " ,T733"
                    sqlinsert += " ,T734"
                    sqlinsert += " ,T831"
                    sqlinsert += " ,T832"
                    sqlinsert += " ,T833"
                    sqlinsert += " ,T834"
                    sqlinsert += " ,T931"
                    sqlinsert += " ,T932"
                    sqlinsert += " ,T933"
                    sqlinsert += " ,T934"
                    sqlinsert += " ,T935"
                    sqlinsert += " ,T937"
                    sqlinsert += " ,T938"
                    sqlinsert += " ,T939"
                    sqlinsert += " ,T940"
                    sqlinsert += " ,T941"
                    sqlinsert += " ,T942"
                    sqlinsert += " ,T943"
                    sqlinsert += " ,T944"
                    sqlinsert += " ,T945"
                    sqlinsert += " ,T946"
                    sqlinsert += " ,T947"

                    sqlinsert += ")"
                    sqlinsert += " values("
                    ' NENDO takes the same quoted FiscalYear text used in the delete, which lets a
                    ' later rebuild for the same FiscalYear find and remove these rows.
                    sqlinsert += " '" & FiscalYear & "'"

                    ' TCD and HCD come from the reader rather than from the fields. They equal the
                    ' fields because the select filtered on them, and they are appended unquoted
                    ' as numbers.
                    sqlinsert += "," & rd("tb1_TCD")
                    sqlinsert += "," & rd("tb1_HCD")

                    ' Every status column, ALL_OK included, is written as the literal 0, so a
                    ' rebuilt row starts from 0 in every column regardless of what the deleted row
                    ' held.
                    sqlinsert += "," & 0   'ALL_OK
                    sqlinsert += "," & 0   'T11
                    sqlinsert += "," & 0   'T12
                    sqlinsert += "," & 0   'T21
                    sqlinsert += "," & 0   'T22
                    sqlinsert += "," & 0   'T31
                    sqlinsert += "," & 0   'T32
                    sqlinsert += "," & 0   'T41
                    sqlinsert += "," & 0   'T42
                    sqlinsert += "," & 0   'T51
                    sqlinsert += "," & 0   'T52
                    sqlinsert += "," & 0   'T53
                    sqlinsert += "," & 0   'T55
                    sqlinsert += "," & 0   'T56
                    sqlinsert += "," & 0   'T63
                    sqlinsert += "," & 0   'T65
                    sqlinsert += "," & 0   'T66
                    sqlinsert += "," & 0   'T73
                    sqlinsert += "," & 0   'T75
                    sqlinsert += "," & 0   'T76
                    sqlinsert += "," & 0   'T83
                    sqlinsert += "," & 0   'T85
                    sqlinsert += "," & 0   'T86
                    sqlinsert += "," & 0   'T91
                    sqlinsert += "," & 0   'T92
                    sqlinsert += "," & 0   'T93
                    sqlinsert += "," & 0   'T94
                    sqlinsert += "," & 0   'T101
                    sqlinsert += "," & 0   'T102
                    sqlinsert += "," & 0   'T103
                    sqlinsert += "," & 0   'T104
                    sqlinsert += "," & 0   'T111
                    sqlinsert += "," & 0   'T112
                    sqlinsert += "," & 0   'T113
                    sqlinsert += "," & 0   'T114
                    sqlinsert += "," & 0   'T121
                    sqlinsert += "," & 0   'T122
                    sqlinsert += "," & 0   'T123
                    sqlinsert += "," & 0   'T124
                    sqlinsert += "," & 0   'T131
                    sqlinsert += "," & 0   'T132
                    sqlinsert += "," & 0   'T133
                    sqlinsert += "," & 0   'T134
                    sqlinsert += "," & 0   'T141
                    sqlinsert += "," & 0   'T142
                    sqlinsert += "," & 0   'T143
                    sqlinsert += "," & 0   'T144
                    sqlinsert += "," & 0   'T150
                    sqlinsert += "," & 0   'T151
                    sqlinsert += "," & 0   'T152
                    sqlinsert += "," & 0   'T153
                    sqlinsert += "," & 0   'T154
                    sqlinsert += "," & 0   'T156
                    sqlinsert += "," & 0   'T161
                    sqlinsert += "," & 0   'T162
                    sqlinsert += "," & 0   'T163
                    sqlinsert += "," & 0   'T164
                    sqlinsert += "," & 0   'T170
                    sqlinsert += "," & 0   'T174
                    sqlinsert += "," & 0   'T176
                    sqlinsert += "," & 0   'T181
                    sqlinsert += "," & 0   'T182
                    sqlinsert += "," & 0   'T183
                    sqlinsert += "," & 0   'T184
                    sqlinsert += "," & 0   'T191
                    sqlinsert += "," & 0   'T192
                    sqlinsert += "," & 0   'T193
                    sqlinsert += "," & 0   'T194
                    sqlinsert += "," & 0   'T201
                    sqlinsert += "," & 0   'T202
                    sqlinsert += "," & 0   'T203
                    sqlinsert += "," & 0   'T204
                    sqlinsert += "," & 0   'T211
                    sqlinsert += "," & 0   'T212
                    sqlinsert += "," & 0   'T213
                    sqlinsert += "," & 0   'T214
                    sqlinsert += "," & 0   'T221
                    sqlinsert += "," & 0   'T222
                    sqlinsert += "," & 0   'T223
                    sqlinsert += "," & 0   'T224
                    sqlinsert += "," & 0   'T230
                    sqlinsert += "," & 0   'T234
                    sqlinsert += "," & 0   'T236
                    sqlinsert += "," & 0   'T237
                    sqlinsert += "," & 0   'T238
                    sqlinsert += "," & 0   'T239
                    sqlinsert += "," & 0   'T240
                    sqlinsert += "," & 0   'T246
                    sqlinsert += "," & 0   'T248
                    sqlinsert += "," & 0   'T250
                    sqlinsert += "," & 0   'T252
                    sqlinsert += "," & 0   'T631
                    sqlinsert += "," & 0   'T632
                    sqlinsert += "," & 0   'T633
                    sqlinsert += "," & 0   'T634
                    sqlinsert += "," & 0   'T731
                    sqlinsert += "," & 0   'T732
                    sqlinsert += "," & 0   'T733
                    sqlinsert += "," & 0   'T734
                    sqlinsert += "," & 0   'T831
                    sqlinsert += "," & 0   'T832
                    sqlinsert += "," & 0   'T833
                    sqlinsert += "," & 0   'T834
                    sqlinsert += "," & 0   'T931
                    sqlinsert += "," & 0   'T932
                    sqlinsert += "," & 0   'T933
                    sqlinsert += "," & 0   'T934
                    sqlinsert += "," & 0   'T935
                    sqlinsert += "," & 0   'T937
                    sqlinsert += "," & 0   'T938
                    sqlinsert += "," & 0   'T939
                    sqlinsert += "," & 0   'T940
                    sqlinsert += "," & 0   'T941
                    sqlinsert += "," & 0   'T942
                    sqlinsert += "," & 0   'T943
                    sqlinsert += "," & 0   'T944
                    sqlinsert += "," & 0   'T945
                    sqlinsert += "," & 0   'T946
                    sqlinsert += "," & 0   'T947

                    sqlinsert += ");"
                    ' Each insert is a separate call. If one fails part way through the loop, the
                    ' delete and any earlier inserts have already been executed by this method,
                    ' and the error surfaces through the Catch below.
                    _database.ExecuteSql(sqlinsert, -1)
                Loop
            End If

            ' Reached only after the loop finishes without an exception, including the case where
            ' no master row matched.
            ret = True

        Catch ex As Exception
            ' Adds the ﾁｪｯｸ表A01 prefix to the message and keeps the original exception as
            ' InnerException, then rethrows. Because of this, ret is never returned while still
            ' False.
            Throw New Exception("ﾁｪｯｸ表A01 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike. The null check covers a throw from the delete or
            ' from ExecuteSql2 before rd was assigned.
            If rd IsNot Nothing Then rd.Dispose()
        End Try

        ' Whenever control reaches this line, ret has already been set to True.
        Return ret
    End Function


End Class
