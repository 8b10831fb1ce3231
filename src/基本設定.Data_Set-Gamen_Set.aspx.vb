' Loads one prefecture, insurer and fiscal year's rows of the 地単事業設定 table into the page's per-row
' text boxes, and totals the insured counts by column and by row. Data_Set builds the query with
' Sql_Select_Set and runs it, either on its own connection or on one the caller supplies. It
' passes each row to Gamen_Set in ascending NO order, and Gamen_Set depends on that order. Row NO
' 1 resets a five-element running total kept in Session("GOUKEI"), each row adds to it, and row NO
' 9 writes the totals, drops the session entry and fills the label boxes for all nine rows.
' Data_Update runs an update statement on a caller's connection and treats a zero result as a
' change made by another user.
Option Explicit On

Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 基本ファイルデータセット（地単事業設定）
    ''' </summary>
    Private Function Data_Set() As Boolean
        ' This overload opens and closes its own connection, and on failure it shows a message and
        ' returns False instead of rethrowing.
        Dim rddata As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim db1 As New OdbcDatabase
        Dim blnRtn As Boolean = False

        ' SQL作成
        strsql = Sql_Select_Set()

        With db1
            Try
                ' Connect 建て込み定数にて呼び出し(パスワード無し)
                db1.Connect()
                rddata = .ExecuteSql2(strsql, -1)

                ' Rows arrive sorted by NO, so row 1 resets the totals before any other row adds
                ' to them, and row 9 finishes the screen last.
                If rddata.HasRows Then
                    Do While rddata.Read
                        Gamen_Set(rddata)
                    Loop
                End If

                .Disconnect()
                rddata.Dispose()
                ' Success is reported only after every row has been passed to Gamen_Set and the
                ' connection and reader are released.
                blnRtn = True

            Catch ex As Exception
                ' Any exception, including one raised inside Gamen_Set, is shown to the user, and
                ' the reader and connection are released, so the function returns False.
                Call JMsgBox("Data_Set", ex.Message)
                If rddata IsNot Nothing Then rddata.Dispose()
                db1.Disconnect()
            End Try
        End With

        Return blnRtn
    End Function

    ''' <summary>
    ''' 基本ファイルデータセット（地単事業設定）
    ''' </summary>
    Private Function Data_Set(db As OdbcDatabase) As Boolean
        ' This overload neither connects nor disconnects, so the caller owns the connection's
        ' lifetime. Errors are logged and rethrown, which means False is never returned.
        Dim rddata As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim blnRtn As Boolean = False
        Dim strMethodName As String = Reflection.MethodBase.GetCurrentMethod.Name

        ' SQL作成
        strsql = Sql_Select_Set()

        With db
            Try
                rddata = .ExecuteSql2(strsql, -1)

                If rddata.HasRows Then
                    Do While rddata.Read
                        Gamen_Set(rddata)
                    Loop
                End If

                rddata.Dispose()
                blnRtn = True

            Catch ex As Exception
                ' The log line records the client address, browser name and version, user id, page
                ' name, method name, exception source and message.
                Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim strBS As String = Request.Browser.Browser + Request.Browser.Version
                _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, strIP, strBS, guserid, "基本設定", strMethodName, ex.Source, ex.Message))
                If rddata IsNot Nothing Then rddata.Dispose()
                Throw (ex)
            End Try
        End With

        Return blnRtn

    End Function

    ''' <summary>
    '''  基本ファイルアップデート（地単事業設定）
    ''' </summary>
    ''' <param name="db"></param>
    ''' <returns></returns>
    Private Function Data_Update(db As OdbcDatabase) As Boolean
        Dim strsql As String = ""
        Dim blnRtn As Boolean = False
        Dim strMethodName As String = Reflection.MethodBase.GetCurrentMethod.Name

        With db
            Try
                strsql = Sql_Update_Set_01()

                ' A result of 0 is taken to mean no row matched the update, reported as another
                ' user having already processed the data, so the user is sent back to the menu.
                Dim intCntUpdate As Integer = .ExecuteSql5(strsql, -1)
                If intCntUpdate = 0 Then
                    Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
                End If
                blnRtn = True

            Catch ex As Exception
                Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim strBS As String = Request.Browser.Browser + Request.Browser.Version
                _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, strIP, strBS, guserid, "基本設定", strMethodName, ex.Source, ex.Message))
                Throw (ex)
            End Try
        End With

        Return blnRtn

    End Function

    ''' <summary>
    ''' SQL作成（地単事業設定Ｔ）
    ''' </summary>
    Private Function Sql_Select_Set() As String
        ' Every column is aliased with a tb1_ prefix, and Gamen_Set reads the row by exactly these
        ' alias names, so renaming one here means renaming it there too.
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.事業名 as tb1_事業名"
        strSQL += ",tb1.CD as tb1_CD"
        strSQL += ",tb1.NO as tb1_NO"
        strSQL += ",tb1.一般被保険者数 as tb1_一般被保険者数"
        strSQL += ",tb1.地単被保険者数01 as tb1_地単被保険者数01"
        strSQL += ",tb1.地単被保険者数02 as tb1_地単被保険者数02"
        strSQL += ",tb1.地単被保険者数03 as tb1_地単被保険者数03"
        strSQL += ",tb1.地単被保険者数04 as tb1_地単被保険者数04"
        strSQL += ",tb1.地単被保険者数05 as tb1_地単被保険者数05"
        strSQL += ",tb1.現物償還区分 as tb1_現物償還区分"
        strSQL += ",tb1.給付割合01 as tb1_給付割合01"
        strSQL += ",tb1.給付割合02 as tb1_給付割合02"
        strSQL += ",tb1.給付割合03 as tb1_給付割合03"
        strSQL += ",tb1.給付割合04 as tb1_給付割合04"
        strSQL += ",tb1.給付割合05 as tb1_給付割合05"
        strSQL += ",tb1.地単給付割合 as tb1_地単給付割合"
        strSQL += ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        strSQL += " from 地単事業設定 as tb1"
        ' The prefecture and insurer numbers are inserted unquoted, as numbers, while the fiscal
        ' year is wrapped in single quotes and compared as text.
        strSQL += "  where tb1.TCD =  " & prefectureNumber.ToString & " " & " and " & " tb1.HCD =  " & insurerNumber.ToString & " " & " and " & " tb1.NENDO =  " & "'" & fiscalYear & "'"
        strSQL += " order by tb1.NO asc;"

        Return strSQL
    End Function

    ''' <summary>
    ''' 画面展開（地単事業設定）
    ''' </summary>
    ''' <param name="Rd"></param>
    ''' <returns></returns>
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean

        ' Fills the screen row named by the record's NO (1 to 9) and updates the running column
        ' totals. When called for NO 9 it also completes the totals and the label boxes for every
        ' row.
        Dim wk_NO As Integer
        Dim intCntr As Integer
        Dim intYusenSw As Integer
        Dim txtGenbutsuShokanName As TextBox
        Dim txtGaitoName As TextBox

        ' A null NO becomes 0, which fails the range check, so that record is skipped and False is
        ' returned without touching the screen or the totals.
        wk_NO = CInt(IIf(Not IsDBNull(Rd("tb1_NO")), String.Format("{0:0}", Rd("tb1_NO")), "0"))

        If wk_NO < 1 Or wk_NO > 9 Then
            Gamen_Set = False
            Exit Function
        End If

        ' Only row 1 fills the header fields and zeroes the five totals in Session("GOUKEI").
        ' Every row then reads the array back, adds its five counts only when 現物償還区分 is 1 or 3,
        ' and stores it again, so a set without a NO 1 row continues from whatever the session
        ' already held.
        If wk_NO = 1 Then
            ' The codes are zero-padded, so TCD 5 becomes "05" and HCD 7 becomes "007", while a
            ' null value gives "0".
            PrefectureCode.Text = CStr(IIf(Not IsDBNull(Rd("tb1_TCD")), String.Format("{0:00}", Rd("tb1_TCD")), "0"))
            InsurerCode.Text = CStr(IIf(Not IsDBNull(Rd("tb1_HCD")), String.Format("{0:000}", Rd("tb1_HCD")), "0"))
            一般被保険者数.Text = CStr(IIf(Not IsDBNull(Rd("tb1_一般被保険者数")), String.Format("{0:##,###,##0}", Rd("tb1_一般被保険者数")), "0"))
            地単給付割合.Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単給付割合")), String.Format("{0:##0.000}", Rd("tb1_地単給付割合")), "0"))

            'VSPRのIni時（＝無条件のとき）にカウント変数をクリア
            被保険者数(0) = 0
            被保険者数(1) = 0
            被保険者数(2) = 0
            被保険者数(3) = 0
            被保険者数(4) = 0
            'Form_Keyup関数で使用されるのでセッション変数に格納
            Session("GOUKEI") = 被保険者数
        End If

        被保険者数 = CType(Session("GOUKEI"), Decimal())

        '縦計1. 一般被保険者-現物償還区分(tb1_現物償還区分)が1:１号現物もしくは3:２号現物の場合加算
        '縦計2. 一般被保険者-現物償還区分(tb1_現物償還区分)が1:１号現物もしくは3:２号現物の場合加算
        '縦計3. 一般被保険者-現物償還区分(tb1_現物償還区分)が1:１号現物もしくは3:２号現物の場合加算
        '縦計4. 一般被保険者-現物償還区分(tb1_現物償還区分)が1:１号現物もしくは3:２号現物の場合加算
        '縦計5. 一般被保険者-現物償還区分(tb1_現物償還区分)が1:１号現物もしくは3:２号現物の場合加算

        被保険者数(0) = 被保険者数(0) + If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数01"), 0)
        被保険者数(1) = 被保険者数(1) + If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数02"), 0)
        被保険者数(2) = 被保険者数(2) + If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数03"), 0)
        被保険者数(3) = 被保険者数(3) + If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数04"), 0)
        被保険者数(4) = 被保険者数(4) + If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数05"), 0)

        '縦計(現物給付区分が1号現物、3号現物のみ)の再計算
        Session("GOUKEI") = 被保険者数

        ' Per-row controls are found by a name prefix plus the two-digit NO, so NO 3 uses "NO03",
        ' "CD03" and so on. Every such control must exist on the page as a TextBox.
        CType(FindControl("NO" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_NO")), String.Format("{0:00}", Rd("tb1_NO")), "0"))

        ' A null or zero CD marks the row as empty, and all its boxes receive the zero or blank
        ' defaults set in the Else branch below.
        intCntr = CInt(IIf(Not IsDBNull(Rd("tb1_CD")), String.Format("{0:00}", Rd("tb1_CD")), "0"))
        If intCntr > 0 Then
            CType(FindControl("CD" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_CD")), String.Format("{0:00}", Rd("tb1_CD")), "0"))
            CType(FindControl("事業名" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_事業名")), Rd("tb1_事業名"), ""))
            ' Counts use thousands separators, so 12345 shows as "12,345". The rates use one
            ' decimal place, so 1 shows as "1.0".
            CType(FindControl("地単被保険者数1" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単被保険者数01")), String.Format("{0:#,###,##0}", Rd("tb1_地単被保険者数01")), "0"))
            CType(FindControl("給付割合1" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_給付割合01")), String.Format("{0:#0.0}", Rd("tb1_給付割合01")), "0"))
            CType(FindControl("地単被保険者数2" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単被保険者数02")), String.Format("{0:#,###,##0}", Rd("tb1_地単被保険者数02")), "0"))
            CType(FindControl("給付割合2" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_給付割合02")), String.Format("{0:#0.0}", Rd("tb1_給付割合02")), "0"))
            CType(FindControl("地単被保険者数3" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単被保険者数03")), String.Format("{0:#,###,##0}", Rd("tb1_地単被保険者数03")), "0"))
            CType(FindControl("給付割合3" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_給付割合03")), String.Format("{0:#0.0}", Rd("tb1_給付割合03")), "0"))
            CType(FindControl("地単被保険者数4" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単被保険者数04")), String.Format("{0:#,###,##0}", Rd("tb1_地単被保険者数04")), "0"))
            CType(FindControl("給付割合4" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_給付割合04")), String.Format("{0:#0.0}", Rd("tb1_給付割合04")), "0"))
            CType(FindControl("地単被保険者数5" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_地単被保険者数05")), String.Format("{0:#,###,##0}", Rd("tb1_地単被保険者数05")), "0"))
            CType(FindControl("給付割合5" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_給付割合05")), String.Format("{0:#0.0}", Rd("tb1_給付割合05")), "0"))
            CType(FindControl("現物償還区分" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_現物償還区分")), String.Format("{0:0}", Rd("tb1_現物償還区分")), "0"))
            CType(FindControl("該当１号２号区分" & wk_NO.ToString("00")), TextBox).Text = CStr(IIf(Not IsDBNull(Rd("tb1_該当１号２号区分")), String.Format("{0:0}", Rd("tb1_該当１号２号区分")), "0"))
            ' The row total adds columns 01, 03, 04 and 05 only when 現物償還区分 is 1 or 3. For
            ' example, counts of 10, 20, 30, 40 and 50 with 区分 1 give 130, while 区分 2 gives 0.
            CType(FindControl("被保数横計" & wk_NO.ToString("00")), TextBox).Text = String.Format("{0:#,###,##0}", If(Rd("tb1_現物償還区分") = 1 Or Rd("tb1_現物償還区分") = 3, Rd("tb1_地単被保険者数01") + Rd("tb1_地単被保険者数03") + Rd("tb1_地単被保険者数04") + Rd("tb1_地単被保険者数05"), 0))
        Else
            ' Empty rows are reset explicitly, so values from an earlier display do not remain in
            ' them.
            CType(FindControl("CD" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("事業名" & wk_NO.ToString("00")), TextBox).Text = ""
            CType(FindControl("地単被保険者数1" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("給付割合1" & wk_NO.ToString("00")), TextBox).Text = "0.0"
            CType(FindControl("地単被保険者数2" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("給付割合2" & wk_NO.ToString("00")), TextBox).Text = "0.0"
            CType(FindControl("地単被保険者数3" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("給付割合3" & wk_NO.ToString("00")), TextBox).Text = "0.0"
            CType(FindControl("地単被保険者数4" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("給付割合4" & wk_NO.ToString("00")), TextBox).Text = "0.0"
            CType(FindControl("地単被保険者数5" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("給付割合5" & wk_NO.ToString("00")), TextBox).Text = "0.0"
            CType(FindControl("現物償還区分" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("該当１号２号区分" & wk_NO.ToString("00")), TextBox).Text = "0"
            CType(FindControl("被保数横計" & wk_NO.ToString("00")), TextBox).Text = "0"
        End If

        ' NO 9 is treated as the last row. The grand total, like the row totals, leaves out column
        ' 2, so column totals of 100, 200, 300, 400 and 500 give 1,300.
        If wk_NO = 9 Then
            被保数縦計1.Text = String.Format("{0:#,###,##0}", 被保険者数(0))
            被保数縦計2.Text = String.Format("{0:#,###,##0}", 被保険者数(1))
            被保数縦計3.Text = String.Format("{0:#,###,##0}", 被保険者数(2))
            被保数縦計4.Text = String.Format("{0:#,###,##0}", 被保険者数(3))
            被保数縦計5.Text = String.Format("{0:#,###,##0}", 被保険者数(4))
            被保数合計.Text = String.Format("{0:#,###,##0}", (被保険者数(0) + 被保険者数(2) + 被保険者数(3) + 被保険者数(4)))

            'Form_Keyup関数で使用されるのでセッション変数を破棄する
            Session.Remove("GOUKEI")

            ' All nine rows are relabelled from the 現物償還区分 text already on the screen, not from
            ' the current record. The codes 1 to 4 map to the four 現物/償還払 names, and any other
            ' value gives a blank.
            For intCntr = 1 To 9
                txtGenbutsuShokanName = CType(FindControl("現物償還区分名" & intCntr.ToString("00")), TextBox)
                intYusenSw = CInt(Val(CType(FindControl("現物償還区分" & intCntr.ToString("00")), TextBox).Text))
                Select Case intYusenSw
                    Case 1
                        txtGenbutsuShokanName.Text = "１号現物"
                    Case 2
                        txtGenbutsuShokanName.Text = "１号償還払"
                    Case 3
                        txtGenbutsuShokanName.Text = "２号現物"
                    Case 4
                        txtGenbutsuShokanName.Text = "２号償還払"
                    Case Else
                        txtGenbutsuShokanName.Text = ""
                End Select

                '給付割合<=1.000は１号２号の区分が意味を成さないため、現物償還区分から自動計算する
                If Val(地単給付割合.Text) <= 1 Then
                    ' When 地単給付割合 is 1.000 or less, 区分 1 becomes 2 and 3 becomes 4. Other values
                    ' below 5 are copied and everything else becomes 0. For example, a rate of
                    ' 0.800 with 区分 1 yields "2", which displays as １号非該当.
                    Select Case intYusenSw
                        Case 1
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = "2"  '１号非該当
                        Case 3
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = "4"  '２号非該当
                        Case Is < 5
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = intYusenSw.ToString
                        Case Else
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = "0"
                    End Select
                Else
                    ' Either branch overwrites the 該当１号２号区分 value loaded from the database, so the
                    ' box always ends up derived from 現物償還区分.
                    Select Case intYusenSw
                        Case Is < 5
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = intYusenSw.ToString
                        Case Else
                            CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text = "0"
                    End Select
                End If
                txtGaitoName = CType(FindControl("該当１号２号名" & intCntr.ToString("00")), TextBox)
                ' The label is taken from the final derived value, using the same 1 to 4 mapping,
                ' and any other value gives a blank.
                Select Case CInt(Val(CType(FindControl("該当１号２号区分" & intCntr.ToString("00")), TextBox).Text))
                    Case 1
                        txtGaitoName.Text = "１号該当"
                    Case 2
                        txtGaitoName.Text = "１号非該当"
                    Case 3
                        txtGaitoName.Text = "２号該当"
                    Case 4
                        txtGaitoName.Text = "２号非該当"
                    Case Else
                        txtGaitoName.Text = ""
                End Select
            Next intCntr

        End If

        ' True means the record's NO was within 1 to 9 and its row was written to the screen.
        Gamen_Set = True

    End Function

End Class
