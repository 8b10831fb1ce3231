' Rebuilds the ﾁｪｯｸ表B rows for the fiscal year, prefecture code and insurer number held in
' FiscalYear, PrefectureCode and InsurerNumber. It first deletes any existing rows for that key.
' It then reads the matching 保険者マスタ rows and inserts one ﾁｪｯｸ表B row per master row, with ALL_OK
' and every T column set to 0. Every statement is built by string concatenation and run through
' the shared _database object: ExecuteSql for the delete and the inserts, and ExecuteSql2 for the
' reader. The order matters, because deleting before inserting is what keeps repeated runs from
' piling up duplicate rows. Errors are rethrown with a label, and the reader is disposed in the
' Finally block.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.HttpServerUtility
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Data.Odbc
Imports System.IO.Compression
Imports BRINOVAN.Const_File
Imports BRINOVAN.Const_Db

Partial Public Class ClsKousin算出
#Region "ﾁｪｯｸ表B01 ﾒｲﾝ"
    ''' <summary>
    ''' ﾁｪｯｸ表B 作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RegenerateCheckTable() As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained; if
        ' ExecuteSql2 throws, dr stays Nothing and disposal is skipped.
        Dim dr As OdbcDataReader = Nothing
        ' Default result that the success path overwrites; because the Catch rethrows every
        ' exception, a caller in practice sees either True or an exception.
        RegenerateCheckTable = False

        Dim Delete As String = "delete from ﾁｪｯｸ表B "
        ' FiscalYear is wrapped in single quotes as a text literal, while the two codes are
        ' written bare through ToString. For example, codes 1 and 2 give "TCD = 1 And HCD = 2".
        ' The insert below quotes NENDO the same way, so the deleted key and the inserted key line
        ' up.
        Delete = Delete & " where NENDO = '" & FiscalYear & "' And " &
                           "TCD = " & PrefectureCode.ToString & " And " &
                           "HCD = " & InsurerNumber.ToString & ";"

        ' Only the two key columns are selected. They are aliased as tb1_TCD and tb1_HCD because
        ' the insert reads them back by exactly those names; renaming an alias here means renaming
        ' the dr(...) lookups too.
        Dim SqlString As String = "select "
        SqlString &= " tb1.TCD as tb1_TCD"
        SqlString &= ",tb1.HCD as tb1_HCD"
        SqlString &= " from 保険者マスタ as tb1"
        ' Uses the same TCD/HCD filter as the delete, so the rows removed and the rows recreated
        ' belong to the same prefecture and insurer pair.
        SqlString &= " where tb1.TCD =  " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' The delete runs before the reader is opened and before any insert. Rows for this key
            ' are therefore cleared first, and a second run of the method replaces rows instead of
            ' duplicating them.
            _database.ExecuteSql(Delete, -1)
            ' The reader stays open while the loop issues inserts through the same _database
            ' object, so it is only released in the Finally block.
            dr = _database.ExecuteSql2(SqlString, -1)

            ' When the master has no matching row, the loop is skipped. The key is then left with
            ' no ﾁｪｯｸ表B rows (the delete has already run), and the method still returns True.
            If dr.HasRows Then

                ' One insert is issued per master row. Both codes are fixed by the filter, so more
                ' than one matching master row would produce that many identical ﾁｪｯｸ表B rows.
                While dr.Read() = True
                    '挿入文文字列
                    Dim InsertString As String
                    ' The column list below and the values list that follows must stay in the same
                    ' order and have the same count. Adding, removing or reordering a check column
                    ' means changing both lists in step, or the insert will fail or put zeros in
                    ' the wrong columns.
                    InsertString = "insert into ﾁｪｯｸ表B("
                    InsertString &= "  NENDO"
                    InsertString &= " ,TCD"
                    InsertString &= " ,HCD"
                    InsertString &= " ,ALL_OK"
                    InsertString &= " ,T11"
                    InsertString &= " ,T12"
                    InsertString &= " ,T21"
                    InsertString &= " ,T22"
                    InsertString &= " ,T31"
                    InsertString &= " ,T32"
                    InsertString &= " ,T41"
                    InsertString &= " ,T42"
                    InsertString &= " ,T51"
                    InsertString &= " ,T52"
                    InsertString &= " ,T53"
                    InsertString &= " ,T55"
                    InsertString &= " ,T56"
                    InsertString &= " ,T63"
                    InsertString &= " ,T65"
                    InsertString &= " ,T66"
                    InsertString &= " ,T73"
                    InsertString &= " ,T75"
                    InsertString &= " ,T76"
                    InsertString &= " ,T83"
                    InsertString &= " ,T85"
                    InsertString &= " ,T86"
                    InsertString &= " ,T91"
                    InsertString &= " ,T92"
                    InsertString &= " ,T93"
                    InsertString &= " ,T94"
                    InsertString &= " ,T101"
                    InsertString &= " ,T102"
                    InsertString &= " ,T103"
                    InsertString &= " ,T104"
                    InsertString &= " ,T111"
                    InsertString &= " ,T112"
                    InsertString &= " ,T113"
                    InsertString &= " ,T114"
                    InsertString &= " ,T120"
                    InsertString &= " ,T121"
                    InsertString &= " ,T122"
                    InsertString &= " ,T123"
                    InsertString &= " ,T124"
                    InsertString &= " ,T125"
                    InsertString &= " ,T131"
                    InsertString &= " ,T132"
                    InsertString &= " ,T133"
                    InsertString &= " ,T134"
                    InsertString &= " ,T135"
                    InsertString &= " ,T136"
                    InsertString &= " ,T138"
                    InsertString &= " ,T141"
                    InsertString &= " ,T142"
                    InsertString &= " ,T143"
                    InsertString &= " ,T144"
                    InsertString &= " ,T150"
                    InsertString &= " ,T151"
                    InsertString &= " ,T152"
                    InsertString &= " ,T153"
                    InsertString &= " ,T154"
                    InsertString &= " ,T155"
                    InsertString &= " ,T156"
                    InsertString &= " ,T158"
                    InsertString &= " ,T161"
                    InsertString &= " ,T162"
                    InsertString &= " ,T163"
                    InsertString &= " ,T164"
                    InsertString &= " ,T171"
                    InsertString &= " ,T172"
                    InsertString &= " ,T173"
                    InsertString &= " ,T174"
                    InsertString &= " ,T181"
                    InsertString &= " ,T182"
                    InsertString &= " ,T183"
                    InsertString &= " ,T184"
                    InsertString &= " ,T190"
                    InsertString &= " ,T191"
                    InsertString &= " ,T192"
                    InsertString &= " ,T193"
                    InsertString &= " ,T194"
                    InsertString &= " ,T195"
                    InsertString &= " ,T196"
                    InsertString &= " ,T198"
                    InsertString &= " ,T237"
                    InsertString &= " ,T238"
                    InsertString &= " ,T239"
                    InsertString &= " ,T240"
                    InsertString &= " ,T246"
                    InsertString &= " ,T248"
                    InsertString &= " ,T250"
                    InsertString &= " ,T252"
                    InsertString &= " ,T631"
                    InsertString &= " ,T632"
                    InsertString &= " ,T633"
                    InsertString &= " ,T634"
                    InsertString &= " ,T731"
                    InsertString &= " ,T732"
                    InsertString &= " ,T733"
                    InsertString &= " ,T734"
                    InsertString &= " ,T831"
                    InsertString &= " ,T832"
                    InsertString &= " ,T833"
                    InsertString &= " ,T834"
                    InsertString &= " ,T931"
                    InsertString &= " ,T932"
                    InsertString &= " ,T933"
                    InsertString &= " ,T934"
                    InsertString &= " ,T935"
                    InsertString &= " ,T937"
                    InsertString &= " ,T938"
                    InsertString &= " ,T939"
                    InsertString &= " ,T940"
                    InsertString &= " ,T941"
                    InsertString &= " ,T942"
                    InsertString &= " ,T943"
                    InsertString &= " ,T944"
                    InsertString &= " ,T945"
                    InsertString &= " ,T946"
                    InsertString &= " ,T947"
                    InsertString &= " ,T948"
                    InsertString &= " ,T949"
                    InsertString &= " ,T950"
                    InsertString &= " ,T951"
                    InsertString &= " ,T952"
                    InsertString &= " ,T953"
                    InsertString &= " ,T954"
                    InsertString &= ")"
                    InsertString &= " values("
                    ' NENDO is quoted here exactly as in the delete filter, so later runs of the
                    ' delete will find this row.
                    InsertString &= " '" & FiscalYear & "'"
                    ' TCD and HCD come from the master row, not from PrefectureCode and
                    ' InsurerNumber, and are appended unquoted. The & inside forces text
                    ' concatenation of the reader value before += joins it onto the string.
                    InsertString += "," & dr("tb1_TCD")
                    InsertString += "," & dr("tb1_HCD")
                    ' ALL_OK and every T column start at 0. This method writes no other value into
                    ' them, and each trailing comment names the column the value belongs to in the
                    ' list above.
                    InsertString &= "," & 0  'ALL_OK
                    InsertString &= "," & 0   'T11
                    InsertString &= "," & 0   'T12
                    InsertString &= "," & 0   'T21
                    InsertString &= "," & 0   'T22
                    InsertString &= "," & 0   'T31
                    InsertString &= "," & 0   'T32
                    InsertString &= "," & 0   'T41
                    InsertString &= "," & 0   'T42
                    InsertString &= "," & 0   'T51
                    InsertString &= "," & 0   'T52
                    InsertString &= "," & 0   'T53
                    InsertString &= "," & 0   'T55
                    InsertString &= "," & 0   'T56
                    InsertString &= "," & 0   'T63
                    InsertString &= "," & 0   'T65
                    InsertString &= "," & 0   'T66
                    InsertString &= "," & 0   'T73
                    InsertString &= "," & 0   'T75
                    InsertString &= "," & 0   'T76
                    InsertString &= "," & 0   'T83
                    InsertString &= "," & 0   'T85
                    InsertString &= "," & 0   'T86
                    InsertString &= "," & 0   'T91
                    InsertString &= "," & 0   'T92
                    InsertString &= "," & 0   'T93
                    InsertString &= "," & 0   'T94
                    InsertString &= "," & 0   'T101
                    InsertString &= "," & 0   'T102
                    InsertString &= "," & 0   'T103
                    InsertString &= "," & 0   'T104
                    InsertString &= "," & 0   'T111
                    InsertString &= "," & 0   'T112
                    InsertString &= "," & 0   'T113
                    InsertString &= "," & 0   'T114
                    InsertString &= "," & 0   'T120
                    InsertString &= "," & 0   'T121
                    InsertString &= "," & 0   'T122
                    InsertString &= "," & 0   'T123
                    InsertString &= "," & 0   'T124
                    InsertString &= "," & 0   'T125
                    InsertString &= "," & 0   'T131
                    InsertString &= "," & 0   'T132
                    InsertString &= "," & 0   'T133
                    InsertString &= "," & 0   'T134
                    InsertString &= "," & 0   'T135
                    InsertString &= "," & 0   'T136
                    InsertString &= "," & 0   'T138
                    InsertString &= "," & 0   'T141
                    InsertString &= "," & 0   'T142
                    InsertString &= "," & 0   'T143
                    InsertString &= "," & 0   'T144
                    InsertString &= "," & 0   'T150
                    InsertString &= "," & 0   'T151
                    InsertString &= "," & 0   'T152
                    InsertString &= "," & 0   'T153
                    InsertString &= "," & 0   'T154
                    InsertString &= "," & 0   'T155
                    InsertString &= "," & 0   'T156
                    InsertString &= "," & 0   'T158
                    InsertString &= "," & 0   'T161
                    InsertString &= "," & 0   'T162
                    InsertString &= "," & 0   'T163
                    InsertString &= "," & 0   'T164
                    InsertString &= "," & 0   'T171
                    InsertString &= "," & 0   'T172
                    InsertString &= "," & 0   'T173
                    InsertString &= "," & 0   'T174
                    InsertString &= "," & 0   'T181
                    InsertString &= "," & 0   'T182
                    InsertString &= "," & 0   'T183
                    InsertString &= "," & 0   'T184
                    InsertString &= "," & 0   'T190
                    InsertString &= "," & 0   'T191
                    InsertString &= "," & 0   'T192
                    InsertString &= "," & 0   'T193
                    InsertString &= "," & 0   'T194
                    InsertString &= "," & 0   'T195
                    InsertString &= "," & 0   'T196
                    InsertString &= "," & 0   'T198
                    InsertString &= "," & 0   'T237
                    InsertString &= "," & 0   'T238
                    InsertString &= "," & 0   'T239
                    InsertString &= "," & 0   'T240
                    InsertString &= "," & 0   'T246
                    InsertString &= "," & 0   'T248
                    InsertString &= "," & 0   'T250
                    InsertString &= "," & 0   'T252
                    InsertString &= "," & 0   'T631
                    InsertString &= "," & 0   'T632
                    InsertString &= "," & 0   'T633
                    InsertString &= "," & 0   'T634
                    InsertString &= "," & 0   'T731
                    InsertString &= "," & 0   'T732
                    InsertString &= "," & 0   'T733
                    InsertString &= "," & 0   'T734
                    InsertString &= "," & 0   'T831
                    InsertString &= "," & 0   'T832
                    InsertString &= "," & 0   'T833
                    InsertString &= "," & 0   'T834
                    InsertString &= "," & 0   'T931
                    InsertString &= "," & 0   'T932
                    InsertString &= "," & 0   'T933
                    InsertString &= "," & 0   'T934
                    InsertString &= "," & 0   'T935
                    InsertString &= "," & 0   'T937
                    InsertString &= "," & 0   'T938
                    InsertString &= "," & 0   'T939
                    InsertString &= "," & 0   'T940
                    InsertString &= "," & 0   'T941
                    InsertString &= "," & 0   'T942
                    InsertString &= "," & 0   'T943
                    InsertString &= "," & 0   'T944
                    InsertString &= "," & 0   'T945
                    InsertString &= "," & 0   'T946
                    InsertString &= "," & 0   'T947
                    InsertString &= "," & 0   'T948
                    InsertString &= "," & 0   'T949
                    InsertString &= "," & 0   'T950
                    InsertString &= "," & 0   'T951
                    InsertString &= "," & 0   'T952
                    InsertString &= "," & 0   'T953
                    InsertString &= "," & 0   'T954
                    ' Closes the values list, which must end with exactly as many entries as the
                    ' column list has names.
                    InsertString &= ");"
                    ' Each row is executed as soon as it is built. If one insert fails, the delete
                    ' and any earlier inserts have already been sent, because this method groups
                    ' them into no transaction of its own.
                    _database.ExecuteSql(InsertString, -1)
                End While
            End If

            ' Reached only after the delete, the read and every insert completed without an
            ' exception.
            RegenerateCheckTable = True

        Catch ex As Exception
            ' Prefixes the message with the region label so the caller can tell which step failed,
            ' and passes ex as the inner exception so the original error and stack trace are kept.
            Throw New Exception("ﾁｪｯｸ表B01 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, so the reader opened by ExecuteSql2
            ' is released even when an insert throws partway through the loop.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

#End Region

End Class
