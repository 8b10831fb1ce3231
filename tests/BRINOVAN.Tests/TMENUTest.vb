''' <summary>
''' 起動：KLKYO の代わり（stubs/KLKYO）からの引渡しで TMENU が開くこと。
''' </summary>
Public Class TMENUTest

    <Fact>
    Public Sub サインインのフォームからTMENUが開き都道府県と保険者の名前を示す()
        Dim web As New WebSession
        web.GetPage("/KLKYO/login.aspx")
        ' The login form takes the month as the first of the current month.
        Dim ym As Date = New Date(Today.Year, Today.Month, 1)
        ' Posting TCD, HCD and 年月 to the KLKYO login form must hand over to TMENU.
        Dim html As String = web.PostBack("ログイン", New Dictionary(Of String, String) From {
            {"TCD", "5"}, {"HCD", "1"}, {"年月", ym.ToString("yyyy/MM/dd")}})
        Assert.Contains("/BRINOVAN/TMENU.aspx", web.Url)
        Assert.Contains("秋田県", html)
        Assert.Contains("秋田市", html)
        ' The month is shown in the Reiwa era, with the month number unpadded.
        Assert.Contains("令和", html)
        Assert.Contains(ym.Month & "月", html)
        ' HCD 1 has insured counts set, so the warning is absent; HCD 3 below lacks them and shows
        ' it.
        Assert.DoesNotContain("被保険者数等設定を実行", html)
    End Sub

    <Fact>
    Public Sub 被保険者数の無い保険者では注意を示す()
        Dim web As New WebSession
        web.SignIn(WebSession.KlParam(3))
        Dim html As String = web.GetPage("/BRINOVAN/TMENU.aspx")
        Assert.Contains("横手市", html)
        Assert.Contains("被保険者数等設定を実行", html)
    End Sub

    <Fact>
    Public Sub クッキーもセッションも無いとサインイン画面へ戻す()
        Dim web As New WebSession
        web.GetPage("/BRINOVAN/TMENU.aspx")
        Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
    End Sub

    <Fact>
    Public Sub 終了はクッキーを返してKLMENUへ戻す()
        Dim web As New WebSession
        web.SignIn(WebSession.KlParam(1))
        web.GetPage("/BRINOVAN/TMENU.aspx")
        ' 終了 redirects to KLMENU.
        Dim html As String = web.PostBack("終了")
        Assert.Contains("/KLKYO/KLMENU.aspx", web.Url)
        ' The returned page carries the same KlParam string used to sign in, handing the
        ' parameters back.
        Assert.Contains(WebSession.KlParam(1), html)
    End Sub

End Class
