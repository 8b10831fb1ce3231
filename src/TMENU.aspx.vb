Imports System.Web
Imports System.Web.UI

''' <summary>
''' Builds this menu page's working context and sends the user on to sub-menus. On each load, a
''' comma-separated "klparam" cookie with at least nine fields is parsed and packed into pm, which
''' is stored in Session("Param") along with a connection name in Session("DSN"). The page fields
''' are then reloaded from that session object, so the cookie wins when present and the session is
''' used otherwise. With neither, the request is logged and redirected to the login page. The header
''' labels and a warning line come from those fields, each button redirects elsewhere, and 終了 writes
''' the parameter string back into the cookie.
''' </summary>
Public Class TMENU
    Inherits System.Web.UI.Page

    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Int32
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Int32
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Int32
    Dim gklpara As String = ""
    Dim gken As String = ""
    Dim ggap As String = ""

    Dim gmenu As String
    Dim gmenu1 As String
    Dim gmenu2 As String
    Dim gmenu3 As String

    Dim gikbn1 As Int32
    Dim gikbn2 As Int32
    Dim gikbn3 As Int32
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim gcookie As HttpCookie = Request.Cookies("klparam")
            If Not gcookie Is Nothing Then
                Dim params As String = gcookie.Value
                Dim arParam() As String = params.Split(","c)
                ' A cookie with fewer than nine fields is ignored and the page falls back to
                ' whatever Session("Param") already holds.
                If arParam.Length >= 9 Then
                    Dim gSSCD As Integer = 0
                    ' When the first field is empty, no fields are parsed, yet pm is still rebuilt
                    ' from the defaults and stored, and gSSCD stays 0, giving DSN "kl000".
                    If arParam(0) <> Nothing Then
                        guserid = arParam(0)
                        ' CInt or CDate throw on malformed text, which lands in the general Catch
                        ' below and shows an alert instead of redirecting.
                        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = CInt(arParam(1))
                        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(arParam(2))
                        gﾈﾝｹﾞﾂ = CDate(arParam(3))
                        gﾈﾝﾄﾞ = CDate(arParam(4))
                        gdiv = CInt(arParam(5))
                        gken = arParam(6)
                        ggap = arParam(7)
                        gSSCD = CInt(arParam(8))
                    End If

                    pm.gklpara = params
                    pm.guserid = guserid
                    pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    pm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                    ' The string range compares two-digit months, so a month of 03 takes January 1
                    ' of the previous year and 07 takes January 1 of the same year; Left relies on
                    ' the date's string form starting with the four-digit year.
                    Select Case gﾈﾝｹﾞﾂ.ToString("MM")
                        Case "01" To "05" '国保連合会の年度(年度ごとに組織コードをマスター化)
                            pm.gﾈﾝﾄﾞ = CDate(Left(gﾈﾝｹﾞﾂ, 4) - 1 & "/01/01") '0国保連合会の年度(年度ごとに組織コードをマスター化)
                        Case "06" To "12" '国保連合会の年度(年度ごとに組織コードをマスター化)
                            pm.gﾈﾝﾄﾞ = CDate(Left(gﾈﾝｹﾞﾂ, 4) & "/01/01") '0国保連合会の年度(年度ごとに組織コードをマスター化)
                    End Select
                    pm.gdiv = gdiv
                    pm.gmenu = gmenu
                    pm.gmenu1 = gmenu1
                    pm.gmenu2 = gmenu2
                    pm.gmenu3 = gmenu3
                    pm.gken = gken
                    pm.ggap = ggap
                    pm.gikbn1 = 0
                    pm.gikbn2 = 0
                    pm.gikbn3 = 0
                    pm.gskbn1 = ""
                    pm.gskbn2 = ""
                    pm.gskbn3 = ""
                    Session("Param") = pm
                    ' d3 pads the number to three digits, so 7 gives "kl007".
                    Session("DSN") = "kl" & gSSCD.ToString("d3")
                End If
            End If

            ' No cookie and no stored session means the context is lost, so the user is sent back
            ' to the login page.
            If Session("Param") Is Nothing Then
                Dim gIP As String = HttpContext.Current.Request.UserHostAddress
                Dim gBRW As String = Request.Browser.Browser & Request.Browser.Version
                Dim gUSER As String = guserid
                If Not Session("USERID") Is Nothing Then gUSER = Session("USERID")
                Dim gLog As String = "USERIP=" & gIP & " BROWSER=" & gBRW & " SSID=" & Session.SessionID & " USER=" & gUSER
                cm.LogWrite(gLog & " TMENU_timeout")
                ' Redirect ends the response by throwing ThreadAbortException, which the first
                ' Catch swallows; that clause must stay ahead of the general Catch or every
                ' timeout would also be logged and alerted as an error.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = Session("Param")
            End If
            ' The page object is created anew for every request, so these fields are refilled on
            ' postbacks too; 終了_Click depends on gklpara being set here.
            gklpara = pm.gklpara
            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gken = pm.gken
            ggap = pm.ggap

            gmenu = pm.gmenu
            gmenu1 = pm.gmenu1
            gmenu2 = pm.gmenu2
            gmenu3 = pm.gmenu3

            gikbn1 = pm.gikbn1
            gikbn2 = pm.gikbn2
            gikbn3 = pm.gikbn3
            gskbn1 = pm.gskbn1
            gskbn2 = pm.gskbn2
            gskbn3 = pm.gskbn3

            ' Labels are filled only on the first request, yet the check below reads NENDO and HCD
            ' on postbacks as well.
            If Not IsPostBack Then
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
                TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
                ' "00" and "000" pad the codes, so 7 becomes "07" and "007"; the same text is
                ' spliced into the lookup conditions.
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")
            End If

            If NENDO.Text <> "" And HCD.Text <> "" Then
                ' The condition text is built by concatenation, with gﾈﾝﾄﾞ turned into a string
                ' implicitly; the warning appears only when Exist returns True.
                If cm.Exist(2, HCD.Text, "地単事業設定", "HCD", "NENDO = '" & gﾈﾝﾄﾞ & "' and TCD = " & TCD.Text & " and HCD = " & HCD.Text & " and 一般被保険者数 <> 0") Then
                    注意.Text = "※ 対象年度の被保険者数等設定を実行して下さい！！"
                End If
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Dim gIP As String = HttpContext.Current.Request.UserHostAddress
            Dim gBRW As String = Request.Browser.Browser & Request.Browser.Version
            Dim gUSER As String = guserid
            ' guserid is empty when the exception came before it was set, so the session's user id
            ' is used for the log.
            If gUSER = "" Then
                If Not Session("USERID") Is Nothing Then gUSER = Session("USERID")
            End If
            cm.LogWrite("USERIP=" & gIP & " BROWSER=" & gBRW & " USER=" & gUSER & " TMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            JMsgBox("TMENU_Page_Load", ex.Message)
        End Try
    End Sub

    Protected Sub 連合_Click(sender As Object, e As System.EventArgs) Handles 連合.Click
        ' Each menu button only redirects; the target page gets its context from Session("Param")
        ' set above.
        Response.Redirect("TG00画.aspx")
    End Sub

    Protected Sub 月次_Click(sender As Object, e As System.EventArgs) Handles 月次.Click
        Response.Redirect("TGMENU.aspx")
    End Sub

    Protected Sub 年次_Click(sender As Object, e As System.EventArgs) Handles 年次.Click
        Response.Redirect("TNMENU.aspx")
    End Sub

    Protected Sub 算出_Click(sender As Object, e As System.EventArgs) Handles 算出.Click
        Response.Redirect("算出MENU.aspx")
    End Sub

    Protected Sub 更新_Click(sender As Object, e As System.EventArgs) Handles 更新.Click
        Response.Redirect("更新MENU.aspx")
    End Sub

    Protected Sub 集計_Click(sender As Object, e As System.EventArgs) Handles 集計.Click
        Response.Redirect("集計MENU.aspx")
    End Sub

    Protected Sub マスタ_Click(sender As Object, e As System.EventArgs) Handles マスタ.Click
        Response.Redirect("補助MENU.aspx")
    End Sub

    Protected Sub 削除_Click(sender As Object, e As System.EventArgs) Handles 削除.Click
        Response.Redirect("削除MENU.aspx")
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click

        ' The original comma-separated string goes back into the cookie for one day, so the page
        ' redirected to can rebuild the context from it; passing False leaves the response running
        ' without a ThreadAbortException.
        Response.Cookies("klparam").Value = gklpara
        Response.Cookies("klparam").Expires = DateTime.Now.AddDays(1)
        Response.Redirect("../KLKYO/KLMENU.aspx", False)
    End Sub

    ' 印刷画面のポップアップ表示
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Every call uses the same empty key, so only the first popup registered in a request is
        ' emitted.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", _
        "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750');", True)
        'Page, 型, キー, スクリプト, スクリプトタグで囲うか
    End Sub


    ' ポップアップメッセージの表示
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Line breaks and both quote kinds are removed so the message cannot end the JavaScript
        ' string literal early; pMsg1 also serves as the script key.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)
    End Sub
End Class
