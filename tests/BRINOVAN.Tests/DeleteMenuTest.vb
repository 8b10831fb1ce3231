Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' 削除メニュー（削除MENU.aspx）：地単月報データの削除。データは db/33_annual.sql の保険者
''' 05-002（能代市）の 24・25・26 か月前の月報と、24 か月前の月の年度とその前年度の退職振替。
''' 古い月で開く（サインインの年月を 24 か月前にする）ので、ほかの部分の今年度の行には触れない。
''' </summary>
Public Class DeleteMenuTest

    ''' <summary>
    ''' Ids of the nine checkboxes; tests post each one as "on", the way a browser sends a checked
    ''' box. The first eight select months, and CHK_11 opens the yearly range.
    ''' </summary>
    Private Shared ReadOnly 様式 As String() = {"CHK_01", "CHK_02", "CHK_03", "CHK_04", "CHK_05", "CHK_06", "CHK_07", "CHK_08", "CHK_11"}

    ''' <summary>削除メニューが月の範囲で消す月報の表（CHK_01 … CHK_08）。</summary>
    Private Shared ReadOnly 月報 As String() = {"TFPDDATA", "徴収金", "保険給付", "食事差額", "秋田療養費", "秋田移送費", "高額療養", "高介合算"}

    ''' <summary>作業年月（24 か月前の月）。</summary>
    Private Shared ReadOnly 年月 As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-24)

    ''' <summary>TMENU と同じ年度（1-5 月は前年）。</summary>
    Private Shared ReadOnly 年度 As String = 年月.AddMonths(-5).Year.ToString

    ''' <summary>
    ''' Puts 年月 into the comma-separated sign-in string as the working date and April 1 of 年度 after
    ''' it. It then loads TMENU so that the next PostBack acts on that menu. For example, 年月
    ''' 2023-03-01 gives 年度 2022 (2023-03 minus 5 months is 2022-10), so the string carries
    ''' 2023/03/01 and 2022/04/01.
    ''' </summary>
    Private Shared Function SignIn(ByVal web As WebSession) As WebSession
        web.SignIn("user01,5,2," & 年月.ToString("yyyy/MM/dd") & "," & 年度 & "/04/01,1,05,0,1")
        web.GetPage("/BRINOVAN/TMENU.aspx")
        Return web
    End Function

    ''' <summary>
    ''' Each call starts a fresh session, so tests share no page state. Arrive asserts that the 削除
    ''' button really landed on the delete menu.
    ''' </summary>
    Private Shared Function OpenMenu() As WebSession
        Dim web As WebSession = SignIn(New WebSession)
        web.PostBack("削除")
        web.Arrive("削除MENU.aspx")
        Return web
    End Function

    ''' <summary>
    ''' Matches only when the id attribute comes before checked in the same tag, since [^&gt;]*
    ''' cannot cross into the next tag. The id is put into the pattern raw.
    ''' </summary>
    Private Shared Function Checked(ByVal html As String, ByVal id As String) As Boolean
        Return Regex.IsMatch(html, "<input id=""" & id & """[^>]*checked=""checked""")
    End Function

    Private Shared Function Count(ByVal sql As String) As Integer
        Return CInt(WebSession.Scalar(sql))
    End Function

    ''' <summary>保険者 05-002 の、作業年月から back か月前の月の行数。</summary>
    Private Shared Function MonthRows(ByVal table As String, ByVal back As Integer) As Integer
        ' TUKI is compared as a first-of-month date. With 年月 2023-03-01 and back 1, the query
        ' looks for '2023-02-01'.
        Return Count("select count(*) from " & table & " where TCD = 5 and HCD = 2 and TUKI = '" & 年月.AddMonths(-back).ToString("yyyy-MM-dd") & "'")
    End Function

    ''' <summary>保険者 05-002 の、作業年月の年度から back 年前の退職振替の行数。</summary>
    Private Shared Function YearRows(ByVal back As Integer) As Integer
        ' NENDO is stored as January 1 of the fiscal year. With 年度 2022 and back 1, the query
        ' looks for '2021-01-01'.
        Return Count("select count(*) from 退職振替 where TCD = 5 and HCD = 2 and NENDO = '" & (CInt(年度) - back) & "-01-01'")
    End Function

    <Fact>
    Public Sub 削除で削除メニューが保険者と作業月を示しヘルプは隠して開く()
        Dim html As String = OpenMenu().Html
        Assert.Contains(">能代市<", html)
        Assert.Contains(">秋田県<", html)
        ' By default, both ends of the month range show the working month.
        Assert.Contains("value=""" & 年月.ToString("yyyy/MM") & """ name=""SYM""", html)
        Assert.Contains("value=""" & 年月.ToString("yyyy/MM") & """ name=""EYM""", html)
        Assert.DoesNotContain("name=""ヘルプ""", html)
        Assert.Contains("選択されている、地単データの削除を行います。よろしいですか？", html)
    End Sub

    <Fact>
    Public Sub 月全選択は全様式を選び年度を入れ月全解除は全部外す()
        Dim web As WebSession = OpenMenu()
        Dim html As String = web.PostBack("月全選択ボタン")
        For Each id As String In 様式 : Assert.True(Checked(html, id), id) : Next
        Assert.Contains("value=""" & 年度 & """ name=""SYY""", html)
        Assert.Contains("value=""" & 年度 & """ name=""EYY""", html)
        ' 選ばれたチェックボックスはブラウザと同じく "on" で送る
        html = web.PostBack("月全解除ボタン", 様式.ToDictionary(Function(id) id, Function(id) "on"))
        For Each id As String In 様式 : Assert.False(Checked(html, id), id) : Next
        ' Clearing the selection makes the year box read-only again.
        Assert.Contains("<input type=""text"" readonly=""ReadOnly"" name=""SYY""", html)
    End Sub

    <Fact>
    Public Sub 年度の様式を選ぶと年度の範囲を入れられる()
        Dim web As WebSession = OpenMenu()
        Dim html As String = web.SetCheckBox("CHK_11", True)
        Assert.True(Checked(html, "CHK_11"))
        Assert.Contains("<input type=""text"" value=""" & 年度 & """ name=""SYY""", html)
        Assert.Contains("<input type=""text"" value=""" & 年度 & """ name=""EYY""", html)
    End Sub

    <Fact>
    Public Sub 削除の実行は選んだ月の月報と年度の退職振替を消しほかは残す()
        ' 年次メニューを開くと、その年度の退職振替の有無が地単有無表（DIV 2）に入る
        Dim annual As WebSession = SignIn(New WebSession)
        ' The flag is checked before the delete, so its later zero can only come from the delete.
        Assert.Matches("id=""有無02""[^>]*>有<", annual.PostBack("年次"))
        Dim flags As String = "from 地単有無表 where TCD = 5 and HCD = 2 and DIV = 2 and NENDO = '" & 年度 & "-01-01'"
        Assert.Equal(1, Count("select FLG0302 " & flags))
        ' Precondition: each monthly table has exactly one row for the previous month, so the
        ' zeros counted after the delete are meaningful.
        For Each t As String In 月報 : Assert.Equal(1, MonthRows(t, 1)) : Next

        Dim web As WebSession = OpenMenu()
        web.PostBack("月全選択ボタン")
        Dim values As Dictionary(Of String, String) = 様式.ToDictionary(Function(id) id, Function(id) "on")
        ' The range covers the previous month through the working month, so the row two months
        ' back sits just outside it and must survive.
        values("SYM") = 年月.AddMonths(-1).ToString("yyyy/MM")
        values("EYM") = 年月.ToString("yyyy/MM")
        Dim html As String = web.PostBack("地単月報データ削除処理の実行", values)
        Assert.Equal("削除完了\n選択された様式を削除しました。", WebSession.Alerts(html))
        For Each t As String In 月報
            Assert.True(MonthRows(t, 0) = 0, t & " 作業月")
            Assert.True(MonthRows(t, 1) = 0, t & " 前月")
            Assert.True(MonthRows(t, 2) = 1, t & " 前々月")
        Next
        ' Only the working year's 退職振替 goes; the year before stays, and the DIV 2 flag and total
        ' drop to zero.
        Assert.Equal(0, YearRows(0))
        Assert.Equal(1, YearRows(1))
        Assert.Equal(0, Count("select FLG0302 " & flags))
        Assert.Equal(0, Count("select TOTAL03 " & flags))
    End Sub

    <Fact>
    Public Sub 様式を選ばずに実行すると選ぶよう求める()
        ' No checkbox is sent at all.
        Dim html As String = OpenMenu().PostBack("地単月報データ削除処理の実行")
        Assert.Equal("削除条件設定エラー\n削除する様式を選択して下さい。", WebSession.Alerts(html))
    End Sub

    <Fact>
    Public Sub 終わりの月が始めより前なら条件を求め何も消さない()
        ' EYM lies two months before SYM. The untouched row two months back shows that nothing was
        ' deleted.
        Dim html As String = OpenMenu().PostBack("地単月報データ削除処理の実行", New Dictionary(Of String, String) From {
            {"CHK_01", "on"}, {"SYM", 年月.ToString("yyyy/MM")}, {"EYM", 年月.AddMonths(-2).ToString("yyyy/MM")}})
        Assert.Equal("削除条件設定エラー\n削除条件を全て指定して下さい。", WebSession.Alerts(html))
        Assert.Equal(1, MonthRows("TFPDDATA", 2))
    End Sub

    <Fact>
    Public Sub 前ゼロの無い月でも正しい範囲なら削除する()
        ' Months without a leading zero are sent. The range lies far from the seeded months, so
        ' only the alert is checked.
        Dim html As String = OpenMenu().PostBack("地単月報データ削除処理の実行", New Dictionary(Of String, String) From {
            {"CHK_01", "on"}, {"SYM", "2001/9"}, {"EYM", "2001/10"}})
        Assert.Equal("削除完了\n選択された様式を削除しました。", WebSession.Alerts(html))
    End Sub

    <Fact>
    Public Sub 終了はTMENUへ戻す()
        Dim web As WebSession = OpenMenu()
        web.PostBack("終了")
        Assert.EndsWith("/BRINOVAN/TMENU.aspx", web.Url)
    End Sub

End Class
