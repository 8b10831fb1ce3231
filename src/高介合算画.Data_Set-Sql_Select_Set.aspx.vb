' Loads one row of the 高介合算 table onto the page and writes changes back under an update-check
' stamp kept in session. Data_Set builds its query with Sql_Select_Set, runs it, reads only the
' first row and passes the positioned reader to Gamen_Set. The parameterless overload opens and
' closes its own connection, shows errors in a message box and returns False. The overload that
' takes a connection leaves that connection open, logs errors and rethrows them. Data_Update makes
' a new stamp, runs the statement from Sql_Update_Set_01, and on success copies the stamp into the
' second slot and saves the array to Session("UpdChk").
Imports System.Data.Odbc

Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Put into the query as the TCD condition. As an Int32 it is 0 until it is assigned, so set it
    ''' before Sql_Select_Set runs.
    ''' </summary>
    Private loginPrefectureCode As Int32            'ログイン時の都道府県番号

#Region " データセット関連 "
    '-----------------------------------------------------------------------------
    ' [機能] データをセットする
    ' [戻値] True:成功 False:失敗
    '-----------------------------------------------------------------------------
    Private Function Data_Set() As Boolean

        ' Starts as Nothing so the Catch can tell whether a reader was created before it disposes
        ' one.
        Dim dr As OdbcDataReader = Nothing
        Dim strSql As String = ""
        ' This overload owns its connection. It is created for each call and disconnected on both
        ' the success path and the error path.
        Dim cn As New OdbcDatabase
        ' The result stays False unless the Try block runs to its end.
        Data_Set = False

        'strSqlに作成したsql文を代入する
        strSql = Sql_Select_Set()

        Try
            ' If connecting fails, control goes to the Catch while dr is still Nothing, so only
            ' Disconnect runs there.
            cn.Connect("kokuho")

            ' The reader depends on cn. It must be read before cn is disconnected.
            dr = cn.ExecuteSql2(strSql, -1)

            'sqlを実行してデータ取得がある場合、データリーダー内を確認する
            If dr.HasRows Then

                ' Only the first matching row is read. Any other rows that match the filter are
                ' ignored.
                dr.Read()

                'データリーダーの値をセットする
                Gamen_Set(dr)
            End If

            ' An empty result also reaches this point and returns True. Gamen_Set is not called in
            ' that case, so the screen keeps its current values.
            cn.Disconnect()
            dr.Dispose()

            Data_Set = True

        Catch ex As Exception
            ' The error is shown to the user and is not rethrown, so the caller sees only a False
            ' result.
            ShowMessageBox("Data_Set", ex.Message)
            If dr IsNot Nothing Then dr.Dispose()
            ' Without a Finally block, cleanup is repeated here so the connection is closed on
            ' failure as well.
            cn.Disconnect()
        End Try

    End Function

    '-----------------------------------------------------------------------------
    ' [機能] データをセットする
    ' [機能] データをセットする（オーバーロードA）
    ' [引数] (In)db：データベース接続クラス
    ' [戻値] True:成功 False:失敗
    '-----------------------------------------------------------------------------
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSql As String = ""
        Data_Set = False
        ' The method name is captured before the Try so that the error log can name this overload.
        Dim methodName As String = Reflection.MethodBase.GetCurrentMethod().Name
        'strSqlに作成したsql文を代入する
        strSql = Sql_Select_Set()

        Try
            ' Runs on the caller's connection. This overload never connects or disconnects, so
            ' other work can share the same db.
            dr = db.ExecuteSql2(strSql, -1)

            'sqlを実行してデータ取得がある場合、データリーダー内を確認する
            If dr.HasRows Then

                ' As in the other overload, only the first row reaches Gamen_Set.
                dr.Read()

                'データリーダーの値をセットする
                Gamen_Set(dr)
            End If

            ' Only the reader is released here. The connection stays open for the caller.
            dr.Dispose()

            Data_Set = True

        Catch ex As Exception
            Dim UserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            ' The log line records the client IP, browser name with version, user id, page name,
            ' method, exception source and message.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, UserIP, Browser, guserid, "高介合算画", methodName, ex.Source, ex.Message))
            If dr IsNot Nothing Then dr.Dispose()
            ' Because the exception is rethrown, this overload either returns True or throws. It
            ' never returns False.
            Throw ex

        End Try

    End Function
#End Region

#Region "Data_Update"
    '-----------------------------------------------------------------------------
    ' [機能] データ更新
    ' [引数] (In)db:データベース接続クラス
    ' [戻値] True:成功 False:失敗
    '-----------------------------------------------------------------------------
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean
        Dim sqlstr As String = ""
        Data_Update = False
        ' Used in the error log in the same way as in Data_Set.
        Dim methodName As String = Reflection.MethodBase.GetCurrentMethod().Name
        'UPDCHK用日付を作成する
        Dim sysdate As DateTime = DateTime.Now
        ' The format gives 19 characters, and the millisecond is appended without padding. With
        ' millisecond 123 the text ends ":ss123", and with 7 it ends ":ss7".
        _updateCheckFlags(0) = sysdate.ToString("yyyy/MM/dd HH:mm:ss") & CStr(sysdate.Millisecond)
        ' Millisecond is always at least one digit, so the length is at least 20 and Substring
        ' cannot fail. Only the first millisecond digit is kept: 123 gives ":ss1" and 7 gives
        ' ":ss7".
        _updateCheckFlags(0) = _updateCheckFlags(0).Substring(0, 20)

        Try
            ' Zero affected rows is treated as a conflict. The exception tells the user that
            ' another user has already processed the data.
            sqlstr = Sql_Update_Set_01()
            'SQL実行(UPDATE文)
            If db.ExecuteSql5(sqlstr, -1) = 0 Then
                'エラーメッセージ表示
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' The second slot is copied only after the row was changed, so the session never
                ' holds a stamp that was not written.
                _updateCheckFlags(1) = _updateCheckFlags(0)
                'セッション更新
                Session("UpdChk") = _updateCheckFlags
            End If

            ' Any exception goes to the Catch and is rethrown, so the result is True or an
            ' exception.
            Data_Update = True
        Catch ex As Exception
            Dim UserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, UserIP, Browser, guserid, "高介合算画", methodName, ex.Source, ex.Message))
            ' Logged in the same format as Data_Set, then passed on to the caller.
            Throw ex
        End Try

    End Function
#End Region

#Region " SQL作成 "
    ''' <summary>
    ''' [機能] Select文作成
    ''' </summary>
    ''' <returns>strSQL文</returns>
    Private Function Sql_Select_Set() As String
        ' Builds one SELECT by appending text. Every column is aliased with the prefix tb1_, so
        ' code that reads the result must use the alias names.
        Dim strSql As String = ""
        strSql = "select "
        strSql = strSql & " tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.T12 as tb1_T12"
        strSql = strSql & ",tb1.T13 as tb1_T13"
        strSql = strSql & ",tb1.T22 as tb1_T22"
        strSql = strSql & ",tb1.T23 as tb1_T23"
        strSql = strSql & ",tb1.T32 as tb1_T32"
        strSql = strSql & ",tb1.T33 as tb1_T33"
        strSql = strSql & ",tb1.T42 as tb1_T42"
        strSql = strSql & ",tb1.T43 as tb1_T43"
        strSql = strSql & ",tb1.T52 as tb1_T52"
        strSql = strSql & ",tb1.T53 as tb1_T53"
        strSql = strSql & ",tb1.T62 as tb1_T62"
        strSql = strSql & ",tb1.T63 as tb1_T63"
        strSql = strSql & ",tb1.T72 as tb1_T72"
        strSql = strSql & ",tb1.T73 as tb1_T73"
        strSql = strSql & ",tb1.T82 as tb1_T82"
        strSql = strSql & ",tb1.T83 as tb1_T83"
        strSql = strSql & ",tb1.T92 as tb1_T92"
        strSql = strSql & ",tb1.T93 as tb1_T93"
        strSql = strSql & ",tb1.T102 as tb1_T102"
        strSql = strSql & ",tb1.T103 as tb1_T103"
        strSql = strSql & ",tb1.T152 as tb1_T152"
        strSql = strSql & ",tb1.T153 as tb1_T153"
        strSql = strSql & ",tb1.T122 as tb1_T122"
        strSql = strSql & ",tb1.T123 as tb1_T123"
        strSql = strSql & ",tb1.T132 as tb1_T132"
        strSql = strSql & ",tb1.T133 as tb1_T133"
        strSql = strSql & ",tb1.T142 as tb1_T142"
        strSql = strSql & ",tb1.T143 as tb1_T143"
        strSql = strSql & ",tb1.T14 as tb1_T14"
        strSql = strSql & ",tb1.T24 as tb1_T24"
        strSql = strSql & ",tb1.T34 as tb1_T34"
        strSql = strSql & ",tb1.T44 as tb1_T44"
        strSql = strSql & ",tb1.T54 as tb1_T54"
        strSql = strSql & ",tb1.T64 as tb1_T64"
        strSql = strSql & ",tb1.T74 as tb1_T74"
        strSql = strSql & ",tb1.T84 as tb1_T84"
        strSql = strSql & ",tb1.T94 as tb1_T94"
        strSql = strSql & ",tb1.T104 as tb1_T104"
        strSql = strSql & ",tb1.T154 as tb1_T154"
        strSql = strSql & ",tb1.T124 as tb1_T124"
        strSql = strSql & ",tb1.T134 as tb1_T134"
        strSql = strSql & ",tb1.T144 as tb1_T144"
        strSql = strSql & ",tb1.T15 as tb1_T15"
        strSql = strSql & ",tb1.T25 as tb1_T25"
        strSql = strSql & ",tb1.T35 as tb1_T35"
        strSql = strSql & ",tb1.T45 as tb1_T45"
        strSql = strSql & ",tb1.T55 as tb1_T55"
        strSql = strSql & ",tb1.T65 as tb1_T65"
        strSql = strSql & ",tb1.T75 as tb1_T75"
        strSql = strSql & ",tb1.T85 as tb1_T85"
        strSql = strSql & ",tb1.T95 as tb1_T95"
        strSql = strSql & ",tb1.T105 as tb1_T105"
        strSql = strSql & ",tb1.T155 as tb1_T155"
        strSql = strSql & ",tb1.T125 as tb1_T125"
        strSql = strSql & ",tb1.T135 as tb1_T135"
        strSql = strSql & ",tb1.T145 as tb1_T145"
        strSql = strSql & ",tb1.T16 as tb1_T16"
        strSql = strSql & ",tb1.T26 as tb1_T26"
        strSql = strSql & ",tb1.T36 as tb1_T36"
        strSql = strSql & ",tb1.T46 as tb1_T46"
        strSql = strSql & ",tb1.T56 as tb1_T56"
        strSql = strSql & ",tb1.T66 as tb1_T66"
        strSql = strSql & ",tb1.T76 as tb1_T76"
        strSql = strSql & ",tb1.T86 as tb1_T86"
        strSql = strSql & ",tb1.T96 as tb1_T96"
        strSql = strSql & ",tb1.T106 as tb1_T106"
        strSql = strSql & ",tb1.T156 as tb1_T156"
        strSql = strSql & ",tb1.T126 as tb1_T126"
        strSql = strSql & ",tb1.T136 as tb1_T136"
        strSql = strSql & ",tb1.T146 as tb1_T146"
        strSql = strSql & ",tb1.T17 as tb1_T17"
        strSql = strSql & ",tb1.T27 as tb1_T27"
        strSql = strSql & ",tb1.T37 as tb1_T37"
        strSql = strSql & ",tb1.T47 as tb1_T47"
        strSql = strSql & ",tb1.T57 as tb1_T57"
        strSql = strSql & ",tb1.T67 as tb1_T67"
        strSql = strSql & ",tb1.T77 as tb1_T77"
        strSql = strSql & ",tb1.T87 as tb1_T87"
        strSql = strSql & ",tb1.T97 as tb1_T97"
        strSql = strSql & ",tb1.T107 as tb1_T107"
        strSql = strSql & ",tb1.T157 as tb1_T157"
        strSql = strSql & ",tb1.T127 as tb1_T127"
        strSql = strSql & ",tb1.T137 as tb1_T137"
        strSql = strSql & ",tb1.T147 as tb1_T147"
        strSql = strSql & ",tb1.T11 as tb1_T11"
        strSql = strSql & ",tb1.CHK01 as tb1_CHK01"
        strSql = strSql & ",tb1.CHK02 as tb1_CHK02"
        strSql = strSql & ",tb1.T21 as tb1_T21"
        strSql = strSql & ",tb1.CHK03 as tb1_CHK03"
        strSql = strSql & ",tb1.CHK04 as tb1_CHK04"
        strSql = strSql & ",tb1.T31 as tb1_T31"
        strSql = strSql & ",tb1.CHK05 as tb1_CHK05"
        strSql = strSql & ",tb1.CHK06 as tb1_CHK06"
        strSql = strSql & ",tb1.T41 as tb1_T41"
        strSql = strSql & ",tb1.CHK07 as tb1_CHK07"
        strSql = strSql & ",tb1.CHK08 as tb1_CHK08"
        strSql = strSql & ",tb1.T51 as tb1_T51"
        strSql = strSql & ",tb1.CHK09 as tb1_CHK09"
        strSql = strSql & ",tb1.CHK10 as tb1_CHK10"
        strSql = strSql & ",tb1.T61 as tb1_T61"
        strSql = strSql & ",tb1.CHK11 as tb1_CHK11"
        strSql = strSql & ",tb1.CHK12 as tb1_CHK12"
        strSql = strSql & ",tb1.T71 as tb1_T71"
        strSql = strSql & ",tb1.CHK13 as tb1_CHK13"
        strSql = strSql & ",tb1.CHK14 as tb1_CHK14"
        strSql = strSql & ",tb1.T81 as tb1_T81"
        strSql = strSql & ",tb1.CHK15 as tb1_CHK15"
        strSql = strSql & ",tb1.CHK16 as tb1_CHK16"
        strSql = strSql & ",tb1.T91 as tb1_T91"
        strSql = strSql & ",tb1.CHK17 as tb1_CHK17"
        strSql = strSql & ",tb1.CHK18 as tb1_CHK18"
        strSql = strSql & ",tb1.T101 as tb1_T101"
        strSql = strSql & ",tb1.CHK19 as tb1_CHK19"
        strSql = strSql & ",tb1.CHK20 as tb1_CHK20"
        strSql = strSql & ",tb1.T111 as tb1_T111"
        strSql = strSql & ",tb1.T112 as tb1_T112"
        strSql = strSql & ",tb1.T114 as tb1_T114"
        strSql = strSql & ",tb1.T115 as tb1_T115"
        strSql = strSql & ",tb1.T113 as tb1_T113"
        strSql = strSql & ",tb1.T116 as tb1_T116"
        strSql = strSql & ",tb1.T117 as tb1_T117"
        strSql = strSql & ",tb1.CHK21 as tb1_CHK21"
        strSql = strSql & ",tb1.CHK22 as tb1_CHK22"
        strSql = strSql & ",tb1.T121 as tb1_T121"
        strSql = strSql & ",tb1.CHK23 as tb1_CHK23"
        strSql = strSql & ",tb1.CHK24 as tb1_CHK24"
        strSql = strSql & ",tb1.T131 as tb1_T131"
        strSql = strSql & ",tb1.CHK25 as tb1_CHK25"
        strSql = strSql & ",tb1.CHK26 as tb1_CHK26"
        strSql = strSql & ",tb1.T141 as tb1_T141"
        strSql = strSql & ",tb1.CHK27 as tb1_CHK27"
        strSql = strSql & ",tb1.CHK28 as tb1_CHK28"
        strSql = strSql & ",tb1.T151 as tb1_T151"
        strSql = strSql & ",tb1.CHK29 as tb1_CHK29"
        strSql = strSql & ",tb1.CHK30 as tb1_CHK30"
        ' UPDCHK is read together with the data columns.
        strSql = strSql & ",tb1.UPDCHK as tb1_UPDCHK"
        strSql = strSql & " from 高介合算 as tb1"
        ' TUKI is compared with yearMonth as a quoted string. TCD, HCD and DIV are inserted as
        ' unquoted numbers. With loginPrefectureCode 13, insurerNumber 5 and _division 1, the
        ' clause reads "tb1.TCD =  13 ... tb1.HCD =  5 ... tb1.DIV =  1", and the extra spaces
        ' have no effect.
        strSql = strSql & "  where tb1.TUKI = " & " '" & CStr(yearMonth) & "' " & " and  tb1.TCD = " & " " & loginPrefectureCode.ToString & " " _
            & " and  tb1.HCD = " & " " & insurerNumber.ToString & " " & " and  tb1.DIV = " & " " & CStr(_division)
        ' A semicolon closes the statement before it is returned to Data_Set.
        strSql = strSql & ";"

        Return strSql

    End Function
#End Region

End Class
