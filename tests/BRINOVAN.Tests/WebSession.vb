Imports System.Text.RegularExpressions
Imports BRINOVAN

''' <summary>
''' ブラウザの代わりに、起動中のプログラム（nginx + fastcgi-mono-server4）へ
''' クッキーを保持して要求を送る。ポストバックは __VIEWSTATE 等の hidden 項目と
''' ボタンの name=value を送り返す。
''' </summary>
Public Class WebSession
    ''' <summary>
    ''' The two-argument If falls back to the local address only when the environment variable is
    ''' unset, which makes its value Nothing.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BRINOVAN_URL"), "http://127.0.0.1:8080")
    ''' <summary>klparam の値はカンマを含み CookieContainer が受け付けないため、クッキーは自分で持つ。</summary>
    Public ReadOnly Cookies As New Dictionary(Of String, String)
    ''' <summary>
    ''' Html is the last text response, and it counts as the current page. PostBack, PostFile and
    ''' FormAction rebuild the form from it.
    ''' </summary>
    Public Html As String = ""
    ''' <summary>
    ''' Url holds the address of the final hop after redirects, still percent-encoded.
    ''' </summary>
    Public Url As String = ""
    Public Status As Integer
    Public ContentType As String = ""
    ''' <summary>
    ''' Body holds the raw bytes of the last response, whatever its type, so PDFs can be checked.
    ''' </summary>
    Public Body As Byte()

    ''' <summary>KLKYO の代わり（stubs/KLKYO）で klparam クッキーを置いたのと同じ状態にする。</summary>
    Public Sub SignIn(Optional ByVal klparam As String = "user01,5,1,2024/06/01,2024/04/01,1,05,0,1")
        Cookies("klparam") = klparam
    End Sub

    Public Function GetPage(ByVal path As String) As String
        ' Passing Nothing as the data makes Send issue a GET.
        Return Send(BaseUrl & path, Nothing)
    End Function

    ''' <summary>直前のページのフォームを、指定の項目値とボタンで送り返す。</summary>
    Public Function PostBack(ByVal button As String, Optional ByVal values As Dictionary(Of String, String) = Nothing) As String
        ' Keys and values are percent-encoded as UTF-8, so Japanese button names such as 変更決定へ更新
        ' travel as %-escapes.
        Dim body As String = String.Join("&", FormFields(button, values).Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return Send(FormAction(), Encoding.UTF8.GetBytes(body), "application/x-www-form-urlencoded")
    End Function

    ''' <summary>直前のページのフォームを、指定の項目値・ボタンと 1 つのファイルと共に multipart/form-data で送る（ブラウザの FileUpload と同じ）。</summary>
    Public Function PostFile(ByVal button As String, ByVal values As Dictionary(Of String, String), ByVal fileField As String,
                             ByVal fileName As String, ByVal fileType As String, ByVal content As Byte()) As String
        ' The GUID in "N" format gives 32 hex digits, which makes the boundary unlikely to occur
        ' inside the file bytes.
        Dim boundary As String = "----brinovan" & Guid.NewGuid().ToString("N")
        Using body As New IO.MemoryStream
            ' The put helper appends the UTF-8 bytes of a string to the body stream.
            Dim put = Sub(s As String)
                          Dim b As Byte() = Encoding.UTF8.GetBytes(s)
                          body.Write(b, 0, b.Length)
                      End Sub
            For Each kv In FormFields(button, values)
                put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
            Next
            put("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf &
                "Content-Type: " & fileType & vbCrLf & vbCrLf)
            ' The file content is written raw, without any encoding, between its headers and the
            ' closing delimiter.
            body.Write(content, 0, content.Length)
            put(vbCrLf & "--" & boundary & "--" & vbCrLf)
            ' ToArray copies the bytes before the Using block disposes the stream.
            Return Send(FormAction(), body.ToArray(), "multipart/form-data; boundary=" & boundary)
        End Using
    End Function

    ''' <summary>フォームが送る項目：hidden 等の input、選ばれた select、指定の項目値（Nothing は送らない）とボタンの name=value。</summary>
    Private Function FormFields(ByVal button As String, ByVal values As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Every input tag in the current page is scanned. Attr reads only double-quoted
        ' attributes, so single-quoted or unquoted values are seen as "".
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim tag As String = m.Value
            Dim name As String = Attr(tag, "name")
            If name = "" Then Continue For
            Dim type As String = Attr(tag, "type").ToLower
            ' Submit and button inputs are skipped so that only the pressed button, added at the
            ' end, is sent. File inputs are sent only by PostFile.
            If type = "submit" OrElse type = "button" OrElse type = "file" Then Continue For
            ' Unchecked boxes and radios are left out, as a browser leaves them out. The word
            ' "checked" is searched anywhere in the tag.
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "checked", RegexOptions.IgnoreCase) Then Continue For
            fields(name) = WebUtility.HtmlDecode(Attr(tag, "value"))
            ' For example, <input type="checkbox" name="c" checked> with no value sends c=on.
            If (type = "checkbox" OrElse type = "radio") AndAlso fields(name) = "" Then fields(name) = "on"
        Next
        ' The select name must be double-quoted. The lazy .*? with Singleline spans lines but
        ' stops at the first </select>.
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' The two alternatives cover selected written before or after value. Only one group
            ' matches, so joining groups 1 and 2 yields the value. A select with no selected
            ' option is not sent.
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""|<option[^>]*value=""([^""]*)""[^>]*selected", RegexOptions.IgnoreCase)
            If sel.Success Then fields(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value & sel.Groups(2).Value)
        Next
        If values IsNot Nothing Then
            For Each kv In values
                ' A Nothing value removes the field, which is how SetCheckBox unchecks a box.
                If kv.Value Is Nothing Then fields.Remove(kv.Key) Else fields(kv.Key) = kv.Value
            Next
        End If
        ' An empty button adds no button field, which is used for __EVENTTARGET postbacks.
        ' Otherwise the same string is sent as both name and value.
        If button <> "" Then fields(button) = button
        Return fields
    End Function

    ''' <summary>直前のページのフォームの送り先。</summary>
    Private Function FormAction() As String
        ' Only the first form with an action is used. If none is found, the group is empty and
        ' resolving it against Url gives the current address.
        Dim form As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        ' HtmlDecode turns &amp; in the action back into &, and then the action is resolved
        ' relative to the page's own Url.
        Return New Uri(New Uri(Url), WebUtility.HtmlDecode(form.Groups(1).Value)).AbsoluteUri
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' The leading \s stops "name" from matching inside attributes such as data-name. The name
        ' is inserted into the regex unescaped.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    Private Function Send(ByVal target As String, ByVal data As Byte(), Optional ByVal requestType As String = Nothing) As String
        ' Hops 0 to 10 allow 11 requests in total before the loop gives up.
        For hop As Integer = 0 To 10
            Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
            ' Cookies are joined as "name=value; name=value" from the dictionary on every hop, so
            ' cookies set by a redirect response are sent to its target.
            If Cookies.Count > 0 Then req.Headers("Cookie") = String.Join("; ", Cookies.Select(Function(kv) kv.Key & "=" & kv.Value))
            ' Redirects are followed by the loop itself, so Set-Cookie on each 3xx is captured and
            ' Location can be re-decoded.
            req.AllowAutoRedirect = False
            ' The timeout is 300000 ms, that is five minutes, long enough for the update chains to
            ' run inside a single request.
            req.Timeout = 300000
            If data IsNot Nothing Then
                req.Method = "POST"
                req.ContentType = requestType
                Using s = req.GetRequestStream() : s.Write(data, 0, data.Length) : End Using
            End If
            Dim res As HttpWebResponse
            Try
                res = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                res = CType(ex.Response, HttpWebResponse)
            End Try
            Using res
                Dim setCookie As String = res.Headers("Set-Cookie")
                If setCookie IsNot Nothing Then
                    ' Several cookies arrive joined by commas. A split happens only at a comma
                    ' followed by name=, so commas inside an expires date or inside the klparam
                    ' value do not split.
                    For Each c As String In Regex.Split(setCookie, ",(?=\s*[^;,=\s]+=)")
                        Dim nv As String = c.Split(";"c)(0).Trim
                        Dim eq As Integer = nv.IndexOf("="c)
                        ' An eq of 0 or less means there is no '=' or the name is empty, so the
                        ' piece is ignored.
                        If eq <= 0 Then Continue For
                        ' An expires year in the 1900s is treated as a deletion, and the cookie is
                        ' dropped instead of stored.
                        If Regex.IsMatch(c, "expires=[^;]*19[0-9][0-9]", RegexOptions.IgnoreCase) Then
                            Cookies.Remove(nv.Substring(0, eq))
                        Else
                            Cookies(nv.Substring(0, eq)) = nv.Substring(eq + 1)
                        End If
                    Next
                End If
                Status = CInt(res.StatusCode)
                ContentType = res.ContentType
                Using ms As New IO.MemoryStream
                    res.GetResponseStream().CopyTo(ms)
                    Body = ms.ToArray()
                End Using
                ' Url is overwritten on each hop, so after redirects it names the last target
                ' requested.
                Url = target
                If Status >= 300 AndAlso Status < 400 Then
                    ' Location は UTF-8 のまま届き（算出MENU.aspx など）、ヘッダーは Latin-1 として読まれるので、ブラウザと同じく UTF-8 に読み直す。
                    Dim location As String = res.Headers("Location")
                    ' The bytes are re-read only when every character is below 256, that is, when
                    ' the header came back as single bytes. Code page 28591 maps each character
                    ' back to its original byte.
                    If location.All(Function(ch) AscW(ch) < 256) Then location = Encoding.UTF8.GetString(Encoding.GetEncoding(28591).GetBytes(location))
                    target = New Uri(New Uri(target), location).AbsoluteUri
                    ' The body is dropped so that the Location is fetched with GET, as a browser
                    ' does after a POST.
                    data = Nothing
                    Continue For
                End If
            End Using
            ' Only text responses replace Html. After a PDF, Html is "", so a PostBack on it finds
            ' no fields.
            Html = If(ContentType.StartsWith("text"), Encoding.UTF8.GetString(Body), "")
            Return Html
        Next
        Throw New Exception("too many redirects: " & target)
    End Function

    '---------------------------------------------------------------------------------------------
    ' 各テストの共通の手順（TMENU から開く、別ウィンドウ、TPRINT、PDF、起動スクリプト、データベース）
    '---------------------------------------------------------------------------------------------

    ''' <summary>今日の年月で klparam を作る（db/seed.sql の地単事業設定は今日の年度で入っている）。</summary>
    Public Shared Function KlParam(ByVal hcd As Integer) As String
        ' ym is the first day of the current month.
        Dim ym As Date = New Date(Today.Year, Today.Month, 1)
        ' The klparam carries the insurer code, this month's first day and April 1 of the current
        ' calendar year, with the other fields fixed.
        Return "user01,5," & hcd & "," & ym.ToString("yyyy/MM/dd") & "," & ym.ToString("yyyy") & "/04/01,1,05,0,1"
    End Function

    ''' <summary>保険者 05-hcd で klparam を置き、TMENU のボタン button で開くページ page へ着く。</summary>
    Public Function OpenFromTMENU(ByVal hcd As Integer, ByVal button As String, ByVal page As String) As String
        SignIn(KlParam(hcd))
        GetPage("/BRINOVAN/TMENU.aspx")
        PostBack(button)
        Arrive(page)
        Return Html
    End Function

    ''' <summary>日本語名のページ（退職振替画.aspx など）へ着いたこと。</summary>
    Public Sub Arrive(ByVal page As String)
        ' Status is checked first so that an error page fails here and not at the address check.
        Assert.Equal(200, Status)
        ' The comparison is ordinal, on the unescaped Url, so the Japanese page names match
        ' exactly.
        Assert.EndsWith("/BRINOVAN/" & page, Uri.UnescapeDataString(Url), StringComparison.Ordinal)
    End Sub

    ''' <summary>ラジオボタン（GroupName group、ID id）を選ぶ（AutoPostBack）。</summary>
    Public Function SelectRadio(ByVal group As String, ByVal id As String) As String
        ' The group name carries the chosen radio's id, and __EVENTTARGET names that id as the
        ' control that caused the postback.
        Return PostBack("", New Dictionary(Of String, String) From {{group, id}, {"__EVENTTARGET", id}})
    End Function

    ''' <summary>チェックボックス id を入れる・外す（AutoPostBack）。入れたボックスはブラウザと同じく "on" を送る。</summary>
    Public Function SetCheckBox(ByVal id As String, ByVal checked As Boolean) As String
        Return PostBack("", New Dictionary(Of String, String) From {{id, If(checked, "on", Nothing)}, {"__EVENTTARGET", id}})
    End Function

    ''' <summary>同じセッション（クッキー）の別ウィンドウでページを開く。</summary>
    Public Function OpenWindow(ByVal target As String) As WebSession
        Dim win As New WebSession
        ' The cookies are copied, so the new window shares the server session, but later cookie
        ' changes are not shared between the two objects.
        For Each kv In Cookies : win.Cookies(kv.Key) = kv.Value : Next
        win.GetPage("/BRINOVAN/" & target)
        Return win
    End Function

    ''' <summary>別ウィンドウで TPRINT を開く：最初の GET の起動スクリプトが subdisp=true へ自分を送り直し、その要求で印刷する。</summary>
    Public Function OpenTPrint(ByVal target As String) As WebSession
        Dim win As WebSession = OpenWindow(target)
        ' This reads the address that the startup script assigns to the form action. The page HTML
        ' is the failure message when no such address is found.
        Dim action As Match = Regex.Match(win.Html, "\.action = ""([^""]*)""")
        Assert.True(action.Success, win.Html)
        ' The form action in the stored HTML is rewritten so that FormAction posts to the script's
        ' address; ${1} keeps the part before the old value.
        win.Html = Regex.Replace(win.Html, "(<form[^>]*action="")[^""]*", "${1}" & action.Groups(1).Value)
        win.PostBack("")
        Return win
    End Function

    ''' <summary>
    ''' 直前の応答が別窓で開く選択画面を同じセッションで開き、row 行目を選んで、選択画面が送り直させる
    ''' 呼出し元のフォーム（window.opener.form1.submit()）を送り直す。button があれば先に押す。選択画面の HTML を返す。
    ''' </summary>
    Public Function ChooseOnSelectionScreen(ByVal row As Integer, Optional ByVal button As String = Nothing) As String
        ' An optional button is pressed first, and its response must open 選択画面.aspx through
        ' window.open.
        If button IsNot Nothing Then PostBack(button)
        Assert.Equal("選択画面.aspx", Opened(Html).FirstOrDefault())
        Dim popup As WebSession = OpenWindow("選択画面.aspx")
        Dim list As String = popup.Html
        ' The GridView row is selected the way its own link does it, with the event argument
        ' "Select$" followed by the row index.
        popup.PostBack("", New Dictionary(Of String, String) From {{"__EVENTTARGET", "GridView1"}, {"__EVENTARGUMENT", "Select$" & row}})
        Assert.Contains("window.opener.form1.submit();", popup.Html)
        ' The caller's form is resubmitted from its stored HTML, as window.opener.form1.submit()
        ' would resubmit it.
        PostBack("")
        Return list
    End Function

    ''' <summary>TKOUSHIN の Timer1 を、結果ファイルが書かれて画面が移るまで送る（ブラウザの 10 秒ごとの代わり）。</summary>
    Public Sub RunUpdateTimer()
        ' At most 60 posts are sent, 500 ms apart. The loop exits as soon as the page has moved
        ' away from TKOUSHIN.aspx, and it returns without error if the page never moves.
        For i As Integer = 1 To 60
            If Not Url.Contains("TKOUSHIN.aspx") Then Exit Sub
            PostBack("", New Dictionary(Of String, String) From {{"__EVENTTARGET", "Timer1"}, {"__EVENTARGUMENT", ""}})
            Threading.Thread.Sleep(500)
        Next
    End Sub

    ''' <summary>直前の応答の本文（PDF であること）を pdftotext で文字にする。</summary>
    Public Function PdfText() As String
        Assert.True(Body.Length > 4 AndAlso Encoding.ASCII.GetString(Body, 0, 4) = "%PDF", "PDF でない: " & Url & " " & Html)
        ' The arguments "- -" make pdftotext read the PDF from stdin and write the text to stdout.
        Dim psi As New System.Diagnostics.ProcessStartInfo("pdftotext", "- -") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Encoding.UTF8}
        Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
            ' Reading stdout starts before the input is written, so a full output pipe cannot
            ' block the write. Closing stdin signals the end of the file.
            Dim reader = p.StandardOutput.ReadToEndAsync()
            p.StandardInput.BaseStream.Write(Body, 0, Body.Length)
            p.StandardInput.Close()
            p.WaitForExit()
            Return reader.Result
        End Using
    End Function

    ''' <summary>ページを開き、PDF が返ったことを確かめてその本文を返す。</summary>
    Public Function GetPdf(ByVal page As String) As String
        GetPage("/BRINOVAN/" & page)
        Assert.Equal(200, Status)
        ' The content type is lowercased and must equal application/pdf exactly.
        Assert.Equal("application/pdf", ContentType.ToLower)
        Return PdfText()
    End Function

    ''' <summary>応答の起動スクリプトの alert の文（複数は | でつなぐ）。</summary>
    Public Shared Function Alerts(ByVal html As String) As String
        ' Only single-quoted alert texts are captured, and each one stops at its first apostrophe.
        Return String.Join("|", Regex.Matches(html, "alert\('([^']*)'").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>応答の起動スクリプトが window.open で開く先。</summary>
    Public Shared Function Opened(ByVal html As String) As List(Of String)
        Return Regex.Matches(html, "window\.open\('([^']*)'").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>name の input の値（その input が無ければ Nothing）。</summary>
    Public Shared Function InputValue(ByVal html As String, ByVal name As String) As String
        For Each m As Match In Regex.Matches(html, "<input[^>]*>")
            ' The name is regex-escaped and the first matching input wins. An input without a
            ' value gives "", while a missing input gives Nothing.
            If Regex.IsMatch(m.Value, "\sname=""" & Regex.Escape(name) & """") Then
                Dim v As Match = Regex.Match(m.Value, "\svalue=""([^""]*)""")
                Return If(v.Success, WebUtility.HtmlDecode(v.Groups(1).Value), "")
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>プログラムと同じデータベース（OdbcDatabase の既定の DSN）に問い合わせる。</summary>
    Public Shared Function Query(ByVal sql As String) As DataTable
        ' Each call opens and closes its own connection, and Finally disconnects even when the
        ' query throws.
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            Return db.ExecuteSql3(sql, -1).Tables(0)
        Finally
            db.Disconnect()
        End Try
    End Function

    ''' <summary>問い合わせの最初の行の最初の列（行が無ければ Nothing）。</summary>
    Public Shared Function Scalar(ByVal sql As String) As Object
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            Dim ds As DataSet = db.ExecuteSql3(sql, -1)
            ' Nothing is returned both when there is no result table and when the table has no
            ' rows.
            If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return Nothing
            Return ds.Tables(0).Rows(0)(0)
        Finally
            db.Disconnect()
        End Try
    End Function

    ''' <summary>更新系の SQL を実行する。</summary>
    Public Shared Sub Execute(ByVal sql As String)
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            db.ExecuteSql(sql, -1)
        Finally
            db.Disconnect()
        End Try
    End Sub
End Class
