' Reads one status row from 地単状況F for the current yearMonth, prefectureCode and insurerCode (DIV
' 'G') and turns its flags into the colours and arrow text of the three stage labels 状況1–3 and the
' two arrows 矢1/矢2, plus the check and print timestamp labels. The stages reached are also stored
' in g状況f(1..3) for other page code to read. If no row exists, tan.TGSJ作 is asked to create one
' and the screen is drawn as the first stage. Prs_ボタンCtrlOn and Prs_ボタンCtrlOff mirror each other,
' enabling or greying out the six rows of per-item buttons with their 有無 markers, the 一括処理 button
' and the SEL_ checkboxes.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Highlights the current stage in sky blue with blue text, earlier stages in pale yellow with
    ''' dark red text and later stages in pale yellow with green text, then records the reached
    ''' stages as 1/0 in g状況f(1..3).
    ''' </summary>
    Private Sub Prs_状況Set()

        ' Starts as Nothing so the Finally block can tell whether a reader was ever created before
        ' disposing it.
        Dim MyOdbcDataReader As OdbcDataReader = Nothing
        Dim W_SQL As String = ""
        Dim MyDb As New OdbcDatabase
        ' True only while the connection is open and has not yet been closed on the normal path;
        ' the Finally block uses it to decide whether to disconnect.
        Dim MyFlg As Boolean = False
        ' New Integer yields 0; the loop below assigns it anyway.
        Dim i As New Integer

        ' TUKI is compared as quoted text while TCD and HCD are inserted unquoted as numbers, e.g.
        ' TCD 13 and HCD 5 give "... Where TUKI ='…' And TCD =13 And HCD =5 And DIV = 'G';".
        W_SQL = "Select"
        W_SQL += " *"
        W_SQL += " From 地単状況F"
        W_SQL += " Where TUKI ='" & yearMonth & "'"
        W_SQL += "   And TCD =" & prefectureCode
        W_SQL += "   And HCD =" & insurerCode
        W_SQL += "   And DIV = 'G'"
        W_SQL += ";"

        ' Every flag from index 0 to 10 is reset first, so a failed lookup, a failed row creation
        ' or an exception leaves all stages at 0.
        For i = 0 To 10
            g状況f(i) = 0
        Next

        Try
            ' MyFlg is set only after Connect returns, so if connecting throws, the Finally block
            ' does not try to disconnect.
            MyDb.Connect("kokuho")
            MyFlg = True

            MyOdbcDataReader = MyDb.ExecuteSql2(W_SQL, -1)

            ' Only the first matching row is read; any further rows for the same key are ignored.
            If MyOdbcDataReader.HasRows = True Then
                MyOdbcDataReader.Read()

                'ﾁｪｯｸ日付=====================================================================
                If IsDate((MyOdbcDataReader("ﾁｪｯｸ日付"))) Then
                    ' The year text comes from _common.GetWareki given the date as a yyyyMMdd
                    ' string, followed by 年, then month and day without zero padding and a
                    ' trailing space (month 4, day 5 gives "4月5日 "), then the stored ﾁｪｯｸ時間 text
                    ' as is.
                    CheckDateTimeLabel.Text = _common.GetWareki(Format((MyOdbcDataReader("ﾁｪｯｸ日付")), "yyyyMMdd").ToString) & "年" & Format((MyOdbcDataReader("ﾁｪｯｸ日付")), "M月d日 ") & MyOdbcDataReader("ﾁｪｯｸ時間").ToString
                Else
                    ' A null or non-date value blanks the label rather than showing stale text.
                    CheckDateTimeLabel.Text = ""
                End If
                '印刷日付=====================================================================
                If IsDate((MyOdbcDataReader("印刷日付"))) Then
                    印刷日時.Text = _common.GetWareki(Format((MyOdbcDataReader("印刷日付")), "yyyyMMdd").ToString) & "年" & Format((MyOdbcDataReader("印刷日付")), "M月d日 ") & MyOdbcDataReader("印刷時間").ToString
                Else
                    印刷日時.Text = ""
                End If

                ' The flags are tested in priority order 完了f, 更新f, 画面f and the first match wins,
                ' so a row with both 完了f and 更新f set to 1 is shown as completed.
                If MyOdbcDataReader("完了f") = 1 Then
                    状況1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = Drawing.Color.FromArgb(135, 206, 235)

                    状況1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 0, 255)

                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)

                    矢1.Text = "▼"
                    矢2.Text = "▼"

                    ' Completed state: all three stages marked 1, both arrows shown as dark red ▼.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    ' Leaving here skips the explicit Disconnect below; the Finally block still
                    ' closes the connection and reader because MyFlg is still True.
                    Exit Sub

                ElseIf MyOdbcDataReader("更新f") = 1 Then
                    状況1.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                    状況1.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                    矢1.Text = "OR"
                    矢2.Text = "▽"

                    ' Update state: 状況1 and 状況2 are both highlighted as current, 矢1 reads "OR" and
                    ' stage 3 stays 0.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 0
                    Exit Sub

                ElseIf MyOdbcDataReader("画面f") = 1 Or MyOdbcDataReader("画面f") = 0 Then
                    状況1.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                    状況1.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                    矢1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                    矢1.Text = "▽"
                    矢2.Text = "▽"

                    ' Screen state (画面f 0 or 1): only stage 1 is current, giving flags 1, 0, 0.
                    g状況f(1) = 1
                    g状況f(2) = 0
                    g状況f(3) = 0
                    Exit Sub
                End If

            Else
                'レコードなしならできた

                If tan.TGSJ作(yearMonth, prefectureCode, insurerCode) = False Then
                    ' On creation failure the labels keep whatever they showed before and g状況f
                    ' stays all zero; the Finally block still disconnects.
                    JMsgBox("状況ファイル", "作成に失敗しました。")
                    Exit Sub
                End If

                ' A freshly created row is drawn exactly like the 画面f state, with both timestamps
                ' blank since nothing has been checked or printed yet.
                CheckDateTimeLabel.Text = ""
                印刷日時.Text = ""
                状況1.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                状況1.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                状況2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)

                矢1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)

                矢1.Text = "▽"
                矢2.Text = "▽"

                ' Same flags as the 画面f state: 1, 0, 0.
                g状況f(1) = 1
                g状況f(2) = 0
                g状況f(3) = 0

            End If
            ' Reached only when no Exit Sub ran: after creating a new row, or when a found row
            ' matched none of the flag tests (for example 画面f = 2 with the other flags 0), in
            ' which case colours stay as before and g状況f remains all zero.
            MyDb.Disconnect()
            ' Cleared before disposing so the Finally block does not disconnect a second time.
            MyFlg = False
            MyOdbcDataReader.Dispose()

        Catch ex As Exception
            ' Any failure (connection, query or field access) is reported with its message; the
            ' flag writes come last in each branch, so g状況f normally stays zero.
            JMsgBox("状況Set", ex.Message)
        Finally

            ' Runs on every path, including each Exit Sub inside the Try, which is what closes the
            ' connection for the three found-row branches.
            If MyFlg Then
                MyDb.Disconnect()
                If MyOdbcDataReader IsNot Nothing Then MyOdbcDataReader.Dispose()
            End If
            ' MyDb is disposed whether or not the connection was ever opened.
            MyDb.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Enables every item button in rows 00, 01, 05, 02, 03 and 04 and shows each 有無 marker next to
    ''' it; text colours differ by button, with blue used for some entries and black for the rest.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOn()
        徴収00.Enabled = True
        徴収00.ForeColor = Drawing.Color.Blue
        有無01.Visible = True
        ' The CTableButton of every row is coloured blue when enabled.
        CTableButton00.Enabled = True
        CTableButton00.ForeColor = Drawing.Color.Blue
        有無02.Visible = True
        食事00.Enabled = True
        食事00.ForeColor = Drawing.Color.Blue
        有無03.Visible = True
        療養00.Enabled = True
        療養00.ForeColor = Drawing.Color.Black
        有無04.Visible = True
        移送00.Enabled = True
        移送00.ForeColor = Drawing.Color.Black
        有無05.Visible = True
        高額00.Enabled = True
        高額00.ForeColor = Drawing.Color.Black
        有無06.Visible = True
        介護00.Enabled = True
        介護00.ForeColor = Drawing.Color.Black
        有無07.Visible = True

        徴収01.Enabled = True
        徴収01.ForeColor = Drawing.Color.Black
        有無11.Visible = True
        CTableButton01.Enabled = True
        CTableButton01.ForeColor = Drawing.Color.Blue
        有無12.Visible = True
        食事01.Enabled = True
        食事01.ForeColor = Drawing.Color.Black
        有無13.Visible = True
        療養01.Enabled = True
        療養01.ForeColor = Drawing.Color.Blue
        有無14.Visible = True
        移送01.Enabled = True
        移送01.ForeColor = Drawing.Color.Blue
        有無15.Visible = True
        高額01.Enabled = True
        高額01.ForeColor = Drawing.Color.Black
        有無16.Visible = True
        介護01.Enabled = True
        介護01.ForeColor = Drawing.Color.Black
        有無17.Visible = True


        徴収05.Enabled = True
        徴収05.ForeColor = Drawing.Color.Black
        有無51.Visible = True
        CTableButton05.Enabled = True
        CTableButton05.ForeColor = Drawing.Color.Blue
        有無52.Visible = True
        食事05.Enabled = True
        食事05.ForeColor = Drawing.Color.Black
        有無53.Visible = True
        療養05.Enabled = True
        療養05.ForeColor = Drawing.Color.Black
        有無54.Visible = True
        移送05.Enabled = True
        移送05.ForeColor = Drawing.Color.Black
        有無55.Visible = True
        高額05.Enabled = True
        高額05.ForeColor = Drawing.Color.Black
        有無56.Visible = True
        介護05.Enabled = True
        介護05.ForeColor = Drawing.Color.Black
        有無57.Visible = True


        徴収02.Enabled = True
        徴収02.ForeColor = Drawing.Color.Black
        有無21.Visible = True
        CTableButton02.Enabled = True
        CTableButton02.ForeColor = Drawing.Color.Blue
        有無22.Visible = True
        食事02.Enabled = True
        食事02.ForeColor = Drawing.Color.Black
        有無23.Visible = True
        療養02.Enabled = True
        療養02.ForeColor = Drawing.Color.Black
        有無24.Visible = True
        移送02.Enabled = True
        移送02.ForeColor = Drawing.Color.Black
        有無25.Visible = True
        高額02.Enabled = True
        高額02.ForeColor = Drawing.Color.Black
        有無26.Visible = True
        介護02.Enabled = True
        介護02.ForeColor = Drawing.Color.Black
        有無27.Visible = True


        徴収03.Enabled = True
        徴収03.ForeColor = Drawing.Color.Black
        有無31.Visible = True
        CTableButton03.Enabled = True
        CTableButton03.ForeColor = Drawing.Color.Blue
        有無32.Visible = True
        食事03.Enabled = True
        食事03.ForeColor = Drawing.Color.Black
        有無33.Visible = True
        療養03.Enabled = True
        療養03.ForeColor = Drawing.Color.Black
        有無34.Visible = True
        移送03.Enabled = True
        移送03.ForeColor = Drawing.Color.Black
        有無35.Visible = True
        高額03.Enabled = True
        高額03.ForeColor = Drawing.Color.Black
        有無36.Visible = True
        介護03.Enabled = True
        介護03.ForeColor = Drawing.Color.Black
        有無37.Visible = True


        徴収04.Enabled = True
        徴収04.ForeColor = Drawing.Color.Black
        有無41.Visible = True
        CTableButton04.Enabled = True
        CTableButton04.ForeColor = Drawing.Color.Blue
        有無42.Visible = True
        食事04.Enabled = True
        食事04.ForeColor = Drawing.Color.Black
        有無43.Visible = True
        療養04.Enabled = True
        療養04.ForeColor = Drawing.Color.Black
        有無44.Visible = True
        移送04.Enabled = True
        移送04.ForeColor = Drawing.Color.Black
        有無45.Visible = True
        高額04.Enabled = True
        高額04.ForeColor = Drawing.Color.Black
        有無46.Visible = True
        介護04.Enabled = True
        介護04.ForeColor = Drawing.Color.Black
        有無47.Visible = True


        一括処理.Enabled = True
        一括処理.ForeColor = Drawing.Color.Navy


        'チェックボックス
        For j = 1 To 選択数
            ' Checkboxes are found by name with a three-digit suffix (j = 7 gives SEL_007); each
            ' SEL_ control from 1 to 選択数 must exist because the cast result is used without a
            ' Nothing check, and when 選択数 is 0 the loop does nothing.
            CType(Me.Page.FindControl("SEL_" & j.ToString("000")), CheckBox).Enabled = True
        Next

    End Sub
    ''' <summary>
    ''' Mirror of Prs_ボタンCtrlOn: every button it enables is disabled and greyed, and every 有無 marker
    ''' it shows is hidden.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()
        徴収00.Enabled = False
        徴収00.ForeColor = Drawing.Color.Gray
        有無01.Visible = False
        CTableButton00.Enabled = False
        CTableButton00.ForeColor = Drawing.Color.Gray
        有無02.Visible = False
        食事00.Enabled = False
        食事00.ForeColor = Drawing.Color.Gray
        有無03.Visible = False
        療養00.Enabled = False
        療養00.ForeColor = Drawing.Color.Gray
        有無04.Visible = False
        移送00.Enabled = False
        移送00.ForeColor = Drawing.Color.Gray
        有無05.Visible = False
        高額00.Enabled = False
        高額00.ForeColor = Drawing.Color.Gray
        有無06.Visible = False
        介護00.Enabled = False
        介護00.ForeColor = Drawing.Color.Gray
        有無07.Visible = False

        徴収01.Enabled = False
        徴収01.ForeColor = Drawing.Color.Gray
        有無11.Visible = False
        CTableButton01.Enabled = False
        CTableButton01.ForeColor = Drawing.Color.Gray
        有無12.Visible = False
        食事01.Enabled = False
        食事01.ForeColor = Drawing.Color.Gray
        有無13.Visible = False
        療養01.Enabled = False
        療養01.ForeColor = Drawing.Color.Gray
        有無14.Visible = False
        移送01.Enabled = False
        移送01.ForeColor = Drawing.Color.Gray
        有無15.Visible = False
        高額01.Enabled = False
        高額01.ForeColor = Drawing.Color.Gray
        有無16.Visible = False
        介護01.Enabled = False
        介護01.ForeColor = Drawing.Color.Gray
        有無17.Visible = False


        徴収05.Enabled = False
        徴収05.ForeColor = Drawing.Color.Gray
        有無51.Visible = False
        CTableButton05.Enabled = False
        CTableButton05.ForeColor = Drawing.Color.Gray
        有無52.Visible = False
        食事05.Enabled = False
        食事05.ForeColor = Drawing.Color.Gray
        有無53.Visible = False
        療養05.Enabled = False
        療養05.ForeColor = Drawing.Color.Gray
        有無54.Visible = False
        移送05.Enabled = False
        移送05.ForeColor = Drawing.Color.Gray
        有無55.Visible = False
        高額05.Enabled = False
        高額05.ForeColor = Drawing.Color.Gray
        有無56.Visible = False
        介護05.Enabled = False
        介護05.ForeColor = Drawing.Color.Gray
        有無57.Visible = False


        徴収02.Enabled = False
        徴収02.ForeColor = Drawing.Color.Gray
        有無21.Visible = False
        CTableButton02.Enabled = False
        CTableButton02.ForeColor = Drawing.Color.Gray
        有無22.Visible = False
        食事02.Enabled = False
        食事02.ForeColor = Drawing.Color.Gray
        有無23.Visible = False
        療養02.Enabled = False
        療養02.ForeColor = Drawing.Color.Gray
        有無24.Visible = False
        移送02.Enabled = False
        移送02.ForeColor = Drawing.Color.Gray
        有無25.Visible = False
        高額02.Enabled = False
        高額02.ForeColor = Drawing.Color.Gray
        有無26.Visible = False
        介護02.Enabled = False
        介護02.ForeColor = Drawing.Color.Gray
        有無27.Visible = False


        徴収03.Enabled = False
        徴収03.ForeColor = Drawing.Color.Gray
        有無31.Visible = False
        CTableButton03.Enabled = False
        CTableButton03.ForeColor = Drawing.Color.Gray
        有無32.Visible = False
        食事03.Enabled = False
        食事03.ForeColor = Drawing.Color.Gray
        有無33.Visible = False
        療養03.Enabled = False
        療養03.ForeColor = Drawing.Color.Gray
        有無34.Visible = False
        移送03.Enabled = False
        移送03.ForeColor = Drawing.Color.Gray
        有無35.Visible = False
        高額03.Enabled = False
        高額03.ForeColor = Drawing.Color.Gray
        有無36.Visible = False
        介護03.Enabled = False
        介護03.ForeColor = Drawing.Color.Gray
        有無37.Visible = False


        徴収04.Enabled = False
        徴収04.ForeColor = Drawing.Color.Gray
        有無41.Visible = False
        CTableButton04.Enabled = False
        CTableButton04.ForeColor = Drawing.Color.Gray
        有無42.Visible = False
        食事04.Enabled = False
        食事04.ForeColor = Drawing.Color.Gray
        有無43.Visible = False
        療養04.Enabled = False
        療養04.ForeColor = Drawing.Color.Gray
        有無44.Visible = False
        移送04.Enabled = False
        移送04.ForeColor = Drawing.Color.Gray
        有無45.Visible = False
        高額04.Enabled = False
        高額04.ForeColor = Drawing.Color.Gray
        有無46.Visible = False
        介護04.Enabled = False
        介護04.ForeColor = Drawing.Color.Gray
        有無47.Visible = False

        一括処理.Enabled = False
        一括処理.ForeColor = Drawing.Color.Gray

        'チェックボックス
        For j = 1 To 選択数
            ' The checkbox is only disabled here; its checked state is handled separately below.
            CType(Me.Page.FindControl("SEL_" & j.ToString("000")), CheckBox).Enabled = False
            ' Selections are kept only while 処理3 is checked; otherwise each box is also cleared,
            ' and Prs_ボタンCtrlOn does not restore them.
            If Me.処理3.Checked = False Then
                CType(Me.Page.FindControl("SEL_" & j.ToString("000")), CheckBox).Checked = False
            End If

        Next

    End Sub

End Class
