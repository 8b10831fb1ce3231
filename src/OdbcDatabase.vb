'*******************************************************************************
'   ODBC データベースクラス（System.Data.Odbc）
'   Connect で接続し、ExecuteSql 系で SQL を実行する。
'*******************************************************************************
Public Class OdbcDatabase
    Implements IDisposable

    'Dsn 省略時の既定値（ユーザ・パスワードは Dsn の設定 config/odbc.ini から読む）
    Protected Const 既定DSN As String = "kokuho"

    ''' <summary>
    ''' The single connection this instance owns; every command is built on it, and Disconnect
    ''' closes, disposes and clears it.
    ''' </summary>
    Private _connection As OdbcConnection
    ''' <summary>
    ''' Set by BeginTransaction and attached to every command that CreateCommand builds, so
    ''' statements run inside it until CommitTransaction, RollbackTransaction or Disconnect clears
    ''' it.
    ''' </summary>
    Private _transaction As OdbcTransaction
    ''' <summary>
    ''' Timeout from the last Connect. A value of -1 means no override, and CreateCommand falls back
    ''' to this value when a call passes a negative timeout.
    ''' </summary>
    Private _timeout As Integer = -1

    '------------------------------------------------------------
    ' 接続（既定の Dsn）
    '------------------------------------------------------------
    Public Sub Connect()
        ' An empty user leaves the connection string as "DSN=kokuho;", so the user and password
        ' come from the DSN's own settings.
        Connect(既定DSN, "", "", -1)
    End Sub

    '------------------------------------------------------------
    ' 接続（Dsn 指定）
    '------------------------------------------------------------
    Public Sub Connect(ByVal pDsn As String)
        Connect(pDsn, "", "", -1)
    End Sub

    '------------------------------------------------------------
    ' 接続（Dsn、ユーザ、パスワード、タイムアウト秒 -1:既定）ユーザ "" は Dsn の設定のまま
    '------------------------------------------------------------
    Public Sub Connect(ByVal pDsn As String, ByVal pUser As String, ByVal pPassword As String, ByVal pTimeout As Integer)
        Try
            ' Disconnect runs first, so connecting again drops the previous connection and
            ' disposes any open transaction without committing it.
            Disconnect()
            If pDsn = "" Then pDsn = 既定DSN
            ' UID and PWD are added only when a user is given, so with an empty user the password
            ' is ignored. For example, ("x", "", "pw") gives "DSN=x;".
            _connection = New OdbcConnection("DSN=" & pDsn & ";" & If(pUser = "", "", "UID=" & pUser & ";PWD=" & pPassword & ";"))
            ' A negative value keeps the driver's default login timeout.
            If pTimeout >= 0 Then _connection.ConnectionTimeout = pTimeout
            ' The timeout is stored even when it is -1, so later commands also keep their default
            ' timeout.
            _timeout = pTimeout
            _connection.Open()
        Catch ex As Exception
            ' Any failure while building the string or opening is rethrown with a "Connect "
            ' prefix, with the original kept as InnerException.
            Throw New Exception("Connect " & ex.Message, ex)
        End Try
    End Sub

    '------------------------------------------------------------
    ' 共通（klkyo）データベースへの接続
    '------------------------------------------------------------
    Public Sub ConnectKyo(ByVal pDsn As String, Optional ByVal pUser As String = "", Optional ByVal pPassword As String = "", Optional ByVal pTimeout As Integer = -1)
        Connect(pDsn, pUser, pPassword, pTimeout)
    End Sub

    '------------------------------------------------------------
    ' 接続（接続そのものを返す。呼び出し側で Close）
    '------------------------------------------------------------
    Public Function Connect2(ByVal pDsn As String, Optional ByVal pUser As String = "", Optional ByVal pPassword As String = "", Optional ByVal pTimeout As Integer = -1) As OdbcConnection
        Connect(pDsn, pUser, pPassword, pTimeout)
        ' The returned object is still held by this instance, so a later Disconnect or Dispose
        ' also closes it.
        Return _connection
    End Function

    '------------------------------------------------------------
    ' 切断
    '------------------------------------------------------------
    Public Sub Disconnect()
        If Not _transaction Is Nothing Then
            ' The transaction is disposed before its connection is closed.
            _transaction.Dispose()
            _transaction = Nothing
        End If
        If Not _connection Is Nothing Then
            _connection.Close()
            _connection.Dispose()
            _connection = Nothing
        End If
    End Sub

    Private Function CreateCommand(ByVal pSql As String, ByVal pTimeout As Integer) As OdbcCommand
        ' Guards against use before Connect or after Disconnect.
        If _connection Is Nothing Then Throw New Exception("データベースに接続されていません")
        Dim cmd As New OdbcCommand(pSql, _connection, _transaction)
        ' A per-call value of 0 or more wins; otherwise the connection's timeout applies, and if
        ' that is also -1 the command keeps its default. For example, after Connect with 30,
        ' ExecuteSql(sql) runs with 30 and ExecuteSql(sql, 5) runs with 5.
        If pTimeout < 0 Then pTimeout = _timeout
        If pTimeout >= 0 Then cmd.CommandTimeout = pTimeout
        Return cmd
    End Function

    '------------------------------------------------------------
    ' パラメータ付き SQL（? の順に pValues の値）
    '------------------------------------------------------------
    Private Function CreateCommand(ByVal pSql As String, ByVal pTimeout As Integer, ByVal pValues() As Object) As OdbcCommand
        Dim cmd As OdbcCommand = CreateCommand(pSql, pTimeout)
        ' ODBC binds parameters by position to each ?, so the names p0, p1 only label them and
        ' pValues must follow the placeholder order. A Nothing value is sent as DBNull.
        For i As Integer = 0 To pValues.Length - 1
            cmd.Parameters.AddWithValue("p" & i, If(pValues(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Public Function ExecuteSql(ByVal pSql As String, ByVal pTimeout As Integer, ByVal ParamArray pValues() As Object) As Integer
        Using cmd As OdbcCommand = CreateCommand(pSql, pTimeout, pValues)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function ExecuteSql2(ByVal pSql As String, ByVal pTimeout As Integer, ByVal ParamArray pValues() As Object) As OdbcDataReader
        ' The command is not disposed here; the caller owns the returned reader and must close it.
        Return CreateCommand(pSql, pTimeout, pValues).ExecuteReader()
    End Function

    Public Function ExecuteSql3(ByVal pSql As String, ByVal pTimeout As Integer, ByVal ParamArray pValues() As Object) As DataSet
        Dim ds As New DataSet
        Using cmd As OdbcCommand = CreateCommand(pSql, pTimeout, pValues)
            Using da As New OdbcDataAdapter(cmd)
                ' Fill runs on the open connection and the current transaction, adding one table
                ' per result set.
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function

    '------------------------------------------------------------
    ' SQL 実行（更新系）　戻値：処理件数
    '------------------------------------------------------------
    Public Function ExecuteSql(ByVal pSql As String, Optional ByVal pTimeout As Integer = -1) As Integer
        Using cmd As OdbcCommand = CreateCommand(pSql, pTimeout)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    '------------------------------------------------------------
    ' SQL 実行（検索系）　戻値：OdbcDataReader
    '------------------------------------------------------------
    Public Function ExecuteSql2(ByVal pSql As String, Optional ByVal pTimeout As Integer = -1) As OdbcDataReader
        Return CreateCommand(pSql, pTimeout).ExecuteReader()
    End Function

    '------------------------------------------------------------
    ' SQL 実行（検索系）　戻値：DataSet（結果は Tables(0)）
    '------------------------------------------------------------
    Public Function ExecuteSql3(ByVal pSql As String, Optional ByVal pTimeout As Integer = -1) As DataSet
        Dim ds As New DataSet
        Using cmd As OdbcCommand = CreateCommand(pSql, pTimeout)
            Using da As New OdbcDataAdapter(cmd)
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function

    '------------------------------------------------------------
    ' SQL 実行（更新系）　戻値：処理件数
    '------------------------------------------------------------
    Public Function ExecuteSql5(ByVal pSql As String, Optional ByVal pTimeout As Integer = -1) As Integer
        ' Returns the same result as ExecuteSql, the number of affected rows.
        Return ExecuteSql(pSql, pTimeout)
    End Function

    '------------------------------------------------------------
    ' テーブルの列情報（COLUMN_NAME、TYPE_NAME）
    '------------------------------------------------------------
    Public Function GetSchema(ByVal pTable As String) As DataTable
        Dim dt As New DataTable(pTable)
        dt.Columns.Add("COLUMN_NAME", GetType(String))
        dt.Columns.Add("TYPE_NAME", GetType(String))
        ' The always-false where clause returns no rows but still exposes the column list. pTable
        ' is inserted into the SQL as written.
        Using dr As OdbcDataReader = ExecuteSql2("select * from " & pTable & " where 1 = 0")
            For i As Integer = 0 To dr.FieldCount - 1
                ' Column names are lowercased, so TCD becomes "tcd". The type name is the one the
                ' driver reports.
                dt.Rows.Add(dr.GetName(i).ToLower, dr.GetDataTypeName(i))
            Next
        End Using
        Return dt
    End Function

    '------------------------------------------------------------
    ' トランザクション
    '------------------------------------------------------------
    Public Sub BeginTransaction()
        ' Connect must have been called first; unlike CreateCommand, this method does not check
        ' for a connection.
        _transaction = _connection.BeginTransaction()
    End Sub

    Public Sub CommitTransaction()
        ' Requires a prior BeginTransaction. After the commit, commands run without a transaction
        ' again.
        _transaction.Commit()
        _transaction = Nothing
    End Sub

    Public Sub RollbackTransaction()
        ' Does nothing when no transaction is open, so it can be called from error handling
        ' without a check.
        If Not _transaction Is Nothing Then
            _transaction.Rollback()
            _transaction = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Repeated calls do nothing, since Disconnect checks both fields for Nothing.
        Disconnect()
    End Sub

End Class

'*******************************************************************************
'   ODBC データベースクラス（バックアップ元）
'*******************************************************************************
Public Class OdbcDatabase2
    Inherits OdbcDatabase
End Class
