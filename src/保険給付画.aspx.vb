' Loads one row of the 保険給付 table into the page and writes it back with an update-time check.
' Sql_Select_Set builds a query from the page fields yearMonth, prefectureNumber, insurerNumber
' and _division. Either Data_Set overload runs that query and passes the first row to Gamen_Set.
' One overload opens and closes its own "kokuho" connection and reports errors with ShowMessage.
' The other runs on a connection the caller owns, logs errors and rethrows them. Data_Update puts
' a new timestamp in _updateCheck(0) before it runs Sql_Update_Set_01, and only on success copies
' it to _updateCheck(1) and stores the array in Session("UpdChk").
Imports System.Reflection

Partial Public Class 保険給付画
    Inherits System.Web.UI.Page

#Region "クラス変数"

#End Region

#Region "コントロール"

#End Region

#Region "共通処理"

    ''' <summary>
    ''' 該当データを画面に再表示
    ''' </summary>
    Private Function Data_Set() As Boolean

        ' This overload owns its connection: it connects, runs the query and disconnects inside
        ' one call, so callers need no open connection.
        Dim cn As OdbcDatabase
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        cn = New OdbcDatabase()
        Dim bln_RtnVal As Boolean = False

        sql = Sql_Select_Set()

        Try
            cn.Connect("kokuho")
            ' The query text is built before the Try, so only connection and execution errors
            ' reach the Catch below.
            dr = cn.ExecuteSql2(sql, -1)

            'データが取得できた時
            If dr.HasRows = True Then
                ' Only the first returned row is read. When nothing matches, Gamen_Set is not
                ' called and the screen keeps its current values.
                dr.Read()
                '入力チェック⇒データセット
                Gamen_Set(dr)
            End If

            cn.Disconnect()
            dr.Dispose()
            ' True means the query ran without error, not that a row was found. An empty result
            ' also returns True.
            bln_RtnVal = True

        Catch ex As Exception
            ' Errors are shown to the user instead of thrown, so the caller sees only the False
            ' result.
            ShowMessage("Data_Set", ex.Message)
            ' dr is still Nothing if Connect or ExecuteSql2 threw, hence the check before Dispose.
            If dr IsNot Nothing Then dr.Dispose()
            cn.Disconnect()

        End Try

        Return bln_RtnVal

    End Function

    ''' <summary>
    ''' 該当データを画面に再表示
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean

        ' This overload uses the caller's open connection and never connects or disconnects, so it
        ' can run alongside other statements on that connection.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim bln_RtnVal As Boolean = False
        Dim strUAddr As String
        Dim strUAgent As String
        Dim strPrg As String

        ' The current method name is captured for the error log entry below.
        strPrg = MethodBase.GetCurrentMethod().Name

        sql = Sql_Select_Set()

        Try
            dr = db.ExecuteSql2(sql, -1)

            'データが取得できた時
            If dr.HasRows = True Then
                dr.Read()
                '入力チェック⇒データセット
                Gamen_Set(dr)
            End If
            dr.Dispose()
            bln_RtnVal = True

        Catch ex As Exception
            ' The log line combines the client address, the browser name and version, guserid, the
            ' page name and the method name with the exception's source and message.
            strUAddr = Web.HttpContext.Current.Request.UserHostAddress
            strUAgent = Request.Browser.Browser + Request.Browser.Version
            Call _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, strUAddr, strUAgent, _
                           guserid, "保険給付画", strPrg, ex.Source, ex.Message))
            If dr IsNot Nothing Then dr.Dispose()
            ' The exception goes back to the caller after logging, so this overload either returns
            ' True or throws and never returns False.
            Throw ex

        End Try

        Return bln_RtnVal

    End Function

    ''' <summary>
    ''' データの更新チェック(更新時)
    ''' </summary>
    ''' <param name="db">DB接続情報</param>
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean

        Dim strSQL As String = ""
        Dim bln_RtnVal As Boolean = False
        Dim strUAddr As String
        Dim strUAgent As String
        Dim strPrg As String
        Dim UPDDT As Date

        strPrg = MethodBase.GetCurrentMethod().Name

        ' A single Date.Now reading is used, so the date, time and millisecond parts of the stamp
        ' come from the same instant.
        UPDDT = Date.Now

        '更新チェック用の更新日時をセット
        _updateCheck(0) = UPDDT.ToString("yyyy/MM/dd HH:mm:ss") & UPDDT.Millisecond

        ' The stamp is cut to 20 characters, so only the first millisecond digit is kept: 345
        ' becomes "3" and 7 stays "7". The string always has at least 20 characters, so the cut
        ' cannot fail.
        _updateCheck(0) = _updateCheck(0).Substring(0, 20)

        Try
            ' _updateCheck(0) already holds the new stamp when Sql_Update_Set_01 is called.
            strSQL = Sql_Update_Set_01()

            ' A result of 0 from ExecuteSql5 is treated as another user having already processed
            ' the record. The thrown message tells the user to return to the menu.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' _updateCheck(1) takes the new stamp only after the statement succeeds. On failure,
            ' (0) holds the new stamp and (1) keeps its old value.
            _updateCheck(1) = _updateCheck(0)
            'クライアントの更新チェック用の更新日時をセット
            Session("UpdChk") = _updateCheck

            bln_RtnVal = True

        Catch ex As Exception
            strUAddr = Web.HttpContext.Current.Request.UserHostAddress
            strUAgent = Request.Browser.Browser + Request.Browser.Version
            Call _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, strUAddr, strUAgent, _
                           guserid, "保険給付画", strPrg, ex.Source, ex.Message))
            ' The exception is logged the same way as in Data_Set and then passed back to the
            ' caller, whose connection is left open.
            Throw ex

        End Try

        Return bln_RtnVal

    End Function

#End Region

#Region "SQL"
    ''' <summary>
    ''' SELECT文作成(保険データ)
    ''' </summary>
    ''' <returns>SELECT文</returns>
    Private Function Sql_Select_Set() As String

        ' The query has one fixed column list, built line by line.
        Dim strSQL As String = ""

        ' --- Select
        strSQL = "select "
        ' Every column gets a "tb1_" alias, so reader fields are named tb1_TUKI, tb1_T11 and so
        ' on.
        strSQL &= " tb1.TUKI as tb1_TUKI"

        strSQL &= ",tb1.NENDO as tb1_NENDO"

        strSQL &= ",tb1.TCD as tb1_TCD"

        strSQL &= ",tb1.HCD as tb1_HCD"

        ' The T columns follow the pattern T plus a group number plus a position. Groups 1 to 4
        ' have three positions each (T11 to T43), and groups 5 to 28 have six each (T51 to T286),
        ' giving 156 T columns.
        strSQL &= ",tb1.T11 as tb1_T11"

        strSQL &= ",tb1.T12 as tb1_T12"

        strSQL &= ",tb1.T13 as tb1_T13"

        strSQL &= ",tb1.T21 as tb1_T21"

        strSQL &= ",tb1.T22 as tb1_T22"

        strSQL &= ",tb1.T23 as tb1_T23"

        strSQL &= ",tb1.T31 as tb1_T31"

        strSQL &= ",tb1.T32 as tb1_T32"

        strSQL &= ",tb1.T33 as tb1_T33"

        strSQL &= ",tb1.T41 as tb1_T41"

        strSQL &= ",tb1.T42 as tb1_T42"

        strSQL &= ",tb1.T43 as tb1_T43"

        strSQL &= ",tb1.T51 as tb1_T51"

        strSQL &= ",tb1.T52 as tb1_T52"

        strSQL &= ",tb1.T53 as tb1_T53"

        strSQL &= ",tb1.T54 as tb1_T54"

        strSQL &= ",tb1.T55 as tb1_T55"

        strSQL &= ",tb1.T56 as tb1_T56"

        strSQL &= ",tb1.T61 as tb1_T61"

        strSQL &= ",tb1.T62 as tb1_T62"

        strSQL &= ",tb1.T63 as tb1_T63"

        strSQL &= ",tb1.T64 as tb1_T64"

        strSQL &= ",tb1.T65 as tb1_T65"

        strSQL &= ",tb1.T66 as tb1_T66"

        strSQL &= ",tb1.T71 as tb1_T71"

        strSQL &= ",tb1.T72 as tb1_T72"

        strSQL &= ",tb1.T73 as tb1_T73"

        strSQL &= ",tb1.T74 as tb1_T74"

        strSQL &= ",tb1.T75 as tb1_T75"

        strSQL &= ",tb1.T76 as tb1_T76"

        strSQL &= ",tb1.T81 as tb1_T81"

        strSQL &= ",tb1.T82 as tb1_T82"

        strSQL &= ",tb1.T83 as tb1_T83"

        strSQL &= ",tb1.T84 as tb1_T84"

        strSQL &= ",tb1.T85 as tb1_T85"

        strSQL &= ",tb1.T86 as tb1_T86"

        strSQL &= ",tb1.T91 as tb1_T91"

        strSQL &= ",tb1.T92 as tb1_T92"

        strSQL &= ",tb1.T93 as tb1_T93"

        strSQL &= ",tb1.T94 as tb1_T94"

        strSQL &= ",tb1.T95 as tb1_T95"

        strSQL &= ",tb1.T96 as tb1_T96"

        strSQL &= ",tb1.T101 as tb1_T101"

        strSQL &= ",tb1.T102 as tb1_T102"

        strSQL &= ",tb1.T103 as tb1_T103"

        strSQL &= ",tb1.T104 as tb1_T104"

        strSQL &= ",tb1.T105 as tb1_T105"

        strSQL &= ",tb1.T106 as tb1_T106"

        strSQL &= ",tb1.T111 as tb1_T111"

        strSQL &= ",tb1.T112 as tb1_T112"

        strSQL &= ",tb1.T113 as tb1_T113"

        strSQL &= ",tb1.T114 as tb1_T114"

        strSQL &= ",tb1.T115 as tb1_T115"

        strSQL &= ",tb1.T116 as tb1_T116"

        strSQL &= ",tb1.T121 as tb1_T121"

        strSQL &= ",tb1.T122 as tb1_T122"

        strSQL &= ",tb1.T123 as tb1_T123"

        strSQL &= ",tb1.T124 as tb1_T124"

        strSQL &= ",tb1.T125 as tb1_T125"

        strSQL &= ",tb1.T126 as tb1_T126"

        strSQL &= ",tb1.T131 as tb1_T131"

        strSQL &= ",tb1.T132 as tb1_T132"

        strSQL &= ",tb1.T133 as tb1_T133"

        strSQL &= ",tb1.T134 as tb1_T134"

        strSQL &= ",tb1.T135 as tb1_T135"

        strSQL &= ",tb1.T136 as tb1_T136"

        strSQL &= ",tb1.T141 as tb1_T141"

        strSQL &= ",tb1.T142 as tb1_T142"

        strSQL &= ",tb1.T143 as tb1_T143"

        strSQL &= ",tb1.T144 as tb1_T144"

        strSQL &= ",tb1.T145 as tb1_T145"

        strSQL &= ",tb1.T146 as tb1_T146"

        strSQL &= ",tb1.T151 as tb1_T151"

        strSQL &= ",tb1.T152 as tb1_T152"

        strSQL &= ",tb1.T153 as tb1_T153"

        strSQL &= ",tb1.T154 as tb1_T154"

        strSQL &= ",tb1.T155 as tb1_T155"

        strSQL &= ",tb1.T156 as tb1_T156"

        strSQL &= ",tb1.T161 as tb1_T161"

        strSQL &= ",tb1.T162 as tb1_T162"

        strSQL &= ",tb1.T163 as tb1_T163"

        strSQL &= ",tb1.T164 as tb1_T164"

        strSQL &= ",tb1.T165 as tb1_T165"

        strSQL &= ",tb1.T166 as tb1_T166"

        strSQL &= ",tb1.T171 as tb1_T171"

        strSQL &= ",tb1.T172 as tb1_T172"

        strSQL &= ",tb1.T173 as tb1_T173"

        strSQL &= ",tb1.T174 as tb1_T174"

        strSQL &= ",tb1.T175 as tb1_T175"

        strSQL &= ",tb1.T176 as tb1_T176"

        strSQL &= ",tb1.T181 as tb1_T181"

        strSQL &= ",tb1.T182 as tb1_T182"

        strSQL &= ",tb1.T183 as tb1_T183"

        strSQL &= ",tb1.T184 as tb1_T184"

        strSQL &= ",tb1.T185 as tb1_T185"

        strSQL &= ",tb1.T186 as tb1_T186"

        strSQL &= ",tb1.T191 as tb1_T191"

        strSQL &= ",tb1.T192 as tb1_T192"

        strSQL &= ",tb1.T193 as tb1_T193"

        strSQL &= ",tb1.T194 as tb1_T194"

        strSQL &= ",tb1.T195 as tb1_T195"

        strSQL &= ",tb1.T196 as tb1_T196"

        strSQL &= ",tb1.T201 as tb1_T201"

        strSQL &= ",tb1.T202 as tb1_T202"

        strSQL &= ",tb1.T203 as tb1_T203"

        strSQL &= ",tb1.T204 as tb1_T204"

        strSQL &= ",tb1.T205 as tb1_T205"

        strSQL &= ",tb1.T206 as tb1_T206"

        strSQL &= ",tb1.T211 as tb1_T211"

        strSQL &= ",tb1.T212 as tb1_T212"

        strSQL &= ",tb1.T213 as tb1_T213"

        strSQL &= ",tb1.T214 as tb1_T214"

        strSQL &= ",tb1.T215 as tb1_T215"

        strSQL &= ",tb1.T216 as tb1_T216"

        strSQL &= ",tb1.T221 as tb1_T221"

        strSQL &= ",tb1.T222 as tb1_T222"

        strSQL &= ",tb1.T223 as tb1_T223"

        strSQL &= ",tb1.T224 as tb1_T224"

        strSQL &= ",tb1.T225 as tb1_T225"

        strSQL &= ",tb1.T226 as tb1_T226"

        strSQL &= ",tb1.T231 as tb1_T231"

        strSQL &= ",tb1.T232 as tb1_T232"

        strSQL &= ",tb1.T233 as tb1_T233"

        strSQL &= ",tb1.T234 as tb1_T234"

        strSQL &= ",tb1.T235 as tb1_T235"

        strSQL &= ",tb1.T236 as tb1_T236"

        strSQL &= ",tb1.T241 as tb1_T241"

        strSQL &= ",tb1.T242 as tb1_T242"

        strSQL &= ",tb1.T243 as tb1_T243"

        strSQL &= ",tb1.T244 as tb1_T244"

        strSQL &= ",tb1.T245 as tb1_T245"

        strSQL &= ",tb1.T246 as tb1_T246"

        strSQL &= ",tb1.T251 as tb1_T251"

        strSQL &= ",tb1.T252 as tb1_T252"

        strSQL &= ",tb1.T253 as tb1_T253"

        strSQL &= ",tb1.T254 as tb1_T254"

        strSQL &= ",tb1.T255 as tb1_T255"

        strSQL &= ",tb1.T256 as tb1_T256"

        strSQL &= ",tb1.T261 as tb1_T261"

        strSQL &= ",tb1.T262 as tb1_T262"

        strSQL &= ",tb1.T263 as tb1_T263"

        strSQL &= ",tb1.T264 as tb1_T264"

        strSQL &= ",tb1.T265 as tb1_T265"

        strSQL &= ",tb1.T266 as tb1_T266"

        strSQL &= ",tb1.T271 as tb1_T271"

        strSQL &= ",tb1.T272 as tb1_T272"

        strSQL &= ",tb1.T273 as tb1_T273"

        strSQL &= ",tb1.T274 as tb1_T274"

        strSQL &= ",tb1.T275 as tb1_T275"

        strSQL &= ",tb1.T276 as tb1_T276"

        strSQL &= ",tb1.T281 as tb1_T281"

        strSQL &= ",tb1.T282 as tb1_T282"

        strSQL &= ",tb1.T283 as tb1_T283"

        strSQL &= ",tb1.T284 as tb1_T284"

        strSQL &= ",tb1.T285 as tb1_T285"

        strSQL &= ",tb1.T286 as tb1_T286"

        ' UPDCHK is read together with the data columns.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"


        ' The where clause matches TUKI against yearMonth in quotes, and TCD, HCD and DIV against
        ' prefectureNumber, insurerNumber and _division without quotes. All four fields must be
        ' set before this method is called.
        strSQL &= " from 保険給付 as tb1"

        ' --- Where
        strSQL &= "  where tb1.TUKI =  '" & yearMonth & "' " & " and  tb1.TCD =  " & prefectureNumber.ToString & "  and  tb1.HCD =  " & _
                  insurerNumber.ToString & "  and  tb1.DIV =  " & _division & ""


        ' The statement ends with a semicolon before it is handed to ExecuteSql2.
        strSQL &= ";"

        ' The result is returned by assigning to the function name, which ends with the full
        ' SELECT text.
        Sql_Select_Set = strSQL

    End Function

#End Region

End Class
