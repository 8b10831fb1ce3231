' Platform workaround (not part of the program): Mono's System.Web reads the field names of a
' multipart/form-data post byte by byte (as Latin-1), while it decodes their values with the
' request encoding (utf-8). A page with a FileUpload posts such forms, and every control with a
' Japanese ID then comes back under a garbled name ("終了" as "çµäº"): its button does not fire
' and a radio button fails event validation. Registered in Web.config (httpModules), this module
' decodes those names of Request.Form and Request.Files again as UTF-8 before the page reads them.
Imports System.Collections.Specialized
Imports System.Reflection

Public Class MultipartFormNameModule
    Implements IHttpModule

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.BeginRequest, AddressOf OnBeginRequest
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    Private Sub OnBeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim req As HttpRequest = DirectCast(sender, HttpApplication).Request
        If req.ContentType Is Nothing OrElse Not req.ContentType.StartsWith("multipart/form-data", StringComparison.OrdinalIgnoreCase) Then Return
        Redecode(req.Form)
        Redecode(req.Files)
    End Sub

    Private Shared Sub Redecode(ByVal c As NameObjectCollectionBase)
        Dim t As Type = GetType(NameObjectCollectionBase)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim keys As String() = CType(t.GetMethod("BaseGetAllKeys", flags, Nothing, Type.EmptyTypes, Nothing).Invoke(c, Nothing), String())
        If Not keys.Any(Function(k) Utf8Name(k) <> k) Then Return
        Dim values As Object() = CType(t.GetMethod("BaseGetAllValues", flags, Nothing, Type.EmptyTypes, Nothing).Invoke(c, Nothing), Object())
        Dim readOnlyProp As PropertyInfo = t.GetProperty("IsReadOnly", flags)
        Dim wasReadOnly As Boolean = CBool(readOnlyProp.GetValue(c, Nothing))
        readOnlyProp.SetValue(c, False, Nothing)
        t.GetMethod("BaseClear", flags).Invoke(c, Nothing)
        Dim add As MethodInfo = t.GetMethod("BaseAdd", flags)
        For i As Integer = 0 To keys.Length - 1
            add.Invoke(c, New Object() {Utf8Name(keys(i)), values(i)})
        Next
        If TypeOf c Is NameValueCollection Then
            GetType(NameValueCollection).GetMethod("InvalidateCachedArrays", flags).Invoke(c, Nothing)
        End If
        readOnlyProp.SetValue(c, wasReadOnly, Nothing)
    End Sub

    ' A name read as Latin-1 holds only characters up to U+00FF: its bytes are decoded as UTF-8 when
    ' they are valid UTF-8, otherwise the name stays as it is.
    Private Shared Function Utf8Name(ByVal name As String) As String
        If name Is Nothing OrElse Not name.Any(Function(ch) AscW(ch) >= &H80) OrElse name.Any(Function(ch) AscW(ch) > &HFF) Then Return name
        Dim bytes As Byte() = name.Select(Function(ch) CByte(AscW(ch))).ToArray()
        Try
            Return New UTF8Encoding(False, True).GetString(bytes)
        Catch ex As DecoderFallbackException
            Return name
        End Try
    End Function
End Class
