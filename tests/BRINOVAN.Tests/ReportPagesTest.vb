Imports System.Diagnostics
Imports System.Text.RegularExpressions

''' <summary>
''' PDF を返す帳票ページ（印・印0/印1・月印）：セッションの保険者・月の数字を問い合わせ、
''' ReportViewer の代わり（stubs/Microsoft.Reporting.WebForms）で PDF にして返すこと。
''' 数字は db/32_reports.sql の保険者 05-002（能代市）、DIV 1 の行。
''' </summary>
Public Class ReportPagesTest

    ''' <summary>PDF の本文（pdftotext）。</summary>
    Friend Shared Function PdfText(ByVal pdf As Byte()) As String
        Dim psi As New ProcessStartInfo("pdftotext", "- -") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Encoding.UTF8}
        Using p As Process = Process.Start(psi)
            p.StandardInput.BaseStream.Write(pdf, 0, pdf.Length)
            p.StandardInput.Close()
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>ページを開き、PDF が返ったことを確かめてその本文を返す。</summary>
    Friend Shared Function GetPdf(ByVal web As WebSession, ByVal page As String) As String
        web.GetPage("/BRINOVAN/" & page)
        Assert.Equal(200, web.Status)
        Assert.Equal("application/pdf", web.ContentType.ToLower)
        Return PdfText(web.Body)
    End Function

    Private Shared Function SignedIn(ByVal hcd As Integer) As WebSession
        Dim web As New WebSession
        web.SignIn(TMENUTest.KlParam(hcd))
        web.GetPage("/BRINOVAN/TMENU.aspx")
        Return web
    End Function

    <Theory>
    <InlineData("徴収金印", "770011")>
    <InlineData("保険給付印", "551234")>
    <InlineData("療養費印", "432100")>
    <InlineData("移送費印", "76500")>
    <InlineData("食事差額印", "65400")>
    <InlineData("高額療養印", "987600")>
    <InlineData("高介合算印", "543200")>
    Public Sub 印ページは当月の数字をPDFで返す(ByVal page As String, ByVal figure As String)
        Dim text As String = GetPdf(SignedIn(2), page & ".aspx")
        Assert.Contains(page, text)
        Assert.Contains(figure, text)
        Assert.Contains("能代市", text)
    End Sub

    <Theory>
    <InlineData("療養費印0", "432100")>
    <InlineData("療養費印1", "432100")>
    <InlineData("移送費印0", "76500")>
    <InlineData("移送費印1", "76500")>
    Public Sub 印0と印1のページも当月の数字をPDFで返す(ByVal page As String, ByVal figure As String)
        Dim text As String = GetPdf(SignedIn(2), page & ".aspx")
        Assert.Contains(page, text)
        Assert.Contains(figure, text)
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
        Dim web As WebSession = AggregationMenuTest.OpenMenu(2)
        AggregationMenuTest.Pick(web, "選択ボタン1", 1)
        If table <> 0 Then AggregationMenuTest.ChooseTable(web, table)
        If group >= 0 Then
            AggregationMenuTest.Pick(web, "選択ボタン2", group)
            AggregationMenuTest.Pick(web, "選択ボタン3", 0)
        End If
        web.PostBack("印刷ボタン")
        Assert.Equal(page & ".aspx", AggregationMenuTest.Opened(web))
        Dim text As String = GetPdf(web, page & ".aspx")
        Assert.Contains(page, text)
        Assert.Contains(figure, text)
    End Sub

    <Fact>
    Public Sub セッションが無いと帳票ページはサインイン画面へ戻す()
        For Each page As String In {"徴収金印.aspx", "療養費印0.aspx", "保険給付月印.aspx", "電算集計表印.aspx"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & page)
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
