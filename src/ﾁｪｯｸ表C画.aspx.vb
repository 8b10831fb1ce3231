' Lets a user check and enter the C-table amounts for food and living-care cost differences for
' one fiscal year, prefecture, insurer and division, all read from the Session("Param") structure
' on every load. On the first load it shows two read-only totals taken from 食事差額 (①, ⑤) and four
' editable amounts taken from ALL_WK (②, ③, ⑥, ⑦), and flags a mismatch when the matching parts do
' not add up to their total. On 登録ボタン, Gamen_Check normalises and rechecks the four inputs,
' ClsKousin算出 writes them, and the popup returns "OK" to its opener through Session("SubGmn"); 中止
' returns "CAN" the same way. Both buttons resubmit the opener's form1 and close the window.
Partial Public Class ﾁｪｯｸ表C画
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer          '道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer              '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                    '年月(和暦）
    Dim gﾈﾝﾄﾞ As Date                  '年度
    Dim gdiv As Integer                    '事業情報(1:老人,2:退職,3:一般)
    Dim gmenu As String                    '呼び出し元
    Dim gikbn1 As Integer                     '入出院年月分割(1:分割有り
    Dim gikbn2 As Integer                     '入出院年月分割(2:分割有り
    Dim gikbn3 As Integer                     '入出院年月分割(3:分割有り
    Dim gskbn1 As String                       '世帯主検索表示 (1:有り 2:無し)
    Dim gskbn2 As String                       '世帯主検索表示 (1:有り 2:無し)
    Dim gskbn3 As String                       '世帯主検索表示 (1:有り 2:無し)
    Dim gchkkey As String
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}                       'データセットチェック（0:療養費　1:療担　2:食事療養　3:老人）
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct
    Dim sg As ClsCommon.SubGmn_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '操作ユーザーを取得
        If Session("Param") Is Nothing Then
            ' Response.Redirect(url) ends the response, so without a session the field copies
            ' below are never reached.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        '追加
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

        ' Concatenates fixed-width parts, e.g. fiscal year 2023, 年月 2024/03, prefecture 5, insurer
        ' 12, div 3 gives "2023"+"202403"+"05"+"012"+"03" = "20232024030501203".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Replaces the nine-slot default only when another request has already stored the array in
        ' the session.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Filling only on the first request keeps whatever the user typed into N902–N909 across
        ' postbacks.
        If Not IsPostBack Then

            '範囲指定初期値セット
            STRYM.Visible = False
            ENDYM.Visible = False
            N901.ReadOnly = True
            N907.ReadOnly = True

            STRYM.Attributes.Add("onfocus", "this.select();")
            ENDYM.Attributes.Add("onfocus", "this.select();")
            N901.Attributes.Add("onfocus", "this.select();")
            N902.Attributes.Add("onfocus", "this.select();")
            N903.Attributes.Add("onfocus", "this.select();")
            N907.Attributes.Add("onfocus", "this.select();")
            N908.Attributes.Add("onfocus", "this.select();")
            N909.Attributes.Add("onfocus", "this.select();")

            '年度
            見出し.Text = cm.GetWareki(gﾈﾝﾄﾞ.AddMonths(5).ToString("yyyyMMdd")) & "年度" & " 食事療養・生活療養費差額支給分（Ｃ表）"
            ' The range runs from June of the fiscal year to May of the next, e.g. gﾈﾝﾄﾞ in 2023
            ' gives 2023/06/01 to 2024/05/01.
            STRYM.Text = gﾈﾝﾄﾞ.ToString("yyyy") & "/06/01"
            ENDYM.Text = gﾈﾝﾄﾞ.AddYears(1).ToString("yyyy") & "/05/01"
            '①　当月入院時食事療養費 PLUS　入院時生活療養費 SUM of (T141)
            N901.Text = cm.Refer2("食事差額", "SUM(T141)", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and DIV = 2 and TUKI between '" & STRYM.Text & "' and '" & ENDYM.Text & "'", "").ToString("#,##0")
            '② 入院時食事療養費＜標準負担額差額支給分＞ PLUS 入院時生活療養費＜標準負担額差額支給分＞（住民税非課税）
            N902.Text = cm.Refer2("ALL_WK", "SUUJI01", "NENDO = '" & gﾈﾝﾄﾞ & "' and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 00", "").ToString("#,##0")
            '③ 入院時食事療養費＜特別療養費差額支給分＞ PLUS 入院時生活療養費＜特別療養費差額支給分＞（住民税非課税）
            N903.Text = cm.Refer2("ALL_WK", "SUUJI02", "NENDO = '" & gﾈﾝﾄﾞ & "' and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 00", "").ToString("#,##0")
            '⑤　当月入院時食事療養費 PLUS　入院時生活療養費 SUM of (T141)
            N907.Text = cm.Refer2("食事差額", "SUM(T141)", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and DIV = 3 and TUKI between '" & STRYM.Text & "' and '" & ENDYM.Text & "'", "").ToString("#,##0")
            '⑥　入院時食事療養費＜標準負担額差額支給分＞ PLUS 入院時生活療養費＜標準負担額差額支給分＞（住民税非課税）
            N908.Text = cm.Refer2("ALL_WK", "SUUJI03", "NENDO = '" & gﾈﾝﾄﾞ & "' and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 00", "").ToString("#,##0")
            '⑦ 入院時食事療養費＜特別療養費差額支給分＞ PLUS 入院時生活療養費＜特別療養費差額支給分＞（住民税非課税）
            N909.Text = cm.Refer2("ALL_WK", "SUUJI04", "NENDO = '" & gﾈﾝﾄﾞ & "' and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 00", "").ToString("#,##0")
            '②＋③　≠　①
            Text001.Text = ""
            ' Flags only when both parts are nonzero and their sum differs, e.g. ① 1,000, ② 600, ③
            ' 300 is flagged, while ③ = 0 is never flagged whatever ① is.
            If (Decimal.Parse(N902.Text) <> 0 And Decimal.Parse(N903.Text) <> 0) AndAlso Decimal.Parse(N901.Text) <> (Decimal.Parse(N902.Text) + Decimal.Parse(N903.Text)) Then
                Text001.Text = "★不一致★"
            End If
            '⑥＋⑦　≠　⑤
            Text002.Text = ""
            If (Decimal.Parse(N908.Text) <> 0 And Decimal.Parse(N909.Text) <> 0) AndAlso Decimal.Parse(N907.Text) <> (Decimal.Parse(N908.Text) + Decimal.Parse(N909.Text)) Then
                Text002.Text = "★不一致★"
            End If

            ' Looks for a visible, editable TextBox among the children of the page's top-level
            ' controls, so the hidden range boxes and the read-only totals ① and ⑤ never take
            ' focus.
            For Each c1 As Object In Page.Controls
                For Each c As Object In c1.Controls
                    If c.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If c.Visible = True And c.ReadOnly = False Then
                            c.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    Private Function Data_Set() As Boolean
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDatabase
        ' On failure this shows an alert, closes the connection and returns False.
        Data_Set = False
        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")
            Rd = db.ExecuteSql2(strSQL, -1)
            If (Rd.HasRows) Then
                Rd.Read()
                Call Gamen_Set(Rd)
            End If
            db.Disconnect()
            Rd.Dispose()
            Data_Set = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
            If Rd IsNot Nothing Then Rd.Dispose()
            db.Disconnect()
        End Try

        Return Data_Set
    End Function

    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim mName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Data_Set = False
        strSQL = Sql_Select_Set()
        Try
            Rd = db.ExecuteSql2(strSQL, -1)
            If (Rd.HasRows) Then
                Rd.Read()
                Call Gamen_Set(Rd)
            End If
            Rd.Dispose()
            Data_Set = True
        Catch ex As Exception
            Dim sHostIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, sHostIp, Browser, guserid, "ﾁｪｯｸ表C画", mName, ex.Source, ex.Message))
            If Rd IsNot Nothing Then Rd.Dispose()
            Throw (ex)
        End Try
        Return Data_Set
    End Function

    Private Function Sql_Select_Set() As String
        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " from  as tb1"
        strSQL = strSQL & " where "

        strSQL = strSQL & ";"

        Sql_Select_Set = strSQL
    End Function

    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean

        gupdchk(0) = ""
        Session("UpdChk") = gupdchk

        Return True

    End Function

    ''' <summary>
    ''' Checks the four editable amounts in the same way: full-width input is narrowed, e.g. "１２３４５"
    ''' becomes "12345" and is shown as "12,345", while a non-numeric entry is replaced with 0 and
    ''' the first such box is remembered for focus.
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        Dim errFlg As Boolean = False
        Dim errTxtBox As Web.UI.WebControls.TextBox = Nothing

        ' Every field is normalised even after an error has been found, so the mismatch checks
        ' below always parse clean numbers.
        N902.Text = StrConv(N902.Text, VbStrConv.Narrow)
        If Not IsNumeric(N902.Text) Then
            N902.Text = 0
            If errFlg = False Then
                errFlg = True
                errTxtBox = N902
            End If
        Else
            N902.Text = String.Format("{0:###,###,###,##0}", CDec(N902.Text))
        End If
        N903.Text = StrConv(N903.Text, VbStrConv.Narrow)
        If Not IsNumeric(N903.Text) Then
            N903.Text = 0
            If errFlg = False Then
                errFlg = True
                errTxtBox = N903
            End If
        Else
            N903.Text = String.Format("{0:###,###,###,##0}", CDec(N903.Text))
        End If
        N908.Text = StrConv(N908.Text, VbStrConv.Narrow)
        If Not IsNumeric(N908.Text) Then
            N908.Text = 0
            If errFlg = False Then
                errFlg = True
                errTxtBox = N908
            End If
        Else
            N908.Text = String.Format("{0:###,###,###,##0}", CDec(N908.Text))
        End If
        N909.Text = StrConv(N909.Text, VbStrConv.Narrow)
        If Not IsNumeric(N909.Text) Then
            N909.Text = 0
            If errFlg = False Then
                errFlg = True
                errTxtBox = N909
            End If
        Else
            N909.Text = String.Format("{0:###,###,###,##0}", CDec(N909.Text))
        End If

        '②＋③　≠　①
        Text001.Text = ""
        If (Decimal.Parse(N902.Text) <> 0 And Decimal.Parse(N903.Text) <> 0) AndAlso Decimal.Parse(N901.Text) <> (Decimal.Parse(N902.Text) + Decimal.Parse(N903.Text)) Then
            Text001.Text = "★不一致★"
        End If
        '⑥＋⑦　≠　⑤
        Text002.Text = ""
        If (Decimal.Parse(N908.Text) <> 0 And Decimal.Parse(N909.Text) <> 0) AndAlso Decimal.Parse(N907.Text) <> (Decimal.Parse(N908.Text) + Decimal.Parse(N909.Text)) Then
            Text002.Text = "★不一致★"
        End If


        ' Only the first bad box gets focus; the caller must not write anything when this returns
        ' False.
        If errFlg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            errTxtBox.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim rnd As New Random
        Dim Key As Integer = rnd.Next(99999)

        ClientScript.RegisterStartupScript(Me.[GetType](), "Key" & Key.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removing line breaks and both quote characters keeps the message from ending the
        ' JavaScript string literal it is placed in.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first alert registered in a request is emitted.
        ClientScript.RegisterClientScriptBlock(Me.[GetType](), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

    ''' <summary>
    ''' Writing is skipped when validation fails, so the popup stays open for correction.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        If Gamen_Check() = False Then
            Return
        End If

        'let s:データチェック処理

        'プロセス呼出



        Dim KT As ClsKousin算出 = New ClsKousin算出
        KT.Open()

        ' The writer is keyed by the same session values that selected the amounts shown on this
        ' page.
        KT.PrefectureCode = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        KT.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        KT.YearMonth = gﾈﾝｹﾞﾂ
        KT.FiscalYear = gﾈﾝﾄﾞ
        KT.Division = gdiv

        Try
            ' Writes the four user amounts in the order ②, ③, ⑥, ⑦; ① and ⑤ are not passed.
            KT.WriteCheckTableC(Decimal.Parse(N902.Text), Decimal.Parse(N903.Text), Decimal.Parse(N908.Text), Decimal.Parse(N909.Text))

            ' Clearing the cancel button's client handler leaves 中止 with no client-side
            ' confirmation once the save has succeeded.
            Me.中止.OnClientClick = ""

            ' The opener reads gRtn from Session("SubGmn") after the resubmit below and sees "OK"
            ' on success.
            sg.gRtn = "OK"
            Session("SubGmn") = sg

            '親画面リフレッシュ処理
            Dim script As String = ""
            script = "<script type='text/javascript'>"
            script = script & "window.opener.form1.submit();"
            script = script & "window.close();"
            script = script & "</script>"

            ClientScript.RegisterStartupScript(Me.[GetType](), "Rtn", script)
        Catch ex As Exception
            JMsgBox("ﾁｪｯｸ表C出", ex.Message)
        Finally
            ' The writer is closed whether or not the write succeeded, after any error has been
            ' shown as an alert.
            KT.Close()
        End Try

    End Sub

    Protected Sub 中止_Click(sender As Object, e As EventArgs) Handles 中止.Click

        ' Reports "CAN" through the same session entry, so the opener can tell a cancel from a
        ' save after its form is resubmitted.
        sg.gRtn = "CAN"
        Session("SubGmn") = sg

        Dim script As String = ""
        script = "<script type='text/javascript'>"
        script = script & "window.opener.form1.submit();"
        script = script & "window.close();"
        script = script & "</script>"

        ClientScript.RegisterStartupScript(Me.[GetType](), "Rtn", script)

    End Sub

End Class
