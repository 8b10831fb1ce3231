' Loads one row of the 高額療養 table for the page's current key onto the screen, and writes changes
' guarded by an update-check stamp. Data_Set has two forms. One opens and closes its own "kokuho"
' connection and reports errors in a message box, returning False. The other uses the caller's
' connection, logs errors and rethrows them. Both build their query with Sql_Select_Set and pass
' the first row to Gamen_Set. Data_Update writes a fresh stamp into _updateCheck, runs
' Sql_Update_Set_01, and keeps the stamp array in Session("UpdChk") when a row was changed.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Reflection
Imports System.Data.Odbc


Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True whenever the query ran without an exception, even if no row matched; in that
    ''' case Gamen_Set is not called, so the controls keep whatever they held before.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dbReader As OdbcDataReader = Nothing   ' 定義
        Dim Sql As String = ""

        Dim db As OdbcDatabase = New OdbcDatabase    ' DBIFを生成
        ' The result starts False so that every path through the Catch block returns False.
        Data_Set = False

        Sql = Sql_Select_Set()

        Try
            db.Connect("kokuho")

            dbReader = db.ExecuteSql2(Sql, -1)
            ' Only the first row is read and shown, even if the key matches more than one record.
            If dbReader.HasRows = True Then   ' 該当のデータあり
                'レコードより各項目を設定
                dbReader.Read()
                Gamen_Set(dbReader)
            End If

            db.Disconnect()

            dbReader.Dispose()    ' DataReaderオブジェクト解放

            Data_Set = True
        Catch ex As Exception
            ' The error is shown to the user rather than rethrown, so callers of this form only
            ' see the False result.
            ShowMessageBox("Data_Set", ex.Message)
            ' The reader is still Nothing if Connect or ExecuteSql2 threw, hence the check before
            ' releasing it.
            If dbReader IsNot Nothing Then dbReader.Dispose()
            db.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' This form neither connects nor disconnects; the caller owns the connection. Failure reaches
    ''' the caller as an exception, not as a False result.
    ''' </summary>
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        Dim dbReader As OdbcDataReader = Nothing   ' 定義
        Dim Sql As String = ""
        Data_Set = False
        ' The method name is captured up front so the error log can record which routine failed.
        Dim processName As String = MethodBase.GetCurrentMethod.Name

        Sql = Sql_Select_Set()

        Try
            dbReader = db.ExecuteSql2(Sql, -1)
            If dbReader.HasRows = True Then   ' 該当のデータあり
                'レコードより各項目を設定
                dbReader.Read()
                Gamen_Set(dbReader)
            End If

            dbReader.Dispose()    ' DataReaderオブジェクト解放

            Data_Set = True
        Catch ex As Exception
            ' The log entry combines the client address, browser name and version, guserid, the
            ' page name, this method name, and the exception's source and message, laid out by
            ' _common.ErrorLogMessageFormat.
            Dim IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim BRW As String = Request.Browser.Browser & Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, IP, BRW, guserid, "高額療養画", processName, ex.Source, ex.Message))
            If dbReader IsNot Nothing Then dbReader.Dispose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses the caller's connection like the second Data_Set. Any failure, including a lost update,
    ''' is logged and rethrown.
    ''' </summary>
    Private Function Data_Update(db As OdbcDatabase) As Boolean
        Dim Sql As String = ""
        Dim processName As String = MethodBase.GetCurrentMethod.Name
        Data_Update = False
        Dim now As DateTime = DateTime.Now
        ' The 19-character date-time text gets the millisecond count appended, then is cut to 20
        ' characters, so only the leading digit of the millisecond survives: 457 keeps "4", 57
        ' keeps "5", 7 keeps "7".
        _updateCheck(0) = now.ToString("yyyy/MM/dd HH:mm:ss") & now.Millisecond
        ' The new stamp is set in slot 0 before the update statement is built, so it is already in
        ' place when Sql_Update_Set_01 runs.
        _updateCheck(0) = _updateCheck(0).Substring(0, 20)

        Try
            Sql = Sql_Update_Set_01()
            ' A result of 0 from ExecuteSql5 is treated as the record having been changed by
            ' someone else. The thrown message tells the user to return to the menu.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' After a successful update both slots hold the new stamp, and the whole array is
                ' stored in Session("UpdChk") for later requests.
                _updateCheck(1) = _updateCheck(0)
                Session("UpdChk") = _updateCheck
            End If

            Data_Update = True
        Catch ex As Exception
            Dim IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim BRW As String = Request.Browser.Browser & Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, IP, BRW, guserid, "高額療養画", processName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Each column is aliased as "tb1_" plus its own name. Reading the result by alias or by
    ''' position depends on this list.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sqlstat As String = ""

        sqlstat = "select "
        sqlstat = sqlstat & " tb1.TUKI as tb1_TUKI"
        sqlstat = sqlstat & ",tb1.NENDO as tb1_NENDO"
        sqlstat = sqlstat & ",tb1.TCD as tb1_TCD"
        sqlstat = sqlstat & ",tb1.HCD as tb1_HCD"
        sqlstat = sqlstat & ",tb1.T12 as tb1_T12"
        sqlstat = sqlstat & ",tb1.T13 as tb1_T13"
        sqlstat = sqlstat & ",tb1.T22 as tb1_T22"
        sqlstat = sqlstat & ",tb1.T23 as tb1_T23"
        sqlstat = sqlstat & ",tb1.T32 as tb1_T32"
        sqlstat = sqlstat & ",tb1.T33 as tb1_T33"
        sqlstat = sqlstat & ",tb1.T42 as tb1_T42"
        sqlstat = sqlstat & ",tb1.T43 as tb1_T43"
        sqlstat = sqlstat & ",tb1.T52 as tb1_T52"
        sqlstat = sqlstat & ",tb1.T53 as tb1_T53"
        sqlstat = sqlstat & ",tb1.T62 as tb1_T62"
        sqlstat = sqlstat & ",tb1.T63 as tb1_T63"
        sqlstat = sqlstat & ",tb1.T72 as tb1_T72"
        sqlstat = sqlstat & ",tb1.T73 as tb1_T73"
        sqlstat = sqlstat & ",tb1.T82 as tb1_T82"
        sqlstat = sqlstat & ",tb1.T83 as tb1_T83"
        sqlstat = sqlstat & ",tb1.T92 as tb1_T92"
        sqlstat = sqlstat & ",tb1.T93 as tb1_T93"
        sqlstat = sqlstat & ",tb1.T102 as tb1_T102"
        sqlstat = sqlstat & ",tb1.T103 as tb1_T103"
        ' The T15x columns sit between the T10x and T12x groups, and this placement repeats in
        ' every group below. Column positions in the reader follow this listed order, not numeric
        ' order.
        sqlstat = sqlstat & ",tb1.T152 as tb1_T152"
        sqlstat = sqlstat & ",tb1.T153 as tb1_T153"
        sqlstat = sqlstat & ",tb1.T122 as tb1_T122"
        sqlstat = sqlstat & ",tb1.T123 as tb1_T123"
        sqlstat = sqlstat & ",tb1.T132 as tb1_T132"
        sqlstat = sqlstat & ",tb1.T133 as tb1_T133"
        sqlstat = sqlstat & ",tb1.T142 as tb1_T142"
        sqlstat = sqlstat & ",tb1.T143 as tb1_T143"
        sqlstat = sqlstat & ",tb1.T14 as tb1_T14"
        sqlstat = sqlstat & ",tb1.T24 as tb1_T24"
        sqlstat = sqlstat & ",tb1.T34 as tb1_T34"
        sqlstat = sqlstat & ",tb1.T44 as tb1_T44"
        sqlstat = sqlstat & ",tb1.T54 as tb1_T54"
        sqlstat = sqlstat & ",tb1.T64 as tb1_T64"
        sqlstat = sqlstat & ",tb1.T74 as tb1_T74"
        sqlstat = sqlstat & ",tb1.T84 as tb1_T84"
        sqlstat = sqlstat & ",tb1.T94 as tb1_T94"
        sqlstat = sqlstat & ",tb1.T104 as tb1_T104"
        sqlstat = sqlstat & ",tb1.T154 as tb1_T154"
        sqlstat = sqlstat & ",tb1.T124 as tb1_T124"
        sqlstat = sqlstat & ",tb1.T134 as tb1_T134"
        sqlstat = sqlstat & ",tb1.T144 as tb1_T144"
        sqlstat = sqlstat & ",tb1.T15 as tb1_T15"
        sqlstat = sqlstat & ",tb1.T25 as tb1_T25"
        sqlstat = sqlstat & ",tb1.T35 as tb1_T35"
        sqlstat = sqlstat & ",tb1.T45 as tb1_T45"
        sqlstat = sqlstat & ",tb1.T55 as tb1_T55"
        sqlstat = sqlstat & ",tb1.T65 as tb1_T65"
        sqlstat = sqlstat & ",tb1.T75 as tb1_T75"
        sqlstat = sqlstat & ",tb1.T85 as tb1_T85"
        sqlstat = sqlstat & ",tb1.T95 as tb1_T95"
        sqlstat = sqlstat & ",tb1.T105 as tb1_T105"
        sqlstat = sqlstat & ",tb1.T155 as tb1_T155"
        sqlstat = sqlstat & ",tb1.T125 as tb1_T125"
        sqlstat = sqlstat & ",tb1.T135 as tb1_T135"
        sqlstat = sqlstat & ",tb1.T145 as tb1_T145"
        sqlstat = sqlstat & ",tb1.T16 as tb1_T16"
        sqlstat = sqlstat & ",tb1.T26 as tb1_T26"
        sqlstat = sqlstat & ",tb1.T36 as tb1_T36"
        sqlstat = sqlstat & ",tb1.T46 as tb1_T46"
        sqlstat = sqlstat & ",tb1.T56 as tb1_T56"
        sqlstat = sqlstat & ",tb1.T66 as tb1_T66"
        sqlstat = sqlstat & ",tb1.T76 as tb1_T76"
        sqlstat = sqlstat & ",tb1.T86 as tb1_T86"
        sqlstat = sqlstat & ",tb1.T96 as tb1_T96"
        sqlstat = sqlstat & ",tb1.T106 as tb1_T106"
        sqlstat = sqlstat & ",tb1.T156 as tb1_T156"
        sqlstat = sqlstat & ",tb1.T126 as tb1_T126"
        sqlstat = sqlstat & ",tb1.T136 as tb1_T136"
        sqlstat = sqlstat & ",tb1.T146 as tb1_T146"
        sqlstat = sqlstat & ",tb1.T17 as tb1_T17"
        sqlstat = sqlstat & ",tb1.T27 as tb1_T27"
        sqlstat = sqlstat & ",tb1.T37 as tb1_T37"
        sqlstat = sqlstat & ",tb1.T47 as tb1_T47"
        sqlstat = sqlstat & ",tb1.T57 as tb1_T57"
        sqlstat = sqlstat & ",tb1.T67 as tb1_T67"
        sqlstat = sqlstat & ",tb1.T77 as tb1_T77"
        sqlstat = sqlstat & ",tb1.T87 as tb1_T87"
        sqlstat = sqlstat & ",tb1.T97 as tb1_T97"
        sqlstat = sqlstat & ",tb1.T107 as tb1_T107"
        sqlstat = sqlstat & ",tb1.T157 as tb1_T157"
        sqlstat = sqlstat & ",tb1.T127 as tb1_T127"
        sqlstat = sqlstat & ",tb1.T137 as tb1_T137"
        sqlstat = sqlstat & ",tb1.T147 as tb1_T147"
        ' From here each T?1 column is followed by its pair of CHK columns, numbered in sequence
        ' from CHK01 to CHK30.
        sqlstat = sqlstat & ",tb1.T11 as tb1_T11"
        sqlstat = sqlstat & ",tb1.CHK01 as tb1_CHK01"
        sqlstat = sqlstat & ",tb1.CHK02 as tb1_CHK02"
        sqlstat = sqlstat & ",tb1.T21 as tb1_T21"
        sqlstat = sqlstat & ",tb1.CHK03 as tb1_CHK03"
        sqlstat = sqlstat & ",tb1.CHK04 as tb1_CHK04"
        sqlstat = sqlstat & ",tb1.T31 as tb1_T31"
        sqlstat = sqlstat & ",tb1.CHK05 as tb1_CHK05"
        sqlstat = sqlstat & ",tb1.CHK06 as tb1_CHK06"
        sqlstat = sqlstat & ",tb1.T41 as tb1_T41"
        sqlstat = sqlstat & ",tb1.CHK07 as tb1_CHK07"
        sqlstat = sqlstat & ",tb1.CHK08 as tb1_CHK08"
        sqlstat = sqlstat & ",tb1.T51 as tb1_T51"
        sqlstat = sqlstat & ",tb1.CHK09 as tb1_CHK09"
        sqlstat = sqlstat & ",tb1.CHK10 as tb1_CHK10"
        sqlstat = sqlstat & ",tb1.T61 as tb1_T61"
        sqlstat = sqlstat & ",tb1.CHK11 as tb1_CHK11"
        sqlstat = sqlstat & ",tb1.CHK12 as tb1_CHK12"
        sqlstat = sqlstat & ",tb1.T71 as tb1_T71"
        sqlstat = sqlstat & ",tb1.CHK13 as tb1_CHK13"
        sqlstat = sqlstat & ",tb1.CHK14 as tb1_CHK14"
        sqlstat = sqlstat & ",tb1.T81 as tb1_T81"
        sqlstat = sqlstat & ",tb1.CHK15 as tb1_CHK15"
        sqlstat = sqlstat & ",tb1.CHK16 as tb1_CHK16"
        sqlstat = sqlstat & ",tb1.T91 as tb1_T91"
        sqlstat = sqlstat & ",tb1.CHK17 as tb1_CHK17"
        sqlstat = sqlstat & ",tb1.CHK18 as tb1_CHK18"
        sqlstat = sqlstat & ",tb1.T101 as tb1_T101"
        sqlstat = sqlstat & ",tb1.CHK19 as tb1_CHK19"
        sqlstat = sqlstat & ",tb1.CHK20 as tb1_CHK20"
        ' The T11x columns are listed out of numeric order (T114 and T115 come before T113), which
        ' again fixes their reader positions.
        sqlstat = sqlstat & ",tb1.T111 as tb1_T111"
        sqlstat = sqlstat & ",tb1.T112 as tb1_T112"
        sqlstat = sqlstat & ",tb1.T114 as tb1_T114"
        sqlstat = sqlstat & ",tb1.T115 as tb1_T115"
        sqlstat = sqlstat & ",tb1.T113 as tb1_T113"
        sqlstat = sqlstat & ",tb1.T116 as tb1_T116"
        sqlstat = sqlstat & ",tb1.T117 as tb1_T117"
        sqlstat = sqlstat & ",tb1.CHK21 as tb1_CHK21"
        sqlstat = sqlstat & ",tb1.CHK22 as tb1_CHK22"
        sqlstat = sqlstat & ",tb1.T121 as tb1_T121"
        sqlstat = sqlstat & ",tb1.CHK23 as tb1_CHK23"
        sqlstat = sqlstat & ",tb1.CHK24 as tb1_CHK24"
        sqlstat = sqlstat & ",tb1.T131 as tb1_T131"
        sqlstat = sqlstat & ",tb1.CHK25 as tb1_CHK25"
        sqlstat = sqlstat & ",tb1.CHK26 as tb1_CHK26"
        sqlstat = sqlstat & ",tb1.T141 as tb1_T141"
        sqlstat = sqlstat & ",tb1.CHK27 as tb1_CHK27"
        sqlstat = sqlstat & ",tb1.CHK28 as tb1_CHK28"
        sqlstat = sqlstat & ",tb1.T151 as tb1_T151"
        sqlstat = sqlstat & ",tb1.CHK29 as tb1_CHK29"
        sqlstat = sqlstat & ",tb1.CHK30 as tb1_CHK30"
        ' UPDCHK is read together with the screen data so the stored stamp travels with the
        ' record.
        sqlstat = sqlstat & ",tb1.UPDCHK as tb1_UPDCHK"
        sqlstat = sqlstat & " from 高額療養 as tb1"

        ' キー部
        sqlstat = sqlstat & "  where tb1.TUKI =  '" & yearMonth & "' " &
                 " and  tb1.TCD =  " & prefectureNumber.ToString &
                 "  and  tb1.HCD =  " & insurerNumber.ToString &
                 "  and  tb1.DIV =  " & _division

        ' The statement is terminated with a semicolon before it is handed to ExecuteSql2.
        sqlstat = sqlstat & ";"

        ' The key values are joined directly into the text. yearMonth is quoted as a string, while
        ' prefectureNumber, insurerNumber and _division go in unquoted, as numbers.
        Sql_Select_Set = sqlstat
    End Function
End Class
