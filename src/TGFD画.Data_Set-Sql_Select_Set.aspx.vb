Imports System.Data.Odbc

Partial Public Class TGFD画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 画面初期値取得処理（自分で接続、切断）
    ''' True also when no row is found; on an error the message is shown and False is returned.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim g As New OdbcDatabase
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        Try
            g.Connect("kokuho")                 'DB接続
            rs = g.ExecuteSql2(strSQL, -1, fiscalMonth, prefectureCode, insurerCode, _division)
            If rs.HasRows Then
                rs.Read()
                Call Gamen_Set(rs)                                          '画面にセット
            End If
            rs.Dispose()
            g.Disconnect()                                                  'DB切断
            Data_Set = True
        Catch ex As Exception
            ShowMessageBox("Data_Set", ex.Message)
            If rs IsNot Nothing Then rs.Dispose()
            g.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' 画面再表示処理（呼び出し側の接続、トランザクション）
    ''' Errors are logged and thrown on, so 登録ボタン_Click rolls back.
    ''' </summary>
    Private Function Data_Set(ByVal g As OdbcDatabase) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim mMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        Try
            rs = g.ExecuteSql2(strSQL, -1, fiscalMonth, prefectureCode, insurerCode, _division)
            If rs.HasRows Then
                rs.Read()
                Call Gamen_Set(rs)                                          '画面にセット
            End If
            rs.Dispose()
            Data_Set = True
        Catch ex As Exception
            Dim wUserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wUserAgent As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, wUserHostAddress, wUserAgent, guserid, "TGFD画", mMethodName, ex.Source, ex.Message))
            If rs IsNot Nothing Then rs.Dispose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' TFPDDATA更新（呼び出し側の接続、トランザクション）
    ''' Writes the screen under a fresh UPDCHK stamp. No row updated means another session saved
    ''' the row since it was read, and the message for that is thrown.
    ''' </summary>
    Private Function Data_Update(ByVal g As OdbcDatabase) As Boolean
        Dim strSQL As String = ""
        Dim mMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim dt As DateTime = DateTime.Now
        Data_Update = False
        '更新チェック用の新しい値（yyyy/MM/dd HH:mm:ss とミリ秒の先頭桁、20文字）
        _updateCheck(0) = (dt.ToString("yyyy/MM/dd HH:mm:ss") & dt.Millisecond).Substring(0, 20)
        Try
            strSQL = Sql_Update_Set_01()
            If g.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            _updateCheck(1) = _updateCheck(0)
            Session("UpdChk") = _updateCheck
            Data_Update = True
        Catch ex As Exception
            Dim wUserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wUserAgent As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, wUserHostAddress, wUserAgent, guserid, "TGFD画", mMethodName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ＳＱＬ文（SELECT)TFPDDATA
    ''' The columns Gamen_Set reads, aliased tb1_: rows 1 to 4 have columns 1 to 3, rows 5 to 15
    ''' and 28 columns 1 to 8, rows 16 to 27 columns 1 to 6; then UPDCHK. The key is written as
    ''' Sql_Update_Set_01 writes it.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = "select "
        Dim iLast As Integer
        For iRow As Integer = 1 To 28
            Select Case iRow
                Case 1 To 4
                    iLast = 3
                Case 16 To 27
                    iLast = 6
                Case Else
                    iLast = 8
            End Select
            For iCol As Integer = 1 To iLast
                strSQL = strSQL & "tb1.T" & iRow & iCol & " as tb1_T" & iRow & iCol & ","
            Next
        Next
        strSQL = strSQL & "tb1.UPDCHK as tb1_UPDCHK"
        strSQL = strSQL & " from TFPDDATA as tb1"
        strSQL = strSQL & "  where tb1.TUKI =  ?  and  tb1.TCD =  ?  and  tb1.HCD =  ?  and  tb1.DIV =  ?;"
        Return strSQL
    End Function

End Class
