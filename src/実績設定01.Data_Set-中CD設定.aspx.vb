Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class 実績設定01
    Inherits System.Web.UI.Page

    ''' <summary>
    '''データセット
    ''' </summary>
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        Dim Rd As OdbcDataReader = Nothing
        Dim SqlStr As String = ""

        Data_Set = False

        '関数名
        Dim ThisMethod = System.Reflection.MethodBase.GetCurrentMethod().Name

        'SQL文の作成
        SqlStr = Sql_Select_Set()

        Try
            'SQLステートメントの実行
            Rd = db.ExecuteSql2(SqlStr, -1)

            '実績報告書種別を取得できた場合
            If Rd.HasRows Then

                ' Each row is placed by its own NO column inside Gamen_Set, so the read order does
                ' not decide which screen row is filled.
                While Rd.Read
                    Call Gamen_Set(Rd)
                End While
            End If

            'データセットクローズ
            Rd.Dispose()

            Return True

        Catch ex As Exception

            ' The log line holds the client address, the browser name and version, the user, the
            ' page name, this method's name, and the exception source and message.
            Dim ClientIp As String = HttpContext.Current.Request.UserHostAddress
            Dim ClientInfo As String = Request.Browser.Browser + Request.Browser.Version
            _commonUtilities.LogWrite(String.Format(_commonUtilities.ErrorLogMessageFormat, ClientIp, ClientInfo, guserid, "実績設定01", ThisMethod, ex.Source, ex.Message))

            ' The reader is disposed before rethrowing, because the caller only disconnects and
            ' never sees this reader.
            If Rd IsNot Nothing Then Rd.Dispose()
            ' Rethrowing lets 登録ボタン_Click roll back the update made earlier in the same
            ' transaction.
            Throw ex

        End Try

    End Function

    ''' <summary>
    '''データ登録
    ''' </summary>
    Private Function Data_Update(db As OdbcDatabase) As Boolean

        Dim SqlStr As String = ""

        Data_Update = False

        '関数名
        Dim ThisMethod = System.Reflection.MethodBase.GetCurrentMethod().Name

        Try
            'SQL文の作成
            SqlStr = Sql_Update_Set_01()

            'SQLステートメントの実行
            If db.ExecuteSql5(SqlStr, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            Return True

        Catch ex As Exception

            Dim ClientIp As String = HttpContext.Current.Request.UserHostAddress
            Dim ClientInfo As String = Request.Browser.Browser + Request.Browser.Version
            _commonUtilities.LogWrite(String.Format(_commonUtilities.ErrorLogMessageFormat, ClientIp, ClientInfo, guserid, "実績設定01", ThisMethod, ex.Source, ex.Message))

            ' Rethrown so the caller's Catch does the rollback and shows the message through
            ' JMsgBox.
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' SQL文設定（地単事業設定からデータを取得）
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim SqlStr As String = ""

        'SQL文の作成
        SqlStr = "select "
        SqlStr += " tb1.NENDO as tb1_NENDO"
        SqlStr += ",tb1.TCD as tb1_TCD"
        SqlStr += ",tb1.HCD as tb1_HCD"
        SqlStr += ",tb1.事業名 as tb1_事業名"
        SqlStr += ",tb1.CD as tb1_CD"
        SqlStr += ",tb1.NO as tb1_NO"
        SqlStr += ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        SqlStr += ",tb1.実績報告_大CD as tb1_実績報告_大CD"
        SqlStr += ",tb1.実績報告_中CD as tb1_実績報告_中CD"
        SqlStr += ",tb1.実績報告_小CD01 as tb1_実績報告_小CD01"
        SqlStr += ",tb1.実績報告_小CD02 as tb1_実績報告_小CD02"
        SqlStr += ",tb1.実績報告_小CD03 as tb1_実績報告_小CD03"
        SqlStr += ",tb1.実績報告_小CD04 as tb1_実績報告_小CD04"
        ' 給付割合02 is not selected. Columns 01, 03, 04 and 05 fill the screen boxes 給付割合1 to 給付割合4
        ' in that order.
        SqlStr += ",tb1.給付割合01 as tb1_給付割合01"
        SqlStr += ",tb1.給付割合03 as tb1_給付割合03"
        SqlStr += ",tb1.給付割合04 as tb1_給付割合04"
        SqlStr += ",tb1.給付割合05 as tb1_給付割合05"

        SqlStr += " from 地単事業設定 as tb1"

        ' TCD and HCD go in as bare numbers and NENDO as quoted text. There is no ORDER BY,
        ' because Gamen_Set places each row by its NO value.
        SqlStr += " " _
                    & " where tb1.TCD =  " & prefectureCode.ToString & " " _
                    & " and " _
                    & " tb1.HCD =  " & insurerNumber.ToString & " " _
                    & " and " _
                    & " tb1.NENDO =  '" & fiscalYear & "'"

        SqlStr += ";"

        Return SqlStr

    End Function

    ''' <summary>
    ''' データ取得後、画面項目への設定
    ''' </summary>
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean

        ' Writes one database row into the text boxes whose IDs end in that row's two-digit NO,
        ' then fills the names and adjustment rates looked up from the code tables.
        Dim RowNo As Integer

        ' NO is formatted without decimals and converted implicitly to Integer. A null NO becomes
        ' "0" and is rejected by the range check below.
        RowNo = IIf(IsDBNull(Rd("tb1_NO")) = False, String.Format("{0:0}", Rd("tb1_NO")), "0")

        ' Screen rows exist only for 01 to 09. For example NO = 3 fills the boxes ending in "03",
        ' while NO = 0 or 10 leaves the screen unchanged and returns False.
        If RowNo < 1 Or RowNo > 9 Then
            Return False
        End If

        ' The header codes are taken from the first row only, since every row shares the same TCD
        ' and HCD through the query filter.
        If RowNo = 1 Then
            TCD.Text = IIf(IsDBNull(Rd("tb1_TCD")) = False, String.Format("{0:00}", Rd("tb1_TCD")), "0")
            HCD.Text = IIf(IsDBNull(Rd("tb1_HCD")) = False, String.Format("{0:000}", Rd("tb1_HCD")), "0")
        End If

        CType(FindControl("NO" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_NO")) = False, String.Format("{0:00}", Rd("tb1_NO")), "0")

        ' A row whose CD is null or 0 gets only its NO box filled. For example CD 5 formats as
        ' "05", converts to 5 and passes, while CD 0 leaves the row's other boxes and buttons as
        ' Page_Load set them.
        If CInt(IIf(IsDBNull(Rd("tb1_CD")) = False, String.Format("{0:00}", Rd("tb1_CD")), "0")) > 0 Then

            CType(FindControl("CD" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_CD")) = False, String.Format("{0:00}", Rd("tb1_CD")), "0")
            CType(FindControl("事業名" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_事業名")) = False, Rd("tb1_事業名"), "")
            CType(FindControl("該当１号２号区分" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_該当１号２号区分")) = False, String.Format("{0:0}", Rd("tb1_該当１号２号区分")), "0")
            CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_大CD")) = False, Rd("tb1_実績報告_大CD"), "")
            CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_中CD")) = False, Rd("tb1_実績報告_中CD"), "")
            CType(FindControl("小CD1" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_小CD01")) = False, Rd("tb1_実績報告_小CD01"), "")
            CType(FindControl("小CD2" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_小CD02")) = False, Rd("tb1_実績報告_小CD02"), "")
            CType(FindControl("小CD3" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_小CD03")) = False, Rd("tb1_実績報告_小CD03"), "")
            CType(FindControl("小CD4" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_実績報告_小CD04")) = False, Rd("tb1_実績報告_小CD04"), "")
            ' The rates are formatted with one decimal place, so 0.7 shows as "0.7" and 12 shows
            ' as "12.0".
            CType(FindControl("給付割合1" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_給付割合01")) = False, String.Format("{0:#0.0}", Rd("tb1_給付割合01")), "0")
            CType(FindControl("給付割合2" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_給付割合03")) = False, String.Format("{0:#0.0}", Rd("tb1_給付割合03")), "0")
            CType(FindControl("給付割合3" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_給付割合04")) = False, String.Format("{0:#0.0}", Rd("tb1_給付割合04")), "0")
            CType(FindControl("給付割合4" & RowNo.ToString("00")), TextBox).Text = IIf(IsDBNull(Rd("tb1_給付割合05")) = False, String.Format("{0:#0.0}", Rd("tb1_給付割合05")), "0")

            Dim Obj As TextBox = CType(FindControl("該当１号２号名" & RowNo.ToString("00")), TextBox)
            ' Reads the 区分 back from the box just filled, so that box must be assigned first. Val
            ' turns an empty or non-numeric text into 0.
            Dim Kubun As Integer = CInt(Val(CType(FindControl("該当１号２号区分" & RowNo.ToString("00")), TextBox).Text))
            ' Only values 1 to 4 get a label. Any other value leaves the name box as it was.
            Select Case Kubun

                Case 1
                    Obj.Text = "１号該当"

                Case 2
                    Obj.Text = "１号非該当"

                Case 3
                    Obj.Text = "２号該当"

                Case 4
                    Obj.Text = "２号非該当"

            End Select


            '1号該当ボタン押下可
            If Kubun = 1 Or Kubun = 3 Then

                CType(FindControl("コード設定" & RowNo.ToString("00")), Button).Enabled = True

                '大中コード登録済の場合
                If CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text <> "" And _
                    CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text <> "" Then

                    CType(FindControl("調整率設定" & RowNo.ToString("00")), Button).Enabled = True

                    ' The per-rate buttons use a one-digit row followed by the rate number. For
                    ' example row 3 enables 調整率設定31 to 調整率設定34, while the whole-row button is
                    ' 調整率設定03.
                    CType(FindControl("調整率設定" & RowNo.ToString("0") & "1"), Button).Enabled = True
                    CType(FindControl("調整率設定" & RowNo.ToString("0") & "2"), Button).Enabled = True
                    CType(FindControl("調整率設定" & RowNo.ToString("0") & "3"), Button).Enabled = True
                    CType(FindControl("調整率設定" & RowNo.ToString("0") & "4"), Button).Enabled = True

                End If

            End If

            ' These lookups read the codes that were just written to the boxes, so they must stay
            ' after those assignments. Empty codes are still passed into the filters.
            CType(FindControl("大区分名" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer("附表大区分", "大名称", "大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "'", "")
            CType(FindControl("中区分名" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer("附表事業名", "中名称", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "' and 中CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text) & "'", "")
            ' Each rate uses the same year, 区分=2, large code and middle code filter as the middle
            ' name, plus one of the four small codes. For example 小CD3 of row 2 fills 調整率302.
            CType(FindControl("調整率1" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "' and 中CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text) & "' and 小CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("小CD1" & RowNo.ToString("00")), TextBox).Text) & "'", "")
            CType(FindControl("調整率2" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "' and 中CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text) & "' and 小CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("小CD2" & RowNo.ToString("00")), TextBox).Text) & "'", "")
            CType(FindControl("調整率3" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "' and 中CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text) & "' and 小CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("小CD3" & RowNo.ToString("00")), TextBox).Text) & "'", "")
            CType(FindControl("調整率4" & RowNo.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & RowNo.ToString("00")), TextBox).Text) & "' and 中CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & RowNo.ToString("00")), TextBox).Text) & "' and 小CD='" & _commonUtilities.SanitizeSQL(CType(FindControl("小CD4" & RowNo.ToString("00")), TextBox).Text) & "'", "")

        End If

        ' True means only that NO was within 1 to 9, even when CD was 0 and most of the row was
        ' skipped.
        Gamen_Set = True

    End Function

    ''' <summary>
    ''' 該当項目のチェック
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        大CD01.Text = _commonUtilities.StrCut(大CD01.Text, 大CD01.MaxLength)
        中CD01.Text = _commonUtilities.StrCut(中CD01.Text, 中CD01.MaxLength)
        小CD101.Text = _commonUtilities.StrCut(小CD101.Text, 小CD101.MaxLength)
        小CD201.Text = _commonUtilities.StrCut(小CD201.Text, 小CD201.MaxLength)
        小CD301.Text = _commonUtilities.StrCut(小CD301.Text, 小CD301.MaxLength)
        小CD401.Text = _commonUtilities.StrCut(小CD401.Text, 小CD401.MaxLength)

        大CD02.Text = _commonUtilities.StrCut(大CD02.Text, 大CD02.MaxLength)
        中CD02.Text = _commonUtilities.StrCut(中CD02.Text, 中CD02.MaxLength)
        小CD102.Text = _commonUtilities.StrCut(小CD102.Text, 小CD102.MaxLength)
        小CD202.Text = _commonUtilities.StrCut(小CD202.Text, 小CD202.MaxLength)
        小CD302.Text = _commonUtilities.StrCut(小CD302.Text, 小CD302.MaxLength)
        小CD402.Text = _commonUtilities.StrCut(小CD402.Text, 小CD402.MaxLength)

        大CD03.Text = _commonUtilities.StrCut(大CD03.Text, 大CD03.MaxLength)
        中CD03.Text = _commonUtilities.StrCut(中CD03.Text, 中CD03.MaxLength)
        小CD103.Text = _commonUtilities.StrCut(小CD103.Text, 小CD103.MaxLength)
        小CD203.Text = _commonUtilities.StrCut(小CD203.Text, 小CD203.MaxLength)
        小CD303.Text = _commonUtilities.StrCut(小CD303.Text, 小CD303.MaxLength)
        小CD403.Text = _commonUtilities.StrCut(小CD403.Text, 小CD403.MaxLength)

        大CD04.Text = _commonUtilities.StrCut(大CD04.Text, 大CD04.MaxLength)
        中CD04.Text = _commonUtilities.StrCut(中CD04.Text, 中CD04.MaxLength)
        小CD104.Text = _commonUtilities.StrCut(小CD104.Text, 小CD104.MaxLength)
        小CD204.Text = _commonUtilities.StrCut(小CD204.Text, 小CD204.MaxLength)
        小CD304.Text = _commonUtilities.StrCut(小CD304.Text, 小CD304.MaxLength)
        小CD404.Text = _commonUtilities.StrCut(小CD404.Text, 小CD404.MaxLength)

        大CD05.Text = _commonUtilities.StrCut(大CD05.Text, 大CD05.MaxLength)
        中CD05.Text = _commonUtilities.StrCut(中CD05.Text, 中CD05.MaxLength)
        小CD105.Text = _commonUtilities.StrCut(小CD105.Text, 小CD105.MaxLength)
        小CD205.Text = _commonUtilities.StrCut(小CD205.Text, 小CD205.MaxLength)
        小CD305.Text = _commonUtilities.StrCut(小CD305.Text, 小CD305.MaxLength)
        小CD405.Text = _commonUtilities.StrCut(小CD405.Text, 小CD405.MaxLength)

        大CD06.Text = _commonUtilities.StrCut(大CD06.Text, 大CD06.MaxLength)
        中CD06.Text = _commonUtilities.StrCut(中CD06.Text, 中CD06.MaxLength)
        小CD106.Text = _commonUtilities.StrCut(小CD106.Text, 小CD106.MaxLength)
        小CD206.Text = _commonUtilities.StrCut(小CD206.Text, 小CD206.MaxLength)
        小CD306.Text = _commonUtilities.StrCut(小CD306.Text, 小CD306.MaxLength)
        小CD406.Text = _commonUtilities.StrCut(小CD406.Text, 小CD406.MaxLength)

        大CD07.Text = _commonUtilities.StrCut(大CD07.Text, 大CD07.MaxLength)
        中CD07.Text = _commonUtilities.StrCut(中CD07.Text, 中CD07.MaxLength)
        小CD107.Text = _commonUtilities.StrCut(小CD107.Text, 小CD107.MaxLength)
        小CD207.Text = _commonUtilities.StrCut(小CD207.Text, 小CD207.MaxLength)
        小CD307.Text = _commonUtilities.StrCut(小CD307.Text, 小CD307.MaxLength)
        小CD407.Text = _commonUtilities.StrCut(小CD407.Text, 小CD407.MaxLength)

        大CD08.Text = _commonUtilities.StrCut(大CD08.Text, 大CD08.MaxLength)
        中CD08.Text = _commonUtilities.StrCut(中CD08.Text, 中CD08.MaxLength)
        小CD108.Text = _commonUtilities.StrCut(小CD108.Text, 小CD108.MaxLength)
        小CD208.Text = _commonUtilities.StrCut(小CD208.Text, 小CD208.MaxLength)
        小CD308.Text = _commonUtilities.StrCut(小CD308.Text, 小CD308.MaxLength)
        小CD408.Text = _commonUtilities.StrCut(小CD408.Text, 小CD408.MaxLength)

        大CD09.Text = _commonUtilities.StrCut(大CD09.Text, 大CD09.MaxLength)
        中CD09.Text = _commonUtilities.StrCut(中CD09.Text, 中CD09.MaxLength)
        小CD109.Text = _commonUtilities.StrCut(小CD109.Text, 小CD109.MaxLength)
        小CD209.Text = _commonUtilities.StrCut(小CD209.Text, 小CD209.MaxLength)
        小CD309.Text = _commonUtilities.StrCut(小CD309.Text, 小CD309.MaxLength)
        小CD409.Text = _commonUtilities.StrCut(小CD409.Text, 小CD409.MaxLength)

        ' Each code box has been cut to its MaxLength before Sql_Update_Set_01 reads it. The
        ' function returns True in every case.
        Return True
    End Function

    ''' <summary>
    '''Sql set 地単事業設定Update
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        ' Builds one string of nine UPDATE statements, one for each screen row NO 1 to 9, each
        ' ending in ";" and all limited to the session's prefecture, insurer and fiscal year.
        Dim SqlStr As String = ""
        Dim i As Integer

        For i = 1 To 9
            'SQL文の作成
            SqlStr += "UPDATE 地単事業設定 SET "
            ' Val gives 0 for an empty or non-numeric box, so a blank CD is stored as 0, which
            ' Gamen_Set then treats as an unused row.
            SqlStr += " CD =  " & Val(CType(FindControl("CD" & i.ToString("00")), TextBox).Text)
            ' Text columns are passed through SanitizeSQL and wrapped in single quotes. The
            ' numeric columns go in unquoted as Val results.
            SqlStr += ",事業名 = '" + _commonUtilities.SanitizeSQL(CType(FindControl("事業名" & i.ToString("00")), TextBox).Text) + "'"
            SqlStr += ",該当１号２号区分 = " & Val(CType(FindControl("該当１号２号区分" & i.ToString("00")), TextBox).Text)
            SqlStr += ",実績報告_大CD = '" + _commonUtilities.SanitizeSQL(CType(FindControl("大CD" & i.ToString("00")), TextBox).Text) + "'"
            SqlStr += ",実績報告_中CD = '" + _commonUtilities.SanitizeSQL(CType(FindControl("中CD" & i.ToString("00")), TextBox).Text) + "'"
            SqlStr += ",実績報告_小CD01 = '" + _commonUtilities.SanitizeSQL(CType(FindControl("小CD1" & i.ToString("00")), TextBox).Text) + "'"
            SqlStr += ",実績報告_小CD02 = '" + _commonUtilities.SanitizeSQL(CType(FindControl("小CD2" & i.ToString("00")), TextBox).Text) + "'"
            SqlStr += ",実績報告_小CD03 = '" + _commonUtilities.SanitizeSQL(CType(FindControl("小CD3" & i.ToString("00")), TextBox).Text) + "'"
            ' The rate columns 給付割合 are not written here; only the codes, name and 区分 are updated.
            SqlStr += ",実績報告_小CD04 = '" + _commonUtilities.SanitizeSQL(CType(FindControl("小CD4" & i.ToString("00")), TextBox).Text) + "'"

            SqlStr += " " _
                        & " where TCD =  " & prefectureCode.ToString & " " _
                        & " and " _
                        & " HCD =  " & insurerNumber.ToString & " " _
                        & " and " _
                        & " NENDO =  '" & fiscalYear & "'"

            ' A NO with no matching database row makes that statement change nothing, and no row
            ' is added.
            SqlStr += " and NO = " & i & ";"
        Next

        Return SqlStr
    End Function

    ''' <summary>
    ''' 地単事業設定登録（地単事業設定）
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        Dim db As New OdbcDatabase
        '関数名
        Dim ThisMethod = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' The trimming in Gamen_Check runs before connecting, so the updates read the shortened
        ' code texts.
        If Gamen_Check() = False Then
            Exit Sub
        End If

        Try
            '更新処理
            '接続オープン
            db.Connect("kokuho")

            'トランザクション開始
            db.BeginTransaction()

            ' Clearing 戻るボタン.OnClientClick after the update turns off the leave-without-saving
            ' prompt for this response. If Data_Update throws, the line after it is skipped and
            ' the prompt stays.
            Call Data_Update(db)

            戻るボタン.OnClientClick = ""

            'データ再取得
            Call Data_Set(db)

            ' The commit comes after the reload, so a failure while rereading also rolls back the
            ' update.
            db.CommitTransaction()

            ' Only the first JMsgBox in a response is registered, because the script key "Mess1"
            ' is fixed.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()


        Catch ex As Exception

            ' Every exception rolls back, including the zero-result conflict raised in
            ' Data_Update. That exception is therefore logged twice, once there and once here.
            db.RollbackTransaction()

            Dim ClientIp As String = HttpContext.Current.Request.UserHostAddress
            Dim ClientInfo As String = Request.Browser.Browser + Request.Browser.Version
            _commonUtilities.LogWrite(String.Format(_commonUtilities.ErrorLogMessageFormat, ClientIp, ClientInfo, guserid, "実績設定01", ThisMethod, ex.Source, ex.Message))

            ' The user sees the exception text, with quotes and line breaks removed by JMsgBox.
            JMsgBox(ThisMethod, ex.Message)

        Finally
            '切断
            db.Disconnect()

        End Try

    End Sub

    ''' <summary>
    ''' 戻るボタン
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        'セッションの削除
        Session.Remove("Select")

        '前のページへ戻る
        Response.Redirect("補助MENU.aspx")

    End Sub


    '画面オープン
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The random key lets several of these scripts be registered in one response. Two calls
        ' that draw the same number, from 00000 to 99998, register only the first script.
        Dim rnd As New Random()
        Dim r As Integer = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & r.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '画面オープン
    Private Sub Window_Open2(ByVal pName As String, Optional ByVal pTitle As String = "選択画面", Optional ByVal pW As Integer = 500, Optional ByVal pH As Integer = 500)
        ' The title serves as both the script key and the window name. A second call with the same
        ' title in one response is ignored, and the browser reuses a window with that name.
        ClientScript.RegisterStartupScript(Me.GetType(), pTitle, "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=200,top=100,resizable=yes,width=" & pW & ",height=" & pH & "')</script>")
    End Sub

    'メッセージボックス
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Line breaks and both kinds of quotes are removed so pMsg2 cannot end the single-quoted
        ' JavaScript string. For example, a message holding "it's" is shown as "its".
        pMsg2 = pMsg2.Replace(vbCr, "")
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace("""", "")

        ' With the fixed key "Mess1", only the first message registered in a response is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub


    ''' <summary>
    ''' コード設定
    ''' </summary>
    Protected Sub コード設定_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles コード設定01.Click _
            , コード設定02.Click _
            , コード設定03.Click _
            , コード設定04.Click _
            , コード設定05.Click _
            , コード設定06.Click _
            , コード設定07.Click _
            , コード設定08.Click _
            , コード設定09.Click

        Dim No As Integer
        ' The row comes from the clicked button's ID. For example "コード設定05" becomes "05" and then
        ' 5.
        No = CInt(Val(CType(sender, Button).ID.Replace("コード設定", "")))

        Dim Where As String
        Where = "NENDO='" & fiscalYear & "' and 区分=2"

        ' The table, the two aliased columns, the filter and the ordering are joined by commas for
        ' the selection screen. gSelItem1 and gSelItem2 name this row's boxes, which Page_Load
        ' fills when the pick comes back.
        _selection.gSelCmd = "附表大区分, 大CD As コード, 大名称 As 事業の種類," & Where & ", 大CD ASC,事業の種類"
        _selection.gSelItem1 = "大CD" & No.ToString("00")
        _selection.gSelItem2 = "大区分名" & No.ToString("00")
        ' Page_Load reads this session entry on the next postback, and a large-code pick there
        ' calls 中CD設定 for the same row.
        Session.Item("Select") = _selection
        Call Window_Open2("選択画面.aspx", , 500, 500)
    End Sub

    ''' <summary>
    ''' Opens the middle-code picker for one row after a large code is chosen. For example, No 3
    ''' reads 大CD03 and returns the pick into 中CD03 and 中区分名03.
    ''' </summary>
    Private Sub 中CD設定(ByVal No As Integer)
        Dim Obj As TextBox
        Dim 大CD As String
        Dim Where As String

        ' The large-code box for this row must exist, or reading Text throws.
        Obj = CType(FindControl("大CD" & No.ToString("00")), TextBox)
        大CD = Obj.Text
        ' Only rows with small code '01' are offered, filtered further by fiscal year, 区分=2 and
        ' the row's large code.
        Where = "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & _commonUtilities.SanitizeSQL(大CD) & "' and 小CD='01'"

        _selection.gSelCmd = "附表事業名, 中CD As コード, 中名称 As 事業の内訳," & Where & ", 中CD ASC,事業の内訳"
        _selection.gSelItem1 = "中CD" & No.ToString("00")
        _selection.gSelItem2 = "中区分名" & No.ToString("00")
        ' Page_Load reads this entry on return, and a middle-code pick there goes on to 小CD設定.
        Session.Item("Select") = _selection
        Call Window_Open2("選択画面.aspx", , 500, 500)
    End Sub

End Class
