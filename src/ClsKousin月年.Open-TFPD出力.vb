' Adds rows to TFPDDATA for the 保険者マスタ record matching PrefectureCode and InsurerNumber, over an
' ODBC connection that is either passed in or opened here. The constructor or Open must set up
' _database before TFPD出力 runs, and Close ends it. The gBack flag picks OdbcDatabase2 over
' OdbcDatabase in both Open overloads. The same flag also decides whether Close disposes the
' connection.
Imports System.Data.Odbc

Partial Public Class ClsKousin月年
    Public gﾈﾝｹﾞﾂ1 As Date
    Public gﾈﾝｹﾞﾂ2 As Date
    Public gdiv As Integer

    '調査開始キー

    Private cm As New ClsCommon
    ''' <summary>
    ''' Read by Open when it creates the connection and by Close, so it must be set before Open is
    ''' called.
    ''' </summary>
    Public gBack As Boolean = False
    Private ConFlg As Boolean = False
    Public Sub New()
    End Sub
    ''' <summary>
    ''' A non-Nothing database is adopted and treated as connected. Nothing makes the constructor
    ''' open a default connection, and any connect error propagates out of New.
    ''' </summary>
    Public Sub New(ByVal _db As OdbcDatabase)
        If _db IsNot Nothing Then
            _database = _db
            ConFlg = True
        Else
            Call Open()
        End If
    End Sub

    ''' <summary>
    ''' Returns True or throws, never False, because a failed Connect is rethrown with an "Open "
    ''' prefix.
    ''' </summary>
    Public Function Open() As Boolean

        If gBack = True Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If

        Open = False
        Try
            _database.Connect()
            ConFlg = True
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function
    Public Function Open(ByVal pDsn As String) As Boolean
        If gBack = True Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If

        Open = False
        Try
            _database.Connect(pDsn)
            ConFlg = True
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' When gBack is True the connection is only disconnected and not disposed.
    ''' </summary>
    Public Function Close() As Boolean

        Close = False
        Try
            _database.Disconnect()
            If gBack = False Then
                _database.Dispose()
            End If
            ConFlg = False
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' In VB the parameter gDIV hides the field gdiv, so the field is not read anywhere in this
    ''' method.
    ''' </summary>
    Public Function TFPD出力(ByVal gDIV As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        TFPD出力 = False

        Dim strSQL As String
        strSQL = "select " '----------------------------
        strSQL = strSQL & " tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & " from 保険者マスタ as tb1"
        strSQL = strSQL & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' NOT EXISTS keeps reruns from duplicating data. Once a row exists for this YearMonth,
        ' TCD, HCD and DIV, the select returns nothing and no insert happens.
        strSQL = strSQL & " and NOT EXISTS(select TUKI from TFPDDATA where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        strSQL = strSQL & ";" '------------------------------

        Try
            myReader = _database.ExecuteSql2(strSQL)

            Dim strISQL As String
            If myReader.HasRows Then
                Do Until myReader.Read = False
                    strISQL = "insert into TFPDDATA("
                    strISQL = strISQL & "  NENDO"
                    strISQL = strISQL & " ,TUKI"
                    strISQL = strISQL & " ,TCD"
                    strISQL = strISQL & " ,HCD"
                    strISQL = strISQL & " ,DIV"
                    strISQL = strISQL & " ,SEL"
                    strISQL = strISQL & " ,CDATE"
                    strISQL = strISQL & ")"
                    strISQL = strISQL & " values("
                    strISQL = strISQL & " '" & FiscalYear & "'"
                    strISQL = strISQL & ",'" & YearMonth & "'"
                    ' TCD and HCD are written unquoted, matching the unquoted comparison in the
                    ' select.
                    strISQL = strISQL & "," & myReader("tb1_TCD")
                    strISQL = strISQL & "," & myReader("tb1_HCD")
                    strISQL = strISQL & "," & gDIV
                    strISQL = strISQL & "," & 0
                    ' CDATE holds only the current date as yyyy/MM/dd text, with no time part.
                    strISQL = strISQL & ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    strISQL = strISQL & ");"
                    Call _database.ExecuteSql(strISQL)
                Loop
            End If

            TFPD出力 = True
        Catch ex As Exception
            Throw New Exception("TFPD出力 " & ex.Message, ex)
        Finally
            ' Runs even when an insert throws partway through the loop. Rows inserted before the
            ' failure stay in the table.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

End Class
