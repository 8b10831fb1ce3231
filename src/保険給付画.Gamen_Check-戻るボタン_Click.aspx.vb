' Code-behind for an ASP.NET page that edits a grid of numeric amounts stored in the 保険給付 table,
' keyed by month (TUKI), prefecture (TCD), insurer (HCD) and division (DIV). The register button
' validates input, then runs Data_Update and Data_Set inside one ODBC transaction.
' Sql_Update_Set_01 builds an UPDATE whose SET and WHERE clauses both draw on the shared
' _updateCheck array as a row-version token. The return button's OnClientClick text also serves as
' page state: a successful registration clears it, and the return handler branches on it to either
' just log or delete the row and log a cancel. ShowMessage and Window_Open reach the browser only
' by registering script on the page.
Imports System.Web
Imports System.Web.UI
Partial Public Class 保険給付画
    Inherits System.Web.UI.Page

    '共通宣言

    '*******************************************************************************
    '　機能：入力項目のチェックを行う
    '　引数：なし
    '　戻値：vbTrue - 入力OK, vbFalse - 入力NG
    '*******************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Holds the number of failed checks; only a nonzero count takes the rejection branch, so
        ' any new check must increment it and set setFocusCtrl to the offending box.
        Dim errCount As Integer = 0     'ｴﾗｰ件数
        Dim setFocusCtrl As WebControls.TextBox = Nothing
        '-----------------------------------------------------------------------
        'データチェック
        '-----------------------------------------------------------------------
        If errCount <> 0 Then
            ' ShowMessage registers its alert under the fixed key "Mess1", so a later ShowMessage
            ' call in the same request will not add a second alert.
            ShowMessage("データチェック", "入力内容を確認して下さい。")
            setFocusCtrl.Focus()
            Return (False)
        End If

        ' Reached whenever errCount is still zero; 登録ボタン_Click goes on to open a database
        ' connection only on this True result.
        Return (True)
    End Function

    '*******************************************************************************
    '　機能：保険給付テーブルの更新用SQL編集
    '　引数：なし
    '　戻値：SQL文
    '*******************************************************************************
    Private Function Sql_Update_Set_01() As String
        ' The whole statement is built as one string. Each value is parsed with Decimal.Parse and
        ' then re-emitted with ToString, so only numeric text reaches the SQL for the T columns.
        Dim wsql As String

        ' Decimal.Parse(String) uses NumberStyles.Number and the current culture. Under a culture
        ' with "," as the group separator and "." as the decimal point, "1,234.50" becomes 1234.50
        ' and is written as "1234.50". Empty or non-numeric text throws FormatException at that
        ' line, and the exception propagates to the caller with no SQL returned.
        wsql = "UPDATE 保険給付 SET "
        '--- フィールド編集 
        wsql = wsql + " T11 =  " + Decimal.Parse(InputRow1Col1.Text).ToString()
        ' Column names follow T<row><col>: T12 is row 1, column 2, and T101 is row 10, column 1.
        ' Rows 1 to 4 supply three columns and rows 5 onward supply six, matching the text boxes
        ' read here.
        wsql = wsql + ",T12 =  " + Decimal.Parse(InputRow1Col2.Text).ToString()
        wsql = wsql + ",T13 =  " + Decimal.Parse(InputRow1Col3.Text).ToString()
        wsql = wsql + ",T21 =  " + Decimal.Parse(InputRow2Col1.Text).ToString()
        wsql = wsql + ",T22 =  " + Decimal.Parse(InputRow2Col2.Text).ToString()
        wsql = wsql + ",T23 =  " + Decimal.Parse(InputRow2Col3.Text).ToString()
        wsql = wsql + ",T31 =  " + Decimal.Parse(InputRow3Col1.Text).ToString()
        wsql = wsql + ",T32 =  " + Decimal.Parse(InputRow3Col2.Text).ToString()
        wsql = wsql + ",T33 =  " + Decimal.Parse(InputRow3Col3.Text).ToString()
        wsql = wsql + ",T41 =  " + Decimal.Parse(InputRow4Col1.Text).ToString()
        wsql = wsql + ",T42 =  " + Decimal.Parse(InputRow4Col2.Text).ToString()
        wsql = wsql + ",T43 =  " + Decimal.Parse(InputRow4Col3.Text).ToString()
        wsql = wsql + ",T51 =  " + Decimal.Parse(InputRow5Col1.Text).ToString()
        wsql = wsql + ",T52 =  " + Decimal.Parse(InputRow5Col2.Text).ToString()
        wsql = wsql + ",T53 =  " + Decimal.Parse(InputRow5Col3.Text).ToString()
        wsql = wsql + ",T54 =  " + Decimal.Parse(InputRow5Col4.Text).ToString()
        wsql = wsql + ",T55 =  " + Decimal.Parse(InputRow5Col5.Text).ToString()
        wsql = wsql + ",T56 =  " + Decimal.Parse(InputRow5Col6.Text).ToString()
        wsql = wsql + ",T61 =  " + Decimal.Parse(InputRow6Col1.Text).ToString()
        wsql = wsql + ",T62 =  " + Decimal.Parse(InputRow6Col2.Text).ToString()
        wsql = wsql + ",T63 =  " + Decimal.Parse(InputRow6Col3.Text).ToString()
        wsql = wsql + ",T64 =  " + Decimal.Parse(InputRow6Col4.Text).ToString()
        wsql = wsql + ",T65 =  " + Decimal.Parse(InputRow6Col5.Text).ToString()
        wsql = wsql + ",T66 =  " + Decimal.Parse(InputRow6Col6.Text).ToString()
        wsql = wsql + ",T71 =  " + Decimal.Parse(InputRow7Col1.Text).ToString()
        wsql = wsql + ",T72 =  " + Decimal.Parse(InputRow7Col2.Text).ToString()
        wsql = wsql + ",T73 =  " + Decimal.Parse(InputRow7Col3.Text).ToString()
        wsql = wsql + ",T74 =  " + Decimal.Parse(InputRow7Col4.Text).ToString()
        wsql = wsql + ",T75 =  " + Decimal.Parse(InputRow7Col5.Text).ToString()
        wsql = wsql + ",T76 =  " + Decimal.Parse(InputRow7Col6.Text).ToString()
        ' From row 8 the source controls are named Row<n>Col<m> instead of InputRow<n>Col<m>. The
        ' column-to-control pairing is written out line by line, so adding a column means adding
        ' both a line here and the matching control.
        wsql = wsql + ",T81 =  " + Decimal.Parse(Row8Col1.Text).ToString()
        wsql = wsql + ",T82 =  " + Decimal.Parse(Row8Col2.Text).ToString()
        wsql = wsql + ",T83 =  " + Decimal.Parse(Row8Col3.Text).ToString()
        wsql = wsql + ",T84 =  " + Decimal.Parse(Row8Col4.Text).ToString()
        wsql = wsql + ",T85 =  " + Decimal.Parse(Row8Col5.Text).ToString()
        wsql = wsql + ",T86 =  " + Decimal.Parse(Row8Col6.Text).ToString()
        wsql = wsql + ",T91 =  " + Decimal.Parse(Row9Col1.Text).ToString()
        wsql = wsql + ",T92 =  " + Decimal.Parse(Row9Col2.Text).ToString()
        wsql = wsql + ",T93 =  " + Decimal.Parse(Row9Col3.Text).ToString()
        wsql = wsql + ",T94 =  " + Decimal.Parse(Row9Col4.Text).ToString()
        wsql = wsql + ",T95 =  " + Decimal.Parse(Row9Col5.Text).ToString()
        wsql = wsql + ",T96 =  " + Decimal.Parse(Row9Col6.Text).ToString()
        wsql = wsql + ",T101 =  " + Decimal.Parse(Row10Col1.Text).ToString()
        wsql = wsql + ",T102 =  " + Decimal.Parse(Row10Col2.Text).ToString()
        wsql = wsql + ",T103 =  " + Decimal.Parse(Row10Col3.Text).ToString()
        wsql = wsql + ",T104 =  " + Decimal.Parse(Row10Col4.Text).ToString()
        wsql = wsql + ",T105 =  " + Decimal.Parse(Row10Col5.Text).ToString()
        wsql = wsql + ",T106 =  " + Decimal.Parse(Row10Col6.Text).ToString()
        wsql = wsql + ",T111 =  " + Decimal.Parse(Row11Col1.Text).ToString()
        wsql = wsql + ",T112 =  " + Decimal.Parse(Row11Col2.Text).ToString()
        wsql = wsql + ",T113 =  " + Decimal.Parse(Row11Col3.Text).ToString()
        wsql = wsql + ",T114 =  " + Decimal.Parse(Row11Col4.Text).ToString()
        wsql = wsql + ",T115 =  " + Decimal.Parse(Row11Col5.Text).ToString()
        wsql = wsql + ",T116 =  " + Decimal.Parse(Row11Col6.Text).ToString()
        wsql = wsql + ",T121 =  " + Decimal.Parse(Row12Col1.Text).ToString()
        wsql = wsql + ",T122 =  " + Decimal.Parse(Row12Col2.Text).ToString()
        wsql = wsql + ",T123 =  " + Decimal.Parse(Row12Col3.Text).ToString()
        wsql = wsql + ",T124 =  " + Decimal.Parse(Row12Col4.Text).ToString()
        wsql = wsql + ",T125 =  " + Decimal.Parse(Row12Col5.Text).ToString()
        wsql = wsql + ",T126 =  " + Decimal.Parse(Row12Col6.Text).ToString()
        wsql = wsql + ",T131 =  " + Decimal.Parse(Row13Col1.Text).ToString()
        wsql = wsql + ",T132 =  " + Decimal.Parse(Row13Col2.Text).ToString()
        wsql = wsql + ",T133 =  " + Decimal.Parse(Row13Col3.Text).ToString()
        wsql = wsql + ",T134 =  " + Decimal.Parse(Row13Col4.Text).ToString()
        wsql = wsql + ",T135 =  " + Decimal.Parse(Row13Col5.Text).ToString()
        wsql = wsql + ",T136 =  " + Decimal.Parse(Row13Col6.Text).ToString()
        wsql = wsql + ",T141 =  " + Decimal.Parse(Row14Col1.Text).ToString()
        wsql = wsql + ",T142 =  " + Decimal.Parse(Row14Col2.Text).ToString()
        wsql = wsql + ",T143 =  " + Decimal.Parse(Row14Col3.Text).ToString()
        wsql = wsql + ",T144 =  " + Decimal.Parse(Row14Col4.Text).ToString()
        wsql = wsql + ",T145 =  " + Decimal.Parse(Row14Col5.Text).ToString()
        wsql = wsql + ",T146 =  " + Decimal.Parse(Row14Col6.Text).ToString()
        wsql = wsql + ",T151 =  " + Decimal.Parse(Row15Col1.Text).ToString()
        wsql = wsql + ",T152 =  " + Decimal.Parse(Row15Col2.Text).ToString()
        wsql = wsql + ",T153 =  " + Decimal.Parse(Row15Col3.Text).ToString()
        wsql = wsql + ",T154 =  " + Decimal.Parse(Row15Col4.Text).ToString()
        wsql = wsql + ",T155 =  " + Decimal.Parse(Row15Col5.Text).ToString()
        wsql = wsql + ",T156 =  " + Decimal.Parse(Row15Col6.Text).ToString()
        wsql = wsql + ",T161 =  " + Decimal.Parse(Row16Col1.Text).ToString()
        wsql = wsql + ",T162 =  " + Decimal.Parse(Row16Col2.Text).ToString()
        wsql = wsql + ",T163 =  " + Decimal.Parse(Row16Col3.Text).ToString()
        wsql = wsql + ",T164 =  " + Decimal.Parse(Row16Col4.Text).ToString()
        wsql = wsql + ",T165 =  " + Decimal.Parse(Row16Col5.Text).ToString()
        wsql = wsql + ",T166 =  " + Decimal.Parse(Row16Col6.Text).ToString()
        wsql = wsql + ",T171 =  " + Decimal.Parse(Row17Col1.Text).ToString()
        wsql = wsql + ",T172 =  " + Decimal.Parse(Row17Col2.Text).ToString()
        wsql = wsql + ",T173 =  " + Decimal.Parse(Row17Col3.Text).ToString()
        wsql = wsql + ",T174 =  " + Decimal.Parse(Row17Col4.Text).ToString()
        wsql = wsql + ",T175 =  " + Decimal.Parse(Row17Col5.Text).ToString()
        wsql = wsql + ",T176 =  " + Decimal.Parse(Row17Col6.Text).ToString()
        wsql = wsql + ",T181 =  " + Decimal.Parse(Row18Col1.Text).ToString()
        wsql = wsql + ",T182 =  " + Decimal.Parse(Row18Col2.Text).ToString()
        wsql = wsql + ",T183 =  " + Decimal.Parse(Row18Col3.Text).ToString()
        wsql = wsql + ",T184 =  " + Decimal.Parse(Row18Col4.Text).ToString()
        wsql = wsql + ",T185 =  " + Decimal.Parse(Row18Col5.Text).ToString()
        wsql = wsql + ",T186 =  " + Decimal.Parse(Row18Col6.Text).ToString()
        ' Rows 19, 20, 22 and 23 read from the MotherHousehold, FatherHousehold, Other and
        ' OtherOne text box sets rather than Row<n>Col<m> controls.
        wsql = wsql + ",T191 =  " + Decimal.Parse(MotherHouseholdTextBox1.Text).ToString()
        wsql = wsql + ",T192 =  " + Decimal.Parse(MotherHouseholdTextBox2.Text).ToString()
        wsql = wsql + ",T193 =  " + Decimal.Parse(MotherHouseholdTextBox3.Text).ToString()
        wsql = wsql + ",T194 =  " + Decimal.Parse(MotherHouseholdTextBox4.Text).ToString()
        wsql = wsql + ",T195 =  " + Decimal.Parse(MotherHouseholdTextBox5.Text).ToString()
        wsql = wsql + ",T196 =  " + Decimal.Parse(MotherHouseholdTextBox6.Text).ToString()
        wsql = wsql + ",T201 =  " + Decimal.Parse(FatherHouseholdTextBox1.Text).ToString()
        wsql = wsql + ",T202 =  " + Decimal.Parse(FatherHouseholdTextBox2.Text).ToString()
        wsql = wsql + ",T203 =  " + Decimal.Parse(FatherHouseholdTextBox3.Text).ToString()
        wsql = wsql + ",T204 =  " + Decimal.Parse(FatherHouseholdTextBox4.Text).ToString()
        wsql = wsql + ",T205 =  " + Decimal.Parse(FatherHouseholdTextBox5.Text).ToString()
        wsql = wsql + ",T206 =  " + Decimal.Parse(FatherHouseholdTextBox6.Text).ToString()
        wsql = wsql + ",T211 =  " + Decimal.Parse(Row21Col1.Text).ToString()
        wsql = wsql + ",T212 =  " + Decimal.Parse(Row21Col2.Text).ToString()
        wsql = wsql + ",T213 =  " + Decimal.Parse(Row21Col3.Text).ToString()
        wsql = wsql + ",T214 =  " + Decimal.Parse(Row21Col4.Text).ToString()
        wsql = wsql + ",T215 =  " + Decimal.Parse(Row21Col5.Text).ToString()
        wsql = wsql + ",T216 =  " + Decimal.Parse(Row21Col6.Text).ToString()
        wsql = wsql + ",T221 =  " + Decimal.Parse(OtherTextBox1.Text).ToString()
        wsql = wsql + ",T222 =  " + Decimal.Parse(OtherTextBox2.Text).ToString()
        wsql = wsql + ",T223 =  " + Decimal.Parse(OtherTextBox3.Text).ToString()
        wsql = wsql + ",T224 =  " + Decimal.Parse(OtherTextBox4.Text).ToString()
        wsql = wsql + ",T225 =  " + Decimal.Parse(OtherTextBox5.Text).ToString()
        wsql = wsql + ",T226 =  " + Decimal.Parse(OtherTextBox6.Text).ToString()
        wsql = wsql + ",T231 =  " + Decimal.Parse(OtherOneTextBox1.Text).ToString()
        wsql = wsql + ",T232 =  " + Decimal.Parse(OtherOneTextBox2.Text).ToString()
        wsql = wsql + ",T233 =  " + Decimal.Parse(OtherOneTextBox3.Text).ToString()
        wsql = wsql + ",T234 =  " + Decimal.Parse(OtherOneTextBox4.Text).ToString()
        wsql = wsql + ",T235 =  " + Decimal.Parse(OtherOneTextBox5.Text).ToString()
        wsql = wsql + ",T236 =  " + Decimal.Parse(OtherOneTextBox6.Text).ToString()
        ' T241 comes from OtherTwoTextBox1, while T242 to T246 come from Row24Col2 to Row24Col6.
        wsql = wsql + ",T241 =  " + Decimal.Parse(OtherTwoTextBox1.Text).ToString()
        wsql = wsql + ",T242 =  " + Decimal.Parse(Row24Col2.Text).ToString()
        wsql = wsql + ",T243 =  " + Decimal.Parse(Row24Col3.Text).ToString()
        wsql = wsql + ",T244 =  " + Decimal.Parse(Row24Col4.Text).ToString()
        wsql = wsql + ",T245 =  " + Decimal.Parse(Row24Col5.Text).ToString()
        wsql = wsql + ",T246 =  " + Decimal.Parse(Row24Col6.Text).ToString()
        wsql = wsql + ",T251 =  " + Decimal.Parse(Row25Col1.Text).ToString()
        wsql = wsql + ",T252 =  " + Decimal.Parse(Row25Col2.Text).ToString()
        wsql = wsql + ",T253 =  " + Decimal.Parse(Row25Col3.Text).ToString()
        wsql = wsql + ",T254 =  " + Decimal.Parse(Row25Col4.Text).ToString()
        wsql = wsql + ",T255 =  " + Decimal.Parse(Row25Col5.Text).ToString()
        wsql = wsql + ",T256 =  " + Decimal.Parse(Row25Col6.Text).ToString()
        wsql = wsql + ",T261 =  " + Decimal.Parse(Row26Col1.Text).ToString()
        wsql = wsql + ",T262 =  " + Decimal.Parse(Row26Col2.Text).ToString()
        wsql = wsql + ",T263 =  " + Decimal.Parse(Row26Col3.Text).ToString()
        wsql = wsql + ",T264 =  " + Decimal.Parse(Row26Col4.Text).ToString()
        wsql = wsql + ",T265 =  " + Decimal.Parse(Row26Col5.Text).ToString()
        wsql = wsql + ",T266 =  " + Decimal.Parse(Row26Col6.Text).ToString()
        wsql = wsql + ",T271 =  " + Decimal.Parse(Row27Col1.Text).ToString()
        wsql = wsql + ",T272 =  " + Decimal.Parse(Row27Col2.Text).ToString()
        wsql = wsql + ",T273 =  " + Decimal.Parse(Row27Col3.Text).ToString()
        wsql = wsql + ",T274 =  " + Decimal.Parse(Row27Col4.Text).ToString()
        wsql = wsql + ",T275 =  " + Decimal.Parse(Row27Col5.Text).ToString()
        wsql = wsql + ",T276 =  " + Decimal.Parse(Row27Col6.Text).ToString()
        wsql = wsql + ",T281 =  " + Decimal.Parse(Row28Col1.Text).ToString()
        wsql = wsql + ",T282 =  " + Decimal.Parse(Row28Col2.Text).ToString()
        wsql = wsql + ",T283 =  " + Decimal.Parse(Row28Col3.Text).ToString()
        wsql = wsql + ",T284 =  " + Decimal.Parse(Row28Col4.Text).ToString()
        wsql = wsql + ",T285 =  " + Decimal.Parse(Row28Col5.Text).ToString()
        wsql = wsql + ",T286 =  " + Decimal.Parse(Row28Col6.Text).ToString()

        ' Slot 0 of _updateCheck is written as the row's new UPDCHK value, and the WHERE clause
        ' below matches slot 1 against the stored value. If another session has already changed
        ' UPDCHK, the statement matches no rows.
        wsql = wsql + ",UPDCHK = '" & _updateCheck(0) & "'"
        'WHERE
        wsql = wsql + "  where TUKI = " & " '" & yearMonth & "' " & " and " & " TCD =  " & prefectureNumber.ToString & "  and " & " HCD =  " & insurerNumber.ToString & "  and " & " DIV =  " & _division
        ' TUKI and UPDCHK are compared as quoted strings, while TCD, HCD and DIV are inserted
        ' unquoted as numbers. The statement ends with ";".
        wsql = wsql + " AND UPDCHK = '" & _updateCheck(1) & "';"
        Return wsql
    End Function

    '*******************************************************************************
    '　機能：「登録」ボタン押下時の処理
    '　引数：sender　－　呼出し元オブジェクト
    '　　　：e 　　　－　イベントパラメータ
    '　戻値：なし
    '*******************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As System.EventArgs) Handles 登録ボタン.Click
        Dim db1 As OdbcDatabase = New OdbcDatabase
        ' Declared with upper bound 8, so it has nine elements (0 to 8), matching the nine
        ' elements copied below.
        Dim wkupdchk(8) As String
        Dim pname As String
        ' The method's own name is captured so the error log and the alert title can identify
        ' where a failure happened.
        pname = System.Reflection.MethodBase.GetCurrentMethod().Name

        If Not Gamen_Check() Then
            Exit Sub
        End If

        ' Snapshots _updateCheck before any database work so the Catch block can restore it.
        ' Array.Copy throws if _updateCheck holds fewer than nine elements.
        Array.Copy(_updateCheck, wkupdchk, 9)
        ' The current client-side script is saved so a failed registration can put it back.
        ' 戻るボタン_Click treats an empty OnClientClick as "data registered" and any other value as
        ' "cancel".
        Dim wkclick As String = 戻るボタン.OnClientClick

        Try
            db1.Connect("kokuho")
            db1.BeginTransaction()

            ' Data_Update and Data_Set share db1 and its open transaction, so both are committed
            ' together below, or rolled back together if either throws.
            Call Data_Update(db1)

            戻るボタン.OnClientClick = ""
            ' OnClientClick is cleared before Data_Set and the commit. If either throws, the Catch
            ' block restores the saved value, so the return button keeps its cancel behaviour.
            Call Data_Set(db1)
            db1.CommitTransaction()
            ShowMessage("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()     '戻るボタンへフォーカス設定

        Catch ex As Exception
            ' Restores the pre-click token array. Slot 0 is then blanked and the array is written
            ' back to Session("UpdChk").
            Array.Copy(wkupdchk, _updateCheck, 9)
            _updateCheck(0) = String.Empty
            Session("UpdChk") = _updateCheck
            戻るボタン.OnClientClick = wkclick
            ' Rolls back only after the page state has been restored; Disconnect in Finally runs
            ' on both the success and the failure path.
            db1.RollbackTransaction()
            Dim ipadd As String = HttpContext.Current.Request.UserHostAddress
            Dim bro As String = Request.Browser.Browser & Request.Browser.Version
            ' The log arguments, in order, are: client IP, browser name with version, user id, the
            ' screen name, the failing method name, the exception source and its message.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, ipadd, bro, guserid, "保険給付画", pname, ex.Source, ex.Message))
            ShowMessage(pname, ex.Message)
        Finally
            db1.Disconnect()
        End Try
    End Sub

    '*******************************************************************************
    '　機能：「戻る」ボタン押下時の処理
    '　引数：sender　－　呼出し元オブジェクト
    '　　　：e 　　　－　イベントパラメータ
    '　戻値：なし
    '*******************************************************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As System.EventArgs) Handles 戻るボタン.Click
        Dim ope As String = "入力処理　Ｃ保険"
        Dim flg As String = ""

        Select Case _division.ToString
            Case "0"
                ope = ope & "（全体）"
                flg = "FLG0202"             '表更新フラグ
            Case "1"
                ope = ope & "（一般）"
                flg = "FLG0212"             '表更新フラグ
            Case "2"
                ope = ope & "（70一）"
                flg = "FLG0222"             '表更新フラグ
            Case "3"
                ope = ope & "（70現）"
                flg = "FLG0232"             '表更新フラグ
            Case "4"
                ope = ope & "（未就）"
                flg = "FLG0242"             '表更新フラグ
            Case "5"
                ope = ope & "（前期）"
                flg = "FLG0252"             '表更新フラグ
        End Select

        ' Empty means 登録ボタン_Click reached its success path in this page's lifetime, so leaving
        ' only records the operation in the log.
        If 戻るボタン.OnClientClick = "" Then
            _common.Log_Put(guserid, fiscalYear, yearMonth, HeadNameLabel.Text, "地単月次", ope, "")
        Else                                        '同時処理
            Dim db1 As OdbcDatabase = New OdbcDatabase
            ' Deletes the row for this month, prefecture, insurer and division. The statement is
            ' built here, but it runs only if the check below passes.
            Dim sql As String = "Delete From 保険給付 Where TUKI ='" & yearMonth & "' And TCD = " & prefectureNumber & " And HCD = " & insurerNumber & " And DIV = " & _division & ";"

            ' Looks up the flg column of 地単有無表 for the same month, prefecture and insurer with DIV
            ' = 1. The delete runs only when Refer2 returns 0. Either way, the log entry gets the
            ' "（キャンセル）" suffix.
            If _common.Refer2("地単有無表", flg, "TUKI ='" & yearMonth & "' And TCD = " & prefectureNumber & " And HCD = " & insurerNumber & " And DIV = 1", "") = 0 Then
                db1.Connect("kokuho")
                db1.ExecuteSql5(sql, -1)
                db1.Disconnect()
                db1.Dispose()
            End If
            _common.Log_Put(guserid, fiscalYear, yearMonth, HeadNameLabel.Text, "地単月次", ope & "（キャンセル）", "")
        End If

        '画面遷移
        If gmenu = "" Then
            ' An empty gmenu falls back to the fixed menu page. Response.Redirect(String) ends the
            ' current response, so nothing after it in this request runs.
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    '*******************************************************************************
    '　機能：ポップアップウィンドウを表示する
    '　引数：pName     - ポップアップページ名(パス付)
    '　　　：pTitle    - ポップアップウィンドウのタイトル
    '　戻値：なし
    '*******************************************************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The key is a random number from 0 to 99998 padded to five digits; for example, 42 gives
        ' "Key00042". RegisterStartupScript ignores a second registration with the same type and
        ' key, so distinct keys are what let several pop-ups be queued in one response.
        Dim rnd As New Random
        Dim n As Integer = rnd.Next(99999)
        ' pTitle becomes the window name argument of window.open, so opening a page with a name
        ' already in use reuses that browser window.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & n.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '*******************************************************************************
    '　機能：メッセージボックスを表示する
    '　引数：pMsg1     - タイトル
    '　　　：pMsg2     - メッセージ
    '　戻値：なし
    '*******************************************************************************
    Private Sub ShowMessage(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' CR, LF and both quote characters are removed from the message so it fits inside the
        ' single-quoted JavaScript string below. For example, "It's" plus CR LF plus "bad" becomes
        ' "Itsbad".
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The "\n" here is a backslash and n in the script text, which JavaScript reads as a
        ' newline, so the title and the message appear on separate lines of the alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
