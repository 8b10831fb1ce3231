' Reads one row of the 退職振替 table for the page's fiscal year, prefecture, insurer, category and
' division, hands it to Gamen_Set to fill the screen, and saves changes with an update-check
' stamp. Sql_Select_Set builds the SELECT text from the page fields, so those fields must be set
' before either Data_Set overload runs. The parameterless Data_Set opens and closes its own
' "kokuho" connection and turns errors into a message box and a False result. The other Data_Set
' and Data_Update run on a connection the caller owns; they log errors and rethrow them.
' Data_Update sets the stamp in _updateCheckFlags(0), then calls Sql_Update_Set_01, and keeps the
' stamp in Session("UpdChk") only when the update changes a row.
Imports System.Data.Odbc
Imports System.Web

Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' User id written into the error log lines of both logging methods; nothing else here reads
    ''' it.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Put into the WHERE clause unquoted as TCD, together with hokenshaNumber as HCD, so both are
    ''' matched as numbers.
    ''' </summary>
    Private prefectureNumber As Integer
    Private hokenshaNumber As Integer
    ''' <summary>
    ''' Put into the NENDO condition inside quotes through VB's default Date-to-String conversion,
    ''' so the text depends on the current culture and on any time part; changing either changes
    ''' which rows match.
    ''' </summary>
    Private fiscalYear As Date
#Region "モジュール変数"
    ''' <summary>
    ''' Matched against the DIV column in Sql_Select_Set.
    ''' </summary>
    Private _division As Integer
    ''' <summary>
    ''' Matched against the KBN column in Sql_Select_Set.
    ''' </summary>
    Private _categoryCode1 As Integer '1:資格・標準 2:住民　3:保険者
#End Region

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <returns>True:成功False:失敗</returns>
    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""

        Dim ODBC As New OdbcDatabase
        Dim rtn As Boolean = False
        ' The SQL is built outside the Try, so an exception from Sql_Select_Set leaves this method
        ' uncaught instead of going to JMsgBox.
        sql = Sql_Select_Set()
        Try

            ODBC.Connect("kokuho")                     'データベースオープン
            ' The reader stays usable only while the connection is open, which is why Disconnect
            ' and Dispose come after Gamen_Set.
            dr = ODBC.ExecuteSql2(sql, -1)                                                'データリーダ取得
            '画面項目設定
            If dr.HasRows Then
                ' Only the first row is read and any further rows are ignored; with no rows the
                ' screen is left as it was and the method still returns True.
                dr.Read()
                Gamen_Set(dr)
            End If

            ODBC.Disconnect()
            dr.Dispose()

            rtn = True
        Catch ex As Exception
            ' On failure the error is shown to the user and rtn stays False, so callers must check
            ' the result rather than catch an exception.
            JMsgBox("Data_Set", ex.Message)
            ' dr is still Nothing when Connect or ExecuteSql2 threw, hence the check before
            ' Dispose.
            If dr IsNot Nothing Then dr.Dispose()
            ODBC.Disconnect()
        End Try
        Return rtn
    End Function
#Region "DB操作関数"
    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <param name="db">DB接続クラス</param>
    ''' <returns>True:成功False:失敗</returns>
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim rtn As Boolean = False
        ' Name of this method, put into the error log line so the log shows which method failed.
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        sql = Sql_Select_Set()
        Try
            ' Runs on the caller's connection and never opens or closes it, so the caller must
            ' connect first and disconnect afterwards.
            dr = db.ExecuteSql2(sql, -1)                                                'データリーダ取得
            '画面項目設定
            If dr.HasRows Then
                dr.Read()
                ' Like the parameterless version, only the first row reaches Gamen_Set, and an
                ' empty result still counts as success.
                Gamen_Set(dr)
            End If
            dr.Dispose()
            rtn = True
        Catch ex As Exception
            Dim remoteip As String = HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            ' Logs the client address, browser name and version, user, page name, method name and
            ' the exception's source and message in the shared error format.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, remoteip, browser, guserid, "退職振替画", methodName, ex.Source, ex.Message))
            If dr IsNot Nothing Then dr.Dispose()
            ' Rethrows instead of returning False, so this overload either returns True or throws,
            ' and the caller handles the error.
            Throw ex
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' データ更新処理
    ''' </summary>
    ''' <param name="db">DB接続クラス</param>
    ''' <returns>True:成功False:失敗</returns>
    Private Function Data_Update(db As OdbcDatabase) As Boolean
        Dim sql As String = ""
        Dim rtn As Boolean = False
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        '入力済のデータが他ユーザによって更新されていないかを確認する
        Dim dtNow As DateTime = DateTime.Now
        ' The stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) with the millisecond appended without
        ' zero padding, and it is set before Sql_Update_Set_01 is called.
        _updateCheckFlags(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & dtNow.Millisecond
        '表示されているミリ秒を切り捨て
        _updateCheckFlags(0) = _updateCheckFlags(0).Substring(0, 20)
        Try
            sql = Sql_Update_Set_01()
            ' Zero changed rows is taken to mean another user already changed the record; the
            ' thrown message is logged and passed on to the caller.
            If (db.ExecuteSql5(sql, -1)) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            '更新日時の退避
            _updateCheckFlags(1) = _updateCheckFlags(0)
            ' Stores the array under "UpdChk" in the session so it is still there on the next
            ' postback.
            Session("UpdChk") = _updateCheckFlags
            rtn = True
        Catch ex As Exception
            Dim remoteip As String = HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, remoteip, browser, guserid, "退職振替画", methodName, ex.Source, ex.Message))
            Throw ex
        End Try
        Return rtn
    End Function
#End Region

#Region "各種SQL文設定"
    ''' <summary>
    ''' データ取得SQL（READ）
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function Sql_Select_Set() As String
        Dim rtn As String = ""
        ' The SELECT is built by concatenation; each column gets a "tb1_" alias, and Gamen_Set
        ' reads the row by these aliased names, so renaming an alias needs a matching change
        ' there.
        rtn = "select "
        rtn = rtn & " tb1.NENDO as tb1_NENDO"     '年度
        rtn = rtn & ",tb1.TCD as tb1_TCD"     '都道府県負担区分
        rtn = rtn & ",tb1.HCD as tb1_HCD"     '保険者負担区分
        rtn = rtn & ",tb1.T11 as tb1_T11"     '被保険者負担区分(一般給付)
        rtn = rtn & ",tb1.T12 as tb1_T12"     '人数(一般給付)
        rtn = rtn & ",tb1.T13 as tb1_T13"     '金額(一般給付)
        rtn = rtn & ",tb1.T21 as tb1_T21"     '被保険者負担区分(国立療養所費)
        rtn = rtn & ",tb1.T22 as tb1_T22"     '人数(国立療養所費)
        rtn = rtn & ",tb1.T23 as tb1_T23"     '金額(国立療養所費)
        rtn = rtn & ",tb1.T31 as tb1_T31"     '被保険者負担区分(出産費)
        rtn = rtn & ",tb1.T32 as tb1_T32"     '人数(出産費)
        rtn = rtn & ",tb1.T33 as tb1_T33"     '金額(出産費)
        rtn = rtn & ",tb1.T41 as tb1_T41"     '被保険者負担区分(葬祭費)
        rtn = rtn & ",tb1.T42 as tb1_T42"     '人数(葬祭費)
        rtn = rtn & ",tb1.T43 as tb1_T43"     '金額(葬祭費)
        rtn = rtn & ",tb1.T51 as tb1_T51"     '被保険者負担区分(傷病手当_一般給付)
        rtn = rtn & ",tb1.T52 as tb1_T52"     '人数(傷病手当_一般給付)
        rtn = rtn & ",tb1.T53 as tb1_T53"     '金額(傷病手当_一般給付)
        rtn = rtn & ",tb1.T55 as tb1_T55"     'ＰＣ区分(一般給付)
        rtn = rtn & ",tb1.T61 as tb1_T61"     '被保険者負担区分(傷病手当_退職)
        rtn = rtn & ",tb1.T62 as tb1_T62"     '人数(傷病手当_退職)
        rtn = rtn & ",tb1.T63 as tb1_T63"     '金額(傷病手当_退職)
        rtn = rtn & ",tb1.T65 as tb1_T65"     'ＰＣ区分(退職)
        rtn = rtn & ",tb1.T71 as tb1_T71"     '被保険者負担区分(移送費)
        rtn = rtn & ",tb1.T72 as tb1_T72"     '人数(移送費)
        rtn = rtn & ",tb1.T73 as tb1_T73"     '金額(移送費)
        rtn = rtn & ",tb1.T75 as tb1_T75"     'ＰＣ区分(移送費)
        rtn = rtn & ",tb1.T81 as tb1_T81"     '被保険者負担区分(家族療養費)
        rtn = rtn & ",tb1.T82 as tb1_T82"     '人数(家族療養費)
        rtn = rtn & ",tb1.T83 as tb1_T83"     '金額(家族療養費)
        rtn = rtn & ",tb1.T85 as tb1_T85"     'ＰＣ区分(家族療養費)
        rtn = rtn & ",tb1.T91 as tb1_T91"     '被保険者負担区分(家族移送費)
        rtn = rtn & ",tb1.T92 as tb1_T92"     '人数(家族移送費)
        rtn = rtn & ",tb1.T93 as tb1_T93"     '金額(家族移送費)
        rtn = rtn & ",tb1.T95 as tb1_T95"     'ＰＣ区分(家族移送費)
        rtn = rtn & ",tb1.T101 as tb1_T101"     '被保険者負担区分(療養費_一般給付)
        rtn = rtn & ",tb1.T102 as tb1_T102"     '人数(療養費_一般給付)
        rtn = rtn & ",tb1.T103 as tb1_T103"     '金額(療養費_一般給付)
        rtn = rtn & ",tb1.T105 as tb1_T105"     'ＰＣ区分(療養費_一般給付)
        rtn = rtn & ",tb1.T121 as tb1_T121"     '被保険者負担区分(療養費_高額一般給付)
        rtn = rtn & ",tb1.T122 as tb1_T122"     '人数(療養費_高額一般給付)
        rtn = rtn & ",tb1.T123 as tb1_T123"     '金額(療養費_高額一般給付)
        rtn = rtn & ",tb1.T125 as tb1_T125"     'ＰＣ区分(療養費_高額一般給付)
        rtn = rtn & ",tb1.T131 as tb1_T131"     '被保険者負担区分(療養費_退職給付)
        rtn = rtn & ",tb1.T132 as tb1_T132"     '人数(療養費_退職給付)
        rtn = rtn & ",tb1.T133 as tb1_T133"     '金額(療養費_退職給付)
        rtn = rtn & ",tb1.T135 as tb1_T135"     'ＰＣ区分(療養費_退職給付)
        rtn = rtn & ",tb1.T141 as tb1_T141"     '被保険者負担区分(療養費_後期高齢者)
        rtn = rtn & ",tb1.T142 as tb1_T142"     '人数(療養費_後期高齢者)
        rtn = rtn & ",tb1.T143 as tb1_T143"     '金額(療養費_後期高齢者)
        rtn = rtn & ",tb1.T145 as tb1_T145"     'ＰＣ区分(療養費_後期高齢者)
        rtn = rtn & ",tb1.T151 as tb1_T151"     '被保険者負担区分(高額療養費_一般給付)
        rtn = rtn & ",tb1.T152 as tb1_T152"     '人数(高額療養費_一般給付)
        rtn = rtn & ",tb1.T153 as tb1_T153"     '金額(高額療養費_一般給付)
        rtn = rtn & ",tb1.T155 as tb1_T155"     'ＰＣ区分(高額療養費_一般給付)
        rtn = rtn & ",tb1.T161 as tb1_T161"     '被保険者負担区分(高額療養費_高額一般給付)
        rtn = rtn & ",tb1.T162 as tb1_T162"     '人数(高額療養費_高額一般給付)
        rtn = rtn & ",tb1.T163 as tb1_T163"     '金額(高額療養費_高額一般給付)
        rtn = rtn & ",tb1.T165 as tb1_T165"     'ＰＣ区分(高額療養費_高額一般給付)
        rtn = rtn & ",tb1.T171 as tb1_T171"     '被保険者負担区分(高額療養費_退職医療給付)
        rtn = rtn & ",tb1.T172 as tb1_T172"     '人数(高額療養費_退職医療給付)
        rtn = rtn & ",tb1.T173 as tb1_T173"     '金額(高額療養費_退職医療給付)
        rtn = rtn & ",tb1.T175 as tb1_T175"     'ＰＣ区分(高額療養費_退職医療給付)
        rtn = rtn & ",tb1.T181 as tb1_T181"     '被保険者負担区分(高額療養費_後期高齢者)
        rtn = rtn & ",tb1.T182 as tb1_T182"     '人数(高額療養費_後期高齢者)
        rtn = rtn & ",tb1.T183 as tb1_T183"     '金額(高額療養費_後期高齢者)
        rtn = rtn & ",tb1.T185 as tb1_T185"     'ＰＣ区分(高額療養費_後期高齢者)
        rtn = rtn & ",tb1.T191 as tb1_T191"     '被保険者負担区分(高額介護合算療養費)
        rtn = rtn & ",tb1.T192 as tb1_T192"     '人数(高額介護合算療養費)
        rtn = rtn & ",tb1.T193 as tb1_T193"     '金額(高額介護合算療養費)
        rtn = rtn & ",tb1.T195 as tb1_T195"     'ＰＣ区分(高額介護合算療養費)
        rtn = rtn & ",tb1.T201 as tb1_T201"     '被保険者負担区分(移送費_一般給付)
        rtn = rtn & ",tb1.T202 as tb1_T202"     '人数(移送費_一般給付)
        rtn = rtn & ",tb1.T203 as tb1_T203"     '金額(移送費_一般給付)
        rtn = rtn & ",tb1.T205 as tb1_T205"     'ＰＣ区分(移送費_一般給付)
        rtn = rtn & ",tb1.T211 as tb1_T211"     '被保険者負担区分(移送費_退職給付)
        rtn = rtn & ",tb1.T212 as tb1_T212"     '人数(移送費_退職給付)
        rtn = rtn & ",tb1.T213 as tb1_T213"     '金額(移送費_退職給付)
        rtn = rtn & ",tb1.T215 as tb1_T215"     'ＰＣ区分(移送費_退職給付)
        rtn = rtn & ",tb1.T231 as tb1_T231"     '被保険者負担区分(家族療養費_一般給付)
        rtn = rtn & ",tb1.T232 as tb1_T232"     '人数(家族療養費_一般給付)
        rtn = rtn & ",tb1.T233 as tb1_T233"     '金額(家族療養費_一般給付)
        rtn = rtn & ",tb1.T235 as tb1_T235"     'ＰＣ区分(家族療養費_一般給付)
        rtn = rtn & ",tb1.T251 as tb1_T251"     '被保険者負担区分(家族療養費_高額一般給付)
        rtn = rtn & ",tb1.T252 as tb1_T252"     '人数(家族療養費_高額一般給付)
        rtn = rtn & ",tb1.T253 as tb1_T253"     '金額(家族療養費_高額一般給付)
        rtn = rtn & ",tb1.T255 as tb1_T255"     'ＰＣ区分(家族療養費_高額一般給付)
        rtn = rtn & ",tb1.T261 as tb1_T261"     '被保険者負担区分(家族療養費_退職給付)
        rtn = rtn & ",tb1.T262 as tb1_T262"     '人数(家族療養費_退職給付)
        rtn = rtn & ",tb1.T263 as tb1_T263"     '金額(家族療養費_退職給付)
        rtn = rtn & ",tb1.T265 as tb1_T265"     'ＰＣ区分(家族療養費_退職給付)
        rtn = rtn & ",tb1.T15 as tb1_T15"     'ＰＣ区分(一般給付)
        rtn = rtn & ",tb1.T25 as tb1_T25"     'ＰＣ区分(国立療養所)
        rtn = rtn & ",tb1.T35 as tb1_T35"     'ＰＣ区分(出産費)
        rtn = rtn & ",tb1.T45 as tb1_T45"     'ＰＣ区分(葬祭費)
        rtn = rtn & ",tb1.T14 as tb1_T14"     '金額（退職）(一般給付)
        rtn = rtn & ",tb1.T24 as tb1_T24"     '金額（退職）(国立療養所)
        rtn = rtn & ",tb1.T34 as tb1_T34"     '金額（退職）(出産費)
        rtn = rtn & ",tb1.T44 as tb1_T44"     '金額（退職）(葬祭費)
        rtn = rtn & ",tb1.T54 as tb1_T54"     '金額（退職）(傷病手当金)
        rtn = rtn & ",tb1.T64 as tb1_T64"     '金額（退職）(傷病手当金_退職)
        rtn = rtn & ",tb1.T74 as tb1_T74"     '金額（退職）(移送費)
        rtn = rtn & ",tb1.T84 as tb1_T84"     '金額（退職）(家族療養費)
        rtn = rtn & ",tb1.T94 as tb1_T94"     '金額（退職）(家族移送費)
        rtn = rtn & ",tb1.T104 as tb1_T104"     '金額（退職）(療養費)
        rtn = rtn & ",tb1.T111 as tb1_T111"     '被保険者負担区分(出産手当金)
        rtn = rtn & ",tb1.T112 as tb1_T112"     '人数(出産手当金)
        rtn = rtn & ",tb1.T113 as tb1_T113"     '金額(出産手当金)
        rtn = rtn & ",tb1.T114 as tb1_T114"     '金額（退職）(出産手当金)
        rtn = rtn & ",tb1.T115 as tb1_T115"     'ＰＣ区分(出産手当金)
        rtn = rtn & ",tb1.T124 as tb1_T124"     '金額（退職）(療養費_高額一般給付)
        rtn = rtn & ",tb1.T134 as tb1_T134"     '金額（退職）(療養費_退職給付)
        rtn = rtn & ",tb1.T144 as tb1_T144"     '金額（退職）(療養費_後期高齢者)
        rtn = rtn & ",tb1.T154 as tb1_T154"     '金額（退職）(高額療養費_一般給付)
        rtn = rtn & ",tb1.T164 as tb1_T164"     '金額（退職）(高額療養費_高額一般給付)
        rtn = rtn & ",tb1.T174 as tb1_T174"     '金額（退職）(高額療養費_退職医療給付)
        rtn = rtn & ",tb1.T184 as tb1_T184"     '金額（退職）(高額療養費_後期高齢者)
        rtn = rtn & ",tb1.T194 as tb1_T194"     '金額（退職）(高額介護合算療養費)
        rtn = rtn & ",tb1.T204 as tb1_T204"     '金額（退職）(移送費_一般給付)
        rtn = rtn & ",tb1.T214 as tb1_T214"     '金額（退職）(移送費_退職給付)
        rtn = rtn & ",tb1.T221 as tb1_T221"     '被保険者負担区分(被扶養者申請)
        rtn = rtn & ",tb1.T222 as tb1_T222"     '人数(被扶養者申請)
        rtn = rtn & ",tb1.T223 as tb1_T223"     '金額(被扶養者申請)
        rtn = rtn & ",tb1.T224 as tb1_T224"     '金額（退職）(被扶養者申請)
        rtn = rtn & ",tb1.T225 as tb1_T225"     'ＰＣ区分(被扶養者申請)
        rtn = rtn & ",tb1.T234 as tb1_T234"     '金額（退職）(家族療養費_一般給付)
        rtn = rtn & ",tb1.T241 as tb1_T241"     '被保険者負担区分(出産育児一時金_一般給付)
        rtn = rtn & ",tb1.T242 as tb1_T242"     '人数(出産育児一時金_一般給付)
        rtn = rtn & ",tb1.T243 as tb1_T243"     '金額(出産育児一時金_一般給付)
        rtn = rtn & ",tb1.T244 as tb1_T244"     '金額（退職）(出産育児一時金_一般給付)
        rtn = rtn & ",tb1.T245 as tb1_T245"     'ＰＣ区分(出産育児一時金_一般給付)
        rtn = rtn & ",tb1.T254 as tb1_T254"     '金額（退職）(家族療養費_高額一般給付)
        rtn = rtn & ",tb1.T264 as tb1_T264"     '金額（退職）(家族療養費_退職給付)
        ' The update-check column is read along with the data so the screen has the record's
        ' current stamp.
        rtn = rtn & ",tb1.UPDCHK as tb1_UPDCHK"     '更新チェック
        rtn = rtn & " from 退職振替 as tb1"
        ' Key values are pasted straight into the SQL text; only NENDO is quoted, while TCD, HCD,
        ' KBN and DIV are compared as numbers.
        rtn = rtn & "  where tb1.NENDO =  '" & fiscalYear & "' "
        rtn = rtn & " and  tb1.TCD =  " & prefectureNumber.ToString() & " "
        rtn = rtn & " and  tb1.HCD =  " & hokenshaNumber.ToString() & " "
        ' The integer fields are turned into text by VB's implicit conversion during
        ' concatenation, which gives the same digits as the explicit ToString calls above.
        rtn = rtn & " and  tb1.KBN =  " & _categoryCode1 & " "
        rtn = rtn & " and  tb1.DIV =  " & _division

        ' The statement ends with a semicolon and is run as-is by ExecuteSql2.
        rtn = rtn & ";"

        Return rtn
    End Function
#End Region
End Class
