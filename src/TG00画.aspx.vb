' Shows a menu screen for the month, prefecture and insurer held in the session parameter block.
' It shows which of five list types have data and lets the user either run kou's output for one
' type and move to TGFD画.aspx, or queue printing through a TPRINT.aspx popup. On every request the
' page restores the parameter block, reads the chosen year and month from the two drop-downs,
' rebuilds the presence flags with Prs_有無Set, and then enables buttons from those flags in
' Prs_ボタンCtrl. The radio choice and the five check boxes are kept in session as a MenuF under the
' page's own key, so they can be restored after returning from the output screen. Button handlers
' call Prs_ParamSet first, which sets the year, month, year start and div they then read.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.IO.FileStream
Imports Microsoft.VisualBasic
Imports System.Text.Encoding
Imports System.Data.Odbc
Imports System.Reflection

Public Class TG00画
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Target month as the first day of that month; on each request SetNengetsuFromNengetsuList
    ''' replaces it with the month chosen in the drop-downs.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Year start, recomputed from gﾈﾝｹﾞﾂ by Prs_ParamSet before any button handler uses it.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' List type number passed to kou and stored in the session block: 1 一般, 2 一70, 3 現70, 4 未就, 5
    ''' 前期, and 0 for the bulk button. This order differs from the check box slot order.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer 'Saberチェック区分
    Dim gikbn2 As Integer 'Saberチェック区分
    Dim gikbn3 As Integer 'Saberチェック区分
    Dim gskbn1 As String 'Saberチェック区分
    Dim gskbn2 As String 'Saberチェック区分
    Dim gskbn3 As String 'Saberチェック区分
    Dim gchkkey As String
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Presence flags from 地単有無表. Indices 1 to 10 take columns flg0101 to flg0110, while index 0
    ''' and indices 11 to 99 stay 0. Indices 1 to 5 follow the gdiv numbering, so 前期 uses index 5.
    ''' </summary>
    Dim g有無f1(99) As Integer


    '----Ｖer1.05----
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy in Page_Load. Any change must be written back to
    ''' Session("Param") for later pages to see it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    Dim tan As New TanClass
    Dim kou As New ClsKousin月年

    ''' <summary>
    ''' Restores session state, fills the drop-downs and code boxes on the first request, then on
    ''' every request applies the chosen month, restores or initialises the menu state and rebuilds
    ''' the flags and buttons.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' Without the parameter block the user is sent to login. Redirect ends the request
            ' with a ThreadAbortException, which the first Catch swallows so it is not logged as
            ' an error.
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                ' The values of this block are copied into the g fields below, which the rest of
                ' the page reads.
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If

            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gmenu = pm.gmenu
            gikbn1 = pm.gikbn1
            gikbn2 = pm.gikbn2
            gikbn3 = pm.gikbn3
            gskbn1 = pm.gskbn1
            gskbn2 = pm.gskbn2
            gskbn3 = pm.gskbn3
            Dim iRet As Integer

            ' Everything up to the matching End If, including AutoPostBack, Gengou_Sel and the
            ' code and name boxes, runs only on the first request; on postbacks, view state keeps
            ' the lists and boxes.
            If IsPostBack = False Then

            '----****10Ver Stt
                PrefectureCodeBox.ReadOnly = True
                PrefectureNameBox.ReadOnly = True
                InsurerCodeBox.ReadOnly = True
                InsurerNameBox.ReadOnly = True
            '----****10Ver End
                sNen = CInt(Now.ToString("yyyy")) + 1
                eNen = CInt(Date.Parse("2015/01/01").ToString("yyyy"))
                gNen = CInt(gﾈﾝｹﾞﾂ.ToString("yyyy"))

                dtNen = Date.Parse(sNen.ToString & "/01/01")
                dtNenG = Date.Parse(gNen.ToString & "/01/01")
                NenGetsuY.Items.Clear()

                For i As Integer = 0 To (sNen - eNen)
                    ' 2019 gets two entries with the same value: one labelled from 2019-05-01 and
                    ' one from 2019-01-01. Gengou_Sel tells them apart by their era text.
                    If dtNen = "2019/01/01" Then
                        NenGetsuY.Items.Add(New ListItem(cm.GetWareki("20190501") & " 年", dtNen.ToString))
                    End If
                    NenGetsuY.Items.Add(New ListItem(cm.GetWareki(dtNen) & " 年", dtNen.ToString))
                    ' The extra 2019 entry shifts every later item one place past the loop
                    ' counter. The selected index is therefore i or i+1, depending on whether
                    ' gﾈﾝｹﾞﾂ falls on or after 2018/05/01.
                    If dtNen = dtNenG Then
                    If gﾈﾝｹﾞﾂ >= "2018/05/01" Then
                        NenGetsuY.SelectedIndex = i
                    Else
                        NenGetsuY.SelectedIndex = i + 1
                    End If
                    End If
                    dtNen = dtNen.AddYears(-1)
                Next i

                NenGetsuM.Items.Clear()
                For i As Integer = 0 To 11
                    NenGetsuM.Items.Add(New ListItem(CStr(i + 1) & " 月", CStr(i + 1)))
                Next i
                ' Month items hold values 1 to 12 at indexes 0 to 11, so month MM selects index
                ' MM-1; for example, 07 gives index 6.
                iRet = CInt(gﾈﾝｹﾞﾂ.ToString("MM"))
                NenGetsuM.SelectedIndex = iRet - 1

            NenGetsuY.AutoPostBack = True
            NenGetsuM.AutoPostBack = True

            Call Gengou_Sel()


                ' Codes are shown zero-padded, for example prefecture 3 as 03 and insurer 12 as
                ' 012. The padded text is placed directly into the lookup condition.
                PrefectureCodeBox.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                PrefectureNameBox.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeBox.Text, "")
                InsurerCodeBox.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                InsurerNameBox.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeBox.Text, "")

            End If

            ' Runs on every request, so a changed drop-down becomes gﾈﾝｹﾞﾂ before the flags and
            ' buttons are rebuilt below. A False result only shows an alert, and the previous
            ' month stays in use.
            If SetNengetsuFromNengetsuList() = False Then
                JMsgBox("TGMENU" & "_" & MethodBase.GetCurrentMethod().Name, "選択した対象年月の適用に失敗しました。")
            End If

            ' First visit in this session: defaults to 処理1 with no slot selected.
            If Session("TG00画") Is Nothing Then
                Mn.処理F = 1
                Mn.複保F = 0
                Mn.継続F = ""
                Mn.再設F = 0
                For i As Integer = 1 To 選択数
                    ReDim Preserve Mn.選択F(i)
                    Mn.選択F(i) = 0
                Next
                Session("TG00画") = Mn
            Else
                Mn = CType(Session("TG00画"), ClsCommon.MenuF)
                ' 再設F is 1 only when 処理1 was chosen at the last list button press, so returning
                ' from the output screen restores the radio and check boxes once. It is then
                ' cleared, so later loads leave the user's current choices alone.
                If Mn.再設F = 1 Then
                    Select Case Mn.処理F
                        Case 1
                            処理1.Checked = True
                            処理2.Checked = False
                        Case 2
                            処理1.Checked = False
                            処理2.Checked = True
                    End Select


                    For i As Integer = 1 To 選択数
                        Dim obj As CheckBox
                        If Mn.選択F(i) = 1 Then
                            ' Check boxes are found by name, so SelectCheckBox1 to SelectCheckBox5
                            ' must exist for every loop bounded by 選択数.
                            obj = Page.FindControl("SelectCheckBox" & i.ToString())
                            obj.Checked = True
                        End If
                    Next
                End If
                Mn.再設F = 0
                Session("TG00画") = Mn

            End If
            ' Order matters: the flags must be loaded before Prs_ボタンCtrl decides which buttons and
            ' check boxes to enable.
            Prs_有無Set()
            Prs_ボタンCtrl()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Logs the client address, browser and user, falling back to Session USERID when the
            ' parameter block gave no user, then shows the message as an alert.
            Dim ipadd As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim usr As String = guserid
            If usr = "" Then
                If Session("USERID") IsNot Nothing Then
                    usr = CStr(Session("USERID"))
                End If
            End If
            cm.LogWrite("USERIP=" & ipadd & " BROWSER=" & browser & " USER=" & usr & " " & "TG00画_Page_Load" & "  " & ex.Source & ":" & ex.Message)
            JMsgBox("TG00画_Page_Load", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears every client-side click script. Under 処理2 it then gives 一括処理 a confirm dialog whose
    ''' wording matches SelStatus; cancelling the dialog stops the postback.
    ''' </summary>
    Private Sub Prs_ClientCtrl()
        一般.OnClientClick = ""
        前期.OnClientClick = ""
        一70.OnClientClick = ""
        現70.OnClientClick = ""
        未就.OnClientClick = ""
        一括処理.OnClientClick = ""
        データ入出力.OnClientClick = ""

        If 処理2.Checked Then
            If SelStatus() Then
                一括処理.OnClientClick = "return confirm('選択印刷処理を行いますか？');"
            Else
                一括処理.OnClientClick = "return confirm('一括印刷処理を行いますか？');"
            End If

        End If


    End Sub
    ''' <summary>
    ''' Saves the radio choice and the state of check boxes 1 to 選択数 into Mn and the session before
    ''' a list button acts.
    ''' </summary>
    Private Sub Prs_処理Ctrl()
        ' Sets 再設F so that Page_Load restores these choices on return; only 処理1 leads to the
        ' redirect.
        If 処理1.Checked Then
            Mn.再設F = 1
        Else
            Mn.再設F = 0
        End If

        If 処理1.Checked Then
            Mn.処理F = 1
        End If

        If 処理2.Checked Then
            Mn.処理F = 2
        End If


        ' ReDim Preserve inside the loop grows 選択F to index i on each pass; index 0 is never used.
        For i As Integer = 1 To 選択数
            Dim obj As CheckBox
            ReDim Preserve Mn.選択F(i)
            obj = Page.FindControl("SelectCheckBox" & i.ToString())
            Mn.選択F(i) = IIf(obj.Checked, 1, 0)
        Next

        Session("TG00画") = Mn

    End Sub

    ''----****10Ver Stt
    Private Sub Prs_有無Set()

        ' Fills g有無f1 and the five 有無 labels for the current month, prefecture and insurer. tan
        ' first creates and then updates the 地単有無表 rows, then the div 0 row is read. If either tan
        ' step returns False or the query throws, an alert is shown and the flags stay 0, so
        ' Prs_ボタンCtrl enables no list button under 処理2.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim db As New OdbcDatabase
        Dim i As Integer


        For i = 0 To 99
            g有無f1(i) = 0
        Next
        If tan.TR作成(gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) = False Then
            JMsgBox("有無ファイル", "作成に失敗しました。")
            Exit Sub
        End If
        If tan.TR更新(gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) = False Then
            JMsgBox("有無ファイル", "更新に失敗しました。")
            Exit Sub
        End If
        ' The month is embedded through its string form and the codes as plain numbers; only the
        ' first row returned is read.
        sql = "Select"
        sql += " *"
        sql += " From 地単有無表"
        sql += " Where tuki ='" & gﾈﾝｹﾞﾂ & "'"
        sql += "   And tcd =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        sql += "   And hcd =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        sql += "   And div = 0"
        sql += ";"

        For i = 0 To 99
            g有無f1(i) = 0
        Next

        Try
            db.Connect("kokuho")
            dr = db.ExecuteSql2(sql, -1)
            ' With no row, every label reads 無 in red while the flags stay 0.
            If dr.HasRows = True Then
                dr.Read()
                ' Column flg01nn goes to index nn. Only indices 1 to 5 drive labels and buttons;
                ' indices 6 to 10 are stored only.
                g有無f1(1) = CInt(dr("flg0101"))
                g有無f1(2) = CInt(dr("flg0102"))
                g有無f1(3) = CInt(dr("flg0103"))
                g有無f1(4) = CInt(dr("flg0104"))
                g有無f1(5) = CInt(dr("flg0105"))
                g有無f1(6) = CInt(dr("flg0106"))
                g有無f1(7) = CInt(dr("flg0107"))
                g有無f1(8) = CInt(dr("flg0108"))
                g有無f1(9) = CInt(dr("flg0109"))
                g有無f1(10) = CInt(dr("flg0110"))

                ' Label 有無05 follows flag 5, which belongs to 前期, while 有無02 to 有無04 follow flags
                ' 2 to 4.
                If g有無f1(1) = 1 Then
                    有無01.Text = "有"
                    有無01.ForeColor = Drawing.Color.Blue
                Else
                    有無01.Text = "無"
                    有無01.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(5) = 1 Then
                    有無05.Text = "有"
                    有無05.ForeColor = Drawing.Color.Blue
                Else
                    有無05.Text = "無"
                    有無05.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(2) = 1 Then
                    有無02.Text = "有"
                    有無02.ForeColor = Drawing.Color.Blue
                Else
                    有無02.Text = "無"
                    有無02.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(3) = 1 Then
                    有無03.Text = "有"
                    有無03.ForeColor = Drawing.Color.Blue
                Else
                    有無03.Text = "無"
                    有無03.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(4) = 1 Then
                    有無04.Text = "有"
                    有無04.ForeColor = Drawing.Color.Blue
                Else
                    有無04.Text = "無"
                    有無04.ForeColor = Drawing.Color.Red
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
            End If

            ' The reader is disposed only on this path; Finally disposes the database object on
            ' every path.
            db.Disconnect()
            dr.Dispose()

        Catch ex As Exception
            JMsgBox("有無Set", ex.Message)
            Exit Sub
        Finally
            db.Dispose()
        End Try


    End Sub
    ''----****10Ver End

    Private Sub Prs_ボタンCtrlOn()
        '処理1
        一般.Enabled = True
        一般.ForeColor = Drawing.Color.Black

        有無01.Visible = True
        前期.Enabled = True
        前期.ForeColor = Drawing.Color.Black

        有無02.Visible = True
        一70.Enabled = True
        一70.ForeColor = Drawing.Color.Black

        有無03.Visible = True
        現70.Enabled = True
        現70.ForeColor = Drawing.Color.Black

        有無04.Visible = True
        未就.Enabled = True
        未就.ForeColor = Drawing.Color.Black

        有無05.Visible = True
        '処理2
        一括処理.Enabled = True
        一括処理.ForeColor = Drawing.Color.Navy

        ''単独実行(個別選択）
        '処理2
        Dim obj As CheckBox
        For i As Integer = 1 To 選択数
            obj = Page.FindControl("SelectCheckBox" & i.ToString())
            obj.Enabled = True
        Next

    End Sub
    ''' <summary>
    ''' Resets everything to disabled: list buttons grey, labels hidden, 一括処理 off and every check
    ''' box disabled. Check boxes are also unchecked unless 処理2 is chosen, so selections survive
    ''' only in print mode.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()
        '処理1
        一般.Enabled = False
        一般.ForeColor = Drawing.Color.Gray
        有無01.Visible = False

        前期.Enabled = False
        前期.ForeColor = Drawing.Color.Gray
        有無02.Visible = False

        一70.Enabled = False
        一70.ForeColor = Drawing.Color.Gray
        有無03.Visible = False

        現70.Enabled = False
        現70.ForeColor = Drawing.Color.Gray
        有無04.Visible = False

        未就.Enabled = False
        未就.ForeColor = Drawing.Color.Gray
        有無05.Visible = False

        '処理2
        一括処理.Enabled = False
        一括処理.ForeColor = Drawing.Color.Gray

        ''単独実行(個別選択）
        '処理2
        Dim obj As CheckBox
        For i As Integer = 1 To 選択数
            obj = Page.FindControl("SelectCheckBox" & i.ToString())
            obj.Enabled = False
            If 処理2.Checked = False Then
                obj.Checked = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the enabled state from scratch on each call: everything off first, then the client
    ''' scripts, then only what the current radio choice and flags allow. Under 処理1 all five list
    ''' buttons are enabled regardless of the flags; under 処理2 a button and its check box are
    ''' enabled only when its flag is 1.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()
        Prs_ボタンCtrlOff()
        Prs_ClientCtrl()

        'V1.30
        If InsurerCodeBox.Text = "" Then
            InsurerCodeBox.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            InsurerNameBox.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeBox.Text, "")
        End If

        有無01.Visible = True
        有無02.Visible = True
        有無03.Visible = True
        有無04.Visible = True
        有無05.Visible = True

        If 処理1.Checked Then
            一般.Enabled = True
            一般.ForeColor = Drawing.Color.Black
            前期.Enabled = True
            前期.ForeColor = Drawing.Color.Black
            一70.Enabled = True
            一70.ForeColor = Drawing.Color.Black
            現70.Enabled = True
            現70.ForeColor = Drawing.Color.Black
            未就.Enabled = True
            未就.ForeColor = Drawing.Color.Black
        End If

        ' The flag index follows gdiv, while the check box number follows the print slot; for
        ' example, 前期 uses flag 5 but SelectCheckBox2.
        If 処理2.Checked Then
            '処理2 '個別実行 選択された場合は"SELに対して"
            If g有無f1(1) = 1 Then
                一般.Enabled = True
                一般.ForeColor = Drawing.Color.Black
                SelectCheckBox1.Enabled = True
            End If
            If g有無f1(5) = 1 Then
                前期.Enabled = True
                前期.ForeColor = Drawing.Color.Black
                SelectCheckBox2.Enabled = True
            End If

            If g有無f1(2) = 1 Then
                一70.Enabled = True
                一70.ForeColor = Drawing.Color.Black
                SelectCheckBox3.Enabled = True
            End If

            If g有無f1(3) = 1 Then
                現70.Enabled = True
                現70.ForeColor = Drawing.Color.Black
                SelectCheckBox4.Enabled = True
            End If
            If g有無f1(4) = 1 Then
                未就.Enabled = True
                未就.ForeColor = Drawing.Color.Black
                SelectCheckBox5.Enabled = True
            End If
            ' Check boxes left disabled here are unchecked, so a slot without data cannot take
            ' part in a 選択処理.
            Dim obj As CheckBox
            For i As Integer = 1 To 選択数
                obj = Page.FindControl("SelectCheckBox" & i.ToString())
                If obj.Enabled = False Then
                    obj.Checked = False
                End If
            Next
        End If
        If 処理2.Checked = True Then
            一括処理.Enabled = True
            一括処理.ForeColor = Drawing.Color.Navy
        End If
        '選択された被保険者が1件でも設定されているとき
        If SelStatus() Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    ''' <summary>
    ''' Reruns the button logic after the radio choice changes.
    ''' </summary>
    Protected Sub 処理1_CheckedChanged(sender As Object, e As EventArgs) Handles 処理1.CheckedChanged
        Call Prs_ボタンCtrl()
    End Sub

    Protected Sub 処理2_CheckedChanged(sender As Object, e As EventArgs) Handles 処理2.CheckedChanged
        Call Prs_ボタンCtrl()
    End Sub

    ''' <summary>
    ''' Prepares the session parameter block for a list or print request. It derives the year start
    ''' from the month, sets div and menu, clears the sub-menu and check fields, saves the block,
    ''' and copies the result back into the page fields the handlers then read.
    ''' </summary>
    Private Sub Prs_ParamSet(ByVal wDIV As Integer)
        ' Months 1 to 5 belong to the year that started in the previous calendar year: 2024/03
        ' gives 2023/01/01, while 2024/07 gives 2024/01/01. The match compares two-digit strings,
        ' so 01 to 05 fall into the first case.
        Select Case pm.gﾈﾝｹﾞﾂ.ToString("MM")
            Case "01" To "05"
                pm.gﾈﾝﾄﾞ = Left(pm.gﾈﾝｹﾞﾂ, 4) - 1 & "/01/01"
            Case "06" To "12"
                pm.gﾈﾝﾄﾞ = Left(pm.gﾈﾝｹﾞﾂ, 4) & "/01/01"
        End Select

        pm.gdiv = wDIV
        pm.gmenu = "TG00画.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        pm.gikbn1 = 0
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        ' pm.gﾈﾝｹﾞﾂ already holds the drop-down month here, because SetNengetsuFromNengetsuList
        ' ran during load.
        Session("Param") = pm
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

    End Sub

    ''' <summary>
    ''' Each list button follows the same pattern: save choices and set gdiv. Under 処理1 it then runs
    ''' kou's output for that div and goes to TGFD画.aspx; under 処理2 it marks its single print slot,
    ''' opens the print popup and writes a log entry.
    ''' </summary>
    Protected Sub 一般_Click(sender As Object, e As EventArgs) Handles 一般.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(1)

        If 処理1.Checked Then
            ' Open comes before the properties and the output call, and Close before the redirect,
            ' which ends the request and skips anything after it.
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            Call kou.TFPD出力(gdiv)
            kou.Close()
            Response.Redirect("TGFD画.aspx")
        End If

        If 処理2.Checked Then '個別実行
            ' Slot 1 here matches SelectCheckBox1; the div passed above follows the separate flag
            ' numbering.
            Call PriSelSet(1)
            Window_Open("TPRINT.aspx?P=TR", "連合会電算リスト")
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理　電算リスト（一般）", "")
        End If
    End Sub

    ''' <summary>
    ''' Passes div 5 but print slot 2, matching flag 5 and SelectCheckBox2.
    ''' </summary>
    Protected Sub 前期_Click(sender As Object, e As EventArgs) Handles 前期.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(5)

        If 処理1.Checked Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            Call kou.TFPD出力(gdiv)
            kou.Close()
            Response.Redirect("TGFD画.aspx")
        End If
        If 処理2.Checked Then '個別実行
            Call PriSelSet(2)
            Window_Open("TPRINT.aspx?P=TR", "連合会電算リスト")
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理　電算リスト（前期）", "")
        End If
    End Sub

    ''' <summary>
    ''' Passes div 2 and print slot 3.
    ''' </summary>
    Protected Sub 一70_Click(sender As Object, e As EventArgs) Handles 一70.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(2)

        If 処理1.Checked Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            Call kou.TFPD出力(gdiv)
            kou.Close()
            Response.Redirect("TGFD画.aspx")
        End If
        If 処理2.Checked Then '個別実行
            Call PriSelSet(3)
            Window_Open("TPRINT.aspx?P=TR", "連合会電算リスト")
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理　電算リスト（70一）", "")
        End If
    End Sub

    ''' <summary>
    ''' Passes div 3 and print slot 4.
    ''' </summary>
    Protected Sub 現70_Click(sender As Object, e As EventArgs) Handles 現70.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(3)

        If 処理1.Checked Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            Call kou.TFPD出力(gdiv)
            kou.Close()
            Response.Redirect("TGFD画.aspx")
        End If
        If 処理2.Checked Then '個別実行
            Call PriSelSet(4)
            Window_Open("TPRINT.aspx?P=TR", "連合会電算リスト")
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理　電算リスト（70現）", "")
        End If

    End Sub

    ''' <summary>
    ''' Passes div 4 and print slot 5.
    ''' </summary>
    Protected Sub 未就_Click(sender As Object, e As EventArgs) Handles 未就.Click
        Call Prs_処理Ctrl()
        Call Prs_ParamSet(4)

        If 処理1.Checked Then
            kou.Open()
            kou.FiscalYear = gﾈﾝﾄﾞ
            kou.YearMonth = gﾈﾝｹﾞﾂ
            kou.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            Call kou.TFPD出力(gdiv)
            kou.Close()
            Response.Redirect("TGFD画.aspx")
        End If
        If 処理2.Checked Then '個別実行
            Call PriSelSet(5)
            Window_Open("TPRINT.aspx?P=TR", "連合会電算リスト")
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理　電算リスト（未就）", "")
        End If
    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Window_Open("PDF/HELP_PELNENIA06.pdf", "ヘルプ")
    End Sub

    Protected Sub データ入出力_Click(sender As Object, e As EventArgs) Handles データ入出力.Click
        Response.Redirect("TFDMENU.aspx")
    End Sub

    ''' <summary>
    ''' Acts only under 処理2 and does not call Prs_処理Ctrl, so the session MenuF is not updated. With
    ''' any check box ticked, only those slots are marked (999); otherwise all five are marked (0).
    ''' The log text records which case ran.
    ''' </summary>
    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click
        If 処理2.Checked Then
            Call Prs_ParamSet(0)
            If SelStatus() Then '選択された対象者が1件でも設定されているとき
                Call PriSelSet(999)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理（選択）", "")
            Else
                Call PriSelSet(0)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, InsurerNameBox.Text, "地単連合会", "印刷処理（一括）", "")
            End If
            Window_Open("TPRINT.aspx?P=TR", "一括印刷")
        End If
    End Sub
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Passing False lets the rest of the page lifecycle finish instead of aborting the thread.
        Response.Redirect("TMENU.aspx", False) ' 2014/10/16 false追加
    End Sub
    ''' <summary>
    ''' Registers a startup script that opens pName in a 900 by 750 window named pTitle. The key
    ''' includes a random number from 0 to 99998 shown as five digits, so several calls in one
    ''' request usually register separate scripts rather than being dropped as duplicates.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim rnd As Integer
        Dim myRand As Random = New Random
        rnd = myRand.Next(99999)
        ClientScript.RegisterStartupScript(Page.GetType, "Key" & rnd.ToString("00000"),
                                    "<script type='text/javascript'>" & "window.open('" & pName & "','" & pTitle &
                                    "','scrollbars=yes,left=0,top=0," & "resizable=yes,width=900,height=750')" &
                                    "</script>")
    End Sub

    ''' <summary>
    ''' Shows an alert. Line breaks and both quote characters are removed from the message text so
    ''' it cannot end the JavaScript string early; pMsg1 is inserted unchanged. The key is fixed, so
    ''' ClientScript keeps only the first alert registered in a request.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "").Replace("""", "")
        ClientScript.RegisterClientScriptBlock(Page.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    ''' <summary>
    ''' For a 2019 entry, moves the selection one item down the list when its era label does not fit
    ''' the chosen month: a 平成 label from May on, or a 令和 label in January to April. Other years are
    ''' left alone.
    ''' </summary>
    Private Sub Gengou_Sel()
        If NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) = "2019" Then
            ' The month value is a string such as 7, compared with 4 through implicit conversion.
            If NenGetsuM.Items(NenGetsuM.SelectedIndex).Value > 4 Then
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("平成") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            Else
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("令和") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            End If
        End If
    End Sub
    Protected Sub NenGetsuM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuM.SelectedIndexChanged
        Call Gengou_Sel()
    End Sub

    Protected Sub NenGetsuY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuY.SelectedIndexChanged
        Call Gengou_Sel()
    End Sub

    ''' <summary>
    ''' Builds the first day of the chosen month from the first four characters of the year item's
    ''' value and the month item's value. When it differs from gﾈﾝｹﾞﾂ, the page field, pm and
    ''' Session("Param") are updated. On an exception inside the Try, gﾈﾝｹﾞﾂ is rolled back, the
    ''' error is logged with the session ID and failing method, and False is returned.
    ''' </summary>
    Private Function SetNengetsuFromNengetsuList() As Boolean


        Dim ﾊﾞｯｸｱｯﾌﾟ年月 As Date = gﾈﾝｹﾞﾂ
        SetNengetsuFromNengetsuList = False
        ' The date is built before the Try, so a conversion failure here reaches Page_Load's
        ' handler instead of the rollback below.
        Dim 取得年月 As Date = CDate(NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) & "/" & NenGetsuM.Items(NenGetsuM.SelectedIndex).Value & "/01")

        Try
            If gﾈﾝｹﾞﾂ.Equals(取得年月) = False Then
                gﾈﾝｹﾞﾂ = 取得年月

                pm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ

                Session("Param") = pm
            End If

            SetNengetsuFromNengetsuList = True
        Catch ex As Exception
            gﾈﾝｹﾞﾂ = ﾊﾞｯｸｱｯﾌﾟ年月
            Dim ipadd As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim usr As String = guserid
            If usr = "" Then
                If Session("USERID") IsNot Nothing Then
                    usr = CStr(Session("USERID"))
                End If
            End If
            Dim log As String = String.Format("USERIP={0} BROWSER={1} SSID={2} USER={3} {4}  {5}:{6}:{7}", ipadd, browser, Session.SessionID, usr, MethodBase.GetCurrentMethod().Name, ex.Source, ex.TargetSite.ToString, ex.Message)
            cm.LogWrite(log)
        End Try
        SetNengetsuFromNengetsuList = SetNengetsuFromNengetsuList
    End Function

    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles SelectCheckBox1.CheckedChanged, SelectCheckBox2.CheckedChanged, SelectCheckBox3.CheckedChanged, SelectCheckBox4.CheckedChanged, SelectCheckBox5.CheckedChanged
        '選択された対象者に1件でもチェックが入っていたとき！
        If SelStatus() Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any of SelectCheckBox1 to 選択数 is checked; the loop stops at the
    ''' first hit.
    ''' </summary>
    Private Function SelStatus() As Boolean
        '選択された対象者に1件でもチェックが入っていたとき！
        Dim ret As Boolean = False
        Dim obj As CheckBox
        For i As Integer = 1 To 選択数
            obj = Page.FindControl("SelectCheckBox" & i.ToString())
            If obj.Checked = True Then ret = True : Exit For
        Next

        SelStatus = ret

    End Function

    ''' <summary>
    ''' Fills Psel.Sel for slots 1 to 選択数 with 1 to print and 0 to skip, then stores it in session
    ''' as PriSel before the caller opens the print popup. For example, wSel 3 gives 0,0,1,0,0; 0
    ''' gives all ones; 999 copies the check boxes.
    ''' </summary>
    Private Sub PriSelSet(ByVal wSel As Integer)
        '0-全て一括処理 1-一般 2-前期 3-70一 4-70現 5-未就 999-選択された帳票
        Dim obj As CheckBox
        If wSel = 0 Then
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                Psel.Sel(i) = 1
            Next
        Else '選択された帳票を指定
            If wSel = 999 Then
                For i As Integer = 1 To 選択数
                    ReDim Preserve Psel.Sel(i)
                    obj = Page.FindControl("SelectCheckBox" & i.ToString())
                    If obj.Checked = True Then
                        Psel.Sel(i) = 1
                    Else
                        Psel.Sel(i) = 0
                    End If
                Next
            Else
                For i As Integer = 1 To 選択数
                    ReDim Preserve Psel.Sel(i)
                    If i = wSel Then
                        Psel.Sel(i) = 1
                    Else
                        Psel.Sel(i) = 0
                    End If

                Next
            End If
        End If
        Session("PriSel") = Psel
    End Sub

    Private Structure MenuF
        Dim 処理F As Integer    'Ver1.01
        Dim 被保F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer
        Dim 選択F() As Integer  'Ver1.01
    End Structure

    ''' <summary>
    ''' Per-request copy of the menu state, written back to Session("TG00画") after each change.
    ''' </summary>
    Dim Mn As New ClsCommon.MenuF   'Ver1.05

    '**************************************************************************
    '*帳票選択数(現在５種類の帳票）                                          *
    '**************************************************************************
    Const 選択数 As Integer = 5

    ''' <summary>
    ''' Print slot selection built by PriSelSet; index i matches SelectCheckBox i.
    ''' </summary>
    Dim Psel As New ClsCommon.PriSel_Struct


    ''' <summary>
    ''' Working values for building the year list on the first request: sNen is the newest year,
    ''' eNen the oldest, and gNen the year of gﾈﾝｹﾞﾂ.
    ''' </summary>
    Dim dtNen, dtNenG As Date
    Dim sNen, eNen As Integer
    Dim gNen As Integer

    Private Const StHcd全 As Integer = 1
    Private Const EdHcd全 As Integer = 887
    Private Const StHcd市 As Integer = 1
    Private Const EdHcd市 As Integer = 299
    Private Const StHcd組 As Integer = 300
    Private Const EdHcd組 As Integer = 887
End Class
