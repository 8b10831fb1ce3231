Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' 月次の入力画面（徴収金画、保険給付画、療養費画、移送費画、食事差額画、高額療養画、高介合算画）：
''' 月次メニュー（TGMENU.aspx）で「処理1」を選び分類のボタンを押して開き、登録ボタンで検査・保存し、
''' 戻るボタンで TGMENU へ戻る。保険者 05-001 の今月の行を使い、各テストは触った表の行を元に戻す。
''' </summary>
Public Class InputScreensTest

    ''' <summary>TMENU → 月次 → 処理1 → 分類のボタンで入力画面を開く。</summary>
    Private Shared Function OpenScreen(ByVal button As String, ByVal page As String) As WebSession
        ' Each call makes a new session, so a reopened screen shows what the database holds, not
        ' what the previous session's form held.
        Dim web As New WebSession
        web.OpenFromTMENU(1, "月次", "TGMENU.aspx")
        web.SelectRadio("処理", "処理1")
        web.PostBack(button)
        web.Arrive(page)
        Return web
    End Function

    ''' <summary>画面のテキストボックスの値。</summary>
    Private Shared Function Box(ByVal html As String, ByVal id As String) As String
        ' \s before id lets the id attribute sit anywhere in the tag. A tag without a value
        ' attribute yields "". The value is HTML-decoded, so formatted numbers such as "1,234"
        ' come back as shown.
        Dim tag As String = Regex.Match(html, "<input[^>]*\sid=""" & id & """[^>]*>").Value
        Assert.False(tag = "", id & " が画面に無い")
        Return WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Limits rows to the first day of the current month for insurer 5/1. Row, Rest and Keep all
    ''' share it, so the snapshot covers exactly the rows the tests read and change.
    ''' </summary>
    Private Const ThisMonth As String = "TUKI = date_trunc('month', current_date)::date and TCD = 5 and HCD = 1"

    ''' <summary>表 table の保険者 05-001・今月・区分 div の行（無ければ Nothing）。</summary>
    Private Shared Function Row(ByVal table As String, ByVal div As Integer) As DataRow
        ' Only the first matching row is returned; callers expect at most one row per DIV.
        Dim t As DataTable = WebSession.Query("select * from " & table & " where " & ThisMonth & " and DIV = " & div)
        Return If(t.Rows.Count = 0, Nothing, t.Rows(0))
    End Function

    ''' <summary>全体分の列 col から 70一〜未就（DIV 2-4）の計を引いた額。</summary>
    Private Shared Function Rest(ByVal table As String, ByVal col As String) As Decimal
        ' DIV 0 counts as plus and DIV 2-4 as minus, and coalesce gives 0 when there are no rows.
        ' For example, a DIV 0 amount of 345,000 with 45,000 across DIV 2-4 gives 300,000.
        Return CDec(WebSession.Query("select coalesce(sum(case when DIV = 0 then " & col & " else -" & col & " end), 0) from " & table &
                          " where " & ThisMonth & " and DIV in (0, 2, 3, 4)").Rows(0)(0))
    End Function

    ''' <summary>保険者 05-001 の今月の行を覚えておき、テストの後でその通りに戻す。</summary>
    Private Class Keep
        Implements IDisposable
        ''' <summary>
        ''' Pairs each table name with a copy of its current-month rows, taken when the object is
        ''' built.
        ''' </summary>
        Private ReadOnly _saved As New List(Of KeyValuePair(Of String, DataTable))

        ''' <summary>
        ''' Must be constructed before the test changes anything, because the snapshot is read here
        ''' and not later.
        ''' </summary>
        Public Sub New(ParamArray tables As String())
            For Each t As String In tables
                _saved.Add(New KeyValuePair(Of String, DataTable)(t, WebSession.Query("select * from " & t & " where " & ThisMonth)))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Uses its own ODBC connection. For each table it deletes every current-month row,
            ' then re-inserts the snapshot. Rows the test added, including ones a screen creates
            ' on opening, therefore vanish, and changed rows get their old values back.
            Using cn As New OdbcConnection("DSN=kokuho;UID=kokuho;PWD=kokuho")
                cn.Open()
                For Each kv In _saved
                    Using del As New OdbcCommand("delete from " & kv.Key & " where " & ThisMonth, cn)
                        del.ExecuteNonQuery()
                    End Using
                    ' Column names come from the snapshot itself, so the insert's column list and
                    ' its positional ? parameters stay in the same order.
                    Dim cols As List(Of String) = kv.Value.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList()
                    For Each r As DataRow In kv.Value.Rows
                        Using ins As New OdbcCommand("insert into " & kv.Key & " (" & String.Join(",", cols) & ") values (" &
                                                     String.Join(",", cols.Select(Function(c) "?")) & ")", cn)
                            For Each c As String In cols
                                ins.Parameters.AddWithValue(c, r(c))
                            Next
                            ins.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Using
        End Sub
    End Class

    <Fact>
    Public Sub 徴収金画は登録で合計を計算して保存し開き直すと示し戻るでTGMENUへ()
        Using New Keep("徴収金")
            Dim web As WebSession = OpenScreen("徴収01", "徴収金画.aspx")
            ' Cell21 is sent in full-width digits and is stored as 34. The sums are Cell51 = 1200
            ' + 34 = 1234 and Cell52 = 1000 + 56 = 1056.
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
                {"Cell11", "1200"}, {"Cell21", "３４"}, {"Cell12", "1000"}, {"Cell42", "56"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("1,234", Box(html, "Cell51"))
            Assert.Equal("1,056", Box(html, "Cell52"))
            Dim r As DataRow = Row("徴収金", 1)
            Assert.Equal(1200D, CDec(r("T11")))
            Assert.Equal(34D, CDec(r("T21")))
            Assert.Equal(1234D, CDec(r("T51")))
            Assert.Equal(1056D, CDec(r("T52")))
            Assert.NotEqual("", CStr(r("UPDCHK")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            ' Reopening in a new session shows the stored values, formatted with thousands
            ' separators.
            html = OpenScreen("徴収01", "徴収金画.aspx").Html
            Assert.Equal("1,200", Box(html, "Cell11"))
            Assert.Equal("1,234", Box(html, "Cell51"))
        End Using
    End Sub

    <Fact>
    Public Sub 徴収金画は登録せずに戻ると開いたときに作った行を消す()
        Using New Keep("徴収金")
            ' The DIV 1 row is removed first, so the screen must create it on opening; Keep puts
            ' the original back afterwards.
            WebSession.Execute("delete from 徴収金 where " & ThisMonth & " and DIV = 1")
            Dim web As WebSession = OpenScreen("徴収01", "徴収金画.aspx")
            Assert.NotNull(Row("徴収金", 1))
            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Null(Row("徴収金", 1))
        End Using
    End Sub

    <Fact>
    Public Sub 徴収金画は他の利用者が先に登録した行を上書きしない()
        Using New Keep("徴収金")
            ' Both sessions open the screen before either one saves. The first save of 500
            ' succeeds, the second save of 700 is refused, and the stored value stays 500.
            Dim first As WebSession = OpenScreen("徴収01", "徴収金画.aspx")
            Dim second As WebSession = OpenScreen("徴収01", "徴収金画.aspx")
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(first.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Cell11", "500"}})))
            Dim html As String = second.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Cell11", "700"}})
            Assert.Contains("他のユーザが処理しました。メニューに戻ってください。", WebSession.Alerts(html))
            Assert.Equal(500D, CDec(Row("徴収金", 1)("T11")))
        End Using
    End Sub

    <Fact>
    Public Sub 保険給付画は全体分に一般から未就までの合計を示し登録ボタンを出さない()
        Using New Keep("保険給付")
            Using cn As New OdbcConnection("DSN=kokuho;UID=kokuho;PWD=kokuho")
                cn.Open()
                ' Adds DIV 1 and DIV 2 rows as DIV, T11, T12. NENDO is January 1 of the year of
                ' the date five months ago, the same fiscal-year rule the menus use.
                For Each f In {New Integer() {1, 21, 630000}, New Integer() {2, 9, 270000}}
                    Using ins As New OdbcCommand("insert into 保険給付 (NENDO, TUKI, TCD, HCD, DIV, T11, T12, CDATE) values " &
                                                 "(date_trunc('year', current_date - interval '5 months')::date, date_trunc('month', current_date)::date, 5, 1, ?, ?, ?, current_date)", cn)
                        ins.Parameters.AddWithValue("DIV", f(0))
                        ins.Parameters.AddWithValue("T11", f(1))
                        ins.Parameters.AddWithValue("T12", f(2))
                        ins.ExecuteNonQuery()
                    End Using
                Next
            End Using
            ' Expected totals are read from the database over DIV 1-4, so any rows already seeded
            ' are counted along with the two inserted here.
            Dim sums As DataRow = WebSession.Query("select sum(T11), sum(T12) from 保険給付 where " & ThisMonth & " and DIV between 1 and 4").Rows(0)

            Dim web As WebSession = OpenScreen("CTableButton00", "保険給付画.aspx")
            Assert.Equal(CDec(sums(0)).ToString("#,0"), Box(web.Html, "InputRow1Col1"))
            Assert.Equal(CDec(sums(1)).ToString("#,0"), Box(web.Html, "InputRow1Col2"))
            ' Opening the screen also writes the DIV 1-4 total into the DIV 0 row's T12.
            Assert.Equal(CDec(sums(1)), CDec(Row("保険給付", 0)("T12")))
            Assert.DoesNotContain("登録ボタン", web.Html)

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
        End Using
    End Sub

    <Fact>
    Public Sub 食事差額画は登録で列の計を計算して保存し開き直すと示す()
        Using New Keep("食事差額")
            Dim web As WebSession = OpenScreen("食事01", "食事差額画.aspx")
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"T11", "5"}, {"T12", "3000"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Dim r As DataRow = Row("食事差額", 1)
            Assert.Equal(5D, CDec(r("T11")))
            Assert.Equal(3000D, CDec(r("T12")))
            Dim col1 As Decimal = 0, col2 As Decimal = 0
            For i As Integer = 1 To 10
                col1 += CDec(r("T" & i & "1")) : col2 += CDec(r("T" & i & "2"))
            Next
            Assert.Equal(col1, CDec(r("T111")))
            Assert.Equal(col2, CDec(r("T112")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Equal("3,000", Box(OpenScreen("食事01", "食事差額画.aspx").Html, "T12"))
        End Using
    End Sub

    <Fact>
    Public Sub 療養費画は登録で差引額を計算して保存する()
        Using New Keep("秋田療養費")
            Dim web As WebSession = OpenScreen("療養02", "療養費画.aspx")
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
                {"RK71", "4"}, {"RK72", "5000"}, {"RK73", "1500"}, {"RK74", "500"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("3,000", Box(html, "RK75"))
            Dim r As DataRow = Row("秋田療養費", 2)
            Assert.Equal(4D, CDec(r("RK71")))
            Assert.Equal(5000D, CDec(r("RK72")))
            Assert.Equal(3000D, CDec(r("RK75")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Equal("5,000", Box(OpenScreen("療養02", "療養費画.aspx").Html, "RK72"))
        End Using
    End Sub

    <Fact>
    Public Sub 療養費画の全体分は内訳から計を計算し0073と0301が違うと注意を示す()
        Using New Keep("秋田療養費")
            Dim web As WebSession = OpenScreen("療養00", "療養費画.aspx")
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
                {"KeyRow1Col2Box", "5000"}, {"KeyRow1Col3Box", "1500"}, {"RK62", "700"}, {"InputBox301", "0"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("5,700", Box(html, "RK72"))
            Assert.Equal("1,500", Box(html, "RK73"))
            Assert.Contains("★ #0073 と #0301 が一致しておりません。", html)
            Dim r As DataRow = Row("秋田療養費", 0)
            Assert.Equal(5700D, CDec(r("RK72")))
            Assert.Equal(1500D, CDec(r("RK73")))

            html = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"InputBox301", "1,500"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.DoesNotContain("★ #0073 と #0301 が一致しておりません。", html)
            Assert.Equal(1500D, CDec(Row("秋田療養費", 0)("RK301")))
        End Using
    End Sub

    <Fact>
    Public Sub 移送費画は登録で差引額を計算して保存する()
        Using New Keep("秋田移送費")
            Dim web As WebSession = OpenScreen("移送02", "移送費画.aspx")
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {
                {"IK11", "2"}, {"IK12", "7000"}, {"IK13", "2000"}, {"IK14", "1000"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("4,000", Box(html, "IK15"))
            Dim r As DataRow = Row("秋田移送費", 2)
            Assert.Equal(2D, CDec(r("IK11")))
            Assert.Equal(7000D, CDec(r("IK12")))
            Assert.Equal(4000D, CDec(r("IK15")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Equal("7,000", Box(OpenScreen("移送02", "移送費画.aspx").Html, "IK12"))
        End Using
    End Sub

    <Fact>
    Public Sub 一般分の療養費画と移送費画は見るだけで登録ボタンを出さない()
        Using New Keep("秋田療養費", "秋田移送費")
            ' The DIV 1 screens open without a register button, so nothing can be saved there.
            Assert.DoesNotContain("登録ボタン", OpenScreen("療養01", "療養費画.aspx").Html)
            Assert.DoesNotContain("登録ボタン", OpenScreen("移送01", "移送費画.aspx").Html)
        End Using
    End Sub

    <Fact>
    Public Sub 高額療養画は全体分から一般分を示し登録で差引を計算して保存する()
        Using New Keep("高額療養")
            ' 一般分の 1 行目は全体分（db/31_screens.sql：T12 345,000・T13 120,000）から 70一〜未就を引いたもの
            Dim t12 As Decimal = Rest("高額療養", "T12"), t13 As Decimal = Rest("高額療養", "T13")
            Assert.NotEqual(0D, t12)
            Dim web As WebSession = OpenScreen("高額01", "高額療養画.aspx")
            ' Group1Value2 shows Rest of T12, and Group1Value1 shows that amount less Rest of T13.
            Assert.Equal(t12.ToString("#,0"), Box(web.Html, "Group1Value2"))
            Assert.Equal((t12 - t13).ToString("#,0"), Box(web.Html, "Group1Value1"))
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Group2Value2", "9000"}, {"Group2Value3", "2500"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            ' Row 2 difference: 9000 - 2500 = 6500, stored in T21 alongside T22 and T23.
            Assert.Equal("6,500", Box(html, "Group2Value1"))
            Dim r As DataRow = Row("高額療養", 1)
            Assert.Equal(6500D, CDec(r("T21")))
            Assert.Equal(9000D, CDec(r("T22")))
            Assert.Equal(2500D, CDec(r("T23")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Equal("9,000", Box(OpenScreen("高額01", "高額療養画.aspx").Html, "Group2Value2"))
        End Using
    End Sub

    <Fact>
    Public Sub 高介合算画はログインの都道府県の行を示し登録で差引を計算して保存する()
        Using New Keep("高介合算")
            ' 一般分の 1 行目は全体分（db/31_screens.sql：T12 56,000・T13 21,000）から 70一〜未就を引いたもの
            Dim t12 As Decimal = Rest("高介合算", "T12"), t13 As Decimal = Rest("高介合算", "T13")
            Assert.NotEqual(0D, t12)
            Dim web As WebSession = OpenScreen("介護01", "高介合算画.aspx")
            ' The same layout as 高額療養画: Block1Input2 is Rest of T12, and Block1Input1 subtracts
            ' Rest of T13 from it.
            Assert.Equal(t12.ToString("#,0"), Box(web.Html, "Block1Input2"))
            Assert.Equal((t12 - t13).ToString("#,0"), Box(web.Html, "Block1Input1"))
            Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{"Block2Input2", "9000"}, {"Block2Input3", "2500"}})
            Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
            Assert.Equal("6,500", Box(html, "Block2Input1"))
            Dim r As DataRow = Row("高介合算", 1)
            Assert.Equal(6500D, CDec(r("T21")))
            Assert.Equal(9000D, CDec(r("T22")))

            web.PostBack("戻るボタン")
            Assert.EndsWith("/BRINOVAN/TGMENU.aspx", web.Url)
            Assert.Equal("9,000", Box(OpenScreen("介護01", "高介合算画.aspx").Html, "Block2Input2"))
        End Using
    End Sub

    <Fact>
    Public Sub 数字でない入力は入力内容の確認を求め保存しない()
        ' 画面の分類ボタン、ページ、入力欄、表、列、区分
        Dim cases As String()() = {
            New String() {"徴収01", "徴収金画.aspx", "Cell11", "徴収金", "T11", "1"},
            New String() {"食事01", "食事差額画.aspx", "T11", "食事差額", "T11", "1"},
            New String() {"療養02", "療養費画.aspx", "RK72", "秋田療養費", "RK72", "2"},
            New String() {"移送02", "移送費画.aspx", "IK12", "秋田移送費", "IK12", "2"},
            New String() {"高額01", "高額療養画.aspx", "Group2Value2", "高額療養", "T22", "1"},
            New String() {"介護01", "高介合算画.aspx", "Block2Input2", "高介合算", "T22", "1"}}
        Using New Keep(cases.Select(Function(c) c(3)).ToArray())
            For Each c As String() In cases
                Dim web As WebSession = OpenScreen(c(0), c(1))
                ' The current value is read after the screen opens, because opening may create the
                ' row; before that, Row could return Nothing and the column read would throw.
                Dim before As Decimal = CDec(Row(c(3), CInt(c(5)))(c(4)))
                Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{c(2), "12a"}})
                Assert.Contains("入力内容を確認して下さい。", WebSession.Alerts(html))
                Assert.DoesNotContain("入力したデータを登録しました。", WebSession.Alerts(html))
                ' The rejected box is shown as "0", and the stored column keeps its earlier value.
                Assert.Equal("0", Box(html, c(2)))
                Assert.Equal(before, CDec(Row(c(3), CInt(c(5)))(c(4))))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Decimalに収まらない額は入力内容の確認を求め保存しない()
        ' 画面の分類ボタン、ページ、入力欄
        Dim cases As String()() = {
            New String() {"徴収01", "徴収金画.aspx", "Cell11"},
            New String() {"高額01", "高額療養画.aspx", "Group2Value2"}}
        Using New Keep("徴収金", "高額療養")
            For Each c As String() In cases
                ' Thirty nines exceed Decimal's largest value of about 7.9 × 10^28, which has only
                ' 29 digits.
                Dim html As String = OpenScreen(c(0), c(1)).PostBack("登録ボタン", New Dictionary(Of String, String) From {{c(2), New String("9"c, 30)}})
                Assert.Contains("入力内容を確認して下さい。", WebSession.Alerts(html))
                Assert.Equal("0", Box(html, c(2)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub 円記号の付いた額は数字として登録する()
        ' 画面の分類ボタン、ページ、入力欄、表、列、区分
        Dim cases As String()() = {
            New String() {"徴収01", "徴収金画.aspx", "Cell11", "徴収金", "T11", "1"},
            New String() {"食事01", "食事差額画.aspx", "T11", "食事差額", "T11", "1"},
            New String() {"療養02", "療養費画.aspx", "RK72", "秋田療養費", "RK72", "2"},
            New String() {"移送02", "移送費画.aspx", "IK12", "秋田移送費", "IK12", "2"},
            New String() {"高額01", "高額療養画.aspx", "Group2Value2", "高額療養", "T22", "1"},
            New String() {"介護01", "高介合算画.aspx", "Block2Input2", "高介合算", "T22", "1"}}
        Using New Keep(cases.Select(Function(c) c(3)).ToArray())
            For Each c As String() In cases
                Dim web As WebSession = OpenScreen(c(0), c(1))
                ' A full-width yen sign and a comma are sent; the value is shown as "1,200" and
                ' stored as 1200.
                Dim html As String = web.PostBack("登録ボタン", New Dictionary(Of String, String) From {{c(2), "￥1,200"}})
                Assert.Contains("入力したデータを登録しました。", WebSession.Alerts(html))
                Assert.Equal("1,200", Box(html, c(2)))
                Assert.Equal(1200D, CDec(Row(c(3), CInt(c(5)))(c(4))))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub セッションが無いとサインイン画面へ戻す()
        ' Fresh sessions with no sign-in; each page must redirect to the login page in timeout
        ' mode.
        For Each page As String In {"徴収金画", "保険給付画", "療養費画", "移送費画", "食事差額画", "高額療養画", "高介合算画"}
            Dim web As New WebSession
            web.GetPage("/BRINOVAN/" & page & ".aspx")
            Assert.Contains("/KLKYO/login.aspx?mode=timeout", web.Url)
        Next
    End Sub

End Class
