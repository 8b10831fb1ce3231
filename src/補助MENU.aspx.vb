''' <summary>
''' Serves as a menu page: each request restores the parameter structure from session into page
''' fields, redirecting to the login page when it is missing, and on the first request fills
''' read-only header boxes with era-formatted year and month plus names looked up from the
''' prefecture and insurer masters. Two buttons first open a BRINOVAN.SubsidyData with fiscal year,
''' prefecture and insurer numbers, run a preparation call, then redirect, closing it in Finally.
''' Other buttons only redirect or open a help PDF. Failures are written to the log with client
''' details and shown in a browser alert.
''' </summary>
Public Class 補助MENU
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date     '請求年月
    Dim gﾈﾝﾄﾞ As Date     '請求年度開始年月日
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer      '子1のみの状態（0：不可、1：条件付き可、2：可）
    Dim gikbn2 As Integer      '子1・子2のみの状態（0：不可、1：条件付き可、2：可）
    Dim gikbn3 As Integer      '子1・子2・子3のみの状態（0：不可、1：条件付き可、2：可）
    Dim gskbn1 As String      '子1以上のみの状態（1|3：編集なし、2|4：編集中）
    Dim gskbn2 As String      '子2以上のみの状態（1|3：編集なし、2|4：編集中）
    Dim gskbn3 As String      '子3のみの状態（1|3：編集なし、2|4：編集中）
    Dim gchkkey As String
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect ends the request by throwing ThreadAbortException, so the copying
        ' below runs only when a parameter structure exists.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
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
        ' Concatenates fixed-width parts into a 17-character key: 4-digit year, yyyyMM (6),
        ' prefecture padded to 2, insurer padded to 3, and division padded to 2. For example,
        ' prefecture 5 gives "05" and insurer 12 gives "012".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Without a stored array, gupdchk keeps its nine empty strings.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Header boxes are filled only on the first request, so postbacks keep their values
        ' through view state.
        If (Not IsPostBack) Then

            NENDO.ReadOnly = True
            TUKI.ReadOnly = True
            TCD.ReadOnly = True
            TNM.ReadOnly = True
            HCD.ReadOnly = True
            HNM.ReadOnly = True

            NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The zero-padded code text goes straight into the lookup condition, for example "TCD
            ' = 05".
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")

            '最初にフォーカスを置く場所
            For Each ctl1 In Me.Page.Controls
                ' Searches two levels of controls for a visible, editable TextBox. Exit For leaves
                ' only the inner loop, so a match under a later top-level control also calls
                ' Focus. The header boxes are skipped because they were made read-only above.
                For Each ctl2 In ctl1.Controls
                    If ctl2.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ctl2.Visible = True And ctl2.ReadOnly = False Then
                            ctl2.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If
    End Sub


    Protected Sub 地単事業名_Click(sender As Object, e As EventArgs) Handles 地単事業名.Click
        Dim cJH As New BRINOVAN.SubsidyData
        cJH.FiscalYear = gﾈﾝﾄﾞ
        cJH.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        cJH.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Open runs before Try, so Close in Finally is reached only after Open has succeeded.
        cJH.Open()
        Try

            cJH.事業登録前()

            ' The redirect throws ThreadAbortException. The empty Catch above the general one
            ' keeps it out of the log and the alert, and Finally still closes cJH.
            Response.Redirect("事業登録.aspx")

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The log line combines client IP, browser name with version, session ID and user ID
            ' with the exception's source, method and message.
            Dim ipaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress     'IPアドレス
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim uinfo As String = "USERIP=" & ipaddr & " BROWSER=" & browser & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(uinfo & " 地単事業名設定  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox("地単事業名設定", ex.Message)
        Finally
            cJH.Close()
        End Try

    End Sub

    Protected Sub 被保険者数_Click(sender As Object, e As EventArgs) Handles 被保険者数.Click
        Dim cJH As New BRINOVAN.SubsidyData
        cJH.FiscalYear = gﾈﾝﾄﾞ
        cJH.PrefectureNumber = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        cJH.InsurerNumber = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        cJH.Open()
        Try

            ' Same sequence as the handler above: prepare through cJH, redirect, then close.
            cJH.基本設定前()

            Response.Redirect("基本設定.aspx")

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Dim ipaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress     'IPアドレス
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim uinfo As String = "USERIP=" & ipaddr & " BROWSER=" & browser & " SSID=" & Session.SessionID & " USER=" & guserid
            cm.LogWrite(uinfo & " 被保険者数等設定  " & ex.Source & ":" & ex.TargetSite.ToString & ":" & ex.Message)
            JMsgBox("被保険者数等設定", ex.Message)
        Finally
            cJH.Close()
        End Try

    End Sub

    Protected Sub 変更申請コード_Click(sender As Object, e As EventArgs) Handles 変更申請コード.Click
        Response.Redirect("変更設定01.aspx")
    End Sub

    Protected Sub 実績報告コード_Click(sender As Object, e As EventArgs) Handles 実績報告コード.Click
        Response.Redirect("実績設定01.aspx")
    End Sub

    Protected Sub データ入出力_Click(sender As Object, e As EventArgs) Handles データ入出力.Click
        Response.Redirect("CSV_ATMN.aspx")
    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Call Window_Open("PDF/HELP_PELNENIA05.pdf", "ヘルプ")
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        Response.Redirect("TMENU.aspx")
    End Sub
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The random suffix (00000–99998) gives each call its own startup-script key, so a second
        ' window request in the same response is not dropped.
        Dim key As New Random()
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & key.Next(99999).ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removes line breaks and quotes so the message cannot end the single-quoted JavaScript
        ' string early. Because the key "Mess1" is fixed, only the first alert per response is
        ' registered.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
