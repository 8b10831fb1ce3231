' Shows and edits the monthly amounts of one 秋田移送費 row, picked by month, prefecture code, insurer
' code and gdiv, all taken from the session "Param" structure. Page_Load copies that context into
' fields and sets which text boxes are editable for the current gdiv. It then loads the row
' through Data_Set, Sql_Select_Set and Gamen_Set. On registration, Gamen_Check normalises the
' inputs and recomputes the derived boxes, and Data_Update writes the row in a transaction. The
' write is guarded by the UPDCHK stamp held in gupdchk and in session "UpdChk". The return button
' logs the exit, may delete the row on the cancel path, and redirects to the menu.
Imports System.Data.Odbc
Public Class 移送費画
    Inherits System.Web.UI.Page

    '構造体とクラスのインスタンス化
    Private pm As ClsCommon.Param_Struct
    Dim cm As New ClsCommon                                     '機能クラス

    'システム変数
    Dim guserid As String                                       'ログインID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Int32                                 '都道府県ｺｰﾄﾞ
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Int32                                   '保険者コード
    ''' <summary>
    ''' Month the row belongs to; it is embedded as text in every WHERE clause on TUKI, and is the
    ''' base for the decision month shown two months earlier.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date                                           '年月日
    ''' <summary>
    ''' Division selector; values 0 to 5 get a heading label, and 0 and 1 also change which boxes
    ''' are editable and whether registration is possible.
    ''' </summary>
    Dim gdiv As Int32
    Dim gmenu As String
    Dim gikbn1 As Int32
    Dim gikbn2 As Int32
    Dim gikbn3 As Int32
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Built on each load as the year of gﾈﾝﾄﾞ, then the year and month of gﾈﾝｹﾞﾂ, then codes
    ''' padded to 2, 3 and 2 digits; codes 5, 12 and 3 end the key with "0501203".
    ''' </summary>
    Dim gchkkey As String                                       '更新チェック用キー
    ''' <summary>
    ''' Only slots 0 and 1 are read or written in this class: 0 holds the stamp being written, 1
    ''' holds the UPDCHK value last read from the row.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}  '更新チェック用配列

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'ログインチェック
        If Session("Param") Is Nothing Then
            ' Without the session structure the request is sent to the login page, so none of the
            ' pm fields below are read.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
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

        ' The key is rebuilt from session values on every request, because page fields do not
        ' survive between postbacks.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") &
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' gupdchk is a page field and starts empty on every request, so the stamp read at load
        ' time is recovered from the session here for the later update's WHERE clause.
        If Not (Session("UpdChk") Is Nothing) Then
            gupdchk = Session("UpdChk")
        End If


        ' Setup and the initial read run only on the first request, so postbacks keep the user's
        ' edited text boxes instead of reloading them from the database.
        If Not IsPostBack Then
            'ボタンに確認メッセージを追加
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            '出力条件指定 
            NENDO.Visible = False
            TUKI.Visible = False
            支給決定月.Visible = False

            ' These boxes are never typed into; Gamen_Check fills them from the other amounts.
            IK15.ReadOnly = True
            IK25.ReadOnly = True
            IK31.ReadOnly = True
            IK32.ReadOnly = True
            IK33.ReadOnly = True
            IK34.ReadOnly = True
            IK35.ReadOnly = True

            ' Selecting the whole content on focus lets a typed number replace the old value
            ' instead of being appended to it.
            IK11.Attributes.Add("onfocus", "this.select();")
            IK12.Attributes.Add("onfocus", "this.select();")
            IK13.Attributes.Add("onfocus", "this.select();")
            IK14.Attributes.Add("onfocus", "this.select();")
            IK15.Attributes.Add("onfocus", "this.select();")
            IK21.Attributes.Add("onfocus", "this.select();")
            IK22.Attributes.Add("onfocus", "this.select();")
            IK23.Attributes.Add("onfocus", "this.select();")
            IK24.Attributes.Add("onfocus", "this.select();")
            IK25.Attributes.Add("onfocus", "this.select();")
            IK31.Attributes.Add("onfocus", "this.select();")
            IK32.Attributes.Add("onfocus", "this.select();")
            IK33.Attributes.Add("onfocus", "this.select();")
            IK34.Attributes.Add("onfocus", "this.select();")
            IK35.Attributes.Add("onfocus", "this.select();")
            IK41.Attributes.Add("onfocus", "this.select();")

            '画面へ表示
            NENDO.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")
            支給決定月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") & "支給決定"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" _
            & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年 " & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 支給決定月.Text & "）"
            区分.Text = If(gdiv = 0, "【全 体 分】", If(gdiv = 1, "【一 般 分】", If(gdiv = 2, "【７０歳以上一般分】", If(gdiv = 3, "【７０歳以上現役並み所得者分】", If(gdiv = 4, "【未就学児分】", If(gdiv = 5, "【前期高齢者分】", ""))))))

            支給決定月1.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("yyyyMMdd")) & gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("年 M月")
            支給決定月2.Text = 支給決定月1.Text
            支給決定月3.Text = 支給決定月1.Text
            支給決定月4.Text = 支給決定月1.Text
            年度4.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

            ' gdiv 1 is view-only: registration is hidden and the leave confirmation is cleared,
            ' so 戻るボタン_Click always takes its logging branch.
            If gdiv = 1 Then
                登録ボタン.Visible = False
                戻るボタン.OnClientClick = ""
                確認.Text = ""
            Else
                確認.Text = "注意：支給決定分から退職支出更正分を控除した額を入力すること！"
            End If
            ' In the whole-area view IK13 is not typed into, because Gamen_Check copies IK41 into
            ' it; IK41 itself is shown only for gdiv 0.
            If gdiv = 0 Then
                IK13.ReadOnly = True
                IK13.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Else
                IK41.Visible = False
            End If
            ' For gdiv 1 every input box is locked as well, which together with the hidden button
            ' makes the page display only.
            If gdiv = 1 Then
                IK11.ReadOnly = True
                IK11.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK12.ReadOnly = True
                IK12.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK13.ReadOnly = True
                IK13.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK14.ReadOnly = True
                IK14.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK21.ReadOnly = True
                IK21.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK22.ReadOnly = True
                IK22.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK23.ReadOnly = True
                IK23.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                IK24.ReadOnly = True
                IK24.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            End If

            'データセット
            Data_Set()

            ' Gives focus to the first visible, editable TextBox found among the direct children
            ' of each top-level page control.
            Dim objform As Object
            For Each objform In Me.Page.Controls
                Dim objctl As Object
                For Each objctl In objform.Controls
                    If objctl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        ' Exit For leaves only the inner loop, so each top-level container can
                        ' still give focus to one of its own text boxes.
                        If objctl.Visible = True And objctl.ReadOnly = False Then
                            objctl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Opens its own connection, so it is only suitable outside the registration transaction; on
    ''' failure it shows an alert instead of throwing, and returns False.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim jSql As String = ""
        Dim db_process As New OdbcDatabase
        Data_Set = False


        jSql = Sql_Select_Set()
        Try
            db_process.Connect("kokuho")           'ODBCデータベースをオープン
            Rs = db_process.ExecuteSql2(jSql, -1)
            ' When no row matches, the boxes keep their markup defaults and gupdchk is not
            ' refreshed.
            If Rs.HasRows = True Then
                Rs.Read()
                Gamen_Set(Rs)                                       '画面セット
            End If
            db_process.Disconnect()
            Rs.Dispose()

            Data_Set = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
            If Rs IsNot Nothing Then Rs.Dispose()
            db_process.Disconnect()
        End Try
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Data_Set()
    '   機能            :SELECT処理を行い、画面クラスを呼ぶメソッド
    '   戻り値          :
    '
    '***************************************************************************
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        ' Reuses the caller's open connection and transaction, so the reread after an update sees
        ' the row as just written.
        Dim Rs As OdbcDataReader = Nothing                          'OdbcDataReaderクラスの宣言
        Dim jSql As String = ""
        Data_Set = False
        Dim strMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        jSql = Sql_Select_Set()                                             'SELECT文設定
        Try
            ' Gamen_Set also resets gupdchk from the row, so a successful reread leaves slot 1
            ' equal to the stamp that was just stored.
            Rs = db.ExecuteSql2(jSql, -1)                                           'SQL発行
            If Rs.HasRows = True Then
                Rs.Read()
                Gamen_Set(Rs)                                                       '画面セット
            End If
            Rs.Dispose()

            Data_Set = True
        Catch ex As Exception
            Dim HOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, HOSTNAME, browser, guserid, "移送費画", strMsg, ex.Source, ex.Message))
            If Rs IsNot Nothing Then Rs.Dispose()
            ' Rethrowing lets 登録ボタン_Click roll back the transaction after the error has been
            ' logged here.
            Throw ex
        End Try
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Data_Update(db As OdbcDatabase)
    '   機能            :UPDATE処理を行うメソッド
    '   戻り値          :true  - 処理成功
    '
    '***************************************************************************
    Private Function Data_Update(db As OdbcDatabase) As Boolean
        Dim jSql As String = ""

        Data_Update = False
        Dim strMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '更新チェック
        Dim dtToday As DateTime = DateTime.Now
        ' The stamp is set before the UPDATE text is built, because Sql_Update_Set_01 writes
        ' gupdchk(0) into the UPDCHK column.
        gupdchk(0) = dtToday.ToString("yyyy/MM/dd HH:mm:ss") & dtToday.Millisecond
        ' "yyyy/MM/dd HH:mm:ss" is 19 characters, so the cut keeps the leading digit of the
        ' unpadded millisecond count: 7 ms adds "7" and 245 ms adds "2".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            jSql = Sql_Update_Set_01()
            ' The UPDATE also requires UPDCHK to equal the value read at load time, so zero
            ' affected rows means the row changed or vanished since then, and the exception aborts
            ' the transaction.
            If db.ExecuteSql5(jSql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' The new stamp becomes the expected value for the next registration from this page.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True
        Catch ex As Exception
            Dim HOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, HOSTNAME, browser, guserid, "移送費画", strMsg, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Sql_Select_Set()
    '   機能            :SELECT文セットのメソッド
    '   戻り値          :SELECT文
    '
    '***************************************************************************
    Private Function Sql_Select_Set() As String
        Dim jSql As String = ""

        ' Every column is aliased with a tb1_ prefix, and Gamen_Set reads the values by those
        ' aliases.
        jSql = "select "
        jSql &= " tb1.TUKI as tb1_TUKI"
        jSql &= ",tb1.NENDO as tb1_NENDO"
        jSql &= ",tb1.TCD as tb1_TCD"
        jSql &= ",tb1.HCD as tb1_HCD"
        jSql &= ",tb1.IK11 as tb1_IK11"
        jSql &= ",tb1.IK12 as tb1_IK12"
        jSql &= ",tb1.IK13 as tb1_IK13"
        jSql &= ",tb1.IK14 as tb1_IK14"
        jSql &= ",tb1.IK24 as tb1_IK24"
        jSql &= ",tb1.IK23 as tb1_IK23"
        jSql &= ",tb1.IK22 as tb1_IK22"
        jSql &= ",tb1.IK21 as tb1_IK21"
        jSql &= ",tb1.IK41 as tb1_IK41"
        jSql &= ",tb1.IK15 as tb1_IK15"
        jSql &= ",tb1.IK25 as tb1_IK25"
        jSql &= ",tb1.IK31 as tb1_IK31"
        jSql &= ",tb1.IK32 as tb1_IK32"
        jSql &= ",tb1.IK33 as tb1_IK33"
        jSql &= ",tb1.IK34 as tb1_IK34"
        jSql &= ",tb1.IK35 as tb1_IK35"
        jSql &= ",tb1.UPDCHK as tb1_UPDCHK"
        jSql &= " from 秋田移送費 as tb1"
        ' The key has the same four conditions that Sql_Update_Set_01 and the delete in
        ' 戻るボタン_Click use, so all three touch the same row.
        jSql &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.DIV =  " & gdiv
        jSql &= ";"

        Sql_Select_Set = jSql
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
    '   機能            :画面へデータを転送する
    '   戻り値          :true  - 処理成功
    '
    '***************************************************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '画面項目へデータセット
        IK11.Text = IIf(IsDBNull(Rd("tb1_IK11")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK11")), "0")
        ' Each box shows its column with digit grouping and no decimals, for example 1234567 as
        ' "1,234,567"; a NULL column is shown as "0".
        IK12.Text = IIf(IsDBNull(Rd("tb1_IK12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK12")), "0")
        IK13.Text = IIf(IsDBNull(Rd("tb1_IK13")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK13")), "0")
        IK14.Text = IIf(IsDBNull(Rd("tb1_IK14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK14")), "0")
        IK15.Text = IIf(IsDBNull(Rd("tb1_IK15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK15")), "0")
        IK21.Text = IIf(IsDBNull(Rd("tb1_IK21")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK21")), "0")
        IK22.Text = IIf(IsDBNull(Rd("tb1_IK22")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK22")), "0")
        IK23.Text = IIf(IsDBNull(Rd("tb1_IK23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK23")), "0")
        IK24.Text = IIf(IsDBNull(Rd("tb1_IK24")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK24")), "0")
        IK25.Text = IIf(IsDBNull(Rd("tb1_IK25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK25")), "0")
        IK31.Text = IIf(IsDBNull(Rd("tb1_IK31")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK31")), "0")
        IK32.Text = IIf(IsDBNull(Rd("tb1_IK32")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK32")), "0")
        IK33.Text = IIf(IsDBNull(Rd("tb1_IK33")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK33")), "0")
        IK34.Text = IIf(IsDBNull(Rd("tb1_IK34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK34")), "0")
        IK35.Text = IIf(IsDBNull(Rd("tb1_IK35")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK35")), "0")
        IK41.Text = IIf(IsDBNull(Rd("tb1_IK41")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_IK41")), "0")
        ' Slot 0 is cleared and slot 1 receives the row's current stamp, then both go to the
        ' session so a later postback can use the stamp in its WHERE clause.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Gamen_Set = True
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Gamen_Check()
    '   機能            :全角半角チェック・必須変数チェック
    '   戻り値          :true - エラーなし
    '                   :false - エラーあり
    '
    '***************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Each input is converted from full-width to narrow characters and checked with IsNumeric;
        ' a bad entry is replaced by 0, and only the first bad box is kept for the focus.
        Dim ret As Boolean = False
        Dim errset As Boolean = False
        Dim errpos As TextBox = Nothing

        IK11.Text = StrConv(IK11.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK11.Text) = False Then
            ' Writing 0 keeps the later Decimal.Parse calls from failing, so the derived boxes are
            ' still recomputed when there is an error.
            IK11.Text = 0
            If errset = False Then
                errset = True
                errpos = IK11
            End If
        Else
            ' The "##0" pattern rounds away any fraction, so "12.6" is shown as "13", and the
            ' update later stores the rounded value parsed back from this text.
            IK11.Text = String.Format("{0:###,###,###,##0}", CDec(IK11.Text))
        End If
        IK12.Text = StrConv(IK12.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK12.Text) = False Then
            IK12.Text = 0
            If errset = False Then
                errset = True
                errpos = IK12
            End If
        Else
            IK12.Text = String.Format("{0:###,###,###,##0}", CDec(IK12.Text))
        End If
        IK13.Text = StrConv(IK13.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK13.Text) = False Then
            IK13.Text = 0
            If errset = False Then
                errset = True
                errpos = IK13
            End If
        Else
            IK13.Text = String.Format("{0:###,###,###,##0}", CDec(IK13.Text))
        End If
        IK14.Text = StrConv(IK14.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK14.Text) = False Then
            IK14.Text = 0
            If errset = False Then
                errset = True
                errpos = IK14
            End If
        Else
            IK14.Text = String.Format("{0:###,###,###,##0}", CDec(IK14.Text))
        End If
        IK21.Text = StrConv(IK21.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK21.Text) = False Then
            IK21.Text = 0
            If errset = False Then
                errset = True
                errpos = IK21
            End If
        Else
            IK21.Text = String.Format("{0:###,###,###,##0}", CDec(IK21.Text))
        End If
        IK22.Text = StrConv(IK22.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK22.Text) = False Then
            IK22.Text = 0
            If errset = False Then
                errset = True
                errpos = IK22
            End If
        Else
            IK22.Text = String.Format("{0:###,###,###,##0}", CDec(IK22.Text))
        End If
        IK23.Text = StrConv(IK23.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK23.Text) = False Then
            IK23.Text = 0
            If errset = False Then
                errset = True
                errpos = IK23
            End If
        Else
            IK23.Text = String.Format("{0:###,###,###,##0}", CDec(IK23.Text))
        End If
        IK24.Text = StrConv(IK24.Text, vbNarrow)            '全角を半角に変換
        If IsNumeric(IK24.Text) = False Then
            IK24.Text = 0
            If errset = False Then
                errset = True
                errpos = IK24
            End If
        Else
            IK24.Text = String.Format("{0:###,###,###,##0}", CDec(IK24.Text))
        End If

        ' In the whole-area view the value typed in IK41 replaces IK13; IK41 is not reformatted
        ' itself, but CDec reads its text.
        If gdiv = 0 Then
            IK41.Text = StrConv(IK41.Text, vbNarrow)            '全角を半角に変換
            If IsNumeric(IK41.Text) = False Then
                IK41.Text = 0
                If errset = False Then
                    errset = True
                    errpos = IK41
                End If
            End If
            IK13.Text = String.Format("{0:###,###,###,##0}", CDec(IK41.Text))
        End If
        ' The derived boxes are recomputed on every check: for example, IK12 "1,000", IK13 "200"
        ' and IK14 "50" give IK15 "750".
        IK15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK12.Text) - Decimal.Parse(IK13.Text) - Decimal.Parse(IK14.Text))
        IK25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK22.Text) - Decimal.Parse(IK23.Text) - Decimal.Parse(IK24.Text))
        ' IK31 to IK35 are column-wise differences between the first and second rows; IK35 uses
        ' the IK15 and IK25 values computed just above.
        IK31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK11.Text) - Decimal.Parse(IK21.Text))
        IK32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK12.Text) - Decimal.Parse(IK22.Text))
        IK33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK13.Text) - Decimal.Parse(IK23.Text))
        IK34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK14.Text) - Decimal.Parse(IK24.Text))
        IK35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(IK15.Text) - Decimal.Parse(IK25.Text))

        ' With an error, the false result stops registration, but the normalised and recomputed
        ' values stay on screen for the user to correct.
        If errset = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            errpos.Focus()
            Gamen_Check = False
            Exit Function
        End If

        Gamen_Check = True
    End Function

    '***************************************************************************
    '
    '   メソッド名      :Sql_Update_Set_01()
    '   機能            :UPDATE文文字列を編集するメソッド
    '   戻り値          :UPDATE文字列
    '
    '***************************************************************************
    Private Function Sql_Update_Set_01() As String
        Dim jSql As String = "UPDATE 秋田移送費 SET "

        ' Decimal.Parse accepts the grouped text written by Gamen_Check, so "1,234" becomes 1234
        ' in the statement.
        jSql &= " IK11 =  " & Decimal.Parse(IK11.Text).ToString
        jSql &= ",IK12 =  " & Decimal.Parse(IK12.Text).ToString
        jSql &= ",IK13 =  " & Decimal.Parse(IK13.Text).ToString
        jSql &= ",IK14 =  " & Decimal.Parse(IK14.Text).ToString
        jSql &= ",IK15 =  " & Decimal.Parse(IK15.Text).ToString
        jSql &= ",IK21 =  " & Decimal.Parse(IK21.Text).ToString
        jSql &= ",IK22 =  " & Decimal.Parse(IK22.Text).ToString
        jSql &= ",IK23 =  " & Decimal.Parse(IK23.Text).ToString
        jSql &= ",IK24 =  " & Decimal.Parse(IK24.Text).ToString
        jSql &= ",IK25 =  " & Decimal.Parse(IK25.Text).ToString
        jSql &= ",IK31 =  " & Decimal.Parse(IK31.Text).ToString
        jSql &= ",IK32 =  " & Decimal.Parse(IK32.Text).ToString
        jSql &= ",IK33 =  " & Decimal.Parse(IK33.Text).ToString
        jSql &= ",IK34 =  " & Decimal.Parse(IK34.Text).ToString
        jSql &= ",IK35 =  " & Decimal.Parse(IK35.Text).ToString
        ' IK41 is also written in modes where it is hidden; there it carries whatever value was
        ' loaded from the row.
        jSql &= ",IK41 =  " & CDec(IK41.Text).ToString

        ' The new stamp is written together with the amounts, so any other page still holding the
        ' old stamp will match zero rows.
        jSql &= ",UPDCHK = '" & gupdchk(0) & "'"
        jSql &= "  where TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and  TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  DIV =  " & gdiv
        ' The optimistic check: the row is changed only if its stamp still equals the one read
        ' when this page loaded.
        jSql &= " AND UPDCHK = '" & gupdchk(1) & "';"
        Sql_Update_Set_01 = jSql
    End Function

    '***************************************************************************
    '
    '   メソッド名      :登録ボタン_Click(sender As Object, e As EventArgs) 
    '   機能            :登録ボタン押し処理
    '   戻り値          :なし
    '
    '***************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Order matters: validate, update, reread in the same transaction, and commit; any failure
        ' restores the prior state and rolls back.
        Dim db_process As New OdbcDatabase
        Dim bk_gupdchk(8) As String
        Dim strMsg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' A failed check returns before any connection is opened.
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Data_Update and the reread both change gupdchk and the session, so a copy is kept to
        ' restore the expected stamp if the transaction fails.
        Array.Copy(gupdchk, bk_gupdchk, 9)
        ' OnClientClick is kept in view state across postbacks; it is cleared after a successful
        ' write, so leaving the page skips the confirmation and takes the logging branch.
        Dim bk_OnClientClick As String = 戻るボタン.OnClientClick

        Try
            db_process.Connect("kokuho")           'ODBCデータベースをオープン

            db_process.BeginTransaction()

            Data_Update(db_process)
            戻るボタン.OnClientClick = ""

            ' The reread refreshes the boxes from the stored values and resets gupdchk(1) to the
            ' new stamp.
            Data_Set(db_process)

            db_process.CommitTransaction()

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            ' Restoring slot 1 means that, after the rollback, a retry still compares against the
            ' stamp that was actually in the row.
            Array.Copy(bk_gupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            戻るボタン.OnClientClick = bk_OnClientClick

            ' Undoes the update if the reread failed after it had succeeded.
            db_process.RollbackTransaction()
            Dim HOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, HOSTNAME, browser, guserid, "移送費画", strMsg, ex.Source, ex.Message))
            ' JMsgBox uses a fixed script key, so only the first message registered in a response
            ' reaches the browser.
            JMsgBox(strMsg, ex.Message)
        Finally
            ' Disconnect runs on both paths, after either the commit or the rollback.
            db_process.Disconnect()
        End Try
    End Sub

    '***************************************************************************
    '
    '   メソッド名      :戻るボタン_Click(sender As Object, e As EventArgs) 
    '   機能            :戻るボタン押し処理
    '   戻り値          :なし
    '
    '***************************************************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim strmsg As String = "入力処理　移送費"
        Dim FlgName As String = ""

        ' Each gdiv from 0 to 5 picks a log label and a flag column name; any other value leaves
        ' the plain label and an empty flag name.
        Select Case gdiv
            Case 0
                strmsg = strmsg & "（全体）"
                FlgName = "FLG0205"
            Case 1
                strmsg = strmsg & "（一般）"
                FlgName = "FLG0215"
            Case 2
                strmsg = strmsg & "（70一）"
                FlgName = "FLG0225"
            Case 3
                strmsg = strmsg & "（70現）"
                FlgName = "FLG0235"
            Case 4
                strmsg = strmsg & "（未就）"
                FlgName = "FLG0245"
            Case 5
                strmsg = strmsg & "（前期）"
                FlgName = "FLG0255"
        End Select

        ' An empty OnClientClick means data was registered during this visit, or the page is in
        ' gdiv 1 mode; otherwise the user confirmed leaving without registering.
        If 戻るボタン.OnClientClick = "" Then
            'データがある場合はログを作成
            Dim tan As New TanClass
            ' The TanClass call is made for every division except the view-only gdiv 1.
            If gdiv <> 1 Then
                tan.TGSJ画(gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月次", strmsg, "")
        Else
            'データがなくてキャンセルした場合は地単有無表を確認
            Dim db_process As New OdbcDatabase
            ' Built with the same four key conditions as the select and update, so it removes only
            ' the row this page edited.
            Dim jSql As String = "Delete From 秋田移送費 Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & ";"
            ' The row is deleted only when cm.Refer2 returns 0 for the chosen flag column; the
            ' lookup uses the DIV = 1 row of 地単有無表, whatever gdiv is.
            If cm.Refer2("地単有無表", FlgName, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 1", "") = 0 Then
                'データがない場合、移送費を削除する。
                db_process.Connect("kokuho")           'ODBCデータベースをオープン
                db_process.ExecuteSql5(jSql, -1)
                db_process.Disconnect()
                db_process.Dispose()
            End If
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月次", strmsg & "（キャンセル）", "")
        End If
        ' Returns to the menu recorded in the session parameters, or to TGMENU.aspx when none is
        ' recorded.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    '***************************************************************************
    '
    '   メソッド名      :Window_Open(pName As String, Optional pTitle As String = "印刷画面")
    '   機能            :新ウィンドウ起動処理
    '   戻り値          :なし
    '
    '***************************************************************************
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim l_rnd As System.Random = New System.Random()
        ' Next(99999) returns 0 to 99998, padded to five digits, so several windows opened in one
        ' response usually get distinct script keys.
        Dim strKey As String = l_rnd.Next(99999).ToString("00000")
        ' The script runs after the page loads and opens pName in a window named by pTitle, with
        ' fixed size and position.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & strKey, "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '***************************************************************************
    '
    '   メソッド名      :JMsgBox(pMsg1 As String, pMsg2 As String)
    '   機能            :メッセージボックス表示処理
    '   戻り値          :なし
    '
    '***************************************************************************
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Line breaks and both quote characters are stripped from the second text, so it cannot
        ' end the single-quoted JavaScript string early.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        ' Registering under the fixed key "Mess1" keeps only the first alert per response; "\n"
        ' puts the two texts on separate lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
