' Shows and edits one record of the 秋田療養費 table, selected by month, prefecture code, insurer code
' and division taken from the session parameter struct, and lays it out as a grid of text boxes.
' Page_Load copies the session parameters into the page's g-prefixed fields, which every SQL
' builder and log call then reads. On the first request it sets which boxes are read-only or
' hidden by division, fills the header labels, and calls Data_Set. Data_Set runs the query from
' Sql_Select_Set and passes the first row to Gamen_Set. Data_Update stamps _updateCheckFlags, runs
' the update from Sql_Update_Set_01, and saves the flags back to Session("UpdChk").
Imports BRINOVAN.ClsCommon
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Security.AntiXss
Imports BRINOVAN.OdbcDatabase

Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    ' ***********************************************
    'Page_Load
    ' ***********************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the session parameter struct none of the key fields below can be filled, so the
        ' user is sent to the login page in timeout mode. Response.Redirect(url) ends the
        ' response, so the assignments that follow do not run for a missing session.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' _paramStruct is the only source of the record key; every field set below is derived
            ' from it on each request, postbacks included.
            _paramStruct = Session("Param")
        End If

        ' These page fields are re-read on every request because page instances do not survive
        ' between requests; Sql_Select_Set and the error logging depend on them.
        guserid = _paramStruct.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = _paramStruct.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = _paramStruct.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = _paramStruct.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = _paramStruct.gﾈﾝﾄﾞ
        gdiv = _paramStruct.gdiv    '区分
        gmenu = _paramStruct.gmenu
        gikbn1 = _paramStruct.gikbn1
        gikbn2 = _paramStruct.gikbn2
        gikbn3 = _paramStruct.gikbn3
        gskbn1 = _paramStruct.gskbn1
        gskbn2 = _paramStruct.gskbn2
        gskbn3 = _paramStruct.gskbn3

        ' Builds a fixed-width key by concatenating fiscal year (4 digits), month (yyyyMM, 6),
        ' prefecture (2), insurer (3) and division (2), 17 characters in total. For example,
        ' prefecture 5, insurer 12 and division 3 contribute "05", "012" and "03" after the year
        ' and month parts.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The update-check array is restored only when a previous Data_Update stored it; otherwise
        ' _updateCheckFlags keeps whatever value it was initialised with.
        If Session("UpdChk") IsNot Nothing Then
            _updateCheckFlags = Session("UpdChk")
        End If

        ' Everything in this block runs only on the first GET; on postbacks the controls keep the
        ' read-only, visible and text settings made here through view state.
        If Not IsPostBack Then
            '戻るボタンクリック時の制御
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' NENDO and MonthLabel are hidden, but NENDO's text is still filled below.
            NENDO.Visible = False
            MonthLabel.Visible = False
            支給決定月.Visible = False

            ' These boxes are display-only for every division; RK71–RK74 and Input171–Input174 are
            ' unlocked again later only when the division is 2 to 5, while RK75 and Input175 stay
            ' read-only in all cases.
            KeyRow1Col5Box.ReadOnly = True
            KeyRow2Col5Box.ReadOnly = True
            KeyRow3Col5Box.ReadOnly = True
            KeyRow4Col5Box.ReadOnly = True
            KeyRow5Col5Box.ReadOnly = True
            RK65.ReadOnly = True
            RK71.ReadOnly = True
            RK72.ReadOnly = True
            RK73.ReadOnly = True
            RK74.ReadOnly = True
            RK75.ReadOnly = True
            RK115.ReadOnly = True
            RK125.ReadOnly = True
            RK135.ReadOnly = True
            RK145.ReadOnly = True
            Input155.ReadOnly = True
            Input165.ReadOnly = True
            Input171.ReadOnly = True
            Input172.ReadOnly = True
            Input173.ReadOnly = True
            Input174.ReadOnly = True
            Input175.ReadOnly = True
            Input211.ReadOnly = True
            Input212.ReadOnly = True
            Input213.ReadOnly = True
            Input214.ReadOnly = True
            Input215.ReadOnly = True
            Input221.ReadOnly = True
            Input222.ReadOnly = True
            Input223.ReadOnly = True
            Input224.ReadOnly = True
            Input225.ReadOnly = True
            Input231.ReadOnly = True
            Input232.ReadOnly = True
            Input233.ReadOnly = True
            Input234.ReadOnly = True
            Input235.ReadOnly = True
            Input241.ReadOnly = True
            Input242.ReadOnly = True
            Input243.ReadOnly = True
            Input244.ReadOnly = True
            Input245.ReadOnly = True
            InputBox251.ReadOnly = True
            InputBox252.ReadOnly = True
            InputBox253.ReadOnly = True
            InputBox254.ReadOnly = True
            InputBox255.ReadOnly = True
            InputBox261.ReadOnly = True
            InputBox262.ReadOnly = True
            InputBox263.ReadOnly = True
            InputBox264.ReadOnly = True
            InputBox265.ReadOnly = True
            InputBox271.ReadOnly = True
            InputBox272.ReadOnly = True
            InputBox273.ReadOnly = True
            InputBox274.ReadOnly = True
            InputBox275.ReadOnly = True

            ' Selecting a box's whole content on focus lets a typed value replace the old one
            ' instead of being appended to it.
            KeyRow1Col1Box.Attributes.Add("onfocus", "this.select();")
            KeyRow1Col2Box.Attributes.Add("onfocus", "this.select();")
            KeyRow1Col3Box.Attributes.Add("onfocus", "this.select();")
            KeyRow1Col4Box.Attributes.Add("onfocus", "this.select();")
            KeyRow1Col5Box.Attributes.Add("onfocus", "this.select();")
            KeyRow2Col1Box.Attributes.Add("onfocus", "this.select();")
            KeyRow2Col2Box.Attributes.Add("onfocus", "this.select();")
            KeyRow2Col3Box.Attributes.Add("onfocus", "this.select();")
            KeyRow2Col4Box.Attributes.Add("onfocus", "this.select();")
            KeyRow2Col5Box.Attributes.Add("onfocus", "this.select();")
            KeyRow3Col1Box.Attributes.Add("onfocus", "this.select();")
            KeyRow3Col2Box.Attributes.Add("onfocus", "this.select();")
            KeyRow3Col3Box.Attributes.Add("onfocus", "this.select();")
            KeyRow3Col4Box.Attributes.Add("onfocus", "this.select();")
            KeyRow3Col5Box.Attributes.Add("onfocus", "this.select();")
            KeyRow4Col1Box.Attributes.Add("onfocus", "this.select();")
            KeyRow4Col2Box.Attributes.Add("onfocus", "this.select();")
            KeyRow4Col3Box.Attributes.Add("onfocus", "this.select();")
            KeyRow4Col4Box.Attributes.Add("onfocus", "this.select();")
            KeyRow4Col5Box.Attributes.Add("onfocus", "this.select();")
            KeyRow5Col1Box.Attributes.Add("onfocus", "this.select();")
            KeyRow5Col2Box.Attributes.Add("onfocus", "this.select();")
            KeyRow5Col3Box.Attributes.Add("onfocus", "this.select();")
            KeyRow5Col4Box.Attributes.Add("onfocus", "this.select();")
            KeyRow5Col5Box.Attributes.Add("onfocus", "this.select();")
            RK61.Attributes.Add("onfocus", "this.select();")
            RK62.Attributes.Add("onfocus", "this.select();")
            RK63.Attributes.Add("onfocus", "this.select();")
            RK64.Attributes.Add("onfocus", "this.select();")
            RK65.Attributes.Add("onfocus", "this.select();")
            RK71.Attributes.Add("onfocus", "this.select();")
            RK72.Attributes.Add("onfocus", "this.select();")
            RK73.Attributes.Add("onfocus", "this.select();")
            RK74.Attributes.Add("onfocus", "this.select();")
            RK75.Attributes.Add("onfocus", "this.select();")
            RK111.Attributes.Add("onfocus", "this.select();")
            RK112.Attributes.Add("onfocus", "this.select();")
            RK113.Attributes.Add("onfocus", "this.select();")
            RK114.Attributes.Add("onfocus", "this.select();")
            RK115.Attributes.Add("onfocus", "this.select();")
            RK121.Attributes.Add("onfocus", "this.select();")
            RK122.Attributes.Add("onfocus", "this.select();")
            RK123.Attributes.Add("onfocus", "this.select();")
            RK124.Attributes.Add("onfocus", "this.select();")
            RK125.Attributes.Add("onfocus", "this.select();")
            RK131.Attributes.Add("onfocus", "this.select();")
            RK132.Attributes.Add("onfocus", "this.select();")
            RK133.Attributes.Add("onfocus", "this.select();")
            RK134.Attributes.Add("onfocus", "this.select();")
            RK135.Attributes.Add("onfocus", "this.select();")
            RK141.Attributes.Add("onfocus", "this.select();")
            RK142.Attributes.Add("onfocus", "this.select();")
            RK143.Attributes.Add("onfocus", "this.select();")
            RK144.Attributes.Add("onfocus", "this.select();")
            RK145.Attributes.Add("onfocus", "this.select();")
            RK151.Attributes.Add("onfocus", "this.select();")
            RK152.Attributes.Add("onfocus", "this.select();")
            RK153.Attributes.Add("onfocus", "this.select();")
            Input154.Attributes.Add("onfocus", "this.select();")
            Input155.Attributes.Add("onfocus", "this.select();")
            Input161.Attributes.Add("onfocus", "this.select();")
            Input162.Attributes.Add("onfocus", "this.select();")
            Input163.Attributes.Add("onfocus", "this.select();")
            Input164.Attributes.Add("onfocus", "this.select();")
            Input165.Attributes.Add("onfocus", "this.select();")
            Input171.Attributes.Add("onfocus", "this.select();")
            Input172.Attributes.Add("onfocus", "this.select();")
            Input173.Attributes.Add("onfocus", "this.select();")
            Input174.Attributes.Add("onfocus", "this.select();")
            Input175.Attributes.Add("onfocus", "this.select();")
            Input211.Attributes.Add("onfocus", "this.select();")
            Input212.Attributes.Add("onfocus", "this.select();")
            Input213.Attributes.Add("onfocus", "this.select();")
            Input214.Attributes.Add("onfocus", "this.select();")
            Input215.Attributes.Add("onfocus", "this.select();")
            Input221.Attributes.Add("onfocus", "this.select();")
            Input222.Attributes.Add("onfocus", "this.select();")
            Input223.Attributes.Add("onfocus", "this.select();")
            Input224.Attributes.Add("onfocus", "this.select();")
            Input225.Attributes.Add("onfocus", "this.select();")
            Input231.Attributes.Add("onfocus", "this.select();")
            Input232.Attributes.Add("onfocus", "this.select();")
            Input233.Attributes.Add("onfocus", "this.select();")
            Input234.Attributes.Add("onfocus", "this.select();")
            Input235.Attributes.Add("onfocus", "this.select();")
            Input241.Attributes.Add("onfocus", "this.select();")
            Input242.Attributes.Add("onfocus", "this.select();")
            Input243.Attributes.Add("onfocus", "this.select();")
            Input244.Attributes.Add("onfocus", "this.select();")
            Input245.Attributes.Add("onfocus", "this.select();")
            InputBox251.Attributes.Add("onfocus", "this.select();")
            InputBox252.Attributes.Add("onfocus", "this.select();")
            InputBox253.Attributes.Add("onfocus", "this.select();")
            InputBox254.Attributes.Add("onfocus", "this.select();")
            InputBox255.Attributes.Add("onfocus", "this.select();")
            InputBox261.Attributes.Add("onfocus", "this.select();")
            InputBox262.Attributes.Add("onfocus", "this.select();")
            InputBox263.Attributes.Add("onfocus", "this.select();")
            InputBox264.Attributes.Add("onfocus", "this.select();")
            InputBox265.Attributes.Add("onfocus", "this.select();")
            InputBox271.Attributes.Add("onfocus", "this.select();")
            InputBox272.Attributes.Add("onfocus", "this.select();")
            InputBox273.Attributes.Add("onfocus", "this.select();")
            InputBox274.Attributes.Add("onfocus", "this.select();")
            InputBox275.Attributes.Add("onfocus", "this.select();")
            InputBox301.Attributes.Add("onfocus", "this.select();")

            ' The header labels are filled from the session parameters, not from the record, so
            ' they show even when the query returns no row.
            NENDO.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            TcdLabel.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The two-digit label text is used as the condition value, e.g. prefecture 5 gives
            ' "TCD = 05"; the empty last argument is passed through to Common.Refer as is.
            TnmLabel.Text = Common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TcdLabel.Text, "")
            HcdLabel.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer lookup works the same way with a three-digit value, e.g. insurer 12
            ' gives "HCD = 012".
            HnmLabel.Text = Common.Refer("保険者マスタ", "HNM", "HCD = " & HcdLabel.Text, "")
            支給決定月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") & "支給決定"
            '入力月の2か月前の数字’
            年月.Text = Common.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & Common.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年 " & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 支給決定月.Text & "）"
            区分.Text = If(gdiv = 0, "【全 体 分】", If(gdiv = 1, "【一 般 分】", If(gdiv = 2, "【７０歳以上一般分】", If(gdiv = 3, "【７０歳以上現役並み所得者分】", If(gdiv = 4, "【未就学児分】", If(gdiv = 5, "【前期高齢者分】", ""))))))

            支給決定月1.Text = Common.GetWareki(gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("yyyyMMdd")) & gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("年 M月")
            支給決定月2.Text = 支給決定月1.Text
            支給決定月3.Text = 支給決定月1.Text
            支給決定月4.Text = 支給決定月1.Text
            年度4.Text = Common.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

            ' Division 1 hides the register button and clears the back button's confirm script, so
            ' leaving is not prompted. Combined with the read-only settings above, every box still
            ' visible for division 1 is read-only.
            If gdiv = 1 Then
                'INSERT時以外もDIV=0を使っていることによる対応
                登録ボタン.Visible = False
                戻るボタン.OnClientClick = ""
                確認1.Text = ""
            Else
                確認1.Text = "注意：支給決定分から退職支出更正分を控除した額を入力すること！"
            End If


            'DIVが1～5の時、入力対象外のテキストボックス消す
            If gdiv >= 1 And gdiv <= 5 Then
                ' For divisions 1–5 this hides every box except RK71–RK75, Input171–Input175 and
                ' InputBox271–InputBox275; division 0 keeps the whole grid. Any division outside
                ' 0–5 also keeps the full grid but gets an empty 区分 label.
                KeyRow1Col1Box.Visible = False
                KeyRow1Col2Box.Visible = False
                KeyRow1Col3Box.Visible = False
                KeyRow1Col4Box.Visible = False
                KeyRow1Col5Box.Visible = False
                KeyRow2Col1Box.Visible = False
                KeyRow2Col2Box.Visible = False
                KeyRow2Col3Box.Visible = False
                KeyRow2Col4Box.Visible = False
                KeyRow2Col5Box.Visible = False
                KeyRow3Col1Box.Visible = False
                KeyRow3Col2Box.Visible = False
                KeyRow3Col3Box.Visible = False
                KeyRow3Col4Box.Visible = False
                KeyRow3Col5Box.Visible = False
                KeyRow4Col1Box.Visible = False
                KeyRow4Col2Box.Visible = False
                KeyRow4Col3Box.Visible = False
                KeyRow4Col4Box.Visible = False
                KeyRow4Col5Box.Visible = False
                KeyRow5Col1Box.Visible = False
                KeyRow5Col2Box.Visible = False
                KeyRow5Col3Box.Visible = False
                KeyRow5Col4Box.Visible = False
                KeyRow5Col5Box.Visible = False
                RK61.Visible = False
                RK62.Visible = False
                RK63.Visible = False
                RK64.Visible = False
                RK65.Visible = False
                RK111.Visible = False
                RK112.Visible = False
                RK113.Visible = False
                RK114.Visible = False
                RK115.Visible = False
                RK121.Visible = False
                RK122.Visible = False
                RK123.Visible = False
                RK124.Visible = False
                RK125.Visible = False
                RK131.Visible = False
                RK132.Visible = False
                RK133.Visible = False
                RK134.Visible = False
                RK135.Visible = False
                RK141.Visible = False
                RK142.Visible = False
                RK143.Visible = False
                RK144.Visible = False
                RK145.Visible = False
                RK151.Visible = False
                RK152.Visible = False
                RK153.Visible = False
                Input154.Visible = False
                Input155.Visible = False
                Input161.Visible = False
                Input162.Visible = False
                Input163.Visible = False
                Input164.Visible = False
                Input165.Visible = False
                Input211.Visible = False
                Input212.Visible = False
                Input213.Visible = False
                Input214.Visible = False
                Input215.Visible = False
                Input221.Visible = False
                Input222.Visible = False
                Input223.Visible = False
                Input224.Visible = False
                Input225.Visible = False
                Input231.Visible = False
                Input232.Visible = False
                Input233.Visible = False
                Input234.Visible = False
                Input235.Visible = False
                Input241.Visible = False
                Input242.Visible = False
                Input243.Visible = False
                Input244.Visible = False
                Input245.Visible = False
                InputBox251.Visible = False
                InputBox252.Visible = False
                InputBox253.Visible = False
                InputBox254.Visible = False
                InputBox255.Visible = False
                InputBox261.Visible = False
                InputBox262.Visible = False
                InputBox263.Visible = False
                InputBox264.Visible = False
                InputBox265.Visible = False
                InputBox301.Visible = False
            End If

            '後期と70才以上の社会けんぽの人入力可能にする
            If gdiv >= 2 And gdiv <= 5 Then
                ' Each pair unlocks a box and resets its background colour, so it only affects
                ' boxes that remain visible after the block above, which for divisions 2–5 they
                ' are.
                RK71.ReadOnly = False
                RK71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                RK72.ReadOnly = False
                RK72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                RK73.ReadOnly = False
                RK73.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                RK74.ReadOnly = False
                RK74.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Input171.ReadOnly = False
                Input171.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Input172.ReadOnly = False
                Input172.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Input173.ReadOnly = False
                Input173.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Input174.ReadOnly = False
                Input174.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
            End If

            ' The return value is ignored; on failure this overload shows a message itself and
            ' leaves the boxes as initialised above.
            Data_Set()

            ' Initial focus goes to a visible, editable text box found among the children of the
            ' page's top-level controls; the search goes only these two levels deep and uses
            ' late-bound calls on Object.
            For Each ctl As Object In Page.Controls
                For Each ctlc As Object In ctl.Controls
                    ' The exact type-name comparison matches only plain TextBox controls, not
                    ' subclasses. For division 1 no visible box is editable, so no focus is set.
                    If ctlc.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso
                       (ctlc.Visible = True And ctlc.ReadOnly = False) Then
                        ctlc.Focus()
                        Exit For
                    End If
                Next ctlc
            Next ctl
        End If
    End Sub

    ' ***********************************************
    'Data_Set()
    '
    '機能      : 画面初期値取得処理(自分でOpen,Close)
    '返り値    : True  -  正常
    '          : False -  ERR
    ' ***********************************************
    Private Function Data_Set() As Boolean
        ' This overload opens and closes its own "kokuho" connection. It returns False after
        ' showing the error, instead of throwing as the other overload does.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim dbcls As New OdbcDatabase
        ' Assigning to the function name sets the default return value, so any path that leaves
        ' early through the Catch returns False.
        Data_Set = False

        strSQL = Sql_Select_Set()
        Try
            ' The connection is opened only after the SQL string has been built, so a failure
            ' while building the SQL is not caught here.
            dbcls.Connect("kokuho")
            dbReader = dbcls.ExecuteSql2(strSQL, -1)

            ' Only the first row is read. If no row matches the key, Gamen_Set is not called, the
            ' boxes keep their initial values, and the method still returns True.
            If dbReader.HasRows = True Then
                dbReader.Read()

                Gamen_Set(dbReader)
            End If


            ' On success both the connection and the reader are released here; the Catch below
            ' releases them again on failure, checking the reader for Nothing because ExecuteSql2
            ' may have thrown before assigning it.
            dbcls.Disconnect()
            dbReader.Dispose()

            ' True means the query ran; it does not tell the caller whether a row was found.
            Data_Set = True
        Catch ex As Exception
            ' Errors are reported to the user under the method name rather than written to the
            ' log, as the db overload does.
            JMsgBox("Data_Set", ex.Message)
            If dbReader IsNot Nothing Then dbReader.Dispose()
            dbcls.Disconnect()
        End Try
    End Function
    ' ***********************************************
    'Data_Set(db)
    '
    '機能      : 画面初期値取得処理（呼び出し側でOpen,Close)
    '返り値    : True  -  正常
    '          : False -  ERR
    ' ***********************************************
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean

        ' The caller owns the connection: this overload neither connects nor disconnects, so it
        ' can run inside the caller's transaction or sequence of statements.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Data_Set = False

        '初期値取得SQL文作成
        Dim strMsgCode As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' The same key-based SELECT as the parameterless overload, so both show the same row for
        ' the same session parameters.
        strSQL = Sql_Select_Set()
        Try
            '初期値取得SQL実行
            dbReader = db.ExecuteSql2(strSQL, -1)

            ' As in the other overload, a missing row leaves the screen untouched and the method
            ' returns True.
            If dbReader.HasRows = True Then
                dbReader.Read()

                Gamen_Set(dbReader)
            End If

            ' Only the reader is disposed; the connection stays open for the caller.
            dbReader.Dispose()

            Data_Set = True
        Catch ex As Exception
            ' The log line records client address, browser name plus version, user id, page name
            ' and method name along with the exception source and message, in the order
            ' Common.ErrorLogMessageFormat expects.
            Dim userHostAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim userAgent As String = Request.Browser.Browser & Request.Browser.Version
            Common.LogWrite(String.Format(Common.ErrorLogMessageFormat, userHostAddress, userAgent, guserid, "療養費画", strMsgCode, ex.Source, ex.Message))
            If dbReader IsNot Nothing Then dbReader.Dispose()
            ' Rethrowing lets the caller, which owns the connection, decide how to recover; the
            ' reader has already been disposed at this point.
            Throw ex
        End Try

    End Function

    ' ***********************************************
    'Data_Update()
    '
    '機能      : 更新処理
    '返り値    : 実行結果
    ' ***********************************************
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean
        ' Runs the update through a connection the caller supplies and returns True only when the
        ' update reports a non-zero result; every failure is logged and rethrown.
        Dim strUpd As String = ""

        Data_Update = False

        '自メソッド名取得
        Dim strMsgCode As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        ' Now is read once so that the date, time and millisecond parts all come from the same
        ' instant.
        Dim d As DateTime = DateTime.Now
        ' The formatted date and time is always 19 characters, and the millisecond (1–3 digits, no
        ' padding) is appended to it.
        _updateCheckFlags(0) = d.ToString("yyyy/MM/dd HH:mm:ss") & d.Millisecond
        ' Keeping 20 characters leaves one millisecond digit: 457 ms becomes "...:ss4" and 7 ms
        ' becomes "...:ss7". The length is always at least 20, so Substring cannot fail.
        _updateCheckFlags(0) = _updateCheckFlags(0).Substring(0, 20)
        Try
            strUpd = Sql_Update_Set_01()
            ' A result of 0 is treated as a conflict: the message thrown tells the user that
            ' another user has already processed the record.
            If db.ExecuteSql5(strUpd, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' After a successful update both slots hold the new stamp. The array is saved to
                ' the session so that Page_Load restores it on the next request.
                _updateCheckFlags(1) = _updateCheckFlags(0)
                Session("UpdChk") = _updateCheckFlags
                Data_Update = True
            End If
        Catch ex As Exception
            Dim userHostAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim userAgent As String = Request.Browser.Browser & Request.Browser.Version
            Common.LogWrite(String.Format(Common.ErrorLogMessageFormat, userHostAddress, userAgent, guserid, "療養費画", strMsgCode, ex.Source, ex.Message))
            ' Session("UpdChk") is not written on this path, so the session keeps the previous
            ' flags. Slot 0 of the page's array already holds the new stamp, but the array is not
            ' saved.
            Throw ex
        End Try
    End Function
    ' ***********************************************
    'Sql_Select_Set()
    '
    '機能      :  初期表示、移動、更新時に表示するデータを取得する
    ' ***********************************************
    Private Function Sql_Select_Set() As String
        ' Builds the SELECT for the single record shown on the page; each column gets a tb1_
        ' prefixed alias, which is the name the reader exposes to Gamen_Set.
        Dim strSQL As String = ""
        strSQL = "select "
        ' The month, fiscal year, prefecture and insurer columns come back with the data row
        ' alongside the amount columns.
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.RK11 as tb1_RK11"
        strSQL &= ",tb1.RK12 as tb1_RK12"
        strSQL &= ",tb1.RK13 as tb1_RK13"
        strSQL &= ",tb1.RK14 as tb1_RK14"
        strSQL &= ",tb1.RK21 as tb1_RK21"
        strSQL &= ",tb1.RK22 as tb1_RK22"
        strSQL &= ",tb1.RK23 as tb1_RK23"
        strSQL &= ",tb1.RK24 as tb1_RK24"
        strSQL &= ",tb1.RK31 as tb1_RK31"
        strSQL &= ",tb1.RK32 as tb1_RK32"
        strSQL &= ",tb1.RK33 as tb1_RK33"
        strSQL &= ",tb1.RK34 as tb1_RK34"
        strSQL &= ",tb1.RK41 as tb1_RK41"
        strSQL &= ",tb1.RK42 as tb1_RK42"
        strSQL &= ",tb1.RK43 as tb1_RK43"
        strSQL &= ",tb1.RK44 as tb1_RK44"
        strSQL &= ",tb1.RK51 as tb1_RK51"
        strSQL &= ",tb1.RK52 as tb1_RK52"
        strSQL &= ",tb1.RK53 as tb1_RK53"
        strSQL &= ",tb1.RK54 as tb1_RK54"
        strSQL &= ",tb1.RK61 as tb1_RK61"
        strSQL &= ",tb1.RK62 as tb1_RK62"
        strSQL &= ",tb1.RK63 as tb1_RK63"
        strSQL &= ",tb1.RK64 as tb1_RK64"
        strSQL &= ",tb1.RK71 as tb1_RK71"
        strSQL &= ",tb1.RK72 as tb1_RK72"
        strSQL &= ",tb1.RK73 as tb1_RK73"
        strSQL &= ",tb1.RK74 as tb1_RK74"
        strSQL &= ",tb1.RK111 as tb1_RK111"
        strSQL &= ",tb1.RK112 as tb1_RK112"
        strSQL &= ",tb1.RK113 as tb1_RK113"
        strSQL &= ",tb1.RK114 as tb1_RK114"
        strSQL &= ",tb1.RK121 as tb1_RK121"
        strSQL &= ",tb1.RK122 as tb1_RK122"
        strSQL &= ",tb1.RK123 as tb1_RK123"
        strSQL &= ",tb1.RK124 as tb1_RK124"
        strSQL &= ",tb1.RK131 as tb1_RK131"
        strSQL &= ",tb1.RK132 as tb1_RK132"
        strSQL &= ",tb1.RK133 as tb1_RK133"
        strSQL &= ",tb1.RK134 as tb1_RK134"
        strSQL &= ",tb1.RK141 as tb1_RK141"
        strSQL &= ",tb1.RK142 as tb1_RK142"
        strSQL &= ",tb1.RK143 as tb1_RK143"
        strSQL &= ",tb1.RK144 as tb1_RK144"
        strSQL &= ",tb1.RK151 as tb1_RK151"
        strSQL &= ",tb1.RK152 as tb1_RK152"
        strSQL &= ",tb1.RK153 as tb1_RK153"
        strSQL &= ",tb1.RK154 as tb1_RK154"
        strSQL &= ",tb1.RK161 as tb1_RK161"
        strSQL &= ",tb1.RK162 as tb1_RK162"
        strSQL &= ",tb1.RK163 as tb1_RK163"
        strSQL &= ",tb1.RK164 as tb1_RK164"
        strSQL &= ",tb1.RK171 as tb1_RK171"
        strSQL &= ",tb1.RK172 as tb1_RK172"
        strSQL &= ",tb1.RK173 as tb1_RK173"
        strSQL &= ",tb1.RK174 as tb1_RK174"
        ' RK301 is listed between the four-column groups and the fifth-column values; the order of
        ' the list does not affect lookups by alias name.
        strSQL &= ",tb1.RK301 as tb1_RK301"
        ' The fifth-column values (RKn5) are selected in a separate run after the first four
        ' columns of every group.
        strSQL &= ",tb1.RK15 as tb1_RK15"
        strSQL &= ",tb1.RK25 as tb1_RK25"
        strSQL &= ",tb1.RK35 as tb1_RK35"
        strSQL &= ",tb1.RK45 as tb1_RK45"
        strSQL &= ",tb1.RK55 as tb1_RK55"
        strSQL &= ",tb1.RK65 as tb1_RK65"
        strSQL &= ",tb1.RK75 as tb1_RK75"
        strSQL &= ",tb1.RK115 as tb1_RK115"
        strSQL &= ",tb1.RK125 as tb1_RK125"
        strSQL &= ",tb1.RK135 as tb1_RK135"
        strSQL &= ",tb1.RK145 as tb1_RK145"
        strSQL &= ",tb1.RK155 as tb1_RK155"
        strSQL &= ",tb1.RK165 as tb1_RK165"
        strSQL &= ",tb1.RK175 as tb1_RK175"
        strSQL &= ",tb1.RK211 as tb1_RK211"
        strSQL &= ",tb1.RK212 as tb1_RK212"
        strSQL &= ",tb1.RK213 as tb1_RK213"
        strSQL &= ",tb1.RK214 as tb1_RK214"
        strSQL &= ",tb1.RK215 as tb1_RK215"
        strSQL &= ",tb1.RK221 as tb1_RK221"
        strSQL &= ",tb1.RK222 as tb1_RK222"
        strSQL &= ",tb1.RK223 as tb1_RK223"
        strSQL &= ",tb1.RK224 as tb1_RK224"
        strSQL &= ",tb1.RK225 as tb1_RK225"
        strSQL &= ",tb1.RK231 as tb1_RK231"
        strSQL &= ",tb1.RK232 as tb1_RK232"
        strSQL &= ",tb1.RK233 as tb1_RK233"
        strSQL &= ",tb1.RK234 as tb1_RK234"
        strSQL &= ",tb1.RK235 as tb1_RK235"
        strSQL &= ",tb1.RK241 as tb1_RK241"
        strSQL &= ",tb1.RK242 as tb1_RK242"
        strSQL &= ",tb1.RK243 as tb1_RK243"
        strSQL &= ",tb1.RK244 as tb1_RK244"
        strSQL &= ",tb1.RK245 as tb1_RK245"
        strSQL &= ",tb1.RK251 as tb1_RK251"
        strSQL &= ",tb1.RK252 as tb1_RK252"
        strSQL &= ",tb1.RK253 as tb1_RK253"
        strSQL &= ",tb1.RK254 as tb1_RK254"
        strSQL &= ",tb1.RK255 as tb1_RK255"
        strSQL &= ",tb1.RK261 as tb1_RK261"
        strSQL &= ",tb1.RK262 as tb1_RK262"
        strSQL &= ",tb1.RK263 as tb1_RK263"
        strSQL &= ",tb1.RK264 as tb1_RK264"
        strSQL &= ",tb1.RK265 as tb1_RK265"
        strSQL &= ",tb1.RK271 as tb1_RK271"
        strSQL &= ",tb1.RK272 as tb1_RK272"
        strSQL &= ",tb1.RK273 as tb1_RK273"
        strSQL &= ",tb1.RK274 as tb1_RK274"
        strSQL &= ",tb1.RK275 as tb1_RK275"
        ' UPDCHK is read with the data so that the row's update-check value is available when the
        ' screen is filled.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"
        ' The filter matches the month, prefecture, insurer and division for the single record the
        ' page shows.
        strSQL &= " from 秋田療養費 as tb1"
        ' The month goes into quotes as CStr of a date, so its text depends on the current
        ' culture. TCD, HCD and DIV are unquoted, unpadded numbers: prefecture 5, insurer 12 and
        ' division 3 give "tb1.TCD = 5", "tb1.HCD = 12" and "tb1.DIV = 3", unlike the padded label
        ' text used for the master lookups. All four values come from the session struct, not from
        ' form input.
        strSQL &= "  where tb1.TUKI = " & " '" & CStr(gﾈﾝｹﾞﾂ) & "' " &
                  " and  tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
                  " and  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " &
                  " and  tb1.DIV = " & " " & CStr(gdiv)
        ' The statement ends with a semicolon because the string is passed as-is to ExecuteSql2.
        strSQL &= ";"
        ' The text is rebuilt on every call from the current page fields, so it always reflects
        ' the parameters loaded in Page_Load.
        Return strSQL
    End Function
End Class
