Imports System.Data.Odbc

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Used only as an array index, standing in for the literal 42. It also equals the number of
    ''' labels (six groups of seven).
    ''' </summary>
    Private Const 選択数 As Integer = 42

    ''' <summary>
    ''' Builds and refreshes the presence records for yearMonth, prefectureCode and insurerCode,
    ''' then shows one 有/無 label per item. All three keys must be set before this runs, because they
    ''' go to both TG calls and to the query.
    ''' </summary>
    Private Sub Prs_有無Set()
        ' Page_Load calls this method on every request, postbacks included, after the TGMENU
        ' session block and before Prs_状況Set, so the labels are rebuilt from the database each
        ' time. dbReader is declared outside the Try so the success path can dispose it; it stays
        ' Nothing until ExecuteSql2 returns.
        Dim dbReader As OdbcDataReader = Nothing
        ' The query text is built up below one clause at a time. For prefecture 13 and insurer 5,
        ' for example, it ends as "Select * From 地単有無表 Where tuki ='<date text>'   And tcd =13
        ' And hcd =5   And div = 1;".
        Dim strSQL As String = ""
        ' The database object is created before the Try, so the Finally can dispose it whether the
        ' connection, the query or the reading fails. Connect itself is called inside the Try, so
        ' a connection error reaches the Catch.
        Dim dbSFn As New OdbcDatabase

        ' g有無f2 must already hold at least 100 elements (indexes 0 to 99), or this loop throws.
        ' Clearing it first means an early return or a missing row leaves every flag at 0.
        For ans02 As Integer = 0 To 99
            ' g有無f2 is a field of the page rather than a local, so the values set here stay
            ' readable for the rest of the request. Slot 0 and slots 61 to 99 are never written
            ' below, so they stay 0 after this reset.
            g有無f2(ans02) = 0
        Next

        ' TG作成 must succeed before TG更新 is tried, and both must succeed before the query runs.
        ' When either returns False, a message is shown and the method leaves early, so the labels
        ' keep whatever text and colour they already had.
        If Not tan.TG作成(yearMonth, prefectureCode, insurerCode) Then
            ' The colon puts Return in the same If block as the message. The early exit happens
            ' only when TG作成 returns False, and then g有無f2 is left all 0.
            Call JMsgBox("有無ファイル", "作成に失敗しました。") : Return
        End If
        ' TG更新 receives the same three keys as TG作成 and is reached only after TG作成 returned True.
        If Not tan.TG更新(yearMonth, prefectureCode, insurerCode) Then
            ' This exit also comes before any connection is opened. The Finally below is not
            ' reached, and only the dbSFn object created above exists.
            Call JMsgBox("有無ファイル", "更新に失敗しました。") : Return
        End If

        '' 単一レコード
        strSQL = "Select"
        ' Each added piece starts with a space, so the words stay apart when the pieces are
        ' joined.
        strSQL += " *"
        ' Every value comes from the single table 地単有無表. No join is made, so one row supplies all
        ' 60 flag columns.
        strSQL += " From 地単有無表"
        ' yearMonth is a Date turned into text by the current culture. The comparison with tuki
        ' only matches when that text has the same form as the stored value.
        strSQL += " Where tuki ='" & yearMonth & "'"
        ' prefectureCode and insurerCode are integers, so they are written without quotes. A value
        ' such as 13 becomes "tcd =13".
        strSQL += "   And tcd =" & prefectureCode
        ' hcd gets insurerCode as a plain integer. InsurerCodeBox shows the same value padded to
        ' three digits, but here 12 is sent as "hcd =12", not "012".
        strSQL += "   And hcd =" & insurerCode
        ' The division is fixed at 1 in this query. _division, which Page_Load copies from
        ' Parameters.gdiv, is not used here.
        strSQL += "   And div = 1"
        ' The semicolon ends the statement text before it is handed to ExecuteSql2.
        strSQL += ";"

        ' Only the database work and the label updates are covered by this Try. The SQL building
        ' and both TG calls above run outside it.
        Try
            ''データベースへのコネクション確立
            dbSFn.Connect("kokuho")
            '' Select
            dbReader = dbSFn.ExecuteSql2(strSQL, -1)
            ' Only the first matching row is read, and any further rows with the same keys are
            ' ignored. With no row at all, the Else part marks all 42 labels 無 in red and the
            ' flags stay 0.
            If dbReader.HasRows Then
                '' データ取得
                dbReader.Read()
                ' Column flg02NN always lands at index NN, for example flg0215 goes to g有無f2(15)
                ' and then to label 有無15. Indexes 8 to 10, 18 to 20 and so on up to 58 to 60 are
                ' filled but no label reads them. CInt on a DBNull column throws, which jumps to
                ' the Catch part partway through the loading.
                g有無f2(1) = CInt(dbReader("flg0201"))
                ' Each value passes through CInt, so a column holding a non-numeric value throws
                ' here as well as a DBNull one.
                g有無f2(2) = CInt(dbReader("flg0202"))
                g有無f2(3) = CInt(dbReader("flg0203"))
                g有無f2(4) = CInt(dbReader("flg0204"))
                g有無f2(5) = CInt(dbReader("flg0205"))
                g有無f2(6) = CInt(dbReader("flg0206"))
                g有無f2(7) = CInt(dbReader("flg0207"))
                ' flg0208 is read even though no label shows it. The reads follow the column
                ' numbers, not the label layout.
                g有無f2(8) = CInt(dbReader("flg0208"))
                g有無f2(9) = CInt(dbReader("flg0209"))
                g有無f2(10) = CInt(dbReader("flg0210"))
                g有無f2(11) = CInt(dbReader("flg0211"))
                g有無f2(12) = CInt(dbReader("flg0212"))
                g有無f2(13) = CInt(dbReader("flg0213"))
                g有無f2(14) = CInt(dbReader("flg0214"))
                g有無f2(15) = CInt(dbReader("flg0215"))
                g有無f2(16) = CInt(dbReader("flg0216"))
                g有無f2(17) = CInt(dbReader("flg0217"))
                g有無f2(18) = CInt(dbReader("flg0218"))
                g有無f2(19) = CInt(dbReader("flg0219"))
                g有無f2(20) = CInt(dbReader("flg0220"))
                ' From here the 2x columns are read in column order, although their labels are set
                ' after the 5x group further down.
                g有無f2(21) = CInt(dbReader("flg0221"))
                g有無f2(22) = CInt(dbReader("flg0222"))
                g有無f2(23) = CInt(dbReader("flg0223"))
                g有無f2(24) = CInt(dbReader("flg0224"))
                g有無f2(25) = CInt(dbReader("flg0225"))
                g有無f2(26) = CInt(dbReader("flg0226"))
                g有無f2(27) = CInt(dbReader("flg0227"))
                g有無f2(28) = CInt(dbReader("flg0228"))
                g有無f2(29) = CInt(dbReader("flg0229"))
                g有無f2(30) = CInt(dbReader("flg0230"))
                ' The 3x columns follow. Their labels 有無31 to 有無37 are set after the 2x group.
                g有無f2(31) = CInt(dbReader("flg0231"))
                g有無f2(32) = CInt(dbReader("flg0232"))
                g有無f2(33) = CInt(dbReader("flg0233"))
                g有無f2(34) = CInt(dbReader("flg0234"))
                g有無f2(35) = CInt(dbReader("flg0235"))
                g有無f2(36) = CInt(dbReader("flg0236"))
                g有無f2(37) = CInt(dbReader("flg0237"))
                g有無f2(38) = CInt(dbReader("flg0238"))
                g有無f2(39) = CInt(dbReader("flg0239"))
                g有無f2(40) = CInt(dbReader("flg0240"))
                g有無f2(41) = CInt(dbReader("flg0241"))
                ' 選択数 is 42, so this stores flg0242 at index 42 like its neighbours. Changing the
                ' constant moves this value to another slot while 有無42 still reads index 選択数.
                g有無f2(選択数) = CInt(dbReader("flg0242"))
                g有無f2(43) = CInt(dbReader("flg0243"))
                g有無f2(44) = CInt(dbReader("flg0244"))
                g有無f2(45) = CInt(dbReader("flg0245"))
                g有無f2(46) = CInt(dbReader("flg0246"))
                g有無f2(47) = CInt(dbReader("flg0247"))
                g有無f2(48) = CInt(dbReader("flg0248"))
                g有無f2(49) = CInt(dbReader("flg0249"))
                g有無f2(50) = CInt(dbReader("flg0250"))
                ' The 5x columns are read here, but their labels 有無51 to 有無57 are set right after
                ' the 1x group.
                g有無f2(51) = CInt(dbReader("flg0251"))
                g有無f2(52) = CInt(dbReader("flg0252"))
                g有無f2(53) = CInt(dbReader("flg0253"))
                g有無f2(54) = CInt(dbReader("flg0254"))
                g有無f2(55) = CInt(dbReader("flg0255"))
                g有無f2(56) = CInt(dbReader("flg0256"))
                g有無f2(57) = CInt(dbReader("flg0257"))
                g有無f2(58) = CInt(dbReader("flg0258"))
                g有無f2(59) = CInt(dbReader("flg0259"))
                ' flg0260 is the highest column read, so slots 61 to 99 keep the 0 set by the
                ' reset loop.
                g有無f2(60) = CInt(dbReader("flg0260"))

                ' Only a value of exactly 1 shows 有 in blue. Zero, 2 or any other number shows 無
                ' in red. Each label is set on its own, so the order of these blocks (0x, 1x, 5x,
                ' 2x, 3x, 4x) has no effect.
                If g有無f2(1) = 1 Then
                    有無01.Text = "有"
                    有無01.ForeColor = Drawing.Color.Blue
                Else
                    有無01.Text = "無"
                    有無01.ForeColor = Drawing.Color.Red
                End If

                ' Each branch sets both the text and the colour. A label therefore never keeps an
                ' old colour next to new text.
                If g有無f2(2) = 1 Then
                    有無02.Text = "有"
                    有無02.ForeColor = Drawing.Color.Blue
                Else
                    有無02.Text = "無"
                    有無02.ForeColor = Drawing.Color.Red
                End If

                ' The same rule applies as for 有無01: only a stored 1 shows 有. For example, a
                ' stored 2 gives 無 in red.
                If g有無f2(3) = 1 Then
                    有無03.Text = "有"
                    有無03.ForeColor = Drawing.Color.Blue
                Else
                    有無03.Text = "無"
                    有無03.ForeColor = Drawing.Color.Red
                End If

                ' Each comparison reads only the slot just filled from the row, never a value left
                ' over from an earlier request, because of the reset at the start.
                If g有無f2(4) = 1 Then
                    有無04.Text = "有"
                    有無04.ForeColor = Drawing.Color.Blue
                Else
                    有無04.Text = "無"
                    有無04.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(5) = 1 Then
                    有無05.Text = "有"
                    有無05.ForeColor = Drawing.Color.Blue
                Else
                    有無05.Text = "無"
                    有無05.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(6) = 1 Then
                    有無06.Text = "有"
                    有無06.ForeColor = Drawing.Color.Blue
                Else
                    有無06.Text = "無"
                    有無06.ForeColor = Drawing.Color.Red
                End If

                ' 有無07 closes the first group of seven. Slots 8 to 10 are skipped in this branch.
                If g有無f2(7) = 1 Then
                    有無07.Text = "有"
                    有無07.ForeColor = Drawing.Color.Blue
                Else
                    有無07.Text = "無"
                    有無07.ForeColor = Drawing.Color.Red
                End If

                ' The labels jump from 07 to 11, so each group of seven starts at a tens boundary:
                ' 01, 11, 21, 31, 41 and 51.
                If g有無f2(11) = 1 Then
                    有無11.Text = "有"
                    有無11.ForeColor = Drawing.Color.Blue
                Else
                    有無11.Text = "無"
                    有無11.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(12) = 1 Then
                    有無12.Text = "有"
                    有無12.ForeColor = Drawing.Color.Blue
                Else
                    有無12.Text = "無"
                    有無12.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(13) = 1 Then
                    有無13.Text = "有"
                    有無13.ForeColor = Drawing.Color.Blue
                Else
                    有無13.Text = "無"
                    有無13.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(14) = 1 Then
                    有無14.Text = "有"
                    有無14.ForeColor = Drawing.Color.Blue
                Else
                    有無14.Text = "無"
                    有無14.ForeColor = Drawing.Color.Red
                End If

                ' A flag stored as 1 in flg0215 gives 有 in blue here. A stored 0 gives 無 in red.
                If g有無f2(15) = 1 Then
                    有無15.Text = "有"
                    有無15.ForeColor = Drawing.Color.Blue
                Else
                    有無15.Text = "無"
                    有無15.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(16) = 1 Then
                    有無16.Text = "有"
                    有無16.ForeColor = Drawing.Color.Blue
                Else
                    有無16.Text = "無"
                    有無16.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(17) = 1 Then
                    有無17.Text = "有"
                    有無17.ForeColor = Drawing.Color.Blue
                Else
                    有無17.Text = "無"
                    有無17.ForeColor = Drawing.Color.Red
                End If

                ' The 5x labels are set before the 2x labels. The Else branch below uses the same
                ' order, so the two branches cover the same 42 labels.
                If g有無f2(51) = 1 Then
                    有無51.Text = "有"
                    有無51.ForeColor = Drawing.Color.Blue
                Else
                    有無51.Text = "無"
                    有無51.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(52) = 1 Then
                    有無52.Text = "有"
                    有無52.ForeColor = Drawing.Color.Blue
                Else
                    有無52.Text = "無"
                    有無52.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(53) = 1 Then
                    有無53.Text = "有"
                    有無53.ForeColor = Drawing.Color.Blue
                Else
                    有無53.Text = "無"
                    有無53.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(54) = 1 Then
                    有無54.Text = "有"
                    有無54.ForeColor = Drawing.Color.Blue
                Else
                    有無54.Text = "無"
                    有無54.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(55) = 1 Then
                    有無55.Text = "有"
                    有無55.ForeColor = Drawing.Color.Blue
                Else
                    有無55.Text = "無"
                    有無55.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(56) = 1 Then
                    有無56.Text = "有"
                    有無56.ForeColor = Drawing.Color.Blue
                Else
                    有無56.Text = "無"
                    有無56.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(57) = 1 Then
                    有無57.Text = "有"
                    有無57.ForeColor = Drawing.Color.Blue
                Else
                    有無57.Text = "無"
                    有無57.ForeColor = Drawing.Color.Red
                End If

                ' This starts the 2x group, taken from slots 21 to 27 filled earlier in column
                ' order.
                If g有無f2(21) = 1 Then
                    有無21.Text = "有"
                    有無21.ForeColor = Drawing.Color.Blue
                Else
                    有無21.Text = "無"
                    有無21.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(22) = 1 Then
                    有無22.Text = "有"
                    有無22.ForeColor = Drawing.Color.Blue
                Else
                    有無22.Text = "無"
                    有無22.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(23) = 1 Then
                    有無23.Text = "有"
                    有無23.ForeColor = Drawing.Color.Blue
                Else
                    有無23.Text = "無"
                    有無23.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(24) = 1 Then
                    有無24.Text = "有"
                    有無24.ForeColor = Drawing.Color.Blue
                Else
                    有無24.Text = "無"
                    有無24.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(25) = 1 Then
                    有無25.Text = "有"
                    有無25.ForeColor = Drawing.Color.Blue
                Else
                    有無25.Text = "無"
                    有無25.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(26) = 1 Then
                    有無26.Text = "有"
                    有無26.ForeColor = Drawing.Color.Blue
                Else
                    有無26.Text = "無"
                    有無26.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(27) = 1 Then
                    有無27.Text = "有"
                    有無27.ForeColor = Drawing.Color.Blue
                Else
                    有無27.Text = "無"
                    有無27.ForeColor = Drawing.Color.Red
                End If

                ' This starts the 3x group. Like the others, it reads slots 31 to 37 one by one,
                ' with no loop.
                If g有無f2(31) = 1 Then
                    有無31.Text = "有"
                    有無31.ForeColor = Drawing.Color.Blue
                Else
                    有無31.Text = "無"
                    有無31.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(32) = 1 Then
                    有無32.Text = "有"
                    有無32.ForeColor = Drawing.Color.Blue
                Else
                    有無32.Text = "無"
                    有無32.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(33) = 1 Then
                    有無33.Text = "有"
                    有無33.ForeColor = Drawing.Color.Blue
                Else
                    有無33.Text = "無"
                    有無33.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(34) = 1 Then
                    有無34.Text = "有"
                    有無34.ForeColor = Drawing.Color.Blue
                Else
                    有無34.Text = "無"
                    有無34.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(35) = 1 Then
                    有無35.Text = "有"
                    有無35.ForeColor = Drawing.Color.Blue
                Else
                    有無35.Text = "無"
                    有無35.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(36) = 1 Then
                    有無36.Text = "有"
                    有無36.ForeColor = Drawing.Color.Blue
                Else
                    有無36.Text = "無"
                    有無36.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(37) = 1 Then
                    有無37.Text = "有"
                    有無37.ForeColor = Drawing.Color.Blue
                Else
                    有無37.Text = "無"
                    有無37.ForeColor = Drawing.Color.Red
                End If

                ' This starts the 4x group. Label 有無41 reads its slot directly, but 有無42 below
                ' goes through 選択数.
                If g有無f2(41) = 1 Then
                    有無41.Text = "有"
                    有無41.ForeColor = Drawing.Color.Blue
                Else
                    有無41.Text = "無"
                    有無41.ForeColor = Drawing.Color.Red
                End If

                ' Uses 選択数 to match the store above. Label 有無42 and column flg0242 stay in step
                ' only while 選択数 is 42.
                If g有無f2(選択数) = 1 Then
                    有無42.Text = "有"
                    有無42.ForeColor = Drawing.Color.Blue
                Else
                    有無42.Text = "無"
                    有無42.ForeColor = Drawing.Color.Red
                End If

                ' 有無43 to 有無47 finish the 4x group, giving seven labels with 41 and 42.
                If g有無f2(43) = 1 Then
                    有無43.Text = "有"
                    有無43.ForeColor = Drawing.Color.Blue
                Else
                    有無43.Text = "無"
                    有無43.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(44) = 1 Then
                    有無44.Text = "有"
                    有無44.ForeColor = Drawing.Color.Blue
                Else
                    有無44.Text = "無"
                    有無44.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(45) = 1 Then
                    有無45.Text = "有"
                    有無45.ForeColor = Drawing.Color.Blue
                Else
                    有無45.Text = "無"
                    有無45.ForeColor = Drawing.Color.Red
                End If

                If g有無f2(46) = 1 Then
                    有無46.Text = "有"
                    有無46.ForeColor = Drawing.Color.Blue
                Else
                    有無46.Text = "無"
                    有無46.ForeColor = Drawing.Color.Red
                End If

                ' 有無47 is the last label set in this branch. The Else part that follows covers the
                ' same 42 labels, all as 無 in red.
                If g有無f2(47) = 1 Then
                    有無47.Text = "有"
                    有無47.ForeColor = Drawing.Color.Blue
                Else
                    有無47.Text = "無"
                    有無47.ForeColor = Drawing.Color.Red
                End If

            Else
                有無01.Text = "無"
                有無01.ForeColor = Drawing.Color.Red
                有無02.Text = "無"
                有無02.ForeColor = Drawing.Color.Red
                有無03.Text = "無"
                有無03.ForeColor = Drawing.Color.Red
                有無04.Text = "無"
                有無04.ForeColor = Drawing.Color.Red
                有無05.Text = "無"
                有無05.ForeColor = Drawing.Color.Red
                有無06.Text = "無"
                有無06.ForeColor = Drawing.Color.Red
                有無07.Text = "無"
                有無07.ForeColor = Drawing.Color.Red
                有無11.Text = "無"
                有無11.ForeColor = Drawing.Color.Red
                有無12.Text = "無"
                有無12.ForeColor = Drawing.Color.Red
                有無13.Text = "無"
                有無13.ForeColor = Drawing.Color.Red
                有無14.Text = "無"
                有無14.ForeColor = Drawing.Color.Red
                有無15.Text = "無"
                有無15.ForeColor = Drawing.Color.Red
                有無16.Text = "無"
                有無16.ForeColor = Drawing.Color.Red
                有無17.Text = "無"
                有無17.ForeColor = Drawing.Color.Red
                有無51.Text = "無"
                有無51.ForeColor = Drawing.Color.Red
                有無52.Text = "無"
                有無52.ForeColor = Drawing.Color.Red
                有無53.Text = "無"
                有無53.ForeColor = Drawing.Color.Red
                有無54.Text = "無"
                有無54.ForeColor = Drawing.Color.Red
                有無55.Text = "無"
                有無55.ForeColor = Drawing.Color.Red
                有無56.Text = "無"
                有無56.ForeColor = Drawing.Color.Red
                有無57.Text = "無"
                有無57.ForeColor = Drawing.Color.Red
                有無21.Text = "無"
                有無21.ForeColor = Drawing.Color.Red
                有無22.Text = "無"
                有無22.ForeColor = Drawing.Color.Red
                有無23.Text = "無"
                有無23.ForeColor = Drawing.Color.Red
                有無24.Text = "無"
                有無24.ForeColor = Drawing.Color.Red
                有無25.Text = "無"
                有無25.ForeColor = Drawing.Color.Red
                有無26.Text = "無"
                有無26.ForeColor = Drawing.Color.Red
                有無27.Text = "無"
                有無27.ForeColor = Drawing.Color.Red
                有無31.Text = "無"
                有無31.ForeColor = Drawing.Color.Red
                有無32.Text = "無"
                有無32.ForeColor = Drawing.Color.Red
                有無33.Text = "無"
                有無33.ForeColor = Drawing.Color.Red
                有無34.Text = "無"
                有無34.ForeColor = Drawing.Color.Red
                有無35.Text = "無"
                有無35.ForeColor = Drawing.Color.Red
                有無36.Text = "無"
                有無36.ForeColor = Drawing.Color.Red
                有無37.Text = "無"
                有無37.ForeColor = Drawing.Color.Red
                有無41.Text = "無"
                有無41.ForeColor = Drawing.Color.Red
                有無42.Text = "無"
                有無42.ForeColor = Drawing.Color.Red
                有無43.Text = "無"
                有無43.ForeColor = Drawing.Color.Red
                有無44.Text = "無"
                有無44.ForeColor = Drawing.Color.Red
                有無45.Text = "無"
                有無45.ForeColor = Drawing.Color.Red
                有無46.Text = "無"
                有無46.ForeColor = Drawing.Color.Red
                有無47.Text = "無"
                有無47.ForeColor = Drawing.Color.Red
            End If
            ''切断
            dbSFn.Disconnect()
            ' The connection is closed before the reader is disposed. Both calls run only when
            ' nothing above threw, and the Finally then disposes dbSFn in every case.
            dbReader.Dispose()
        Catch ex As Exception
            ' Any failure here, whether the connection, the query or a CInt, shows ex.Message
            ' under the 有無Set title, and the method then returns normally. Labels set before the
            ' failure keep their new values, and the rest keep their old ones.
            Call JMsgBox("有無Set", ex.Message)
        Finally
            ''切断
            dbSFn.Dispose()
        End Try
    End Sub

End Class
