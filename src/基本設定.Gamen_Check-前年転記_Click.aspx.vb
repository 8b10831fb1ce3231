' Validates, recalculates and saves the settings on the basic-settings page, which has nine
' numbered rows of text boxes looked up by name through FindControl. A save click runs
' Gamen_Check, which normalizes every field in place. Only when all fields are numeric does it
' call Gamen_Keisan to fill the derived totals, the ratio and each row's 該当１号２号区分. The save then
' writes the data, updates the subsidy rates and reloads the page inside one ODBC transaction.
' Sql_Update_Set_01 turns the normalized boxes into one UPDATE per row, and the
' copy-from-last-year click lets SubsidyData copy the prior year's rows once it has confirmed they
' exist.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    '検証（印刷）
    Private Function Gamen_Check() As Boolean
        ' Err_flg records that at least one field failed. err_obj keeps only the first failing box
        ' in checking order (一般被保険者数 first, then row 01 field by field), so focus lands on the
        ' earliest error.
        Dim Err_flg As Boolean = False
        Dim err_obj As TextBox = Nothing
        Dim obj As TextBox = Nothing

        一般被保険者数.Text = StrConv(一般被保険者数.Text, vbNarrow)
        ' StrConv with vbNarrow turns full-width digits into half-width so IsNumeric accepts them;
        ' for example "１２３４５" becomes "12345" and is written back as "12,345". An invalid value is
        ' reset to 0 here, while invalid row fields below are cleared to empty.
        If Not IsNumeric(一般被保険者数.Text) Then
            一般被保険者数.Text = 0
            If Err_flg = False Then
                Err_flg = True
                err_obj = 一般被保険者数
            End If
        Else
            一般被保険者数.Text = String.Format("{0:##,###,##0}", CDec(一般被保険者数.Text))
        End If

        ' Each of the nine rows has boxes named by a prefix plus a two-digit row suffix, so row 3
        ' gives "CD03" and "給付割合203". FindControl returns Nothing for an unknown name, and
        ' obj.Text would then throw, so every name built here must exist on the page.
        For i As Integer = 1 To 9
            obj = CType(FindControl("CD" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                ' CD is padded to two digits, so 7 becomes "07".
                obj.Text = String.Format("{0:00}", CDec(obj.Text))
            End If

            obj = CType(FindControl("事業名" + i.ToString("00")), TextBox)
            ' The name gets no numeric check; _common.StrCut only cuts it to the box's MaxLength.
            obj.Text = _common.StrCut(obj.Text, obj.MaxLength)

            obj = CType(FindControl("地単被保険者数1" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                ' Counts are written back with thousands separators, so 12345 becomes "12,345".
                ' Gamen_Keisan and Sql_Update_Set_01 later read them with Decimal.Parse, which
                ' accepts those separators.
                obj.Text = String.Format("{0:#,###,##0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("給付割合1" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                ' Ratios keep one decimal place, so 8 becomes "8.0".
                obj.Text = String.Format("{0:#0.0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("地単被保険者数2" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#,###,##0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("給付割合2" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#0.0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("地単被保険者数3" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#,###,##0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("給付割合3" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#0.0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("地単被保険者数4" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#,###,##0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("給付割合4" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#0.0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("地単被保険者数5" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#,###,##0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("給付割合5" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                obj.Text = String.Format("{0:#0.0}", CDec(obj.Text))
            End If

            obj = CType(FindControl("現物償還区分" + i.ToString("00")), TextBox)
            obj.Text = StrConv(obj.Text, vbNarrow)
            If Not IsNumeric(obj.Text) Then
                obj.Text = ""
                If Err_flg = False Then
                    Err_flg = True
                    err_obj = obj
                End If
            Else
                ' The category is shown as a bare integer, so "3.0" becomes "3". Gamen_Keisan
                ' compares it with 1 and 3.
                obj.Text = String.Format("{0:0}", CDec(obj.Text))
            End If

        Next

        ' Gamen_Keisan is reached only after every field has passed, because it parses the boxes
        ' without checking them.
        If Err_flg Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            err_obj.Focus()
            Return False
        End If

        ' The derived boxes are refreshed on every successful check, so they reflect the inputs
        ' that were just validated.
        Call Gamen_Keisan()

        Return True
    End Function

    ''' <summary>
    ''' Recomputes the five column sums in 被保険者数, each row's 被保数横計, the page total 被保数合計 and 地単給付割合,
    ''' then sets every row's 該当１号２号区分. A row adds to the sums only when its 現物償還区分 is 1 or 3; any
    ''' other row adds 0 and shows a row total of 0. The row total and the page total use the same
    ''' columns (1, 3, 4 and 5). Or does not short-circuit, so both parses always run.
    ''' </summary>
    Private Function Gamen_Keisan() As Boolean
        被保険者数(0) = 0
        被保険者数(1) = 0
        被保険者数(2) = 0
        被保険者数(3) = 0
        被保険者数(4) = 0

        Dim obj As TextBox = Nothing
        For i As Integer = 1 To 9
            被保険者数(0) = 被保険者数(0) + CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                       Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3, Decimal.Parse((CType(FindControl("地単被保険者数1" + i.ToString("00")), TextBox).Text)), 0), Decimal)
            被保険者数(1) = 被保険者数(1) + CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                       Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3, Decimal.Parse((CType(FindControl("地単被保険者数2" + i.ToString("00")), TextBox).Text)), 0), Decimal)
            被保険者数(2) = 被保険者数(2) + CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                       Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3, Decimal.Parse((CType(FindControl("地単被保険者数3" + i.ToString("00")), TextBox).Text)), 0), Decimal)
            被保険者数(3) = 被保険者数(3) + CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                       Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3, Decimal.Parse((CType(FindControl("地単被保険者数4" + i.ToString("00")), TextBox).Text)), 0), Decimal)
            被保険者数(4) = 被保険者数(4) + CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                       Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3, Decimal.Parse((CType(FindControl("地単被保険者数5" + i.ToString("00")), TextBox).Text)), 0), Decimal)
            ' Example: a row with 現物償還区分 3 and column counts 100, 20, 30, 0 and 50 shows "180"
            ' (100+30+0+50). The same row with 現物償還区分 2 shows "0".
            obj = CType(FindControl("被保数横計" + i.ToString("00")), TextBox)
            obj.Text = String.Format("{0:#,###,##0}",
                                     CType(If(Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 1 Or
                                                  Decimal.Parse(CType(FindControl("現物償還区分" + i.ToString("00")), TextBox).Text) = 3,
                                              Decimal.Parse((CType(FindControl("地単被保険者数1" + i.ToString("00")), TextBox).Text)) +
                                              Decimal.Parse((CType(FindControl("地単被保険者数3" + i.ToString("00")), TextBox).Text)) +
                                              Decimal.Parse((CType(FindControl("地単被保険者数4" + i.ToString("00")), TextBox).Text)) +
                                              Decimal.Parse((CType(FindControl("地単被保険者数5" + i.ToString("00")), TextBox).Text)), 0), Decimal))
        Next

        被保数合計.Text = String.Format("{0:#,###,##0}", 被保険者数(0) + 被保険者数(2) + 被保険者数(3) + 被保険者数(4))

        地単給付割合.Text = If(Val(一般被保険者数.Text) = 0, "0.000", String.Format("{0:##0.000}", _common.Round(Decimal.Parse(被保数合計.Text) / Decimal.Parse(一般被保険者数.Text) * 100, 3, enmRoundType.ROUND_DOWN)))

        ' 地単給付割合 has just been set to 被保数合計 / 一般被保険者数 × 100, passed to _common.Round with 3 places
        ' and ROUND_DOWN, or to "0.000" when the base is 0. For example, 1,234 over 50,000 gives
        ' "2.468". Val reads the base only up to its first comma ("50,000" gives 50), which still
        ' yields 0 only for a zero count.
        For i As Integer = 1 To 9
            Dim gubun As Integer = Val((CType(FindControl("現物償還区分" + i.ToString("00")), TextBox)).Text)
            ' At or below a ratio of 1, categories 1 and 3 are remapped to 2 and 4; above 1 they
            ' keep their value. In both branches any other value under 5 is kept and 5 or more
            ' becomes "0". For example, ratio 0.800 with category 1 gives "2", and ratio 2.468
            ' with category 1 gives "1".
            If Val(地単給付割合.Text) <= 1 Then
                If gubun = 1 Then
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = "2"
                ElseIf gubun = 3 Then
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = "4"
                ElseIf gubun < 5 Then
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = gubun.ToString
                Else
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = "0"
                End If
            Else
                If gubun < 5 Then
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = gubun.ToString
                Else
                    CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox).Text = "0"
                End If
            End If
        Next

        ' Always returns True, and Gamen_Check ignores the result.
        Return True
    End Function

    'SQL（地単事業設定テーブル）
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String = ""

        ' Builds nine UPDATE statements, one per row, joined by semicolons into one batch. Each
        ' targets the row whose NO equals the row index for the current prefecture, insurer and
        ' fiscal year. Values are read from the boxes as Gamen_Check left them, so Decimal.Parse
        ' sees normalized numbers.
        For i As Integer = 1 To 9

            strSQL = strSQL + "UPDATE 地単事業設定 SET "

            ' A row whose CD is 0 or non-numeric (Val gives 0) is written as empty: its name is
            ' cleared and every count, ratio and category is set to 0. CD itself is still written.
            Dim cd As Integer = Val((CType(FindControl("CD" + i.ToString("00")), TextBox)).Text)
            strSQL = strSQL & " CD =  " & Val((CType(FindControl("CD" + i.ToString("00")), TextBox)).Text)
            If cd > 0 Then
                ' The name is the only text value, and it goes through _common.SanitizeSQL before
                ' being quoted.
                strSQL = strSQL + ",事業名 = '" + _common.SanitizeSQL((CType(FindControl("事業名" + i.ToString("00")), TextBox)).Text) + "'"
                strSQL = strSQL + ",地単被保険者数01 =  " + Decimal.Parse((CType(FindControl("地単被保険者数1" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",給付割合01 =  " + Decimal.Parse((CType(FindControl("給付割合1" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",地単被保険者数02 =  " + Decimal.Parse((CType(FindControl("地単被保険者数2" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",給付割合02 =  " + Decimal.Parse((CType(FindControl("給付割合2" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",地単被保険者数03 =  " + Decimal.Parse((CType(FindControl("地単被保険者数3" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",給付割合03 =  " + Decimal.Parse((CType(FindControl("給付割合3" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",地単被保険者数04 =  " + Decimal.Parse((CType(FindControl("地単被保険者数4" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",給付割合04 =  " + Decimal.Parse((CType(FindControl("給付割合4" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",地単被保険者数05 =  " + Decimal.Parse((CType(FindControl("地単被保険者数5" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL + ",給付割合05 =  " + Decimal.Parse((CType(FindControl("給付割合5" + i.ToString("00")), TextBox)).Text).ToString
                ' Columns 06 to 10 have no boxes on this page and are stored as 0 in both
                ' branches.
                strSQL = strSQL & ",地単被保険者数06 =  " & 0
                strSQL = strSQL & ",給付割合06 =  " & 0
                strSQL = strSQL & ",地単被保険者数07 =  " & 0
                strSQL = strSQL & ",給付割合07 =  " & 0
                strSQL = strSQL & ",地単被保険者数08 =  " & 0
                strSQL = strSQL & ",給付割合08 =  " & 0
                strSQL = strSQL & ",地単被保険者数09 =  " & 0
                strSQL = strSQL & ",給付割合09 =  " & 0
                strSQL = strSQL & ",地単被保険者数10 =  " & 0
                strSQL = strSQL & ",給付割合10 =  " & 0
                strSQL = strSQL + ",現物償還区分 =  " + Decimal.Parse((CType(FindControl("現物償還区分" + i.ToString("00")), TextBox)).Text).ToString
                strSQL = strSQL & ",該当１号２号区分 = " & Val((CType(FindControl("該当１号２号区分" + i.ToString("00")), TextBox)).Text)

                ' 一般被保険者数 and 地単給付割合 are page-level values, repeated into every row in both
                ' branches.
                strSQL = strSQL + ",一般被保険者数 = " + Decimal.Parse(一般被保険者数.Text).ToString
                strSQL = strSQL + ",地単給付割合 = " + Decimal.Parse(地単給付割合.Text).ToString
            Else
                strSQL = strSQL + ",事業名 = ''"
                strSQL = strSQL & ",地単被保険者数01 =  " & 0
                strSQL = strSQL & ",給付割合01 =  " & 0
                strSQL = strSQL & ",地単被保険者数02 =  " & 0
                strSQL = strSQL & ",給付割合02 =  " & 0
                strSQL = strSQL & ",地単被保険者数03 =  " & 0
                strSQL = strSQL & ",給付割合03 =  " & 0
                strSQL = strSQL & ",地単被保険者数04 =  " & 0
                strSQL = strSQL & ",給付割合04 =  " & 0
                strSQL = strSQL & ",地単被保険者数05 =  " & 0
                strSQL = strSQL & ",給付割合05 =  " & 0
                strSQL = strSQL & ",地単被保険者数06 =  " & 0
                strSQL = strSQL & ",給付割合06 =  " & 0
                strSQL = strSQL & ",地単被保険者数07 =  " & 0
                strSQL = strSQL & ",給付割合07 =  " & 0
                strSQL = strSQL & ",地単被保険者数08 =  " & 0
                strSQL = strSQL & ",給付割合08 =  " & 0
                strSQL = strSQL & ",地単被保険者数09 =  " & 0
                strSQL = strSQL & ",給付割合09 =  " & 0
                strSQL = strSQL & ",地単被保険者数10 =  " & 0
                strSQL = strSQL & ",給付割合10 =  " & 0
                strSQL = strSQL & ",現物償還区分 =  " & 0
                strSQL = strSQL & ",該当１号２号区分 = " & 0

                strSQL = strSQL + ",一般被保険者数 = " + Decimal.Parse(一般被保険者数.Text).ToString
                strSQL = strSQL + ",地単給付割合 = " + Decimal.Parse(地単給付割合.Text).ToString
            End If

            strSQL = strSQL + "  where TCD =  " + prefectureNumber.ToString
            strSQL = strSQL + "  and  HCD =  " + insurerNumber.ToString
            ' NENDO is compared as a quoted string, while TCD, HCD and NO are compared as numbers.
            strSQL = strSQL & "  and  NENDO =  '" & fiscalYear & "'"
            strSQL = strSQL + " and NO = " + i.ToString

            strSQL = strSQL + ";"
        Next

        Return strSQL

    End Function

    ''' <summary>
    ''' Save handler. Validation runs before any connection is opened, so a failed check returns
    ''' without touching the database. Everything from Data_Update through Data_Set runs inside one
    ''' transaction and is committed only after the reload succeeds. Any exception rolls all of it
    ''' back, is logged with the client address and browser, and is shown as an alert.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim con As OdbcDatabase = New OdbcDatabase
        Dim strMethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name


        If Gamen_Check() = False Then
            Exit Sub
        End If

        Try

            con.Connect("kokuho")

            con.BeginTransaction()

            ' Once the data is written, the back button's OnClientClick script is cleared, so a
            ' later back click posts straight to 戻るボタン_Click.
            Data_Update(con)

            戻るボタン.OnClientClick = ""

            ' SubsidyData shares con, on which the transaction was begun, so the two rate updates
            ' follow Data_Update in the same commit or rollback.
            Dim clsHojyo As SubsidyData = New SubsidyData(con)
            clsHojyo.FiscalYear = fiscalYear
            clsHojyo.PrefectureNumber = prefectureNumber
            clsHojyo.InsurerNumber = insurerNumber

            '変更率DT更新
            clsHojyo.変更率更新(fiscalYear, prefectureNumber, insurerNumber)
            '実績率DT更新
            clsHojyo.実績率更新(fiscalYear, prefectureNumber, insurerNumber)

            ' Data_Set reloads through the same connection before the commit.
            Call Data_Set(con)

            con.CommitTransaction()

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
            Exit Sub

        Catch ex As Exception
            ' The rollback covers Data_Update and both rate updates together.
            Call con.RollbackTransaction()

            Dim strUserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, strUserIP, browser, guserid, "基本設定", strMethodName, ex.Source, ex.Message))
            JMsgBox(strMethodName, ex.Message)
            Exit Sub
        Finally
            ' Finally disconnects on both success and failure; an Exit Sub inside Try still runs
            ' it.
            Call con.Disconnect()
        End Try
    End Sub

    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Response.Redirect("補助MENU.aspx")
    End Sub

    ''' <summary>
    ''' Copy-from-last-year handler. It first counts rows in 地単事業設定 for the year before fiscalYear
    ''' (from DateAdd), using the page's prefecture and insurer codes, and stops with an alert when
    ''' there are none. Unlike the save, here SubsidyData opens its own connection with no
    ''' transaction, and Close runs in Finally.
    ''' </summary>
    Protected Sub 前年転記_Click(sender As Object, e As EventArgs) Handles 前年転記.Click
        If _common.Refer("地単事業設定", "TCD", "TCD=" & PrefectureCode.Text & " and NENDO ='" & DateAdd("yyyy", -1, fiscalYear) & "' and HCD=" & InsurerCode.Text, "") = 0 Then
            JMsgBox("転記確認", "前年度の「被保険者数等設定」が作成されておりません。")
            Exit Sub
        End If

        Dim clsHojyo As SubsidyData = New SubsidyData()
        clsHojyo.FiscalYear = fiscalYear
        clsHojyo.PrefectureNumber = prefectureNumber
        clsHojyo.InsurerNumber = insurerNumber
        clsHojyo.Open()

        Try
            ' Data_Set reloads the page whether or not 基本DT更新 returns True; only a True result
            ' clears the back button's OnClientClick.
            If clsHojyo.基本DT更新(fiscalYear, prefectureNumber, insurerNumber) Then
                戻るボタン.OnClientClick = ""
            End If

            Call Data_Set()
            Exit Sub

        Catch ex As Exception
            Dim strUserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim strLog As String = "USERIP=" & strUserIP & " BROWSER=" & browser & " USER=" & guserid
            ' This log line adds ex.TargetSite to ex.Source and ex.Message, a layout different
            ' from the save handler's ErrorLogMessageFormat.
            _common.LogWrite(strLog & " 基本DT更新  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox("基本DT更新", ex.Message)
            Exit Sub
        Finally
            clsHojyo.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Opens pName in a new browser window through a startup script. The key gets a random
    ''' five-digit suffix, so several calls in one request register separate scripts instead of
    ''' being dropped as duplicates.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim c As String
        Dim r1 As New Random
        c = "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & r1.Next(99999).ToString("00000"), c)
    End Sub

    ''' <summary>
    ''' Shows a two-line alert: the title, a newline, then the body. Line breaks and both quote
    ''' characters are stripped from the body so it stays inside the single-quoted script string.
    ''' Because the key "Mess1" is fixed, only the first message registered in a request reaches the
    ''' browser.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim c As String
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        c = "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>"
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", c)
    End Sub

End Class
