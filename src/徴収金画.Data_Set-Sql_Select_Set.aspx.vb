Imports System.Data.Odbc

Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 画面初期値取得処理（自分で接続、切断）
    ''' True also when no row is found; on an error the message is shown and False is returned.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim dbcIf As New OdbcDatabase
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        Try
            '接続
            dbcIf.Connect("kokuho")
            '取得データセット処理
            rs = dbcIf.ExecuteSql2(strSQL, -1, yearMonth, todofukenNumber, hokenshaNumber, _divisionCode)
            If rs.HasRows Then
                rs.Read()
                '画面にセット
                Call Gamen_Set(rs)
            End If
            rs.Dispose()
            '切断
            dbcIf.Disconnect()
            Data_Set = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
            If rs IsNot Nothing Then rs.Dispose()
            dbcIf.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' 画面再表示処理（呼び出し側の接続、トランザクション）
    ''' Errors are logged and thrown on, so 登録ボタン_Click rolls back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim sFncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        Try
            rs = db.ExecuteSql2(strSQL, -1, yearMonth, todofukenNumber, hokenshaNumber, _divisionCode)
            If rs.HasRows Then
                rs.Read()
                '画面にセット
                Call Gamen_Set(rs)
            End If
            rs.Dispose()
            Data_Set = True
        Catch ex As Exception
            Dim sIpAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, sIpAddress, sBrowser, guserid, "徴収金画", sFncName, ex.Source, ex.Message))
            If rs IsNot Nothing Then rs.Dispose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 更新処理（呼び出し側の接続、トランザクション）
    ''' Writes the screen under a fresh UPDCHK stamp. No row updated means another session saved
    ''' the row since it was read, and the message for that is thrown.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean
        Dim strSQL As String = ""
        Dim sFncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim dt As DateTime = DateTime.Now
        Data_Update = False
        '更新チェック用の新しい値（yyyy/MM/dd HH:mm:ss とミリ秒の先頭桁、20文字）
        _updateCheckValues(0) = (dt.ToString("yyyy/MM/dd HH:mm:ss") & dt.Millisecond).Substring(0, 20)
        Try
            strSQL = Sql_Update_Set_01()
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            _updateCheckValues(1) = _updateCheckValues(0)
            Session("UpdChk") = _updateCheckValues
            Data_Update = True
        Catch ex As Exception
            Dim sIpAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, sIpAddress, sBrowser, guserid, "徴収金画", sFncName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ＳＱＬ文（SELECT)徴収金
    ''' The columns Gamen_Set reads (T11 to T286, T291 to T316, T331 to T346 and UPDCHK), aliased
    ''' tb1_, for this month, prefecture, insurer and division. The key is written as
    ''' Sql_Update_Set_01 writes it.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sCom As String = "select "
        For Each iRow As Integer In New Integer() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20,
                                                   21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 33, 34}
            For iCol As Integer = 1 To 6
                sCom &= "tb1.T" & iRow & iCol & " as tb1_T" & iRow & iCol & ","
            Next
        Next
        sCom &= "tb1.UPDCHK as tb1_UPDCHK"
        sCom &= " from 徴収金 as tb1"
        sCom &= "  where tb1.TUKI =  ?  and  tb1.TCD =  ?  and  tb1.HCD =  ?  and  tb1.DIV =  ?;"
        Return sCom
    End Function

End Class
