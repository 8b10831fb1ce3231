Imports System.Text.RegularExpressions

''' <summary>
''' ブラウザの代わりに、起動中のプログラム（nginx + fastcgi-mono-server4）へ
''' クッキーを保持して要求を送る。ポストバックは __VIEWSTATE 等の hidden 項目と
''' ボタンの name=value を送り返す。
''' </summary>
Public Class WebSession
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BRINOVAN_URL"), "http://127.0.0.1:8080")
    ''' <summary>klparam の値はカンマを含み CookieContainer が受け付けないため、クッキーは自分で持つ。</summary>
    Public ReadOnly Cookies As New Dictionary(Of String, String)
    Public Html As String = ""
    Public Url As String = ""
    Public Status As Integer
    Public ContentType As String = ""
    Public Body As Byte()

    ''' <summary>KLKYO の代わり（stubs/KLKYO）で klparam クッキーを置いたのと同じ状態にする。</summary>
    Public Sub SignIn(Optional ByVal klparam As String = "user01,5,1,2024/06/01,2024/04/01,1,05,0,1")
        Cookies("klparam") = klparam
    End Sub

    Public Function GetPage(ByVal path As String) As String
        Return Send(BaseUrl & path, Nothing)
    End Function

    ''' <summary>直前のページのフォームを、指定の項目値とボタンで送り返す。</summary>
    Public Function PostBack(ByVal button As String, Optional ByVal values As Dictionary(Of String, String) = Nothing) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim tag As String = m.Value
            Dim name As String = Attr(tag, "name")
            If name = "" Then Continue For
            Dim type As String = Attr(tag, "type").ToLower
            If type = "submit" OrElse type = "button" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "checked", RegexOptions.IgnoreCase) Then Continue For
            fields(name) = WebUtility.HtmlDecode(Attr(tag, "value"))
            If (type = "checkbox" OrElse type = "radio") AndAlso fields(name) = "" Then fields(name) = "on"
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""|<option[^>]*value=""([^""]*)""[^>]*selected", RegexOptions.IgnoreCase)
            If sel.Success Then fields(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value & sel.Groups(2).Value)
        Next
        If values IsNot Nothing Then
            For Each kv In values
                If kv.Value Is Nothing Then fields.Remove(kv.Key) Else fields(kv.Key) = kv.Value
            Next
        End If
        If button <> "" Then fields(button) = button
        Dim form As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Dim target As New Uri(New Uri(Url), WebUtility.HtmlDecode(form.Groups(1).Value))
        Dim body As String = String.Join("&", fields.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return Send(target.AbsoluteUri, body)
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, "")
    End Function

    Private Function Send(ByVal target As String, ByVal form As String) As String
        For hop As Integer = 0 To 10
            Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
            If Cookies.Count > 0 Then req.Headers("Cookie") = String.Join("; ", Cookies.Select(Function(kv) kv.Key & "=" & kv.Value))
            req.AllowAutoRedirect = False
            req.Timeout = 300000
            If form IsNot Nothing Then
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                Dim data As Byte() = Encoding.UTF8.GetBytes(form)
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
                    For Each c As String In Regex.Split(setCookie, ",(?=\s*[^;,=\s]+=)")
                        Dim nv As String = c.Split(";"c)(0).Trim
                        Dim eq As Integer = nv.IndexOf("="c)
                        If eq <= 0 Then Continue For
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
                Url = target
                If Status >= 300 AndAlso Status < 400 Then
                    ' Location は UTF-8 のまま届き（算出MENU.aspx など）、ヘッダーは Latin-1 として読まれるので、ブラウザと同じく UTF-8 に読み直す。
                    Dim location As String = res.Headers("Location")
                    If location.All(Function(ch) AscW(ch) < 256) Then location = Encoding.UTF8.GetString(Encoding.GetEncoding(28591).GetBytes(location))
                    target = New Uri(New Uri(target), location).AbsoluteUri
                    form = Nothing
                    Continue For
                End If
            End Using
            Html = If(ContentType.StartsWith("text"), Encoding.UTF8.GetString(Body), "")
            Return Html
        Next
        Throw New Exception("too many redirects: " & target)
    End Function
End Class
