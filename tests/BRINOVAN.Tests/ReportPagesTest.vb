
''' <summary>
''' PDF を返す帳票ページ（印・印0/印1・月印）：セッションの保険者・月の数字を問い合わせ、
''' ReportViewer の代わり（stubs/Microsoft.Reporting.WebForms）で PDF にして返すこと。
''' 数字は db/32_reports.sql の保険者 05-002（能代市）、DIV 1 の行。
''' </summary>
Public Class ReportPagesTest

    ''' <summary>
    ''' Signs in with the KlParam for the given HCD and loads TMENU, so report pages requested
    ''' afterwards find a session.
    ''' </summary>
    Private Shared Function SignedIn(ByVal hcd As Integer) As WebSession
        Dim web As New WebSession
        web.SignIn(WebSession.KlParam(hcd))
        web.GetPage("/BRINOVAN/TMENU.aspx")
        Return web
    End Function

    ''' <summary>
    ''' The 印0 and 印1 variants expect the same figure as their base page, so all three read the same
    ''' month's row.
    ''' </summary>
    <Theory>
    <InlineData("徴収金印", "770011")>
    <InlineData("保険給付印", "551234")>
    <InlineData("療養費印", "432100")>
    <InlineData("移送費印", "76500")>
    <InlineData("食事差額印", "65400")>
    <InlineData("高額療養印", "987600")>
    <InlineData("高介合算印", "543200")>
    <InlineData("療養費印0", "432100")>
    <InlineData("療養費印1", "432100")>
    <InlineData("移送費印0", "76500")>
    <InlineData("移送費印1", "76500")>
    Public Sub 印ページは当月の数字をPDFで返す(ByVal page As String, ByVal figure As String)
        ' GetPdf returns the extracted text. The page name must appear as the report name along
        ' with the figure and the 保険者 name.
        Dim text As String = SignedIn(2).GetPdf(page & ".aspx")
        Assert.Contains(page, text)
        Assert.Contains(figure, text)
        Assert.Contains("能代市", text)
    End Sub

    ''' <summary>集計MENU で表と内訳を選び、印刷ボタンの開く月印ページの PDF を受け取る。</summary>
    <Theory>
    <InlineData(0, -1, "保険給付月印", "1110000")>
    <InlineData(1, -1, "食事差額月印", "61700")>
    <InlineData(1, 1, "食事差額月印減", "4100")>
    <InlineData(2, -1, "療養費月印", "318600")>
    <InlineData(2, 1, "療養費月印納", "271800")>
    <InlineData(3, -1, "移送費月印", "38200")>
    <InlineData(3, 1, "移送費月印納", "36900")>
    <InlineData(4, 1, "高額療養月印", "815300")>
    <InlineData(6, 1, "高介合算月印", "629100")>
    Public Sub 月印ページは集計した月の数字をPDFで返す(ByVal table As Integer, ByVal group As Integer, ByVal page As String, ByVal figure As String)
        Dim web As New WebSession
        ' Opens 集計MENU through TMENU for HCD 2.
        web.OpenFromTMENU(2, "集計", "集計MENU.aspx")
        web.ChooseOnSelectionScreen(1, "選択ボタン1")
        ' Table 0 is the default selection, so no radio is clicked; otherwise the radio named
        ' 集計表选择 plus the number is chosen.
        If table <> 0 Then web.SelectRadio("集計表選択", "集計表選択" & table)
        ' A group of -1 skips the second and third selection screens. With group 1, the 減 or 納
        ' variant of the page is expected.
        If group >= 0 Then
            web.ChooseOnSelectionScreen(group, "選択ボタン2")
            web.ChooseOnSelectionScreen(0, "選択ボタン3")
        End If
        web.PostBack("印刷ボタン")
        ' FirstOrDefault yields Nothing when no window opened, which fails the comparison.
        Assert.Equal(page & ".aspx", WebSession.Opened(web.Html).FirstOrDefault())
        Dim text As String = web.GetPdf(page & ".aspx")
        Assert.Contains(page, text)
        Assert.Contains(figure, text)
    End Sub

    <Fact>
    Public Sub セッションが無いと帳票ページはサインイン画面へ戻す()
        ' A new WebSession per page ensures no cookie from an earlier request carries over.
        For Each page As String In {"徴収金印.aspx", "療養費印0.aspx", "保険給付月印.aspx", "電算集計表印.aspx"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & page)
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
