' Lets a user view and edit up to nine business rows (code and name) of table 地単事業名 for the
' prefecture and insurer held in the session parameter struct. Page_Load copies the session values
' into page fields. On the first request it also sets up the input boxes, shows the prefecture and
' insurer names, and fills the rows through Data_Set, Sql_Select_Set and Gamen_Set. The register
' button runs Gamen_Check to clean and validate the input. It then opens one transaction in which
' Data_Update sends the statements from Sql_Update_Set_01 and Data_Set(db) reads the rows back,
' and commits or rolls back as a unit. Only rows whose number was loaded from the database are
' updated; the shown code never inserts.
Imports System
Imports System.Data
Imports System.Web.UI 'ajax
Imports AjaxControlToolkit 'ajax

Public Class 事業登録
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' User id copied from the session struct; written into every error log line.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Prefecture and insurer numbers used unquoted in the SELECT and UPDATE WHERE clauses, and
    ''' shown as 2 and 3 digit labels.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' In the shown code these two dates feed only gchkkey.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Copied from the session struct on each load; of these, gdiv is read again in gchkkey.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Composite key built in Page_Load from the year, month, prefecture, insurer and gdiv values.
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Nine empty strings by default, replaced on each load by the session's UpdChk array when one
    ''' exists.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Shared helper for master lookups, string trimming and log writing; pm is refilled from the
    ''' session on every request.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing


    'ページロード
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'リクエストタイムアウトの場合の処理
        If Session("Param") Is Nothing Then
            ' Redirect ends the response here, so the code below never runs with pm still Nothing.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        'メニュー・共通パラメータの取得
        guserid = pm.guserid
        ' Runs on postbacks too, because page fields do not survive between requests.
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

        ' Fixed-width key: 4-digit year of gﾈﾝﾄﾞ, then yyyyMM of gﾈﾝｹﾞﾂ, then prefecture as d2,
        ' insurer as d3 and gdiv as d2. For example prefecture 1, insurer 5 and gdiv 3 end the
        ' 17-character key with "01", "005", "03".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '排他チェック用チェックキー取得
        If Not Session("UpdChk") Is Nothing Then
            ' Whatever array the session holds replaces the nine-element default as a whole.
            gupdchk = Session("UpdChk")
        End If

        ' Setup and loading happen only on the first GET. On postbacks ViewState keeps the control
        ' settings, so the register handler sees the user's edits instead of freshly loaded
        ' values.
        If Not IsPostBack Then

            '終了ボタンメッセージ
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            '***********************************************
            'オプション項目
            '***********************************************

            BusinessNo01.ReadOnly = True
            ' The number boxes carry each row's NO key for Sql_Update_Set_01 and are never shown
            ' or edited. A hidden, read-only TextBox keeps its Text in ViewState, so the key
            ' survives the postback.
            BusinessNo01.Visible = False
            BusinessNo02.ReadOnly = True
            BusinessNo02.Visible = False
            BusinessNo03.ReadOnly = True
            BusinessNo03.Visible = False
            BusinessNo04.ReadOnly = True
            BusinessNo04.Visible = False
            BusinessNo05.ReadOnly = True
            BusinessNo05.Visible = False
            BusinessNo06.ReadOnly = True
            BusinessNo06.Visible = False
            BusinessNo07.ReadOnly = True
            BusinessNo07.Visible = False
            BusinessNo08.ReadOnly = True
            BusinessNo08.Visible = False
            BusinessNo09.ReadOnly = True
            BusinessNo09.Visible = False

            事業名01.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets a typed value replace the old one in each
            ' row's name, code and number box.
            BusinessCode01.Attributes.Add("onfocus", "this.select();")
            BusinessNo01.Attributes.Add("onfocus", "this.select();")

            事業名02.Attributes.Add("onfocus", "this.select();")
            BusinessCode02.Attributes.Add("onfocus", "this.select();")
            BusinessNo02.Attributes.Add("onfocus", "this.select();")

            事業名03.Attributes.Add("onfocus", "this.select();")
            BusinessCode03.Attributes.Add("onfocus", "this.select();")
            BusinessNo03.Attributes.Add("onfocus", "this.select();")

            事業名04.Attributes.Add("onfocus", "this.select();")
            BusinessCode04.Attributes.Add("onfocus", "this.select();")
            BusinessNo04.Attributes.Add("onfocus", "this.select();")

            事業名05.Attributes.Add("onfocus", "this.select();")
            BusinessCode05.Attributes.Add("onfocus", "this.select();")
            BusinessNo05.Attributes.Add("onfocus", "this.select();")

            事業名06.Attributes.Add("onfocus", "this.select();")
            BusinessCode06.Attributes.Add("onfocus", "this.select();")
            BusinessNo06.Attributes.Add("onfocus", "this.select();")

            事業名07.Attributes.Add("onfocus", "this.select();")
            BusinessCode07.Attributes.Add("onfocus", "this.select();")
            BusinessNo07.Attributes.Add("onfocus", "this.select();")

            事業名08.Attributes.Add("onfocus", "this.select();")
            BusinessCode08.Attributes.Add("onfocus", "this.select();")
            BusinessNo08.Attributes.Add("onfocus", "this.select();")

            事業名09.Attributes.Add("onfocus", "this.select();")
            BusinessCode09.Attributes.Add("onfocus", "this.select();")
            BusinessNo09.Attributes.Add("onfocus", "this.select();")

            '******************************************
            '画面初期処理
            '******************************************
            PrefectureCodeLabel.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Label text "01" goes straight into the lookup condition as "TCD = 01", a numeric
            ' comparison; the insurer lookup works the same way with three digits.
            PrefectureNameLabel.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeLabel.Text, "")
            InsurerCodeLabel.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            InsurerNameLabel.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeLabel.Text, "")
            '初期処理
            Call Data_Set()

            ' Looks two levels into the page's controls, through late binding, for a visible,
            ' editable TextBox and focuses it. The hidden BusinessNo boxes fail the Visible test.
            Dim ItemCollection As Object 'Ajax用
            For Each ItemCollection In Me.Page.Controls 'Ajax用
                For Each ItemObject In ItemCollection.Controls 'Ajax用
                    If ItemObject.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ItemObject.Visible = True And ItemObject.ReadOnly = False Then
                            ItemObject.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    '初期処理
    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Data_Set
    '*                                                                              
    '* 本処理様     :画面表示処理 
    '*
    '* 返り値      :True-取得 False-取得できず                                                 
    '*                                                                              
    '* 機能         :                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Data_Set() As Boolean
        ' Standalone load with its own connection, used on first display. On error it shows an
        ' alert instead of rethrowing and returns the default False.
        Dim Sql As String = ""
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim db As New OdbcDatabase

        ' The SQL is built before Try, so a failure there is not caught here.
        Sql = Sql_Select_Set()

        Try

            '接続
            Call db.Connect("kokuho")

            '検索
            Rd = db.ExecuteSql2(Sql, -1)

            'データの取得
            If Rd.HasRows = True Then
                ' Each row is routed to its screen slot by Gamen_Set. With no rows the number
                ' boxes stay empty, and a later register then produces no UPDATE statements.
                While Rd.Read
                    Call Gamen_Set(Rd)
                End While
            End If

            '終了処理
            Call db.Disconnect()
            ' The connection is closed before the reader is disposed; on the error path the reader
            ' is disposed first.
            Rd.Dispose()

            ' True is set only after a complete read and close.
            Data_Set = True

        Catch ex As Exception

            ' Only an alert; nothing is logged on this path.
            JMsgBox("Data_Set", ex.Message)

            If Rd IsNot Nothing Then Rd.Dispose()
            db.Disconnect()
        End Try
    End Function

    '初期処理 トランザクション用
    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Data_Set
    '*                                                                              
    '* 本処理様     :画面表示処理 
    '*
    '* 返り値      :True-取得 False-取得できず                                                 
    '*                                                                              
    '* 機能         :                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean
        ' Overload used inside the register transaction: it uses the caller's open connection and
        ' neither connects nor disconnects. On error it logs and rethrows so the caller can roll
        ' back.
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim Sql As String = ""
        ' Resolves to "Data_Set", which is written to the error log as the procedure name.
        Dim ProcName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Sql = Sql_Select_Set()

        Try

            'SQL実行
            Rd = db.ExecuteSql2(Sql, -1)

            'データの取得
            If Rd.HasRows = True Then
                While Rd.Read
                    Call Gamen_Set(Rd)
                End While
            End If

            '開放処理
            Rd.Dispose()

            Data_Set = True

        Catch ex As Exception

            Dim uAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim uBrowser = Request.Browser.Browser + Request.Browser.Version
            ' Log line built from cm.ErrorLogMessageFormat with the client address, browser name
            ' and version, user id, screen name, procedure and exception details.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, uAddress, uBrowser, guserid, "事業登録", ProcName, ex.Source, ex.Message))

            If Rd IsNot Nothing Then Rd.Dispose()
            ' Rethrown so 登録ボタン_Click reaches its rollback.
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Data_Update
    '*                                                                              
    '* 本処理様     :更新処理 
    '*
    '* 返り値      :True-更新                                                 
    '*                                                                              
    '* 機能         : データの更新を行う                                                              
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean
        ' Runs every UPDATE for the screen in one call on the caller's transaction.
        Dim Sql As String = ""
        Dim ProcName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Try
            '更新SQL作成
            Sql = Sql_Update_Set_01()

            'SQL実行
            If db.ExecuteSql5(Sql, -1) = 0 Then

                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")

            End If

            ' Only reached when the statements ran and the result was not zero.
            Data_Update = True

        Catch ex As Exception

            Dim uAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim uBrowser = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, uAddress, uBrowser, guserid, "事業登録", ProcName, ex.Source, ex.Message))

            ' Rethrown after logging so the transaction is rolled back by the caller.
            Throw ex

        End Try
    End Function

    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Sql_Select_Set
    '*                                                                              
    '* 本処理様     :DBアクセス処理 
    '*
    '* 返り値      :実行Select文                                                 
    '*                                                                              
    '* 機能         :動的にSelect文を作成する                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Sql_Select_Set() As String
        ' The tb1_ aliases here are the column names Gamen_Set reads.
        Dim Sql As String = ""

        Sql = "select "
        Sql = Sql & " tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.事業名 as tb1_事業名"
        Sql = Sql & ",tb1.CD as tb1_CD"
        Sql = Sql & ",tb1.NO as tb1_NO"
        Sql = Sql & " from 地単事業名 as tb1"
        ' TCD and HCD are integers, so they are concatenated without quotes.
        Sql = Sql & " where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' Ordered by NO so rows arrive in screen order. Gamen_Set places each row by its NO value
        ' anyway.
        Sql = Sql & " order by tb1.NO"
        Sql = Sql & ";"

        Sql_Select_Set = Sql

    End Function

    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Gamen_Set
    '*                                                                              
    '* 本処理様     :画面設定処理 
    '*
    '* 返り値      :True                                                 
    '*                                                                              
    '* 機能         :取得データを画面に設定する                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean

        ' Picks the screen slot by the row's NO. Values outside 1 to 9 match no Case, so those
        ' rows are not shown and never updated.
        Select Case Rd("tb1_NO")
            Case 1
                ' NO is always written, which makes the slot updatable. Code and name are filled
                ' only when CD is nonzero, so a row stored with CD = 0 shows blank boxes (on
                ' reload they keep their posted text).
                BusinessNo01.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode01.Text = Rd("tb1_CD")
                    事業名01.Text = Rd("tb1_事業名")
                End If

            Case 2
                BusinessNo02.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode02.Text = Rd("tb1_CD")
                    事業名02.Text = Rd("tb1_事業名")
                End If
            Case 3
                BusinessNo03.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode03.Text = Rd("tb1_CD")
                    事業名03.Text = Rd("tb1_事業名")
                End If
            Case 4
                BusinessNo04.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode04.Text = Rd("tb1_CD")
                    事業名04.Text = Rd("tb1_事業名")
                End If
            Case 5
                BusinessNo05.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode05.Text = Rd("tb1_CD")
                    事業名05.Text = Rd("tb1_事業名")
                End If
            Case 6
                BusinessNo06.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode06.Text = Rd("tb1_CD")
                    事業名06.Text = Rd("tb1_事業名")
                End If
            Case 7
                BusinessNo07.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode07.Text = Rd("tb1_CD")
                    事業名07.Text = Rd("tb1_事業名")
                End If
            Case 8
                BusinessNo08.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode08.Text = Rd("tb1_CD")
                    事業名08.Text = Rd("tb1_事業名")
                End If
            Case 9
                BusinessNo09.Text = Rd("tb1_NO")
                If Rd("tb1_CD") <> 0 Then
                    BusinessCode09.Text = Rd("tb1_CD")
                    事業名09.Text = Rd("tb1_事業名")
                End If
        End Select

        ' Always True; errors from reading the columns propagate to the Data_Set caller.
        Return True

    End Function

    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Gamen_Check
    '*                                                                              
    '* 本処理様     :入力チェック処理 
    '*
    '* 返り値      :True-正常 False-エラー                                                 
    '*                                                                              
    '* 機能         :入力内容のチェックを行う                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Normalises all nine rows in place before any database work. Names are cut to the box's
        ' MaxLength by cm.StrCut, and codes are converted to half-width with StrConv Narrow. A
        ' non-numeric code becomes "0" and is flagged. A numeric code is reformatted with at least
        ' two digits: full-width "５" becomes "5" and then "05", and "12.7" rounds to "13".
        Dim rtn As Boolean = False
        Dim focusctrl As TextBox = Nothing
        ' Set once on the first bad code; later bad codes are still reset to "0", but focus stays
        ' on the first.
        Dim EtrChk As Boolean = False

        事業名01.Text = cm.StrCut(事業名01.Text, 事業名01.MaxLength)
        BusinessCode01.Text = StrConv(BusinessCode01.Text, VbStrConv.Narrow, 0)

        If BusinessCode01.Text <> "" Then
            If Not IsNumeric(BusinessCode01.Text) Then
                ' The rejected text is replaced by "0", so after the alert the user sees 0 in that
                ' box.
                BusinessCode01.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode01
                End If
            Else
                ' The "00" format pads and rounds the decimal value, so any numeric text turns
                ' into plain digits before it reaches the UPDATE.
                BusinessCode01.Text = String.Format("{0:00}", CDec(BusinessCode01.Text))
            End If
        End If

        事業名02.Text = cm.StrCut(事業名02.Text, 事業名02.MaxLength)
        BusinessCode02.Text = StrConv(BusinessCode02.Text, VbStrConv.Narrow, 0)

        If BusinessCode02.Text <> "" Then
            If Not IsNumeric(BusinessCode02.Text) Then
                BusinessCode02.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode02
                End If
            Else
                BusinessCode02.Text = String.Format("{0:00}", CDec(BusinessCode02.Text))
            End If
        End If

        事業名03.Text = cm.StrCut(事業名03.Text, 事業名03.MaxLength)
        BusinessCode03.Text = StrConv(BusinessCode03.Text, VbStrConv.Narrow, 0)

        If BusinessCode03.Text <> "" Then
            If Not IsNumeric(BusinessCode03.Text) Then
                BusinessCode03.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode03
                End If
            Else
                BusinessCode03.Text = String.Format("{0:00}", CDec(BusinessCode03.Text))
            End If
        End If

        事業名04.Text = cm.StrCut(事業名04.Text, 事業名04.MaxLength)
        BusinessCode04.Text = StrConv(BusinessCode04.Text, VbStrConv.Narrow, 0)

        If BusinessCode04.Text <> "" Then
            If Not IsNumeric(BusinessCode04.Text) Then
                BusinessCode04.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode04
                End If
            Else
                BusinessCode04.Text = String.Format("{0:00}", CDec(BusinessCode04.Text))
            End If
        End If

        事業名05.Text = cm.StrCut(事業名05.Text, 事業名05.MaxLength)
        BusinessCode05.Text = StrConv(BusinessCode05.Text, VbStrConv.Narrow, 0)

        If BusinessCode05.Text <> "" Then
            If Not IsNumeric(BusinessCode05.Text) Then
                BusinessCode05.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode05
                End If
            Else
                BusinessCode05.Text = String.Format("{0:00}", CDec(BusinessCode05.Text))
            End If
        End If

        事業名06.Text = cm.StrCut(事業名06.Text, 事業名06.MaxLength)
        BusinessCode06.Text = StrConv(BusinessCode06.Text, VbStrConv.Narrow, 0)

        If BusinessCode06.Text <> "" Then
            If Not IsNumeric(BusinessCode06.Text) Then
                BusinessCode06.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode06
                End If
            Else
                BusinessCode06.Text = String.Format("{0:00}", CDec(BusinessCode06.Text))
            End If
        End If

        事業名07.Text = cm.StrCut(事業名07.Text, 事業名07.MaxLength)
        BusinessCode07.Text = StrConv(BusinessCode07.Text, VbStrConv.Narrow, 0)

        If BusinessCode07.Text <> "" Then
            If Not IsNumeric(BusinessCode07.Text) Then
                BusinessCode07.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode07
                End If
            Else
                BusinessCode07.Text = String.Format("{0:00}", CDec(BusinessCode07.Text))
            End If
        End If

        事業名08.Text = cm.StrCut(事業名08.Text, 事業名08.MaxLength)
        BusinessCode08.Text = StrConv(BusinessCode08.Text, VbStrConv.Narrow, 0)

        If BusinessCode08.Text <> "" Then
            If Not IsNumeric(BusinessCode08.Text) Then
                BusinessCode08.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode08
                End If
            Else
                BusinessCode08.Text = String.Format("{0:00}", CDec(BusinessCode08.Text))
            End If
        End If

        事業名09.Text = cm.StrCut(事業名09.Text, 事業名09.MaxLength)
        BusinessCode09.Text = StrConv(BusinessCode09.Text, VbStrConv.Narrow, 0)

        If BusinessCode09.Text <> "" Then
            If Not IsNumeric(BusinessCode09.Text) Then
                BusinessCode09.Text = 0
                If EtrChk = False Then
                    EtrChk = True
                    focusctrl = BusinessCode09
                End If
            Else
                BusinessCode09.Text = String.Format("{0:00}", CDec(BusinessCode09.Text))
            End If
        End If

        ' On any error the user is alerted and the first bad box is focused. False keeps the
        ' register handler from touching the database.
        If EtrChk = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            focusctrl.Focus()
            rtn = False
        Else
            rtn = True
        End If

        Return rtn
    End Function

    '************************************************************************************************
    '*                                                                              
    '* 関数名等     : Sql_Update_Set_01
    '*                                                                              
    '* 本処理様     :DBアクセス処理 
    '*
    '* 返り値      :実行Update文                                                 
    '*                                                                              
    '* 機能         :動的にUpdate文を作成する                                                               
    '*                                                                              
    '* 備考                                                                         
    '*                                                                              
    '************************************************************************************************
    Private Function Sql_Update_Set_01() As String
        ' Builds one UPDATE per slot whose hidden NO box has text, joined into one string. An
        ' empty code is stored as CD = 0, and quotes in the name are doubled. For example, slot 2
        ' with NO "2", code "05" and name AB gives "UPDATE 地単事業名 SET CD = 05,事業名 = 'AB' where TCD
        ' = … and HCD = … AND NO = 2;".
        Dim Sql As String = ""
        Dim wkSql As String = ""
        Dim tNO As String = ""
        Dim tCD As String = ""
        Dim t事業名 As String = ""

        ' Control ids are built as prefix plus two digits (BusinessNo01 … 事業名09), so they must
        ' keep that naming to be found.
        For i = 1 To 9

            tNO = CType(FindControl("BusinessNo" & i.ToString("00")), TextBox).Text
            ' Slots with no NO, meaning no row loaded from the database, produce no statement.
            If tNO = "" Then Continue For
            tCD = CType(FindControl("BusinessCode" & i.ToString("00")), TextBox).Text
            t事業名 = CType(FindControl("事業名" & i.ToString("00")), TextBox).Text

            Sql = Sql & "UPDATE 地単事業名 SET"
            If tCD = "" Then
                Sql = Sql & " CD = 0"
            Else
                ' The code text is inserted unquoted; Gamen_Check has already reduced it to
                ' digits.
                Sql = Sql & " CD = " & tCD
            End If
            Sql = Sql & ",事業名 = '" & t事業名.Replace("'", "''") & "'"

            ' The same prefecture and insurer filter as the SELECT, plus NO, limits each statement
            ' to one screen row.
            Sql = Sql & " where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            Sql = Sql & " AND NO = " & tNO & ";"

        Next



        ' The result is statements separated by semicolons, one per screen row with a stored
        ' NO, including rows with an empty code.
        Sql_Update_Set_01 = Sql

    End Function
    '登録ボタン
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 登録ボタン.Click
        ' Validate, then update and reload inside one transaction. Commit on success; on any
        ' exception roll back, log and alert. The connection is always closed in Finally.
        Dim db As New OdbcDatabase
        Dim ProcName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '入力項目チェック
        If Gamen_Check() = True Then

            Try
                'DBオープン
                db.Connect("kokuho")
                ' The transaction covers both the update and the reload, so a failed reload also
                ' undoes the update.
                db.BeginTransaction()

                ' Once the update succeeds, the back button's unsaved-data confirmation is
                ' cleared, so leaving after a save does not prompt.
                Call Data_Update(db)

                戻るボタン.OnClientClick = ""

                'データを読み直す
                Call Data_Set(db)

                ' Committed only after the reread has succeeded.
                db.CommitTransaction()

                ' Success alert; focus then moves to the back button.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' Undoes any statements already run, including after the zero-result exception
                ' from Data_Update.
                db.RollbackTransaction()

                Dim uAddress = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim uBrowser = Request.Browser.Browser + Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, uAddress, uBrowser, guserid, "事業登録", ProcName, ex.Source, ex.Message))

                ' Shows the exception text, such as the other-user message, after quote and
                ' newline stripping in JMsgBox.
                JMsgBox(ProcName, ex.Message)

            Finally
                ' Runs on both the success and failure paths.
                db.Disconnect()

            End Try

        End If

    End Sub
    '戻るボタン
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 戻るボタン.Click
        ' Server-side navigation to the menu; the confirmation set in Page_Load, when still
        ' present, runs in the browser before this postback.
        Response.Redirect("補助MENU.aspx")
    End Sub

    'Window Open 新規ウィンドウで開く
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        ' Registers a startup script that opens pName in a new scrollable, resizable 900x750
        ' window named pTitle.
        Dim mykey As Integer
        Dim myURL As String
        Dim rnd As Random = New Random()
        ' The random key (0 to 99998, formatted as five digits) keeps two calls in one request
        ' from colliding on the script key.
        mykey = rnd.Next(99999)
        myURL = "window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "Key" & mykey.ToString("00000"), "<script type='text/javascript'>" & myURL & "</script>")
    End Sub

    'アラート
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' CR, LF, single and double quotes are removed from the second message so it cannot break
        ' the single-quoted JavaScript string. The first message goes into the script unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first alert registered in a request is emitted; a
        ' later call with the same type and key is ignored.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
