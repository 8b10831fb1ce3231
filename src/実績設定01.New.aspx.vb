' Page class part holding nine empty strings and its own ClsCommon instance.
Partial Public Class 実績設定01
    Inherits System.Web.UI.Page

    Private _updateChecks() As String = {"", "", "", "", "", "", "", "", ""}
    Dim _commonUtilities As New ClsCommon

    Public Sub New()
    End Sub

End Class
