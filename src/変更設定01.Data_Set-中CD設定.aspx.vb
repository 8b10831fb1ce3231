Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class 変更設定01
    Inherits System.Web.UI.Page

    'SQLで読み取った値を画面にセットする
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        ' RdDr starts as Nothing so the Catch block can tell whether the reader was ever opened
        ' before it tries to dispose it.
        Dim RdDr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim Result As Boolean = False
        Dim Fn As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' The query is built before the Try because building it only joins strings. It reads every
        ' NO row for the current prefectureNumber, insurerNumber and fiscalYear.
        Sql = Sql_Select_Set()
        Try
            ' The reader runs on the connection that the caller passed in, so in 登録ボタン_Click it
            ' reads inside the same open transaction as the update.
            RdDr = db.ExecuteSql2(Sql, -1)

            ' Each row goes to Gamen_Set, which places it on the screen by its NO value, so the
            ' order of the rows does not matter. Gamen_Set's False result for an out-of-range NO
            ' is ignored.
            If RdDr.HasRows Then
                While RdDr.Read()
                    Call Gamen_Set(RdDr)
                End While
            End If

            ' This call disposes the reader on success; on failure the Catch disposes it instead.
            RdDr.Dispose()

            ' Result only becomes True here. Every failure is rethrown, so a caller never receives
            ' False.
            Result = True

        Catch ex0 As Exception
            ' The log entry holds the client address, the browser name and version, the user id,
            ' the page name, the method name, and the exception's source and message. The
            ' exception is then rethrown to the caller.
            Dim Uaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim ubura As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, Uaddr, ubura, guserid, "変更設定01", Fn, ex0.Source, ex0.Message))
            If RdDr IsNot Nothing Then RdDr.Dispose()
            Throw ex0
        End Try

        Return Result

    End Function

    'SQLでデータを更新する
    Private Function Data_Update(db As OdbcDatabase) As Boolean
        Dim Sql As String = ""
        Dim RowCount As Integer = 0
        Dim Result As Boolean = False
        Dim Fn As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Try
            Sql = Sql_Update_Set_01()

            ' The update text holds nine statements, one for each NO from 1 to 9. They are sent in
            ' a single call, and the count this call returns is what gets tested.
            RowCount = db.ExecuteSql5(Sql, -1)
            ' A count of zero is turned into an exception whose message tells the user that
            ' another user has processed the data. The caller then rolls the transaction back.
            If RowCount = 0 Then
                ' This exception is also caught below, so it is logged here and then logged again
                ' by 登録ボタン_Click.
                Throw New System.Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            Result = True

        Catch ex0 As Exception
            Dim Uaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim ubura As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, Uaddr, ubura, guserid, "変更設定01", Fn, ex0.Source, ex0.Message))
            Throw ex0
        End Try

        Return Result

    End Function

    'データセットのSEL分
    Private Function Sql_Select_Set() As String
        Dim Sql As String = ""

        ' The SELECT has no ORDER BY. That is fine because Gamen_Set chooses the screen row from
        ' NO, not from the order in which rows arrive.
        Sql = "select "
        Sql = Sql & " tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.事業名 as tb1_事業名"
        Sql = Sql & ",tb1.CD as tb1_CD"
        Sql = Sql & ",tb1.NO as tb1_NO"
        Sql = Sql & ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        Sql = Sql & ",tb1.変更申請_大CD as tb1_変更申請_大CD"
        Sql = Sql & ",tb1.変更申請_中CD as tb1_変更申請_中CD"
        Sql = Sql & ",tb1.変更申請_小CD01 as tb1_変更申請_小CD01"
        Sql = Sql & ",tb1.変更申請_小CD02 as tb1_変更申請_小CD02"
        Sql = Sql & ",tb1.変更申請_小CD03 as tb1_変更申請_小CD03"
        Sql = Sql & ",tb1.変更申請_小CD04 as tb1_変更申請_小CD04"
        ' 給付割合02 is not selected. The four ratio boxes 給付割合1 to 給付割合4 show columns 01, 03, 04 and
        ' 05 in that order.
        Sql = Sql & ",tb1.給付割合01 as tb1_給付割合01"
        Sql = Sql & ",tb1.給付割合03 as tb1_給付割合03"
        Sql = Sql & ",tb1.給付割合04 as tb1_給付割合04"
        Sql = Sql & ",tb1.給付割合05 as tb1_給付割合05"
        Sql = Sql & " from 地単事業設定 as tb1"
        ' TCD and HCD are compared as numbers, while NENDO is compared as a quoted string.
        ' Sql_Update_Set_01 uses the same three conditions, so the read and the update address the
        ' same rows.
        Sql = Sql & " " & " where tb1.TCD =  " & prefectureNumber.ToString() & " " & " and  tb1.HCD =  " & insurerNumber.ToString() & " " & " and  tb1.NENDO =  '" & fiscalYear & "'"
        Sql = Sql & ";"
        Return Sql

    End Function

    '読み取ったデータを画面にセットする
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        Dim i As Integer

        ''1レコード読んで表示
        i = IIf(Not IsDBNull(Rd("tb1_NO")), String.Format("{0:0}", Rd("tb1_NO")), "0")


        ' Only NO values from 1 to 9 reach the FindControl calls. For any other value, no control
        ' is touched and the screen stays as it was.
        If (i < 1 Or i > 9) Then        'No範囲設定外なら終了
            Return False
        End If

        ' Only the NO=1 row fills the header labels. TCD is padded to two digits (7 becomes "07")
        ' and HCD to three (12 becomes "012").
        If i = 1 Then
            PrefectureCodeLabel.Text = IIf(Not IsDBNull(Rd("tb1_TCD")), String.Format("{0:00}", Rd("tb1_TCD")), "0")
            InsurerCodeLabel.Text = IIf(Not IsDBNull(Rd("tb1_HCD")), String.Format("{0:000}", Rd("tb1_HCD")), "0")
        End If


        ' Each control is found by its name prefix plus the two-digit row number. For example,
        ' when i is 3 the name is "NO03".
        DirectCast(FindControl("NO" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_NO")), String.Format("{0:00}", Rd("tb1_NO")), "0")

        ' The remaining boxes are filled only when CD is greater than 0. A null CD counts as 0, so
        ' a row without a CD keeps whatever its boxes already held and has its name lookups
        ' skipped.
        If CInt(IIf(Not IsDBNull(Rd("tb1_CD")), String.Format("{0:00}", Rd("tb1_CD")), "0")) > 0 Then
            DirectCast(FindControl("CD" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_CD")), String.Format("{0:00}", Rd("tb1_CD")), "0")

            ' Text columns are copied as they are, and a null value becomes an empty box.
            DirectCast(FindControl("事業名" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_事業名")), Rd("tb1_事業名"), "")

            DirectCast(FindControl("該当１号２号区分" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_該当１号２号区分")), String.Format("{0:0}", Rd("tb1_該当１号２号区分")), "0")


            DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_大CD")), Rd("tb1_変更申請_大CD"), "")

            DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_中CD")), Rd("tb1_変更申請_中CD"), "")

            DirectCast(FindControl("小CD1" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_小CD01")), Rd("tb1_変更申請_小CD01"), "")

            DirectCast(FindControl("小CD2" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_小CD02")), Rd("tb1_変更申請_小CD02"), "")

            DirectCast(FindControl("小CD3" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_小CD03")), Rd("tb1_変更申請_小CD03"), "")

            DirectCast(FindControl("小CD4" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_変更申請_小CD04")), Rd("tb1_変更申請_小CD04"), "")

            ' Ratios are formatted with "#0.0", so 90 becomes "90.0" and 5 becomes "5.0". A null
            ' ratio shows "0".
            DirectCast(FindControl("給付割合1" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_給付割合01")), String.Format("{0:#0.0}", Rd("tb1_給付割合01")), "0")

            DirectCast(FindControl("給付割合2" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_給付割合03")), String.Format("{0:#0.0}", Rd("tb1_給付割合03")), "0")
            DirectCast(FindControl("給付割合3" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_給付割合04")), String.Format("{0:#0.0}", Rd("tb1_給付割合04")), "0")
            DirectCast(FindControl("給付割合4" & i.ToString("00")), TextBox).Text = IIf(Not IsDBNull(Rd("tb1_給付割合05")), String.Format("{0:#0.0}", Rd("tb1_給付割合05")), "0")

            With DirectCast(FindControl("該当１号２号名" & i.ToString("00")), TextBox)
                ' The 区分 value is read back from the box filled just above, not from the reader.
                ' Val turns "3" into 3. A value outside 1 to 4 leaves the name box unchanged.
                Dim WK1 As Integer = Val(DirectCast(FindControl("該当１号２号区分" & i.ToString("00")), TextBox).Text)
                Select Case WK1
                    Case 1
                        .Text = "１号該当"
                    Case 2
                        .Text = "１号非該当"
                    Case 3
                        .Text = "２号該当"
                    Case 4
                        .Text = "２号非該当"
                End Select
                ' Only values 1 and 3 enable the code-setting button. Nothing here disables it for
                ' other values, so its disabled state depends on how the button starts.
                If WK1 = 1 Or WK1 = 3 Then
                    DirectCast(FindControl("コード設定" & i.ToString("00")), Button).Enabled = True

                    ' The adjustment buttons are enabled only when both 大CD and 中CD are non-empty.
                    ' The first button uses the two-digit suffix, and the other four use the
                    ' single digit plus 1 to 4. For example, row 3 enables 調整率設定03 and 調整率設定31 to
                    ' 調整率設定34.
                    If DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text <> "" And DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text <> "" Then
                        DirectCast(FindControl("調整率設定" & i.ToString("00")), Button).Enabled = True
                        DirectCast(FindControl("調整率設定" & i.ToString("0") & "1"), Button).Enabled = True
                        DirectCast(FindControl("調整率設定" & i.ToString("0") & "2"), Button).Enabled = True
                        DirectCast(FindControl("調整率設定" & i.ToString("0") & "3"), Button).Enabled = True
                        DirectCast(FindControl("調整率設定" & i.ToString("0") & "4"), Button).Enabled = True
                    End If
                End If
            End With
            '大区分名
            DirectCast(FindControl("大区分名" & i.ToString("00")), TextBox).Text = _common.Refer("附表大区分", "大名称", "大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "'", "")
            '中区分名
            DirectCast(FindControl("中区分名" & i.ToString("00")), TextBox).Text = _common.Refer("附表事業名", "中名称", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "' and 中CD='" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "'", "")

            '調整率
            DirectCast(FindControl("調整率1" & i.ToString("00")), TextBox).Text = _common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "' and 中CD='" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "' and 小CD='" & _common.SanitizeSQL(DirectCast(FindControl("小CD1" & i.ToString("00")), TextBox).Text) & "'", "")
            ' Each 調整率 box is looked up in 附表事業名 by fiscal year, 区分=1, the row's 大CD and 中CD, and
            ' its matching 小CD box. The codes come from the boxes just filled, so the lookups
            ' follow the stored values.
            DirectCast(FindControl("調整率2" & i.ToString("00")), TextBox).Text = _common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "' and 中CD='" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "' and 小CD='" & _common.SanitizeSQL(DirectCast(FindControl("小CD2" & i.ToString("00")), TextBox).Text) & "'", "")
            DirectCast(FindControl("調整率3" & i.ToString("00")), TextBox).Text = _common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "' and 中CD='" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "' and 小CD='" & _common.SanitizeSQL(DirectCast(FindControl("小CD3" & i.ToString("00")), TextBox).Text) & "'", "")
            DirectCast(FindControl("調整率4" & i.ToString("00")), TextBox).Text = _common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "' and 中CD='" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "' and 小CD='" & _common.SanitizeSQL(DirectCast(FindControl("小CD4" & i.ToString("00")), TextBox).Text) & "'", "")

        End If

        ' The method returns True even when CD was 0 and only the NO box was set.
        Return True
    End Function

    '画面の入力値を文字数制限に合わせる
    Private Function Gamen_Check() As Boolean

        ''文字数制限（シフトJIS　2バイト文字を1バイト文字として指定する）
        大CD01.Text = _common.StrCut(大CD01.Text, 大CD01.MaxLength)
        中CD01.Text = _common.StrCut(中CD01.Text, 中CD01.MaxLength)
        小CD101.Text = _common.StrCut(小CD101.Text, 小CD101.MaxLength)
        小CD201.Text = _common.StrCut(小CD201.Text, 小CD201.MaxLength)
        小CD301.Text = _common.StrCut(小CD301.Text, 小CD301.MaxLength)
        小CD401.Text = _common.StrCut(小CD401.Text, 小CD401.MaxLength)
        大CD02.Text = _common.StrCut(大CD02.Text, 大CD02.MaxLength)
        中CD02.Text = _common.StrCut(中CD02.Text, 中CD02.MaxLength)
        小CD102.Text = _common.StrCut(小CD102.Text, 小CD102.MaxLength)
        小CD202.Text = _common.StrCut(小CD202.Text, 小CD202.MaxLength)
        小CD302.Text = _common.StrCut(小CD302.Text, 小CD302.MaxLength)
        小CD402.Text = _common.StrCut(小CD402.Text, 小CD402.MaxLength)
        大CD03.Text = _common.StrCut(大CD03.Text, 大CD03.MaxLength)
        中CD03.Text = _common.StrCut(中CD03.Text, 中CD03.MaxLength)
        小CD103.Text = _common.StrCut(小CD103.Text, 小CD103.MaxLength)
        小CD203.Text = _common.StrCut(小CD203.Text, 小CD203.MaxLength)
        小CD303.Text = _common.StrCut(小CD303.Text, 小CD303.MaxLength)
        小CD403.Text = _common.StrCut(小CD403.Text, 小CD403.MaxLength)
        大CD04.Text = _common.StrCut(大CD04.Text, 大CD04.MaxLength)
        中CD04.Text = _common.StrCut(中CD04.Text, 中CD04.MaxLength)
        小CD104.Text = _common.StrCut(小CD104.Text, 小CD104.MaxLength)
        小CD204.Text = _common.StrCut(小CD204.Text, 小CD204.MaxLength)
        小CD304.Text = _common.StrCut(小CD304.Text, 小CD304.MaxLength)
        小CD404.Text = _common.StrCut(小CD404.Text, 小CD404.MaxLength)
        大CD05.Text = _common.StrCut(大CD05.Text, 大CD05.MaxLength)
        中CD05.Text = _common.StrCut(中CD05.Text, 中CD05.MaxLength)
        小CD105.Text = _common.StrCut(小CD105.Text, 小CD105.MaxLength)
        小CD205.Text = _common.StrCut(小CD205.Text, 小CD205.MaxLength)
        小CD305.Text = _common.StrCut(小CD305.Text, 小CD305.MaxLength)
        小CD405.Text = _common.StrCut(小CD405.Text, 小CD405.MaxLength)
        大CD06.Text = _common.StrCut(大CD06.Text, 大CD06.MaxLength)
        中CD06.Text = _common.StrCut(中CD06.Text, 中CD06.MaxLength)
        小CD106.Text = _common.StrCut(小CD106.Text, 小CD106.MaxLength)
        小CD206.Text = _common.StrCut(小CD206.Text, 小CD206.MaxLength)
        小CD306.Text = _common.StrCut(小CD306.Text, 小CD306.MaxLength)
        小CD406.Text = _common.StrCut(小CD406.Text, 小CD406.MaxLength)
        大CD07.Text = _common.StrCut(大CD07.Text, 大CD07.MaxLength)
        中CD07.Text = _common.StrCut(中CD07.Text, 中CD07.MaxLength)
        小CD107.Text = _common.StrCut(小CD107.Text, 小CD107.MaxLength)
        小CD207.Text = _common.StrCut(小CD207.Text, 小CD207.MaxLength)
        小CD307.Text = _common.StrCut(小CD307.Text, 小CD307.MaxLength)
        小CD407.Text = _common.StrCut(小CD407.Text, 小CD407.MaxLength)
        大CD08.Text = _common.StrCut(大CD08.Text, 大CD08.MaxLength)
        中CD08.Text = _common.StrCut(中CD08.Text, 中CD08.MaxLength)
        小CD108.Text = _common.StrCut(小CD108.Text, 小CD108.MaxLength)
        小CD208.Text = _common.StrCut(小CD208.Text, 小CD208.MaxLength)
        小CD308.Text = _common.StrCut(小CD308.Text, 小CD308.MaxLength)
        小CD408.Text = _common.StrCut(小CD408.Text, 小CD408.MaxLength)
        大CD09.Text = _common.StrCut(大CD09.Text, 大CD09.MaxLength)
        中CD09.Text = _common.StrCut(中CD09.Text, 中CD09.MaxLength)
        小CD109.Text = _common.StrCut(小CD109.Text, 小CD109.MaxLength)
        小CD209.Text = _common.StrCut(小CD209.Text, 小CD209.MaxLength)
        小CD309.Text = _common.StrCut(小CD309.Text, 小CD309.MaxLength)
        小CD409.Text = _common.StrCut(小CD409.Text, 小CD409.MaxLength)

        ' The method always returns True, so the False branch in 登録ボタン_Click is never taken with
        ' this body. It only trims the 大CD, 中CD and 小CD1 to 小CD4 boxes of rows 01 to 09 to their
        ' MaxLength. 事業名 and the other boxes are not trimmed here.
        Return True
    End Function

    'データセットのUPDATE分
    Private Function Sql_Update_Set_01() As String
        ' All nine UPDATE statements are joined into one string, and each ends with ";".
        Dim Sql As String = ""
        Dim i As Integer


        ' All nine rows are written, whether or not Gamen_Set filled them. A row skipped because
        ' its CD was 0 writes back whatever its boxes hold.
        For i = 1 To 9

            Sql = Sql & "UPDATE 地単事業設定 SET "
            ' Val reads the leading number from the text, so "12a" gives 12 and an empty box gives
            ' 0.
            Sql = Sql & " CD =  " & Val(DirectCast(FindControl("CD" & i.ToString("00")), TextBox).Text)
            ' Text values are passed through SanitizeSQL and then wrapped in single quotes.
            Sql = Sql & ",事業名 = '" & _common.SanitizeSQL(DirectCast(FindControl("事業名" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",該当１号２号区分 = " & Val(DirectCast(FindControl("該当１号２号区分" & i.ToString("00")), TextBox).Text)
            Sql = Sql & ",変更申請_大CD = '" & _common.SanitizeSQL(DirectCast(FindControl("大CD" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",変更申請_中CD = '" & _common.SanitizeSQL(DirectCast(FindControl("中CD" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",変更申請_小CD01 = '" & _common.SanitizeSQL(DirectCast(FindControl("小CD1" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",変更申請_小CD02 = '" & _common.SanitizeSQL(DirectCast(FindControl("小CD2" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",変更申請_小CD03 = '" & _common.SanitizeSQL(DirectCast(FindControl("小CD3" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & ",変更申請_小CD04 = '" & _common.SanitizeSQL(DirectCast(FindControl("小CD4" & i.ToString("00")), TextBox).Text) & "'"
            Sql = Sql & " " & " where TCD =  " & prefectureNumber.ToString() & " " & " and  HCD =  " & insurerNumber.ToString() & " " & " and  NENDO =  '" & fiscalYear & "'"
            ' NO = i ties each statement to the screen row whose controls supplied its values.
            Sql = Sql & " and NO = " & i & ";"

        Next
        Return Sql

    End Function

    '登録
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' db is created outside the Try so that the Finally block can always disconnect it.
        Dim db As New OdbcDatabase
        Dim Fn As String = System.Reflection.MethodBase.GetCurrentMethod().Name


        ' Gamen_Check must run before Data_Update, because it trims the code boxes that the update
        ' then reads.
        If Gamen_Check() = False Then
            Exit Sub
        End If
        ' The stored selection state is dropped so that a stale selection from a popup cannot
        ' carry into the next step.
        Session("Select") = Nothing

        Try
            ' The steps run in this order: connect, begin the transaction, update, reload the
            ' screen, then commit. Any exception from the update or the reload jumps to the
            ' rollback.
            db.Connect("kokuho")
            db.BeginTransaction()

            Call Data_Update(db)

            戻るボタン.OnClientClick = ""

            ' Reloading inside the transaction makes the screen show the values just written, with
            ' the trimmed codes, the looked-up names and the re-evaluated button states.
            Call Data_Set(db)

            ' The commit happens only after both the update and the reload have succeeded.
            db.CommitTransaction()

            ' The success message is registered only when the commit has run.
            Call JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception
            ' After the rollback, the error is logged again (Data_Update has already logged update
            ' failures). The method name is used as the alert title.
            db.RollbackTransaction()
            Dim Uaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim ubura As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, Uaddr, ubura, guserid, "変更設定01", Fn, ex.Source, ex.Message))
            Call JMsgBox(Fn, ex.Message)
            Exit Sub
        Finally
            ' Disconnect runs on every path, including the Exit Sub inside the Catch.
            db.Disconnect()
        End Try

    End Sub

    '戻るボタン
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        ' The selection state stored by the popup handlers is cleared before leaving the page.
        Session.Remove("Select")

        Response.Redirect("補助MENU.aspx")

    End Sub
    '********************************************
    '   別に開く印刷用画面を設定する
    '********************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Next(99999) returns a number from 0 to 99998, formatted as five digits. This gives each
        ' call its own script key, so several calls in one request each register a script unless
        ' two draws collide.
        Dim ym As New System.Random
        Dim K As Integer = ym.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & K.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    Private Sub Window_Open2(ByVal pName As String, Optional ByVal pTitle As String = "選択画面", Optional ByVal pW As Integer = 500, Optional ByVal pH As Integer = 500)
        ' The script key is pTitle, so a second call with the same title in the same request is
        ' not registered again. The window name is also pTitle, so the browser reuses one popup
        ' window.
        ClientScript.RegisterStartupScript(Me.GetType(), pTitle, "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=200,top=100,resizable=yes,width=" & pW & ",height=" & pH & "')</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' CR, LF, single quotes and double quotes are removed from pMsg2 so that the text fits
        ' inside the single-quoted alert literal.
        pMsg2 = pMsg2.Replace(vbCr, "")
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace("""", "")

        ' The fixed key "Mess1" means that only the first message registered in a request is
        ' rendered.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub
    Protected Sub コード設定_Click(sender As Object, e As EventArgs) Handles コード設定01.Click, コード設定02.Click, コード設定03.Click, コード設定04.Click, コード設定05.Click,
                                                        コード設定06.Click, コード設定07.Click, コード設定08.Click, コード設定09.Click
        ' The row number comes from the button ID. For example, "コード設定04" becomes "04", and Val
        ' turns that into 4.
        Dim i As Integer = Val(DirectCast(sender, Button).ID.Replace("コード設定", ""))

        Dim Wk As String = "NENDO='" & fiscalYear & "' and 区分=1"
        ' The selection command is a comma-separated string holding the table, the code and name
        ' columns with aliases, the condition, the sort order and a column label. This string is
        ' stored in _selection.
        _selection.gSelCmd = "附表大区分, 大CD As コード, 大名称 As 事業の種類," & Wk & ", 大CD ASC,事業の種類"

        ' These are the names of the two controls the selection is meant to fill. For row 4 they
        ' are 大CD04 and 大区分名04.
        _selection.gSelItem1 = "大CD" & i.ToString("00")
        _selection.gSelItem2 = "大区分名" & i.ToString("00")

        ' _selection is stored in the session before the popup is opened. 登録ボタン_Click and
        ' 戻るボタン_Click clear it.
        Session("Select") = _selection
        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)


    End Sub
    ''' <summary>
    ''' This follows the same pattern as コード設定_Click, but for 中CD. It takes the row number directly
    ''' and limits the choices to the row's current 大CD and 小CD='01'.
    ''' </summary>
    Private Sub 中CD設定(ByVal No As Integer)
        Dim Daico As String = DirectCast(FindControl("大CD" & No.ToString("00")), TextBox).Text
        ' The 大CD text comes from the screen, so it is passed through SanitizeSQL before being
        ' quoted into the condition. If the 大CD box is empty, the condition matches 大CD=''.
        Dim Wk As String = "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & _common.SanitizeSQL(Daico) & "' and 小CD='01'"
        _selection.gSelCmd = "附表事業名, 中CD As コード, 中名称 As 事業の内訳," & Wk & ", 中CD ASC,事業の内訳"

        _selection.gSelItem1 = "中CD" & No.ToString("00")
        _selection.gSelItem2 = "中区分名" & No.ToString("00")

        Session("Select") = _selection
        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)


    End Sub

End Class
