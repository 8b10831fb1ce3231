' A web page that saves a grid of numeric cells into one row of table 徴収金, keyed by month, two
' numeric codes and a division code, and guards the save with an UPDCHK value that must still
' match. The Register handler opens a transaction, calls Data_Update and Data_Set on the same
' connection, and commits. It then clears the back button's OnClientClick. The back handler reads
' that property to choose between two paths. If it is empty, the handler logs and goes back.
' Otherwise it may delete the partly entered row first, then logs a cancel and redirects to the
' menu.
Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ＳＱＬ文（UPDATE)徴収金
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_01() As String
        ' Each grid cell is parsed as Decimal and written back as text, which normalises the
        ' input. Under a culture using a period decimal point, "1,234" becomes 1234. An empty or
        ' non-numeric cell throws FormatException before any SQL is built.
        Dim sCom As String = "UPDATE 徴収金 SET "
        ' Cell names map one to one onto columns: CellRC feeds column TRC. Each row R has six
        ' columns, C = 1 to 6. Rows 1 to 31, 33 and 34 are covered, giving 198 assignments. Column
        ' order in the SET list does not affect the result.
        sCom &= " T11 =  " & Decimal.Parse(Cell11.Text).ToString
        sCom &= ",T12 =  " & Decimal.Parse(Cell12.Text).ToString
        sCom &= ",T13 =  " & Decimal.Parse(Cell13.Text).ToString
        sCom &= ",T14 =  " & Decimal.Parse(Cell14.Text).ToString
        sCom &= ",T15 =  " & Decimal.Parse(Cell15.Text).ToString
        sCom &= ",T16 =  " & Decimal.Parse(Cell16.Text).ToString
        sCom &= ",T21 =  " & Decimal.Parse(Cell21.Text).ToString
        sCom &= ",T22 =  " & Decimal.Parse(Cell22.Text).ToString
        sCom &= ",T23 =  " & Decimal.Parse(Cell23.Text).ToString
        sCom &= ",T24 =  " & Decimal.Parse(Cell24.Text).ToString
        sCom &= ",T25 =  " & Decimal.Parse(Cell25.Text).ToString
        sCom &= ",T26 =  " & Decimal.Parse(Cell26.Text).ToString

        sCom &= ",T31 =  " & Decimal.Parse(Cell31.Text).ToString
        sCom &= ",T32 =  " & Decimal.Parse(Cell32.Text).ToString
        sCom &= ",T33 =  " & Decimal.Parse(Cell33.Text).ToString
        sCom &= ",T34 =  " & Decimal.Parse(Cell34.Text).ToString
        sCom &= ",T35 =  " & Decimal.Parse(Cell35.Text).ToString
        sCom &= ",T36 =  " & Decimal.Parse(Cell36.Text).ToString

        sCom &= ",T41 =  " & Decimal.Parse(Cell41.Text).ToString
        sCom &= ",T42 =  " & Decimal.Parse(Cell42.Text).ToString
        sCom &= ",T43 =  " & Decimal.Parse(Cell43.Text).ToString
        sCom &= ",T44 =  " & Decimal.Parse(Cell44.Text).ToString
        sCom &= ",T45 =  " & Decimal.Parse(Cell45.Text).ToString
        sCom &= ",T46 =  " & Decimal.Parse(Cell46.Text).ToString

        sCom &= ",T51 =  " & Decimal.Parse(Cell51.Text).ToString
        sCom &= ",T52 =  " & Decimal.Parse(Cell52.Text).ToString
        sCom &= ",T53 =  " & Decimal.Parse(Cell53.Text).ToString
        sCom &= ",T54 =  " & Decimal.Parse(Cell54.Text).ToString
        sCom &= ",T55 =  " & Decimal.Parse(Cell55.Text).ToString
        sCom &= ",T56 =  " & Decimal.Parse(Cell56.Text).ToString

        sCom &= ",T61 =  " & Decimal.Parse(Cell61.Text).ToString
        sCom &= ",T62 =  " & Decimal.Parse(Cell62.Text).ToString
        sCom &= ",T63 =  " & Decimal.Parse(Cell63.Text).ToString
        sCom &= ",T64 =  " & Decimal.Parse(Cell64.Text).ToString
        sCom &= ",T65 =  " & Decimal.Parse(Cell65.Text).ToString
        sCom &= ",T66 =  " & Decimal.Parse(Cell66.Text).ToString

        sCom &= ",T71 =  " & Decimal.Parse(Cell71.Text).ToString
        sCom &= ",T72 =  " & Decimal.Parse(Cell72.Text).ToString
        sCom &= ",T73 =  " & Decimal.Parse(Cell73.Text).ToString
        sCom &= ",T74 =  " & Decimal.Parse(Cell74.Text).ToString
        sCom &= ",T75 =  " & Decimal.Parse(Cell75.Text).ToString
        sCom &= ",T76 =  " & Decimal.Parse(Cell76.Text).ToString

        sCom &= ",T81 =  " & Decimal.Parse(Cell81.Text).ToString
        sCom &= ",T82 =  " & Decimal.Parse(Cell82.Text).ToString
        sCom &= ",T83 =  " & Decimal.Parse(Cell83.Text).ToString
        sCom &= ",T84 =  " & Decimal.Parse(Cell84.Text).ToString
        sCom &= ",T85 =  " & Decimal.Parse(Cell85.Text).ToString
        sCom &= ",T86 =  " & Decimal.Parse(Cell86.Text).ToString

        sCom &= ",T91 =  " & Decimal.Parse(Cell91.Text).ToString
        sCom &= ",T92 =  " & Decimal.Parse(Cell92.Text).ToString
        sCom &= ",T93 =  " & Decimal.Parse(Cell93.Text).ToString
        sCom &= ",T94 =  " & Decimal.Parse(Cell94.Text).ToString
        sCom &= ",T95 =  " & Decimal.Parse(Cell95.Text).ToString
        sCom &= ",T96 =  " & Decimal.Parse(Cell96.Text).ToString

        sCom &= ",T101 =  " & Decimal.Parse(Cell101.Text).ToString
        sCom &= ",T102 =  " & Decimal.Parse(Cell102.Text).ToString
        sCom &= ",T103 =  " & Decimal.Parse(Cell103.Text).ToString
        sCom &= ",T104 =  " & Decimal.Parse(Cell104.Text).ToString
        sCom &= ",T105 =  " & Decimal.Parse(Cell105.Text).ToString
        sCom &= ",T106 =  " & Decimal.Parse(Cell106.Text).ToString

        sCom &= ",T111 =  " & Decimal.Parse(Cell111.Text).ToString
        sCom &= ",T112 =  " & Decimal.Parse(Cell112.Text).ToString
        sCom &= ",T113 =  " & Decimal.Parse(Cell113.Text).ToString
        sCom &= ",T114 =  " & Decimal.Parse(Cell114.Text).ToString
        sCom &= ",T115 =  " & Decimal.Parse(Cell115.Text).ToString
        sCom &= ",T116 =  " & Decimal.Parse(Cell116.Text).ToString

        sCom &= ",T121 =  " & Decimal.Parse(Cell121.Text).ToString
        sCom &= ",T122 =  " & Decimal.Parse(Cell122.Text).ToString
        sCom &= ",T123 =  " & Decimal.Parse(Cell123.Text).ToString
        sCom &= ",T124 =  " & Decimal.Parse(Cell124.Text).ToString
        sCom &= ",T125 =  " & Decimal.Parse(Cell125.Text).ToString
        sCom &= ",T126 =  " & Decimal.Parse(Cell126.Text).ToString

        sCom &= ",T131 =  " & Decimal.Parse(Cell131.Text).ToString
        sCom &= ",T132 =  " & Decimal.Parse(Cell132.Text).ToString
        sCom &= ",T133 =  " & Decimal.Parse(Cell133.Text).ToString
        sCom &= ",T134 =  " & Decimal.Parse(Cell134.Text).ToString
        sCom &= ",T135 =  " & Decimal.Parse(Cell135.Text).ToString
        sCom &= ",T136 =  " & Decimal.Parse(Cell136.Text).ToString

        sCom &= ",T141 =  " & Decimal.Parse(Cell141.Text).ToString
        sCom &= ",T142 =  " & Decimal.Parse(Cell142.Text).ToString
        sCom &= ",T143 =  " & Decimal.Parse(Cell143.Text).ToString
        sCom &= ",T144 =  " & Decimal.Parse(Cell144.Text).ToString
        sCom &= ",T145 =  " & Decimal.Parse(Cell145.Text).ToString
        sCom &= ",T146 =  " & Decimal.Parse(Cell146.Text).ToString

        sCom &= ",T151 =  " & Decimal.Parse(Cell151.Text).ToString
        sCom &= ",T152 =  " & Decimal.Parse(Cell152.Text).ToString
        sCom &= ",T153 =  " & Decimal.Parse(Cell153.Text).ToString
        sCom &= ",T154 =  " & Decimal.Parse(Cell154.Text).ToString
        sCom &= ",T155 =  " & Decimal.Parse(Cell155.Text).ToString
        sCom &= ",T156 =  " & Decimal.Parse(Cell156.Text).ToString

        sCom &= ",T161 =  " & Decimal.Parse(Cell161.Text).ToString
        sCom &= ",T162 =  " & Decimal.Parse(Cell162.Text).ToString
        sCom &= ",T163 =  " & Decimal.Parse(Cell163.Text).ToString
        sCom &= ",T164 =  " & Decimal.Parse(Cell164.Text).ToString
        sCom &= ",T165 =  " & Decimal.Parse(Cell165.Text).ToString
        sCom &= ",T166 =  " & Decimal.Parse(Cell166.Text).ToString

        sCom &= ",T171 =  " & Decimal.Parse(Cell171.Text).ToString
        sCom &= ",T172 =  " & Decimal.Parse(Cell172.Text).ToString
        sCom &= ",T173 =  " & Decimal.Parse(Cell173.Text).ToString
        sCom &= ",T174 =  " & Decimal.Parse(Cell174.Text).ToString
        sCom &= ",T175 =  " & Decimal.Parse(Cell175.Text).ToString
        sCom &= ",T176 =  " & Decimal.Parse(Cell176.Text).ToString

        sCom &= ",T181 =  " & Decimal.Parse(Cell181.Text).ToString
        sCom &= ",T182 =  " & Decimal.Parse(Cell182.Text).ToString
        sCom &= ",T183 =  " & Decimal.Parse(Cell183.Text).ToString
        sCom &= ",T184 =  " & Decimal.Parse(Cell184.Text).ToString
        sCom &= ",T185 =  " & Decimal.Parse(Cell185.Text).ToString
        sCom &= ",T186 =  " & Decimal.Parse(Cell186.Text).ToString

        sCom &= ",T191 =  " & Decimal.Parse(Cell191.Text).ToString
        sCom &= ",T192 =  " & Decimal.Parse(Cell192.Text).ToString
        sCom &= ",T193 =  " & Decimal.Parse(Cell193.Text).ToString
        sCom &= ",T194 =  " & Decimal.Parse(Cell194.Text).ToString
        sCom &= ",T195 =  " & Decimal.Parse(Cell195.Text).ToString
        sCom &= ",T196 =  " & Decimal.Parse(Cell196.Text).ToString

        sCom &= ",T201 =  " & Decimal.Parse(Cell201.Text).ToString
        sCom &= ",T202 =  " & Decimal.Parse(Cell202.Text).ToString
        sCom &= ",T203 =  " & Decimal.Parse(Cell203.Text).ToString
        sCom &= ",T204 =  " & Decimal.Parse(Cell204.Text).ToString
        sCom &= ",T205 =  " & Decimal.Parse(Cell205.Text).ToString
        sCom &= ",T206 =  " & Decimal.Parse(Cell206.Text).ToString

        sCom &= ",T211 =  " & Decimal.Parse(Cell211.Text).ToString
        sCom &= ",T212 =  " & Decimal.Parse(Cell212.Text).ToString
        sCom &= ",T213 =  " & Decimal.Parse(Cell213.Text).ToString
        sCom &= ",T214 =  " & Decimal.Parse(Cell214.Text).ToString
        sCom &= ",T215 =  " & Decimal.Parse(Cell215.Text).ToString
        sCom &= ",T216 =  " & Decimal.Parse(Cell216.Text).ToString

        sCom &= ",T221 =  " & Decimal.Parse(Cell221.Text).ToString
        sCom &= ",T222 =  " & Decimal.Parse(Cell222.Text).ToString
        sCom &= ",T223 =  " & Decimal.Parse(Cell223.Text).ToString
        sCom &= ",T224 =  " & Decimal.Parse(Cell224.Text).ToString
        sCom &= ",T225 =  " & Decimal.Parse(Cell225.Text).ToString
        sCom &= ",T226 =  " & Decimal.Parse(Cell226.Text).ToString

        sCom &= ",T231 =  " & Decimal.Parse(Cell231.Text).ToString
        sCom &= ",T232 =  " & Decimal.Parse(Cell232.Text).ToString
        sCom &= ",T233 =  " & Decimal.Parse(Cell233.Text).ToString
        sCom &= ",T234 =  " & Decimal.Parse(Cell234.Text).ToString
        sCom &= ",T235 =  " & Decimal.Parse(Cell235.Text).ToString
        sCom &= ",T236 =  " & Decimal.Parse(Cell236.Text).ToString

        sCom &= ",T241 =  " & Decimal.Parse(Cell241.Text).ToString
        sCom &= ",T242 =  " & Decimal.Parse(Cell242.Text).ToString
        sCom &= ",T243 =  " & Decimal.Parse(Cell243.Text).ToString
        sCom &= ",T244 =  " & Decimal.Parse(Cell244.Text).ToString
        sCom &= ",T245 =  " & Decimal.Parse(Cell245.Text).ToString
        sCom &= ",T246 =  " & Decimal.Parse(Cell246.Text).ToString

        sCom &= ",T251 =  " & Decimal.Parse(Cell251.Text).ToString
        sCom &= ",T252 =  " & Decimal.Parse(Cell252.Text).ToString
        sCom &= ",T253 =  " & Decimal.Parse(Cell253.Text).ToString
        sCom &= ",T254 =  " & Decimal.Parse(Cell254.Text).ToString
        sCom &= ",T255 =  " & Decimal.Parse(Cell255.Text).ToString
        sCom &= ",T256 =  " & Decimal.Parse(Cell256.Text).ToString

        sCom &= ",T261 =  " & Decimal.Parse(Cell261.Text).ToString
        sCom &= ",T262 =  " & Decimal.Parse(Cell262.Text).ToString
        sCom &= ",T263 =  " & Decimal.Parse(Cell263.Text).ToString
        sCom &= ",T264 =  " & Decimal.Parse(Cell264.Text).ToString
        sCom &= ",T265 =  " & Decimal.Parse(Cell265.Text).ToString
        sCom &= ",T266 =  " & Decimal.Parse(Cell266.Text).ToString

        sCom &= ",T271 =  " & Decimal.Parse(Cell271.Text).ToString
        sCom &= ",T272 =  " & Decimal.Parse(Cell272.Text).ToString
        sCom &= ",T273 =  " & Decimal.Parse(Cell273.Text).ToString
        sCom &= ",T274 =  " & Decimal.Parse(Cell274.Text).ToString
        sCom &= ",T275 =  " & Decimal.Parse(Cell275.Text).ToString
        sCom &= ",T276 =  " & Decimal.Parse(Cell276.Text).ToString

        sCom &= ",T281 =  " & Decimal.Parse(Cell281.Text).ToString
        sCom &= ",T282 =  " & Decimal.Parse(Cell282.Text).ToString
        sCom &= ",T283 =  " & Decimal.Parse(Cell283.Text).ToString
        sCom &= ",T284 =  " & Decimal.Parse(Cell284.Text).ToString
        sCom &= ",T285 =  " & Decimal.Parse(Cell285.Text).ToString
        sCom &= ",T286 =  " & Decimal.Parse(Cell286.Text).ToString


        ' The row 34 block is listed before rows 29 to 31. Any order is valid here, because the
        ' UPDATE applies all assignments to the same row.
        sCom &= ",T341 =  " & Decimal.Parse(Cell341.Text).ToString
        sCom &= ",T342 =  " & Decimal.Parse(Cell342.Text).ToString
        sCom &= ",T343 =  " & Decimal.Parse(Cell343.Text).ToString
        sCom &= ",T344 =  " & Decimal.Parse(Cell344.Text).ToString
        sCom &= ",T345 =  " & Decimal.Parse(Cell345.Text).ToString
        sCom &= ",T346 =  " & Decimal.Parse(Cell346.Text).ToString

        sCom &= ",T291 =  " & Decimal.Parse(Cell291.Text).ToString
        sCom &= ",T292 =  " & Decimal.Parse(Cell292.Text).ToString
        sCom &= ",T293 =  " & Decimal.Parse(Cell293.Text).ToString
        sCom &= ",T294 =  " & Decimal.Parse(Cell294.Text).ToString
        sCom &= ",T295 =  " & Decimal.Parse(Cell295.Text).ToString
        sCom &= ",T296 =  " & Decimal.Parse(Cell296.Text).ToString

        sCom &= ",T301 =  " & Decimal.Parse(Cell301.Text).ToString
        sCom &= ",T302 =  " & Decimal.Parse(Cell302.Text).ToString
        sCom &= ",T303 =  " & Decimal.Parse(Cell303.Text).ToString
        sCom &= ",T304 =  " & Decimal.Parse(Cell304.Text).ToString
        sCom &= ",T305 =  " & Decimal.Parse(Cell305.Text).ToString
        sCom &= ",T306 =  " & Decimal.Parse(Cell306.Text).ToString

        sCom &= ",T311 =  " & Decimal.Parse(Cell311.Text).ToString
        sCom &= ",T312 =  " & Decimal.Parse(Cell312.Text).ToString
        sCom &= ",T313 =  " & Decimal.Parse(Cell313.Text).ToString
        sCom &= ",T314 =  " & Decimal.Parse(Cell314.Text).ToString
        sCom &= ",T315 =  " & Decimal.Parse(Cell315.Text).ToString
        sCom &= ",T316 =  " & Decimal.Parse(Cell316.Text).ToString

        sCom &= ",T331 =  " & Decimal.Parse(Cell331.Text).ToString
        sCom &= ",T332 =  " & Decimal.Parse(Cell332.Text).ToString
        sCom &= ",T333 =  " & Decimal.Parse(Cell333.Text).ToString
        sCom &= ",T334 =  " & Decimal.Parse(Cell334.Text).ToString
        sCom &= ",T335 =  " & Decimal.Parse(Cell335.Text).ToString
        sCom &= ",T336 =  " & Decimal.Parse(Cell336.Text).ToString

        ' Index 0 is the new check value stored with the saved data. The WHERE clause below
        ' compares against index 1, the value read earlier. A row is changed only if its UPDCHK
        ' still equals that value.
        sCom &= ",UPDCHK = '" & _updateCheckValues(0) & "'"
        ' TUKI is compared as a quoted string. TCD, HCD and DIV are inserted as bare numbers, so
        ' they must stay numeric for the statement to parse.
        sCom &= "  where TUKI =  '" & yearMonth & "'  and  TCD =  " & todofukenNumber.ToString &
                "  and  HCD =  " & hokenshaNumber.ToString & "  and  DIV =  " & _divisionCode
        ' The statement ends with a semicolon and is returned as text; it is not run here.
        sCom &= " AND UPDCHK = '" & _updateCheckValues(1) & "';"
        Return sCom
    End Function

    ''' <summary>
    ''' [Regist]ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Created outside the Try so that the Finally block can always call Disconnect, whether
        ' the save succeeds or fails.
        Dim MyDb As New OdbcDatabase
        ' Declared with upper bound 8, so it holds nine elements. This matches the nine-element
        ' copies below, and _updateCheckValues must hold at least nine entries.
        Dim sErrUpdChk(8) As String
        ' The running method's name, used as the message title and in the error log.
        Dim sFncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '入力ﾁｪｯｸ処理
        If Not Gamen_Check() Then
            ' When the input check fails, the handler returns before any connection is opened. The
            ' check values and the back button are left untouched.
            Exit Sub
        End If

        ' A snapshot of the check values taken before the save, so the Catch can restore them if
        ' any step fails.
        Array.Copy(_updateCheckValues, sErrUpdChk, 9)
        ' The back button's current client-side script is saved so the Catch can put it back. A
        ' non-empty value is what makes the back handler treat the data as unsaved.
        Dim sErrClick As String = 戻るボタン.OnClientClick
        ' Update, redisplay and commit run in one transaction, so a failure in the redisplay also
        ' rolls back the update. Clearing the back button's OnClientClick is what marks the data
        ' as saved for the back button. It is done before the commit, and the Catch puts it back.
        Try
            '接続
            MyDb.Connect("kokuho")
            'BeginTran
            MyDb.BeginTransaction()
            '更新処理1
            Data_Update(MyDb)
            '戻るボタンの確認を解除
            戻るボタン.OnClientClick = ""
            '再表示処理
            Data_Set(MyDb)

            'コミットトランザクション
            MyDb.CommitTransaction()

            'メッセージ
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception

            '更新にエラーがあった場合に更新キーを再設定
            Array.Copy(sErrUpdChk, _updateCheckValues, 9)
            ' After restoring, index 0 is blanked. The restored array is stored in the session
            ' again, so the next postback starts from the values that existed before this attempt.
            _updateCheckValues(0) = String.Empty
            Session("UpdChk") = _updateCheckValues
            戻るボタン.OnClientClick = sErrClick

            'ロールバック
            MyDb.RollbackTransaction()

            '例外エラー
            Dim sIpAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' The browser name and version are joined with no separator, for the log line only.
            Dim sBrowser As String = Request.Browser.Browser + Request.Browser.Version
            ' The log line records client address, browser, user, screen name, method name, and
            ' the exception's source and message.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, sIpAddress, sBrowser, guserid, "徴収金画", sFncName, ex.Source, ex.Message))

            ' The exception text is shown with the method name as title. JMsgBox strips line
            ' breaks and quotes from it first.
            JMsgBox(sFncName, ex.Message)
        Finally
            'Disconnect
            MyDb.Disconnect()
        End Try
    End Sub

    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        ' Base program name for the operation log. A division suffix is added below.
        Dim pgmName As String = "入力処理　徴収金"
        Dim tblName As String = ""
        ' Divisions 0 to 5 each set a log suffix and a flag table name. Any other value leaves
        ' tblName empty and the name without a suffix, and the code still reaches the lookup
        ' below.
        Select Case _divisionCode
            Case 0
                pgmName = pgmName & "（全体）"
                tblName = "FLG0201"
            Case 1
                pgmName = pgmName & "（一般）"
                tblName = "FLG0211"
            Case 2
                pgmName = pgmName & "（70一）"
                tblName = "FLG0221"
            Case 3
                pgmName = pgmName & "（70現）"
                tblName = "FLG0231"
            Case 4
                pgmName = pgmName & "（未就）"
                tblName = "FLG0241"
            Case 5
                pgmName = pgmName & "（前期）"
                tblName = "FLG0251"
        End Select

        ' An empty OnClientClick means Register succeeded. The property is a server control value,
        ' so it carries over postbacks through view state.
        If 戻るボタン.OnClientClick = "" Then
            Dim tg As New TanClass
            ' For division 0 no extra call is made; every other division calls TGSJ画 with the same
            ' month and codes.
            If _divisionCode <> 0 Then
                tg.TGSJ画(yearMonth, todofukenNumber, hokenshaNumber)
            End If
            ' Normal exit path: the return is logged without the cancel marker.
            _common.Log_Put(guserid, gﾈﾝﾄﾞ, yearMonth, HNM.Text, "地単月次", pgmName, "")
        Else
            Dim MyDb As New OdbcDatabase
            Dim Del_Sql As String

            ' The delete uses the same four-part key as the UPDATE, so it removes only this month,
            ' code pair and division.
            Del_Sql = "Delete From 徴収金 Where TUKI ='" & yearMonth & "' And TCD = " & todofukenNumber & " And HCD = " & hokenshaNumber & " And DIV = " & _divisionCode & ";"
            'キャンセル時徴収金テーブルに途中データがある場合消す

            If _common.Refer2("地単有無表", tblName, "TUKI ='" & yearMonth & "' And TCD = " & todofukenNumber & " And HCD = " & hokenshaNumber & " And DIV = 1", "") = 0 Then
                MyDb.Connect("kokuho")
                ' Runs the delete on its own short connection, outside any transaction. The
                ' connection is closed and disposed right after.
                MyDb.ExecuteSql5(Del_Sql, -1)
                MyDb.Disconnect()
                MyDb.Dispose()
            End If
            ' Cancel path: the same log call is made with "（キャンセル）" appended to the program name.
            _common.Log_Put(guserid, gﾈﾝﾄﾞ, yearMonth, HNM.Text, "地単月次", pgmName & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to the fixed menu page. Response.Redirect with one argument
        ' ends the current response, so nothing after it runs.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Opens the given page in a new browser window of fixed size through a startup script. The
    ''' window name defaults to the print-screen title.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim rnd As New Random
        ' A random key keeps repeated calls from reusing one script key. Next(99999) gives 0 to
        ' 99998, and 42 is formatted as "Key00042". If two calls draw the same number, the second
        ' script is ignored, because registration skips duplicate keys.
        Dim ni As Integer = rnd.Next(99999)
        Dim oSTR As String = ""
        oSTR = "<script type='text/javascript'>" &
                    "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes" & ",width=900,height=750')" &
               "</script>"
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & ni.ToString("00000"), oSTR)

    End Sub

    ''' <summary>
    ''' Shows a JavaScript alert with pMsg1 as the first line and pMsg2 as the second.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim pMsg As String
        ' Only pMsg2 is cleaned so it fits inside a single-quoted JavaScript string. "It's\r\nbad"
        ' becomes "Itsbad". pMsg1 is inserted as given.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        pMsg = "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>"
        ' The key is always "Mess1", so within one response only the first message registered is
        ' shown. Later calls in the same request are ignored.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", pMsg)
    End Sub

End Class
